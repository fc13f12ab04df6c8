Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms

Public Class VZCGIControl

#Region "Global Variables"
    ''' <summary>
    ''' Written only through USERNAME. makeHttpRequest and makeHttpWaitRequest read it for a
    ''' NetworkCredential, the two image fetchers also build a Basic header from it, and isUserAdmin
    ''' puts it in the query string.
    ''' </summary>
    Private strUserName As String
    ''' <summary>
    ''' Used the same way as strUserName. makeHttpRequest refuses to send when either value is empty
    ''' or was never set; makeHttpWaitRequest and the image fetchers send whatever is held.
    ''' </summary>
    Private strPassword As String
    ''' <summary>
    ''' The host part of every URL, placed straight after PROTOCOL with no separator. It may include
    ''' a port as "host:port" but must not carry a scheme or a trailing slash. setZerverStaticIP
    ''' also sends it as ipAddress.
    ''' </summary>
    Private strNvrIp As String
    ''' <summary>
    ''' Mirrors the last value given to ENCRYPTED. setZerverStaticIP checks this flag rather than
    ''' PROTOCOL.
    ''' </summary>
    Private bEncrypted As Boolean
    Private PROTOCOL As String = PelneMex.CommonLib.ProtocolPrefix
    ''' <summary>
    ''' Copied onto AllowAutoRedirect by makeHttpRequest and makeHttpWaitRequest only; the two image
    ''' fetchers keep the request default. While False, a 301 or 302 comes back as the response
    ''' itself, and makeHttpRequest counts that as success.
    ''' </summary>
    Private bAllowAutoRedirect As Boolean = False
    ''' <summary>
    ''' In milliseconds, given to HttpWebRequest.Timeout on every request this class sends. That
    ''' limit covers the wait for GetResponse. Reading the body afterwards falls under the request's
    ''' separate ReadWriteTimeout, which is never set here.
    ''' </summary>
    Private iTimeout As Integer = 3000

#End Region

#Region "Constants"
    ''' <summary>
    ''' The path for most camera commands. Other commands write "/admin-cgi/", "/ssl-cgi/admin/" or
    ''' "/cgi-bin/" inline, and many "/vz-cgi/" URLs spell the path out instead of using this
    ''' constant.
    ''' </summary>
    Private Const VZ_CGI_DIR As String = "/vz-cgi/"
    ''' <summary>
    ''' getLiveJpegImage searches the decoded header text of each frame for this prefix. The length
    ''' value is taken from just after the prefix up to the next CR or LF.
    ''' </summary>
    Private Const CONTENT_LENGTH_HEADER_PREFIX As String = "Content-Length: "
    ''' <summary>
    ''' A clientType of exactly 1 makes makeCGICall, moveCamera and moveCameraToCoord wait for and
    ''' return the response body. Any other value sends the request and returns "TRUE".
    ''' getLiveJpegImage also reuses this value as its boundary-found flag.
    ''' </summary>
    Private Const NEEDRESPONSE As Int16 = 1

    ''' <summary>
    ''' VB array bounds are inclusive, so a buffer declared with this bound holds 226 bytes.
    ''' getLiveJpegImage reads at most that many per Read call, and its header window is twice that
    ''' plus one, 453 bytes.
    ''' </summary>
    Private Const IMGBYTESTOREAD As Integer = 225
    ''' <summary>
    ''' Prefix of the title of every dialog shown by showError, for example "CGIControl:
    ''' getLiveJpegImage".
    ''' </summary>
    Private Const MODULE_NAME As String = "CGIControl"
#End Region

#Region "Init functions"

    ''' <summary>
    ''' Assigning the certificate policy changes ServicePointManager for the whole application
    ''' domain, not just this instance. After the first instance is built, every HTTPS request in
    ''' the process goes through AcceptAllCertificatePolicy, including requests made by other code.
    ''' </summary>
    Sub New(ByVal pstrNvrIP As String)
        NVRIP = pstrNvrIP
        'Work around based on http://support.microsoft.com/kb/823177 article to allow SSL communication with IP Address as hostname
        ServicePointManager.CertificatePolicy = New AcceptAllCertificatePolicy()
    End Sub

    ''' <summary>
    ''' ICertificatePolicy hook. CheckValidationResult is called for each HTTPS server certificate,
    ''' and its Boolean decides whether the connection goes ahead.
    ''' </summary>
    Friend Class AcceptAllCertificatePolicy
        Implements ICertificatePolicy
        Public Sub New()
        End Sub
        Public Function CheckValidationResult(ByVal srvPoint As ServicePoint, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal request As WebRequest, ByVal certificateProblem As Integer) As Boolean Implements ICertificatePolicy.CheckValidationResult
            ' Returns True for every certificate and every certificateProblem code. HTTPS
            ' connections to a bare IP address therefore succeed even though no certificate name
            ' can match the host.
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Sets Video Zerver Username
    ''' </summary>
    <CategoryAttribute("Custom"), _
    DescriptionAttribute("Sets the Username for Zerver")> _
    Public WriteOnly Property USERNAME() As String
        Set(ByVal Value As String)
            ' Stored without validation. An empty value makes makeHttpRequest stop before sending
            ' anything.
            strUserName = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets Video Zerver password
    ''' </summary>
    <CategoryAttribute("Custom"), _
    DescriptionAttribute("Sets the Password for Zerver")> _
    Public WriteOnly Property PASSWORD() As String
        Set(ByVal Value As String)
            ' Stored as given and paired with USERNAME in every credential and Basic header this
            ' class builds.
            strPassword = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets/Gets Video Zerver IP Address
    ''' </summary>
    <CategoryAttribute("Custom"), _
    DescriptionAttribute("Get/Set the IP Address for NVR")> _
    Public Property NVRIP() As String
        Get
            Return strNvrIp
        End Get
        Set(ByVal Value As String)
            ' Changing this between calls sends all later requests to the new host. URLs already
            ' returned by the get...Url builders keep the old host.
            strNvrIp = Value
        End Set
    End Property

    ''' <summary>
    ''' Get/Set the type of comm(unication mode)
    ''' </summary>
    <DescriptionAttribute("Get/Set the type of communication mode"), _
     CategoryAttribute("Custom")> _
    Public Property ENCRYPTED() As Boolean
        Get
            Return bEncrypted
        End Get
        Set(ByVal Value As Boolean)
            ' The setter recomputes PROTOCOL every time. Setting ENCRYPTED to either value before
            ' the first call therefore fixes the scheme. The port is not changed, so a non-default
            ' port must be written into NVRIP.
            bEncrypted = Value
            If bEncrypted.Equals(True) Then
                PROTOCOL = "https://"
            Else
                PROTOCOL = "http://"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Get/Set to allow auto direct when calling the cgi
    ''' </summary>
    <DescriptionAttribute("Get/Set to allow auto direct when calling the cgi"), _
     CategoryAttribute("Custom")> _
    Public Property ALLOW_AUTOREDIRECT() As Boolean
        Get
            Return bAllowAutoRedirect
        End Get
        Set(ByVal Value As Boolean)
            ' Read at the creation of each request, so a change affects only requests created
            ' afterwards.
            bAllowAutoRedirect = Value
        End Set
    End Property

    ''' <summary>
    ''' Get/Set Timeout in Milliseconds for the HTTP(s) requesr
    ''' </summary>
    <DescriptionAttribute("Get/Set timeoutin milliseconds for the cgi request"), _
     CategoryAttribute("Custom")> _
    Public Property TIMEOUT() As Integer
        Get
            Return iTimeout
        End Get
        Set(ByVal Value As Integer)
            ' Read when each request is created; requests already waiting keep their old limit.
            iTimeout = Value
        End Set
    End Property
#End Region

#Region "public Methods"

    ''' <summary>
    ''' makes doCameraUserAuth call for the camea
    ''' </summary>
    ''' <returns>cgi response</returns>
    ''' <remarks>cgi response</remarks>
    Public Function doCameraUserAuth() As String
        ' Returns the raw response body, or "FAILURE: " plus the exception message when the
        ' request fails, like every other makeHttpWaitRequest caller.
        Dim lstrUrl As String = PROTOCOL & NVRIP & VZ_CGI_DIR & "doCameraUserAuth"
        doCameraUserAuth = makeHttpWaitRequest(lstrUrl)
    End Function

    Public Function getCamList() As String
        ' Same pattern; the list text is passed back unparsed.
        Dim lstrUrl As String = PROTOCOL & NVRIP & VZ_CGI_DIR & "getCamList"
        getCamList = makeHttpWaitRequest(lstrUrl)
    End Function

    ''' <summary>Delete specified camera.</summary>
    ''' <param name="psiCamIndex">Camera index (0 based).</param>
    Public Function deleteCamera(ByVal psiCamIndex As Short) As Boolean
        ' Goes to the admin path and names the parameter cameraIndex rather than camIndex. Returns
        ' True only for a 200, 301 or 302 reply; the body is never inspected.
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/admin-cgi/deleteCamera" & "?cameraIndex=" & psiCamIndex
        deleteCamera = makeHttpRequest(lstrUrl)
    End Function

    Public Function findFirstRecording(ByVal psiCamIndex As Short, ByVal psiMonth As Short, _
        ByVal psiDay As Short, ByVal piYear As Integer, ByVal psiStartHour As Short, _
        ByVal psiStartMin As Short, ByVal psiEndHour As Short, ByVal psiEndMin As Short) As String
        ' Date and times travel as separate numbers in the order camIndex, month, day, year, sh,
        ' sm, eh, em. Values go in unpadded, so a start of 8:05 becomes "sh=8&sm=5".
        Dim lstrUrl As String = PROTOCOL & NVRIP & VZ_CGI_DIR & "findFirstRec" & "?camIndex=" & psiCamIndex & _
                                "&month=" & psiMonth & "&day=" & psiDay & "&year=" & piYear & _
                                "&sh=" & psiStartHour & "&sm=" & psiStartMin & "&eh=" & _
                                psiEndHour & "&em=" & psiEndMin
        findFirstRecording = makeHttpWaitRequest(lstrUrl)
    End Function

    ''' <summary>
    ''' Sets Static ip address of the nvr zerver
    ''' </summary>
    ''' <param name="pstrSubnetMask">Subnet Mask for Zerver</param>
    ''' <param name="pstrBroadcast">Broadcast Address for Zerver</param>
    ''' <param name="pstrGateway">Gateway for Zerver</param>
    ''' <param name="pstrEnabled">Enable Static IP</param>
    ''' <param name="pstrDns">DNS Address</param>
    ''' <param name="pstrDomain">Domain</param>
    ''' <param name="pstrWins">WINs Address</param>
    ''' <returns>string indicating CGI response.</returns>
    Public Function setZerverStaticIP(ByVal pstrSubnetMask As String, _
            ByVal pstrBroadcast As Short, ByVal pstrGateway As Integer, ByVal pstrEnabled As Char, _
            Optional ByVal pstrDns As String = "", _
            Optional ByVal pstrDomain As String = "", _
            Optional ByVal pstrWins As String = "") As String
        ' Works only over HTTPS. When ENCRYPTED is False, no request is sent and a fixed error
        ' text comes back instead of a "FAILURE: " message, so callers must check for both forms.
        If bEncrypted.Equals(True) Then
            ' ipAddress is taken from NVRIP rather than from a parameter, so the address sent is
            ' the one used to reach the server. Broadcast and gateway are numeric parameters and
            ' go in as their decimal text.
            Dim lstrUrl As String = PROTOCOL & NVRIP & "/ssl-cgi/admin/setZerverStaticIP" & "?ipAddress=" & NVRIP _
                                    & "&subnetMask=" & pstrSubnetMask & "&broadcast=" & pstrBroadcast _
                                    & "&gateway=" & pstrGateway & "&enabled=" & pstrEnabled
            ' Each optional field is appended only when it is non-empty, so the server sees the
            ' field absent rather than blank.
            If (pstrDns <> "") Then lstrUrl &= "&dns=" & pstrDns
            If (pstrDomain <> "") Then lstrUrl &= "&domain=" & pstrDomain
            If (pstrWins <> "") Then lstrUrl &= "&wins=" & pstrWins
            setZerverStaticIP = makeHttpWaitRequest(lstrUrl)
        Else
            Return "Error in Request, set Encryped conmmunication mode"
        End If
    End Function

    ''' <summary>Sets Frame Rate for the specified camera.</summary>
    ''' <param name="psicamIndex">Camera Index.</param>
    ''' <param name="psiFrameRate">Frame Rate.</param>
    ''' <param name="psiClientType">Client Type.</param>
    Public Function setFrameRate(ByVal psicamIndex As Short, ByVal psiFrameRate As Short, Optional ByVal psiClientType As Short = 0) As Boolean
        ' Short-form overload: one camera, with the value sent as frameRate. It is chosen when two
        ' or three Short arguments are passed; four or five arguments pick the overload below.
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/setFrameRate?camIndex=" & psicamIndex & "&frameRate=" & psiFrameRate & "&clientType=" & psiClientType
        setFrameRate = makeHttpRequest(lstrUrl)
    End Function
    ''' <summary>Sets Frame Rate for camera or all cameras.</summary>
    ''' <param name="allCams">Flag indicating of fps is to be set for all cams.</param>
    ''' <param name="psicamIndex">Camera Index, if flag indicated all cams, index is ignored.</param>
    ''' <param name="psiFrameRate">Frame Rate.</param>
    ''' <param name="frameRateParam">Frame Rate Param Index.</param>
    ''' <param name="psiClientType">Client Type.</param>
    Public Function setFrameRate(ByVal allCams As Short, ByVal psicamIndex As Short, ByVal psiFrameRate As Short, ByVal frameRateParam As Short, Optional ByVal psiClientType As Short = 0) As Boolean
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/setFrameRate" & "?"
        ' Only the exact value 1 selects all cameras and drops camIndex. Any other value, such as
        ' 0, 2 or -1, targets psicamIndex.
        If (allCams = 1) Then
            lstrUrl &= "allCams=" & allCams & "&clientType=" & psiClientType
        Else
            lstrUrl &= "camIndex=" & psicamIndex & "&clientType=" & psiClientType
        End If
        ' frameRateParam picks the parameter name for the rate. Any value outside 0 to 3 adds no
        ' rate at all, but the request still goes out. For example, allCams 0, camera 4, rate 10
        ' and param 1 give "?camIndex=4&clientType=0&normalRecordFPS=10".
        Select Case frameRateParam
            Case 0
                lstrUrl &= "&normalFetchFPS=" & psiFrameRate
            Case 1
                lstrUrl &= "&normalRecordFPS=" & psiFrameRate
            Case 2
                lstrUrl &= "&alertFetchFPS=" & psiFrameRate
            Case 3
                lstrUrl &= "&alertRecordFPS=" & psiFrameRate
        End Select
        setFrameRate = makeHttpRequest(lstrUrl)
    End Function

    ''' <summary>Sets the Recording Resolution for the specified camera.</summary>
    ''' <param name="psicamIndex">Camera Index.</param>
    ''' <param name="psiRecordingRes">Recording Resolution.</param>
    ''' <param name="psiClientType">Client Type.</param>
    Public Function setRecordingResolution(ByVal psicamIndex As Short, ByVal psiRecordingRes As Short, Optional ByVal psiClientType As Short = 0) As String
        ' clientType is both sent to the server and used by makeCGICall to decide whether to wait.
        ' With the default 0, the result is "TRUE" whether or not the request succeeded.
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/setRecordingRes?camIndex=" & psicamIndex & "&recordingRes=" & psiRecordingRes & "&clientType=" & psiClientType
        setRecordingResolution = makeCGICall(lstrUrl, psiClientType)
    End Function

    ''' <summary>Sets the Recording Resolution for the alert generated by the specified camera.</summary>
    ''' <param name="psicamIndex">Camera Index.</param>
    ''' <param name="psiRecordingRes">Recording Resolution.</param>
    ''' <param name="psiClientType">Client Type.</param>
    Public Function setAlertRecordingRes(ByVal psicamIndex As Short, ByVal psiRecordingRes As Short, Optional ByVal psiClientType As Short = 0) As String
        ' Same request shape as setRecordingResolution, but against setAlertResAction and with the
        ' value sent as alertResolution.
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/setAlertResAction?camIndex=" & psicamIndex & "&alertResolution=" & psiRecordingRes & "&clientType=" & psiClientType
        setAlertRecordingRes = makeCGICall(lstrUrl, psiClientType)
    End Function

    ''' <summary>
    ''' Fire-and-forget unless clientType is 1, like the other makeCGICall wrappers; the result then
    ''' carries no success information.
    ''' </summary>
    <DescriptionAttribute("Start continuous recording for camera")> _
    Public Function startRecording(ByVal psicamIndex As Short, Optional ByVal psiClientType As Short = 0) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/startRec" & "?camIndex=" & psicamIndex & "&clientType=" & psiClientType
        startRecording = makeCGICall(lstrUrl, psiClientType)
    End Function

    <DescriptionAttribute("Stop recording for camera")> _
    Public Function stopRecording(ByVal psicamindex As Short, Optional ByVal psiClientType As Short = 0) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/stopRec" & "?camIndex=" & psicamindex & "&clientType=" & psiClientType
        stopRecording = makeCGICall(lstrUrl, psiClientType)
    End Function

    <DescriptionAttribute("Start motion detection based recording ")> _
    Public Function startCamMDRecording(ByVal psicamindex As Short, Optional ByVal psiClientType As Short = 0) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/startCamMD" & "?camIndex=" & psicamindex & "&clientType=" & psiClientType
        startCamMDRecording = makeCGICall(lstrUrl, psiClientType)
    End Function

    <DescriptionAttribute("Start continuous motion detection based recording (24x7, enhanced recording)")> _
    Public Function startContinuousMDRecording(ByVal psicamIndex As Short, Optional ByVal psiClientType As Short = 0) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/start247RecMD" & "?camIndex=" & psicamIndex & "&clientType= " & psiClientType
        startContinuousMDRecording = makeCGICall(lstrUrl, psiClientType)
    End Function

    ''' <summary>
    ''' Only builds the URL. Nothing is sent and no credentials are embedded, so whatever opens the
    ''' URL must authenticate on its own.
    ''' </summary>
    Public Function getLiveVideoUrl(ByVal psicamIndex As Short, ByVal psiViewFR As Short, ByVal psiWidth As Short, _
            ByVal psiHeight As Short, ByVal psiRemoveMargin As Short, ByVal psiRemoveRefresh As Short) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/singleCam" & "?camIndex=" & psicamIndex & _
            "&viewFR=" & psiViewFR & "&width=" & psiWidth & _
            "&height=" & psiHeight & "&removeMargin=" & psiRemoveMargin & _
            "&removeRefresh=" & psiRemoveRefresh
        getLiveVideoUrl = lstrUrl
    End Function

    ''' <summary>
    ''' The UID passed here is the handle that doKeepVideoAlive and killLiveMjpg later use for the
    ''' same stream. This method neither creates nor checks it.
    ''' </summary>
    Public Function getLiveMjpgUrl(ByVal psicamIndex As Short, ByVal psiViewFR As Short, ByVal pstrUID As String) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/livemjpg" & "?camIndex=" & psicamIndex & "&viewFR=" & psiViewFR & "&UID=" & pstrUID
        getLiveMjpgUrl = lstrUrl
    End Function

    ''' <summary>
    ''' Returns "TRUE" even when the request fails, because the Boolean from makeHttpRequest is
    ''' discarded.
    ''' </summary>
    <DescriptionAttribute("call touchLiveUID CGI to keep the video feed alive - be default video stream gets killed every 5 minutes")> _
    Public Function doKeepVideoAlive(ByVal pstrUID As String) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/touchLiveUID" & "?UID=" & pstrUID
        makeHttpRequest(lstrUrl)
        Return "TRUE"
    End Function

    ''' <summary>
    ''' Sent to the admin path. As with doKeepVideoAlive, the "TRUE" result says nothing about
    ''' whether discovery was accepted.
    ''' </summary>
    <DescriptionAttribute("call discoverCameras cgi to automatically discover all cameras connected to the videozerver")> _
    Public Function discoverAllCams() As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/admin-cgi/discoverCameras"
        makeHttpRequest(lstrUrl)
        Return "TRUE"
    End Function

    ''' <summary>
    ''' Uses + for concatenation here; every operand is a string, so it behaves like &amp;.
    ''' </summary>
    <DescriptionAttribute("Kill a CGI with specified UID running on the videozerver")> _
    Public Function killLiveMjpg(ByVal pstrUID As String) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/killLiveMjpg" + "?UID=" + pstrUID
        makeHttpRequest(lstrUrl)
        Return "TRUE"
    End Function

    ''' <summary>
    ''' The format value is passed through as given. The body, or a "FAILURE: " message, comes back
    ''' unparsed.
    ''' </summary>
    <DescriptionAttribute("call getVZTime CGI to retrieve current time of video zerver")> _
    Public Function getZerverTime(ByVal piTimeFormat As Short) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/getVZTime" & "?format=" & piTimeFormat
        Return makeHttpWaitRequest(lstrUrl)
    End Function

    ''' <summary>
    ''' Applies the same wait rule as makeCGICall, written inline. clientType 1 returns the body;
    ''' any other value returns "TRUE" whatever the outcome.
    ''' </summary>
    <DescriptionAttribute("call moveCamBy CGI to move the camera based on Pan and Tilt Parameters")> _
    Public Function moveCamera(ByVal psicamIndex As Short, ByVal piPan As Integer, ByVal piTilt As Integer, Optional ByVal psiClientType As Short = 0) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/moveCamBy" & "?camIndex=" & psicamIndex _
        & "&pan=" & piPan & "&tilt=" & piTilt & "&clientType=" & psiClientType
        If (psiClientType.Equals(NEEDRESPONSE)) Then
            moveCamera = makeHttpWaitRequest(lstrUrl)
        Else
            makeHttpRequest(lstrUrl)
            moveCamera = "TRUE"
        End If
    End Function

    ''' <summary>
    ''' Same wait rule as moveCamera; zoom is the only extra value in the query.
    ''' </summary>
    Public Function moveCameraToCoord(ByVal psicamIndex As Short, ByVal piPan As Integer, ByVal piTilt As Integer, ByVal piZoom As Integer, Optional ByVal psiClientType As Short = 0) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/moveCamToCoord" & "?camIndex=" & psicamIndex _
        & "&pan=" & piPan & "&zoom=" & piZoom & "&tilt=" & piTilt & "&clientType=" & psiClientType
        If (psiClientType.Equals(NEEDRESPONSE)) Then
            moveCameraToCoord = makeHttpWaitRequest(lstrUrl)
        Else
            makeHttpRequest(lstrUrl)
            moveCameraToCoord = "TRUE"
        End If
    End Function

    ''' <summary>
    ''' URL builder only. The three flags are sent as given and default to 0.
    ''' </summary>
    Public Function getQuickPlayUrl(ByVal psicamIndex As Short, Optional ByVal psiShowClose As Short = 0, Optional ByVal psiDoResize As Short = 0, _
            Optional ByVal psiShowSnapshot As Short = 0) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/quickPlay" & "?camIndex=" & psicamIndex & "&showClose=" & psiShowClose & _
            "&doResize=" & psiDoResize & "&showSnapshot=" & psiShowSnapshot
        Return lstrUrl
    End Function

    ''' <summary>
    ''' In this signature, day comes before month, the reverse of findFirstRecording. Callers
    ''' passing arguments by position must follow this order.
    ''' </summary>
    <DescriptionAttribute("get the URL for showing Search and Playback Page")> _
    Public Function getSearchPlayBackUrl(ByVal psicamIndex As Short, ByVal psiDay As Short, ByVal psiMonth As Short, ByVal piYear As Integer, _
             ByVal psiStartHour As Short, ByVal psiStartMin As Short, ByVal psiEndHour As Short, ByVal psiEndMin As Short, _
             Optional ByVal psiShowClose As Short = 0, Optional ByVal psiDoResize As Short = 0, _
             Optional ByVal psiShowSnapshot As Short = 0) As String
        Dim lstrUrl As String = PROTOCOL & "" & NVRIP & "/vz-cgi/imgSearchResults" & "?camIndex=" & psicamIndex & "&showClose=" & psiShowClose & _
            "&day=" & psiDay & "&month=" & psiMonth & _
            "&year=" & piYear & "&sh=" & psiStartHour & _
            "&sm=" & psiStartMin & "&eh=" & psiEndHour & _
            "&em=" & psiEndMin & "&doResize=" & psiDoResize & _
            "&showSnapshot=" & psiShowSnapshot
        Return lstrUrl
    End Function
    ''' <summary>
    ''' Declared Boolean, but the assigned "TRUE" text converts to True, so the result is True
    ''' whatever the request did.
    ''' </summary>
    Public Function setAlertResFPS(ByVal psicamIndex As Short) As Boolean
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/setAlertResFPS?camIndex=" & psicamIndex
        makeHttpRequest(lstrUrl)
        setAlertResFPS = "TRUE"
    End Function

    ''' <summary>
    ''' Builds the admin reflash page URL; nothing is sent.
    ''' </summary>
    <DescriptionAttribute("get the URL for showing Reflash Page")> _
    Public Function getReflashUrl(Optional ByVal psiShowMenu As Short = 0) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/admin-cgi/reflash" & "?showMenu=" & psiShowMenu
        Return lstrUrl
    End Function

    <DescriptionAttribute("get the URL for showing Recording Scheduler")> _
    Public Function getRecSchedulerUrl(Optional ByVal psiShowMenu As Short = 0) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/recScheduler" & "?showMenu=" & psiShowMenu
        Return lstrUrl
    End Function

    ''' <summary>
    ''' Uses the cgi-bin path rather than vz-cgi. Returns the body or a "FAILURE: " message.
    ''' </summary>
    <DescriptionAttribute("get the Version of the Zerver Firmware")> _
    Public Function getVersion() As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/cgi-bin/getVersion"
        Return makeHttpWaitRequest(lstrUrl)
    End Function

    <DescriptionAttribute("get the URL for showing Motion Detection Page")> _
    Public Function getShowMotionDetUrl(ByVal psicamIndex As Short, Optional ByVal psiShowMenu As Short = 0, Optional ByVal psiRemoveMargin As Short = 0) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/showMotDet" & "?camIndex=" & psicamIndex & "&showMenu=" & psiShowMenu & "&removeMargin=" & psiRemoveMargin
        Return lstrUrl
    End Function

    ''' <summary>
    ''' A call with only a camera index, or with string arguments, resolves to this overload,
    ''' because the pan/tilt overload needs two Integers. A non-empty zsense wins and drops
    ''' direction; otherwise direction is sent even when empty. The Boolean result becomes "True" or
    ''' "False", not "TRUE".
    ''' </summary>
    Public Function moveCamera(ByVal psicamIndex As Short, Optional ByVal pstrZsense As String = "", Optional ByVal pstrZdirection As String = "") As String
        Dim lstrUrl As String
        If pstrZsense = "" Then
            lstrUrl = PROTOCOL & NVRIP & "/vz-cgi/camMove" & "?camIndex=" & psicamIndex & "&direction=" & pstrZdirection
        Else
            lstrUrl = PROTOCOL & NVRIP & "/vz-cgi/camMove" & "?camIndex=" & psicamIndex & "&zsense=" & pstrZsense
        End If
        moveCamera = CStr(makeHttpRequest(lstrUrl))
    End Function

    Public Function startAxisMove(ByVal piCamIndex As Integer, ByVal strDir As String, ByVal speed As Integer) As Boolean
        Dim lstrURL As String
        ' A negative speed leaves the parameter out, so the server applies its own; 0 is still
        ' sent. For example, speed -1 gives a URL that ends at the direction value.
        If speed >= 0 Then
            lstrURL = PROTOCOL & NVRIP & "/vz-cgi/startAxisContinuousMove?" _
      & "camIndex=" & piCamIndex & "&direction=" & strDir & "&speed=" & speed
        Else
            lstrURL = PROTOCOL & NVRIP & "/vz-cgi/startAxisContinuousMove?" _
         & "camIndex=" & piCamIndex & "&direction=" & strDir
        End If

        Return makeHttpRequest(lstrURL)
    End Function

    ''' <summary>
    ''' Pair this with startAxisMove for the same camera index; nothing in this class tracks which
    ''' cameras are moving.
    ''' </summary>
    Public Function stopAxisMove(ByVal piCamIndex As Integer) As Boolean
        Dim lstrURL As String = PROTOCOL & NVRIP & "/vz-cgi/stopAxisContinuousMove?" _
      & "camIndex=" & piCamIndex
        Return makeHttpRequest(lstrURL)
    End Function

    ''' <summary>
    ''' One endpoint serves both uses: opCode=set writes a speed for the named move here, and
    ''' getAxisMoveSpeed sends opCode=get to read it back.
    ''' </summary>
    Public Function setAxisMoveSpeed(ByVal piCamIndex As Integer, ByVal strPTZParam As String, ByVal speed As Integer) As Boolean
        Dim lstrURL As String = PROTOCOL & NVRIP & "/vz-cgi/axisContinuousMoveSpeed?" _
   & "camIndex=" & piCamIndex & "&opCode=set" & "&move=" & strPTZParam & "&speed=" & speed
        Return makeHttpRequest(lstrURL)
    End Function

    ''' <summary>
    ''' Returns the stored speed as raw response text, or a "FAILURE: " message.
    ''' </summary>
    Public Function getAxisMoveSpeed(ByVal piCamIndex As Integer, ByVal strPTZParam As String) As String
        Dim lstrURL As String = PROTOCOL & NVRIP & "/vz-cgi/axisContinuousMoveSpeed?" _
  & "camIndex=" & piCamIndex & "&opCode=get" & "&move=" & strPTZParam
        Return makeHttpWaitRequest(lstrURL)
    End Function

    ''' <summary>
    ''' Builds the URL with the key min; nothing is sent or checked.
    ''' </summary>
    Public Function getSnapshotUrl(ByVal psicamIndex As Short, ByVal psiYear As Short, ByVal psiMonth As Short, _
         ByVal psiDay As Short, ByVal psiHour As Short, ByVal psiMin As Short, ByVal psiSecond As Short) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/snapshot" & "?camIndex=" & psicamIndex & _
            "&year=" & psiYear & "&month=" & psiMonth & _
            "&day=" & psiDay & "&hour=" & psiHour & _
            "&min=" & psiMin & "&second=" & psiSecond
        Return lstrUrl
    End Function

    ''' <summary>
    ''' Uses the same query keys as getSnapshotUrl; only the endpoint differs.
    ''' </summary>
    <DescriptionAttribute("gets the Url for the CGI which returns a table of one second snap shots for the camera specified")> _
    Public Function getSnapshotTableUrl(ByVal psicamIndex As Short, ByVal psiYear As Short, ByVal psiMonth As Short, _
         ByVal psiDay As Short, ByVal psiHour As Short, ByVal psiMin As Short, ByVal psiSecond As Short) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/snapshotTable" & "?camIndex=" & psicamIndex & _
            "&year=" & psiYear & "&month=" & psiMonth & _
            "&day=" & psiDay & "&hour=" & psiHour & _
            "&min=" & psiMin & "&second=" & psiSecond
        Return lstrUrl
    End Function

    ''' <summary>
    ''' Corner coordinates and frame size are forwarded unchanged; nothing is checked or sent here.
    ''' </summary>
    Public Function getZoomToFitUrl(ByVal psicamIndex As Short, ByVal psiX1 As Short, ByVal psiY1 As Short, ByVal psiX2 As Short, _
            ByVal psiY2 As Short, ByVal psiFrameWidth As Short, ByVal psiFrameHeight As Short) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/zoomtoFit" & "?camIndex=" & psicamIndex & _
            "&x1=" & psiX1 & "&y1=" & psiY1 & _
            "&x2=" & psiX2 & "&y2=" & psiY2 & _
            "&frameWidth=" & psiFrameWidth & "&frameHeight=" & psiFrameHeight
        Return lstrUrl
    End Function

    ''' <summary>
    ''' The lockout value is passed through unchanged; waiting follows makeCGICall's clientType
    ''' rule.
    ''' </summary>
    <DescriptionAttribute("call cameraLockOut CGI to disallow access to the camera")> _
    Public Function cameraLockOut(ByVal psicamIndex As Short, ByVal psiLockout As Short, ByVal psiClientType As Short) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/cameraLockOut" & "?camIndex=" & psicamIndex & _
            "&lockout=" & psiLockout & "&clientType=" & psiClientType
        Return makeCGICall(lstrUrl, psiClientType)
    End Function

    <DescriptionAttribute("call setPresetRestoreTime CGI ")> _
    Public Function setPresetRestoreTime(ByVal psicamIndex As Short, ByVal psiPresetRestoreTime As Short, ByVal psiClientType As Short) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/setPresetRestoreTime" & "?camIndex=" & psicamIndex & _
            "&presetRestoreTime=" & psiPresetRestoreTime & "&clientType=" & psiClientType
        Return makeCGICall(lstrUrl, psiClientType)
    End Function

    <DescriptionAttribute("call camAlertRRF CGI ")> _
    Public Function camAlertRRF(ByVal psicamIndex As Short, ByVal psiEnableHighRes As Short, ByVal psiEnableHighFPS As Short, _
            ByVal psiClientType As Short) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/camAlertRRF" & "?camIndex=" & psicamIndex & _
            "&enableHighRes=" & psiEnableHighRes & "&enableHighFPS=" & psiEnableHighFPS & _
            "&clientType=" & psiClientType
        Return makeCGICall(lstrUrl, psiClientType)
    End Function

    <DescriptionAttribute("call isUserAdmin CGI ")> _
    Public Function isUserAdmin() As Boolean
        ' Here the credentials travel URL-encoded in the query string as well as through the
        ' request's NetworkCredential. For example, a password "a&b" is sent as "a%26b", so it
        ' cannot split into a second parameter.
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/isUserAdmin" & "?username=" & System.Web.HttpUtility.UrlEncode(strUserName) & _
            "&password=" & System.Web.HttpUtility.UrlEncode(strPassword) & ""
        ' True only for a body of exactly "YES", with no trimming or case folding. A body of
        ' "yes", one with a trailing newline, or any "FAILURE: " text gives False.
        If (makeHttpWaitRequest(lstrUrl).Equals("YES")) Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' Opens a fresh livemjpg stream, decodes the first frame found and closes the connection.
    ''' Small chunks go into a sliding window until a blank line and a Content-Length header are
    ''' seen. The length is parsed, image bytes already in the window are copied, and the rest is
    ''' read directly. Every path inside the outer loop returns, so it never makes a second pass.
    ''' Failures return Nothing, some after a dialog.
    ''' </summary>
    <DescriptionAttribute("call livemjpg CGI and grab the current image from the camera")> _
    Protected Function getLiveJpegImage(ByVal piCamIndex As Integer) As System.Drawing.Image
        ' The read buffer: 226 bytes, since the bound is inclusive.
        Dim bytImgEncodeBytes(IMGBYTESTOREAD) As Byte
        Dim bIsThreadTerminate As Boolean
        ' A sliding window of 453 bytes holding recent raw bytes. It is decoded as ASCII, one char
        ' per byte, so positions found in lstrTemp can be used directly as offsets into this
        ' array.
        Dim bytAsciChar(2 * bytImgEncodeBytes.Length) As Byte
        Dim lstrboundaryToken As String
        Dim trdZSLTrimChars() As Char = {Chr(10), Chr(13)}
        Dim lstrTempContentLength As String = Nothing
        Dim lrndLiveVideoUIDGen As New Random
        Dim lReq_fetchVideoThread As HttpWebRequest = Nothing
        Dim lRes_fetchVideoThread As HttpWebResponse = Nothing
        Dim lstrm_fetchVideoThread As Stream = Nothing
        Dim lstrTemp As String = Nothing
        Dim lstrUrl As String
        Dim lstrTemp1 As String
        Dim lstrCredential As NetworkCredential
        Dim lstrAuthString As String
        Dim trdZSLLiveVideoUID As Long
        bIsThreadTerminate = False

        Try
            ' Random.Next, plus milliseconds since midnight, plus the camera index gives a fresh
            ' number for each call. The sum is a Double converted to Long. Nothing else in this
            ' class keeps it, so the stream it names lasts only for this call.
            trdZSLLiveVideoUID = lrndLiveVideoUIDGen.Next() + DateTime.UtcNow.TimeOfDay.TotalMilliseconds + piCamIndex
            ' The frame rate is fixed at 5 for this one-frame grab.
            lstrUrl = PROTOCOL & NVRIP & "/vz-cgi/livemjpg" & "?camIndex=" & piCamIndex & "&viewFR=" & 5 & _
                "&UID=" & trdZSLLiveVideoUID.ToString()

            lReq_fetchVideoThread = CType(HttpWebRequest.Create(lstrUrl), HttpWebRequest)
            lReq_fetchVideoThread.PreAuthenticate = True
            lstrCredential = New NetworkCredential(strUserName, strPassword)
            lReq_fetchVideoThread.Credentials = lstrCredential
            lReq_fetchVideoThread.Timeout = iTimeout
            Dim lAuthStringBytes As Byte()
            ' A Basic header is built by hand and added alongside the NetworkCredential, so
            ' credentials go out on the very first request.
            lstrTemp1 = String.Format("{0}:{1}", strUserName, strPassword)
            lAuthStringBytes = System.Text.Encoding.ASCII.GetBytes(lstrTemp1)
            lstrAuthString = Convert.ToBase64String(lAuthStringBytes)
            lReq_fetchVideoThread.Headers.Add("Authorization", "basic " + lstrAuthString)
            ' No pipelining or keep-alive: the connection carries only this stream, and the
            ' Finally block tears it down.
            lReq_fetchVideoThread.Pipelined = False
            lReq_fetchVideoThread.KeepAlive = False
            lRes_fetchVideoThread = CType(lReq_fetchVideoThread.GetResponse(), HttpWebResponse)
            lstrm_fetchVideoThread = lRes_fetchVideoThread.GetResponseStream()

            ' The flag is set only on the parse-failure path, which exits at once; normal exits
            ' leave through Return.
            While (Not bIsThreadTerminate)
                'initialize the variables
                Dim liReadIndex As Integer = 0
                Dim lsiBoundaryFoundFlag As Short = 0
                Dim liBytesRead As Integer = 0
                Dim liLastByteIndex As Integer = 0
                Dim liImgData_StartIndex As Integer = -1
                Dim liImgData_LastByteIndex As Integer = -1
                Dim liImgData_ByteCount As Integer = -1
                Dim lImage_Stream As MemoryStream

                'find the img data start/end boundary
                lstrboundaryToken = Nothing
                lstrTemp = Nothing
                Dim lsiFoundAllFlag As Short
                Dim lsiReadIndex As Integer
                Dim lstrSearchString As String() = {vbCrLf & vbCrLf}
                ' The window is cleared for each frame so that stale bytes cannot be matched as a
                ' header.
                Array.Clear(bytAsciChar, 0, bytAsciChar.Length)

                ' Repeats until a complete header, meaning a blank line plus Content-Length, has
                ' been seen. Each pass appends one Read.
                While Not (lsiBoundaryFoundFlag = NEEDRESPONSE)
                    liBytesRead = lstrm_fetchVideoThread.Read(bytImgEncodeBytes, 0, bytImgEncodeBytes.Length)
                    'If no data was read the stream has ended
                    If liBytesRead <= 0 Then Return Nothing
                    Try
                        Array.Copy(bytImgEncodeBytes, 0, bytAsciChar, liReadIndex, liBytesRead)
                    Catch ex As ArgumentException
                        showError("getLiveJpegImage", ex)
                    End Try
                    liReadIndex = liReadIndex + liBytesRead
                    ' Clearing everything past the write position keeps old bytes out of the
                    ' decoded string, where IndexOf could otherwise match them.
                    Array.Clear(bytAsciChar, liReadIndex, bytAsciChar.Length - liReadIndex)
                    lstrTemp = System.Text.Encoding.ASCII.GetChars(bytAsciChar)

                    liLastByteIndex = -1
                    lsiFoundAllFlag = -1
                    ' lstrSearchString has one entry, so this loop runs once and sets the token to
                    ' CR LF CR LF.
                    For lsiReadIndex = 0 To lstrSearchString.Length - 1
                        If lsiFoundAllFlag = -1 Then
                            Select Case lsiReadIndex
                                Case 0 : lstrboundaryToken = vbCrLf & vbCrLf
                            End Select
                            lsiFoundAllFlag = lstrTemp.IndexOf(lstrboundaryToken)
                        End If
                    Next

                    If lsiFoundAllFlag > -1 Then
                        ' Worked example: a blank line found at index 60 means bytes 60 to 63 are
                        ' CR LF CR LF. The last byte index is 63 and the image starts at 64. With
                        ' 226 bytes in the window, 162 image bytes are already buffered.
                        liLastByteIndex = lsiFoundAllFlag + (lstrboundaryToken.Length - 1)
                        liImgData_LastByteIndex = liLastByteIndex
                        ' Both conditions are needed to stop. A blank line without Content-Length
                        ' anywhere in the window keeps the loop reading and appending.
                        If lstrTemp.IndexOf(CONTENT_LENGTH_HEADER_PREFIX) > -1 Then lsiBoundaryFoundFlag = NEEDRESPONSE '1
                        liImgData_StartIndex = liImgData_LastByteIndex + 1
                        liImgData_ByteCount = liReadIndex - liImgData_StartIndex
                        ' The clamp keeps the count at zero or above when the blank line ends
                        ' exactly at the window's edge.
                        liImgData_ByteCount = Math.Max(0, liImgData_ByteCount)
                    Else
                        ' The next read would overflow the window, so the oldest 226 bytes are
                        ' dropped by shifting the rest to the front. After two reads liReadIndex
                        ' is 452, and 452 + 226 ≥ 453, so bytes 226 to 451 move to 0 to 225 and
                        ' liReadIndex becomes 226.
                        If (liReadIndex + bytImgEncodeBytes.Length) >= bytAsciChar.Length Then
                            Try
                                Array.Copy(bytAsciChar, bytImgEncodeBytes.Length, bytAsciChar, 0, liReadIndex - bytImgEncodeBytes.Length)
                            Catch ex As ArgumentException
                                showError("fetchVideoThread", ex)
                            End Try
                            liReadIndex = liReadIndex - bytImgEncodeBytes.Length
                            Array.Clear(bytAsciChar, liReadIndex, bytAsciChar.Length - liReadIndex)
                        End If
                    End If
                End While

                Dim lImgDataLength As Integer = 0
                ' The length text runs from just after the first "Content-Length: " in the window
                ' up to the next CR or LF.
                lstrTempContentLength = lstrTemp.Substring(lstrTemp.IndexOf(CONTENT_LENGTH_HEADER_PREFIX) + _
                                CONTENT_LENGTH_HEADER_PREFIX.Length)
                lstrTempContentLength = lstrTempContentLength.Substring(0, lstrTempContentLength.IndexOfAny(trdZSLTrimChars))

                Try
                    ' Two bytes more than Content-Length are read, and an array declared with that
                    ' bound holds one more still. Content-Length 5000 gives lImgDataLength 5002
                    ' and a 5003-byte array whose last byte stays zero. A non-numeric value shows
                    ' a dialog and returns Nothing, and Finally still closes the connection.
                    lImgDataLength = Int32.Parse(lstrTempContentLength) + 2
                Catch ex As Exception
                    bIsThreadTerminate = True
                    showError("getLiveJpegImage", ex)
                    Exit Function
                End Try

                Dim lDataImageBytes(lImgDataLength) As Byte
                ' Image bytes already in the window count toward the total, so the loop below
                ' reads only what remains. Continuing the example, that is 5002 − 162 = 4840
                ' bytes.
                Dim lTotalBytesRead As Integer = liImgData_ByteCount
                Dim RemainLenToBeCopy As Integer = lImgDataLength - lTotalBytesRead

                Try
                    Array.Copy(bytAsciChar, liImgData_StartIndex, lDataImageBytes, 0, liImgData_ByteCount)
                Catch ex As ArgumentException
                    showError("getLiveJpegImage", ex)
                End Try

                While RemainLenToBeCopy > 0
                    ' Reads straight into the image array at the current offset. A zero-length
                    ' read means the stream closed early, and the partial frame is discarded.
                    liBytesRead = lstrm_fetchVideoThread.Read(lDataImageBytes, lTotalBytesRead, RemainLenToBeCopy)
                    If liBytesRead <= 0 Then Return Nothing
                    lTotalBytesRead = lTotalBytesRead + liBytesRead
                    RemainLenToBeCopy = lImgDataLength - lTotalBytesRead
                End While

                ' The MemoryStream is left open because Image.FromStream keeps reading from it for
                ' the life of the returned Image. Decoding is complete before Finally closes the
                ' network side.
                lImage_Stream = New MemoryStream(lDataImageBytes, 0, lDataImageBytes.Length)
                Dim lImgCGIData As System.Drawing.Image = System.Drawing.Image.FromStream(lImage_Stream)
                Return lImgCGIData
            End While

        Catch ex_UL_liveimg As ArgumentOutOfRangeException
            ' The Substring calls raise this when the header text is shorter than expected. It
            ' shows a dialog, unlike the quieter handlers below.
            showError("getLiveJpegImage", ex_UL_liveimg)
            Return Nothing
        Catch ex_UL_liveimg2 As WebException
            ' Timeouts and HTTP errors end quietly with Nothing and no dialog.
            If Not lReq_fetchVideoThread Is Nothing Then
                lReq_fetchVideoThread.Abort()
            End If
            bytAsciChar = Nothing
            bytImgEncodeBytes = Nothing
            Return Nothing
        Catch ex_io1 As IOException

        Catch ex_tread As ThreadAbortException
            ' The runtime raises ThreadAbortException again at the end of this handler, so an
            ' aborted thread does not see this Return. The cleanup and the Finally block still
            ' run.
            If Not lReq_fetchVideoThread Is Nothing Then
                lReq_fetchVideoThread.Abort()
            End If
            bytAsciChar = Nothing
            bytImgEncodeBytes = Nothing
            Return Nothing

        Catch ex_UL_LiveImg3 As Exception
            ' Any other exception, including undecodable image data from Image.FromStream, shows a
            ' dialog and returns Nothing.
            showError("getLiveJpegImage", ex_UL_LiveImg3)
            Return Nothing
        Finally
            ' Runs on every exit, success included. Abort tears down the streaming connection
            ' instead of leaving it to keep delivering frames, and Close releases the response.
            If Not lReq_fetchVideoThread Is Nothing Then
                lReq_fetchVideoThread.Abort()
            End If
            If Not lRes_fetchVideoThread Is Nothing Then
                lRes_fetchVideoThread.Close()
            End If
        End Try

        ' Reached after the IOException handler, whose body is empty, so that case also yields
        ' Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Fetches the current frame as a single image through a plain request, by way of
    ''' getImageFromZerver.
    ''' </summary>
    <DescriptionAttribute("call currentSnapshot CGI and grab the current image from the camera")> _
    Public Function getCurrentSnapshot(ByVal piCamIndex As Integer) As System.Drawing.Image
        Dim lstrCurrentSnapshotUrl As String = ""
        lstrCurrentSnapshotUrl = PROTOCOL + NVRIP + "/vz-cgi/currentSnapshot?camIndex=" & piCamIndex
        Return getImageFromZerver(lstrCurrentSnapshotUrl)
    End Function

    <DescriptionAttribute("call snapshot CGI and grab the image from a camera at the specified time")> _
    Public Function getSnapshot(ByVal piCamIndex As Integer, ByVal pdtTime As DateTime) As System.Drawing.Image
        Dim lstrSnapshotUrl As String = ""

        ' Nothing for a DateTime is its default value, DateTime.MinValue, so only that value
        ' returns Nothing without a request. Any other time is sent as given, in whatever Kind the
        ' caller supplied.
        If (pdtTime = Nothing) Then
            Return Nothing
        End If

        ' Uses minute as the key, where getSnapshotUrl uses min. Each component goes in unpadded.
        lstrSnapshotUrl = PROTOCOL & NVRIP & _
                        "/vz-cgi/snapshot?camIndex=" & _
                        piCamIndex & "&year=" & pdtTime.Year & "&month=" & pdtTime.Month & _
                        "&day=" & pdtTime.Day & "&hour=" & pdtTime.Hour & _
                        "&minute=" & pdtTime.Minute & "&second=" & pdtTime.Second
        Return getImageFromZerver(lstrSnapshotUrl)
    End Function

    <DescriptionAttribute("Function for getting JPEG/GIF image from the NVR using the specified URL")> _
    Private Function getImageFromZerver(ByVal psUrl As String) As System.Drawing.Image
        Dim liBytesRead As Integer = 0
        Dim lReq_fetchStreamingVideo As HttpWebRequest = Nothing
        Dim lRes_fetchStreamingVideo As HttpWebResponse = Nothing
        Dim lStrm_fetchStreamingVideo As Stream = Nothing
        Dim lstrContentLength As String
        Dim lstrContentType As String
        Dim lCredentials_Zs As NetworkCredential
        Dim lstrTemp As String
        Dim lstrAuthString As String
        Dim lAuthStringBytes As Byte()
        Try
            lReq_fetchStreamingVideo = CType(HttpWebRequest.Create(psUrl), HttpWebRequest)
            lReq_fetchStreamingVideo.PreAuthenticate = True
            lCredentials_Zs = New NetworkCredential(strUserName, strPassword)
            lReq_fetchStreamingVideo.Credentials = lCredentials_Zs
            lReq_fetchStreamingVideo.Timeout = iTimeout
            lstrTemp = String.Format("{0}:{1}", strUserName, strPassword)
            lAuthStringBytes = System.Text.Encoding.ASCII.GetBytes(lstrTemp)
            lstrAuthString = Convert.ToBase64String(lAuthStringBytes)
            ' The same pre-sent Basic header as in getLiveJpegImage.
            lReq_fetchStreamingVideo.Headers.Add("Authorization", "basic " + lstrAuthString)
            lReq_fetchStreamingVideo.Pipelined = False
            lReq_fetchStreamingVideo.KeepAlive = False
            lRes_fetchStreamingVideo = CType(lReq_fetchStreamingVideo.GetResponse(), HttpWebResponse)
            lstrContentLength = lRes_fetchStreamingVideo.GetResponseHeader("Content-Length")
            lstrContentType = lRes_fetchStreamingVideo.GetResponseHeader("Content-Type")
            Dim lImage_Cmd As System.Drawing.Image = Nothing
            lStrm_fetchStreamingVideo = lRes_fetchStreamingVideo.GetResponseStream()
            'Now read the Bytes for the image from the Http Response Stream
            If (lstrContentType.Equals("image/jpeg") Or lstrContentType.Equals("image/gif")) And _
                    lstrContentLength <> "" Then
                ' A non-numeric length throws and lands in the Catch, which returns Nothing.
                Dim liImage_Cmd_Length As Integer = Int32.Parse(lstrContentLength)
                'Allocate the array of bytes to store the image of image cmd in
                Dim lRemainingLengthtoRead As Integer = liImage_Cmd_Length
                'The +1 is there to ensure that the array has at least one index.
                Dim lImage_Cmd_Bytes(liImage_Cmd_Length) As Byte
                Dim liTotalBytesRead As Integer = 0
                ' Example: Content-Length 3000 allocates 3001 bytes. Reads fill indexes 0 to 2999,
                ' and the last byte stays zero but is passed to FromStream along with the rest.
                While lRemainingLengthtoRead > 0
                    liBytesRead = lStrm_fetchStreamingVideo.Read(lImage_Cmd_Bytes, liTotalBytesRead, _
                                 lRemainingLengthtoRead)
                    liTotalBytesRead = liTotalBytesRead + liBytesRead
                    'If no data was read stop trying
                    If liBytesRead <= 0 Then
                        Return Nothing
                    End If
                    lRemainingLengthtoRead = liImage_Cmd_Length - liTotalBytesRead
                End While
                'Place the data in a memorystream so that the image framework can convert
                'the binary data to an actual image
                Dim lImage_Stream As New MemoryStream(lImage_Cmd_Bytes, 0, lImage_Cmd_Bytes.Length)
                lImage_Cmd = System.Drawing.Image.FromStream(lImage_Stream)
            End If
            ' Cleanup on the success path. The Catch repeats it because this method has no Finally
            ' block.
            lReq_fetchStreamingVideo.Abort()
            lRes_fetchStreamingVideo.Close()
            lStrm_fetchStreamingVideo = Nothing
            Return lImage_Cmd
        Catch ex As Exception
            If Not lReq_fetchStreamingVideo Is Nothing Then
                lReq_fetchStreamingVideo.Abort()
            End If
            If Not lRes_fetchStreamingVideo Is Nothing Then
                lRes_fetchStreamingVideo.Close()
            End If
            lStrm_fetchStreamingVideo = Nothing
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the cameraIndex key and retPage=NONE. Returns True only for a 200, 301 or 302 reply.
    ''' </summary>
    <DescriptionAttribute("call gotoPreset CGI to move the PTZ camera to a specified preset")> _
    Public Function goToPreset(ByVal piCamIndex As Integer, ByVal piPresetIndex As Integer) As Boolean
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/gotoPreset" & "?cameraIndex=" & piCamIndex & _
         "&retPage=NONE&posnIndex=" & piPresetIndex
        goToPreset = makeHttpRequest(lstrUrl)
    End Function

    ''' <summary>
    ''' The message is URL-encoded so that spaces and ampersands survive; the camera index is not
    ''' checked.
    ''' </summary>
    <DescriptionAttribute("call raiseAlarm CGI to raise a USERPANIC Alert")> _
    Public Function raiseAlarm(ByVal piCamIndex As Integer, ByVal pstrMessage As String) As Boolean
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/raiseAlarm?" & "camIndex=" & piCamIndex & "&message=" & System.Web.HttpUtility.UrlEncode(pstrMessage)
        raiseAlarm = makeHttpRequest(lstrUrl)
    End Function

    ''' <summary>
    ''' Only the message is URL-encoded; direction and speed strings are inserted raw, so they must
    ''' already be query-safe. Optional values always appear in the query, such as the default
    ''' eventType of -1 and the zeros.
    ''' </summary>
    <DescriptionAttribute("call raiseAlarmVizionX CGI to raise a VIZIONX Alert")> _
    Public Function raiseAlarmVizionX(ByVal piCamIndex As Integer, ByVal pstrMessage As String, ByVal pstrDirection As String, ByVal pstrSpeed As String, ByVal piXPos As Integer, ByVal piYPos As Integer, Optional ByVal piWidth As Integer = 0, Optional ByVal piHeight As Integer = 0, Optional ByVal piPplCount As Integer = 0, Optional ByVal piEventType As Integer = -1) As Boolean
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/raiseAlarmVizionX?" & "camIndex=" & piCamIndex & "&message=" & System.Web.HttpUtility.UrlEncode(pstrMessage) & "&direction=" & pstrDirection & "&speed=" & pstrSpeed & "&xPosition=" & piXPos & "&yPosition=" & piYPos & "&width=" & piWidth & "&height=" & piHeight & "&peopleCount=" & piPplCount & "&eventType=" & piEventType
        raiseAlarmVizionX = makeHttpRequest(lstrUrl)
    End Function

    ''' <summary>
    ''' Returns the response body text as it is, or a "FAILURE: " message.
    ''' </summary>
    Public Function getLiveViewRTSP_URL(ByVal camIndex As Integer) As String
        Dim lstrUrl As String = PROTOCOL & NVRIP & "/vz-cgi/getLiveViewRTSP_URL?" & "cameraIndex=" & camIndex
        getLiveViewRTSP_URL = makeHttpWaitRequest(lstrUrl)
    End Function

    ''' <summary>
    ''' The shared switch between waiting and fire-and-forget. clientType 1 returns the server's
    ''' body or a "FAILURE: " message. Any other value sends the request, ignores its Boolean result
    ''' and returns "TRUE", so the caller cannot tell success from failure.
    ''' </summary>
    Protected Function makeCGICall(ByVal lstrUrl As String, ByVal psiClientType As Short) As String
        If (psiClientType.Equals(NEEDRESPONSE)) Then
            makeCGICall = makeHttpWaitRequest(lstrUrl)
        Else
            makeHttpRequest(lstrUrl)
            makeCGICall = "TRUE"
        End If
    End Function

    ''' <summary>
    ''' Sends a GET and reports only whether the status counts as success; the body is never read.
    ''' It never throws: every failure, including a malformed URL, becomes False.
    ''' </summary>
    Protected Function makeHttpRequest(ByVal fullUrl As String) As Boolean
        Dim request As HttpWebRequest
        Dim response As HttpWebResponse = Nothing
        Dim CredentialCache_Zerver As NetworkCredential
        Try
            request = CType(HttpWebRequest.Create(fullUrl), HttpWebRequest)
            request.AllowAutoRedirect = ALLOW_AUTOREDIRECT
            request.PreAuthenticate = True

            ' In VB a string that was never set compares equal to "", so an unset username or
            ' password also stops here, with a dialog and no request. The check comes after
            ' Create, so a malformed URL fails first.
            If (strUserName = "" Or strPassword = "") Then
                showError("makeHttpRequest", "Username/Password unspecified")
                Return False
            End If

            CredentialCache_Zerver = New NetworkCredential(strUserName, strPassword)
            request.Credentials = CredentialCache_Zerver
            request.Timeout = iTimeout
            Try
                response = CType(request.GetResponse(), HttpWebResponse)
                ' 4xx and 5xx replies raise WebException and end as False. With redirects off, 301
                ' and 302 arrive here as responses and count as success. Other codes, such as 204
                ' or 303, give False.
                Select Case response.StatusCode
                    Case HttpStatusCode.OK, HttpStatusCode.Found
                        Return True
                    Case HttpStatusCode.MovedPermanently
                        Return True
                    Case Else
                        Return False
                End Select
            Catch exp As WebException
                Return False
            Finally
                ' Close runs on every path, so the connection is released even when a status was
                ' returned.
                If Not response Is Nothing Then
                    response.Close()
                End If
            End Try
        Catch e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the whole response body as text, or "FAILURE: " followed by the exception message;
    ''' callers can tell the two cases apart only by that prefix. Unlike makeHttpRequest, it sends
    ''' even when credentials are empty.
    ''' </summary>
    Protected Function makeHttpWaitRequest(ByVal fullUrl As String) As String
        Dim request As HttpWebRequest
        Dim response As HttpWebResponse = Nothing
        Dim CredentialCache_Zerver As NetworkCredential


        Try
            request = CType(HttpWebRequest.Create(fullUrl), HttpWebRequest)
            request.AllowAutoRedirect = ALLOW_AUTOREDIRECT
            request.PreAuthenticate = True
            CredentialCache_Zerver = New NetworkCredential(strUserName, strPassword)
            request.Credentials = CredentialCache_Zerver
            request.Timeout = iTimeout

            Try
                Dim lstrmStream As Stream
                response = CType(request.GetResponse(), HttpWebResponse)
                lstrmStream = response.GetResponseStream()
                ' Read the bytes incoming from the web server.
                Dim myStreamReader As New StreamReader(lstrmStream)
                ' StreamReader defaults to UTF-8 with byte-order-mark detection and ignores any
                ' charset the response declares. Closing the response below also closes the stream
                ' it reads.
                Dim lstrResponse As String = myStreamReader.ReadToEnd()
                Return lstrResponse
            Catch exp As WebException
                ' HTTP error codes land here, so the body of a 401 or 404 reply is not returned,
                ' only the exception message.
                Return "FAILURE: " + exp.Message
            Finally
                If Not response Is Nothing Then
                    response.Close()
                End If
            End Try
        Catch e As Exception
            Return "FAILURE: " + e.Message
        End Try
    End Function

    ''' <summary>
    ''' A modal dialog with the full exception text. It blocks the calling thread until dismissed,
    ''' including when called from a worker thread.
    ''' </summary>
    Public Sub showError(ByVal strFunName As String, ByVal ex As Exception)
        MessageBox.Show(ex.ToString, MODULE_NAME & ": " & strFunName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' The same dialog for a plain message. makeHttpRequest uses it when credentials are missing.
    ''' </summary>
    Public Sub showError(ByVal strFunName As String, ByVal pstrError As String)
        MessageBox.Show(pstrError, MODULE_NAME & ": " & strFunName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub
#End Region

End Class
