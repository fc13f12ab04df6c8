Imports AxSHDocVw
Imports JaldeVan.VZCGIControl
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Imports System.Reflection
Imports System.Timers
Imports System.Runtime.InteropServices

''' <summary>
''' The ProgId attribute gives COM clients the name under which they can create this control.
''' </summary>
<System.Runtime.InteropServices.ProgId("openCameraCtrl_NET.openCameraCtrl")> _
Public Class openCameraCtrl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised by doAckAlert only after stopAlert has cleared the label, border blinking and sound,
    ''' so a handler sees the tile already back to normal.
    ''' </summary>
    Public Delegate Sub Alert_AcknowledgedEventHandler(ByVal sender As openCameraCtrl)
    Public Event Alert_Acknowledged As Alert_AcknowledgedEventHandler

    ''' <summary>
    ''' Re-raised with this control as sender whenever any of the three child video controls reports
    ''' a mouse press, so a host handles clicks the same way whatever viewer is showing.
    ''' </summary>
    Public Delegate Sub VideoControl_MouseDownEventHandler(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event VideoControl_MouseDown As VideoControl_MouseDownEventHandler

    ''' <summary>
    ''' Carries toolbar buttons the control does not consume itself: LIVE and Print from playback,
    ''' Print from live and from MPEGACCCtrl are handled here and never forwarded, while
    ''' InstantPlayback is forwarded only after the switch to playback is done.
    ''' </summary>
    Public Delegate Sub ButtonMouseDownEventHandler(ByVal Sender As Object, ByVal btnCurr As PelneMex.CommonLib.BtnType, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event ButtonMouseDown As ButtonMouseDownEventHandler

    ''' <summary>
    ''' The timestamp comes from whichever playback control raised its own per-second event,
    ''' MJPGPlaybackCtrl or MPEGACCCtrl, read from that control's CURR_DISP_TIME.
    ''' </summary>
    Public Delegate Sub PlaybackFinishedDisplayingSecEventHandler(ByVal sender As openCameraCtrl, ByVal currentSecondsTimestamp As Date)
    Public Event PlaybackFinishedDisplayingSec As PlaybackFinishedDisplayingSecEventHandler

    ''' <summary>
    ''' Shared by all instances and fixed when the class is first used.
    ''' </summary>
    Private Shared AppDataPath As String = _
        System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
    ''' <summary>
    ''' Folder under the common application data folder, ending in the product name; only
    ''' logAlertInfoInFile writes there, and formatFolderPath adds the closing backslash before the
    ''' file name is appended.
    ''' </summary>
    Private Shared AppStartupPath _
                    As String = AppDataPath + "\CalraNia\" + Application.ProductName

#Region "Constants"
    Private Const ALERT_IMG_FILE As String = "strobe.gif"

    Private Const BLANK_IMAGE As String = "blank.jpg"
    Private Const LOADING_IMAGE As String = "loading.JPG"
    Private Const NOT_LOGGED_IMAGE As String = "notLoggedIn.JPG"
    Private Const CAM_NOT_FOUND_IMAGE As String = "camNotFound.JPG"
    Private Const NONADMIN_CGI_DIR As String = "/vz-cgi/"
    Private Const BLANK_PAGE As String = "about:blank"
    Private Const BLANK_STR As String = ""
    ''' <summary>
    ''' Format code passed to getZerverTime when reading the clock for the time overlay; the panic
    ''' button reads the server time with code 0 instead and parses that.
    ''' </summary>
    Private Const VZ_TIME_FORMAT As Short = 1
    Private Const PIPE_CHAR As String = "|"
    Private Const COLON_CHAR As String = ":"
    Private Const SPACE_CHAR As String = " "

    Private Const TEMP_PRINT_FILE As String = "printFile.bmp"

    Private Const ZV_LOG_FILE As String = "OpenCamCtrl_Log_"
    Private Const MODULE_NAME As String = "OpenCamCtrl"
    Private Const LOG_FILE_EXT As String = ".log"

    Private Const ZV_ALERT_LOG_FILE As String = " VE_Alert_Log_"

    Private Const ALERT_FILE As String = "sounds\Alert2.wav"

    ''' <summary>
    ''' mCurrViewerType holds one of these four values, and setViewerType, showHideViewers,
    ''' setPTZCmd, doPTZOperation and issuePlaybackCommand all branch on them.
    ''' </summary>
    Private Const BROWSER_VIEWER_INDEX As Short = 1
    Private Const TRIDENT_VIEWER_INDEX As Short = 2
    Private Const PLAYBACK_VIEWER_INDEX As Short = 3
    Private Const BELMETRA_VIEWER_INDEX As Short = 4

    ''' <summary>
    ''' Resource bitmap IDs for the lock picture; REC_ON_ICON_ID is also added to the string offset
    ''' to fetch one of the recording status strings matched in setRecordStatusTxt and
    ''' setLocalRecordStatusTxt.
    ''' </summary>
    Private Const LOCK_ON_ICON_ID As Short = 101
    Private Const LOCK_OFF_ICON_ID As Short = 102
    Private Const REC_OFF_ICON_ID As Short = 103
    Private Const REC_MD_ICON_ID As Short = 104
    Private Const REC_ON_ICON_ID As Short = 105

    ''' <summary>
    ''' Used throughout as plain True and False, for visibility and also for timer enabling and
    ''' sound looping flags.
    ''' </summary>
    Private Const OK_TO_SHOW As Boolean = True
    Private Const NOT_OK_TO_SHOW As Boolean = False

    Private Const NUM_SECONDS_INTERVAL As Short = 120
    Private Const MAX_SECONDS As Short = 60
    Private Const MAX_MINUTES As Short = 60
    Private Const MAX_HOURS As Short = 24

    ''' <summary>
    ''' Number of displayed seconds between re-reads of the NVR clock; with the one-second timer
    ''' this is a resync roughly every ten minutes.
    ''' </summary>
    Private Const TIME_UPDATE_INTERAL As Short = 600
    Private Const HTTPS As String = "https://"

    Private Const NONE As Short = 0
    Private Const STEELGRAY As Short = 1
    Private Const AQUABLUE As Short = 2
    Private Const GREEN_ICON As Short = 3
    Private Const RED_ICON As Short = 4
    Private Const ORANGE_ICON As Short = 5
    Private Const YELLOW_ICON As Short = 6
    ''' <summary>
    ''' Any FISHEYECAM value other than this one marks the fisheye library for loading.
    ''' </summary>
    Private Const NOFISHEYE As Integer = 0

#End Region

#Region "Module Level variables"

    ''' <summary>
    ''' Created in code in UserControl_Initialize, not by the designer, and kept hidden until the
    ''' browser viewer is picked.
    ''' </summary>
    Friend WithEvents CamBrowser As AxSHDocVw.AxWebBrowser
    ''' <summary>
    ''' Blink period of 600 ms. A System.Timers.Timer raises Elapsed on a pool thread, which is why
    ''' setBorderVisible checks InvokeRequired before touching the border.
    ''' </summary>
    Private WithEvents blinkTimer As New Timers.Timer(600)
    ''' <summary>
    ''' Drives the NVR clock overlay; each one-second Elapsed advances mCurrNvrTime by one second
    ''' locally instead of asking the NVR.
    ''' </summary>
    Private WithEvents currNvrTime_Timer As New System.Timers.Timer(1000)

    Private SECONDS_COUNTER As Short
    ''' <summary>
    ''' Seconds advanced since the last NVR clock read; when it reaches TIME_UPDATE_INTERAL the next
    ''' tick re-reads the clock and resets it to zero.
    ''' </summary>
    Private mTotalSecondsElapsed As Short
    Private mVZCGICtrl As JaldeVan.VZCGIControl
    Private mCurrViewerType As Short

    ''' <summary>
    ''' True once a viewer has been started; the clear routines, the viewer switch routines and
    ''' showBlinkBorder test it, and every stop path sets it back to False.
    ''' </summary>
    Private SHOWING_VIDEO As Boolean

    Private RANDOM_NUM_GENERATED As Integer

    ''' <summary>
    ''' Held as Object so Len and CStr conversions in the property getters work on it as a string.
    ''' </summary>
    Private mDateStr As Object

    Private mTimeStr As String

    ''' <summary>
    ''' Local copy of the NVR clock, set by updateTimeFromNvr and advanced one second per timer tick
    ''' between reads.
    ''' </summary>
    Private mCurrNvrTime As DateTime

    ''' <summary>
    ''' The alert window stored by setAlertTime and read by playBackCurrentAlertVideo to build the
    ''' start and end of the replay.
    ''' </summary>
    Private mCurrAlertStartHr As Integer
    Private mCurrAlertStartMin As Integer
    Private mCurrAlertEndHr As Integer
    Private mCurrAlertEndMin As Integer
    Private mCurrAlertRecDay As Integer
    Private mCurrAlertRecMonth As Integer
    Private mCurrAlertRecYear As Integer
    Private mCurrAlertSearchVideoURL As String

    Private redPen As New System.Drawing.Pen(Color.Red, 2)
    Private mCamType As String
    Private mNvrIPAddr As String
    Private mPassword As String
    Private mUserName As String
    Private mCamIndex As String
    Private mVZIPAddr As String
    Private mbEncrypted As Boolean
    Private mCamName As Object
    Private mRecStatus As Object
    Private mCamLocalRecStatus As Object
    Private mVZName As Object
    Private mCamBrand As String
    Private mCamURL As String
    Private mCamCompanyModel As String
    Private mAlertAudioFileName As String
    Private mFPS As Short
    Private mLocalFPS As Short
    Private mRemoteFPS As Short
    Private mTimerCounter As Short
    Private mCurrLockStatus As Boolean
    Private mDisposeUsed As Boolean
    Private mCamPTZType As PelneMex.CommonLib.EPtzType
    Private mbUseIpp As Boolean
    ''' <summary>
    ''' Starts as MJPEG, so before init every codec test takes the MJPEG branch, including the
    ''' PLAYBK_STARTTIME setter run from UserControl_Initialize.
    ''' </summary>
    Private mCamCodec As PelneMex.CommonLib.VideoCodec = PelneMex.CommonLib.VideoCodec.MJPEG
    Private mBorderColor As System.Drawing.Color

    Private mAlertImage As String
    Private mAlertTime As Date
    Private mTheme As Short
    Private mbMegaPixelCamera As Boolean
    Private miFishEyeCam As Integer
    ''' <summary>
    ''' Set by the FISHEYECAM setter and passed to every child init; the setter only ever sets it,
    ''' so once a fisheye value has been given it stays True for this instance.
    ''' </summary>
    Private mbLoadFishEyeCamLib As Boolean
    Private mIcoAppl As System.Drawing.Icon
    Private miSlotNumber As Integer
    ''' <summary>
    ''' These flags record the caller's wish for each overlay separately from the overlay's actual
    ''' Visible state, because playback mode and mouse-over hide the overlays; setViewerType and the
    ''' MouseLeave handler restore the overlays from them.
    ''' </summary>
    Private bTimeVisible As Boolean
    Private bRecStatVisible As Boolean
    Private bRecStatPicVisible As Boolean
    Private bLocalRecStatVisible As Boolean
    Private bLockStatVisible As Boolean
    Private bStatusTxtBoxVisible As Boolean
    Private mPbStartTime As Date
    Private mPbEndTime As Date
    Private mPbRecordDest As String
    Private mbSyncPlayback As Boolean = False
    ''' <summary>
    ''' Options read by setStatusBarText when it assembles the status line.
    ''' </summary>
    Private bShowSlotNumber As Boolean = False
    Private bCamModelVisible As Boolean = True
    Private bNvrNameVisible As Boolean = True
    ''' <summary>
    ''' Kept here and pushed to both playback controls by setRaiseEventForEverySecond; also decides
    ''' whether the MJPEG playback flag is reset after each second event.
    ''' </summary>
    Private mRaiseEventForEverySecond As Boolean
    Private PrintFrame As frmPrintFrame
    ''' <summary>
    ''' Starts in LIVE, so overlay visibility calls made before init act on the live overlays.
    ''' </summary>
    Private mPlayerMode As PelneMex.CommonLib.PlayerMode = PelneMex.CommonLib.PlayerMode.LIVE
    Private mMpegReconnectionInProgress As Boolean = False
    ''' <summary>
    ''' True only when init received a non-empty address, user name and password; clearCamera resets
    ''' it.
    ''' </summary>
    Private mbCtrlInitialized As Boolean = False
#End Region

    ''' <summary>
    ''' InitializeComponent must run before UserControl_Initialize, which uses the designer-created
    ''' overlays and resource labels.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        UserControl_Initialize()
    End Sub

#Region "Properties"

    <System.ComponentModel.Category("Design"), _
    System.ComponentModel.Description("Set border color"), _
    System.ComponentModel.DefaultValue("Color.red")> Public Property BORDER_COLOR() As System.Drawing.Color
        Get
            BORDER_COLOR = mBorderColor
        End Get
        Set(ByVal ipBorderColor As System.Drawing.Color)
            ' Stores the color and paints the border panel with it; the border's visibility is set
            ' separately.
            mBorderColor = ipBorderColor
            setBorderColor(mBorderColor)
        End Set
    End Property

    <System.ComponentModel.Description("Set TMJPG dispose property")> _
    Public Property USE_DISPOSE() As Boolean
        Get
            USE_DISPOSE = mDisposeUsed
        End Get
        Set(ByVal ipDisposeUsed As Boolean)
            mDisposeUsed = ipDisposeUsed
            ' Forwarded only to the live MJPEG control; the playback and MPEG controls are not
            ' told.
            MJPGLiveVideoCtrl.UseDispose = ipDisposeUsed
        End Set
    End Property

    Public Property ALERT_IMAGE() As String
        Get
            ' Returns the stored path, not a check that the picture loaded.
            ALERT_IMAGE = getAlertImage()
        End Get
        Set(ByVal alertImagePath As String)
            ' The path is kept even when setAlertImage fails to load it, and showAlert retries
            ' that path each time.
            mAlertImage = alertImagePath
            setAlertImage(mAlertImage)
        End Set
    End Property

    Public Property ALERT_AUDIO_FILE() As String
        Get
            ALERT_AUDIO_FILE = mAlertAudioFileName
        End Get
        Set(ByVal alertAudioFileName As String)
            mAlertAudioFileName = alertAudioFileName
        End Set
    End Property

    Public Property CAM_PTZ_TYPE() As PelneMex.CommonLib.EPtzType
        Get
            CAM_PTZ_TYPE = mCamPTZType
        End Get
        Set(ByVal piCamPTZType As PelneMex.CommonLib.EPtzType)
            mCamPTZType = piCamPTZType
        End Set
    End Property

    Public Property USE_IPP() As Boolean
        Get
            USE_IPP = mbUseIpp
        End Get
        Set(ByVal ipbUseIpp As Boolean)
            mbUseIpp = ipbUseIpp
        End Set
    End Property

    Public Property BORDER_VISIBLE() As Boolean
        Get
            BORDER_VISIBLE = camBrowserBorder.Visible
        End Get
        Set(ByVal isVisible As Boolean)
            camBrowserBorder.Visible = isVisible
        End Set
    End Property

    Public Property CAM_CATEGORY() As String
        Get
            CAM_CATEGORY = mCamType
        End Get
        Set(ByVal camType As String)
            mCamType = camType
        End Set
    End Property

    Public Property CAM_FPS() As Short
        Get
            CAM_FPS = mFPS
        End Get
        Set(ByVal camFPS As Short)
            mFPS = camFPS
        End Set
    End Property

    Public Property CAM_MODEL_NAME() As String
        Get
            CAM_MODEL_NAME = mCamCompanyModel
        End Get
        Set(ByVal pCamCompModel As String)
            mCamCompanyModel = pCamCompModel
        End Set
    End Property

    Public Property CAM_REC_STATUS() As String
        Get
            CAM_REC_STATUS = CStr(mRecStatus)
        End Get
        Set(ByVal camRecStatus As String)
            mRecStatus = camRecStatus
        End Set
    End Property

    Public Property CAM_LOCAL_REC_STATUS() As String
        Get
            CAM_LOCAL_REC_STATUS = CStr(mCamLocalRecStatus)
        End Get
        Set(ByVal camRecStatus As String)
            mCamLocalRecStatus = camRecStatus
        End Set
    End Property

    Public Property CAM_URL() As String
        Get
            CAM_URL = mCamURL
        End Get
        Set(ByVal camURLAddress As String)
            mCamURL = camURLAddress
        End Set
    End Property

    Public Property CAM_NAME() As String
        Get
            CAM_NAME = CStr(mCamName)
        End Get
        Set(ByVal camNameStr As String)
            mCamName = camNameStr
        End Set
    End Property

    Public Property CAM_BRAND() As String
        Get
            CAM_BRAND = mCamBrand
        End Get
        Set(ByVal camBrandStr As String)
            mCamBrand = camBrandStr
        End Set
    End Property

    Public Property NVR_NAME() As String
        Get
            NVR_NAME = CStr(mVZName)
        End Get
        Set(ByVal nvrNameStr As String)
            mVZName = nvrNameStr
        End Set
    End Property

    Public Property STATUSBAR_TXT() As String
        Get
            STATUSBAR_TXT = lblStatus.Text
        End Get
        Set(ByVal statusTxtStr As String)
            lblStatus.Text = statusTxtStr
        End Set
    End Property

    Public Property Encrypted() As Boolean
        Get
            Encrypted = mbEncrypted
        End Get
        Set(ByVal AESCmds As Boolean)
            mbEncrypted = AESCmds
        End Set
    End Property

    Public Property NVR_IPADDR() As String
        Get
            NVR_IPADDR = mNvrIPAddr
        End Get
        Set(ByVal NvrIPAddress As String)
            ' Also mirrored into mVZIPAddr, which the joystick methods test; clearCamera blanking
            ' the address therefore disables joystick calls too.
            mNvrIPAddr = NvrIPAddress
            mVZIPAddr = NvrIPAddress
        End Set
    End Property

    Public Property CAM_INDEX() As String
        Get
            CAM_INDEX = mCamIndex
        End Get
        Set(ByVal camIndexStr As String)
            mCamIndex = camIndexStr
        End Set
    End Property

    Public Property USER_NAME() As String
        Get
            USER_NAME = mUserName
        End Get
        Set(ByVal userNameStr As String)
            mUserName = userNameStr
        End Set
    End Property

    Public Property USER_PASSWD() As String
        Get
            USER_PASSWD = mPassword
        End Get
        Set(ByVal userPasswdStr As String)
            mPassword = userPasswdStr
        End Set
    End Property

    Public Property THEME() As Short
        Get
            THEME = mTheme
        End Get
        Set(ByVal colorScheme As Short)
            ' Each known theme uses the image at index theme minus one, so STEELGRAY (1) takes
            ' image 0 and AQUABLUE (2) takes image 1; NONE and any other value leave the colors as
            ' they are but are still passed to both child controls and stored.
            Select Case colorScheme
                Case NONE 'No theme, just default values
                Case STEELGRAY
                    Me.BackColor = Color.Gray
                    PanelcurrTimeTxt.BackgroundImage = imgListColors.Images(STEELGRAY - 1)
                    Me.statusTextBox.BackgroundImage = imgListColors.Images(STEELGRAY - 1)
                Case AQUABLUE
                    Me.BackColor = Color.FromArgb(128, 128, 255)
                    PanelcurrTimeTxt.BackgroundImage = imgListColors.Images(AQUABLUE - 1)
                    Me.statusTextBox.BackgroundImage = imgListColors.Images(AQUABLUE - 1)
            End Select
            MJPGLiveVideoCtrl.Theme = colorScheme
            MJPGPlaybackCtrl.THEME = colorScheme
            mTheme = colorScheme
        End Set
    End Property

    Public Property PLAYBK_STARTTIME() As Date
        Get
            PLAYBK_STARTTIME = mPbStartTime
        End Get
        Set(ByVal startTime As Date)
            mPbStartTime = startTime
            ' Rebuilding from the parts drops fractions of a second, so 10:15:30.750 is pushed as
            ' 10:15:30; only the MJPEG playback control is updated here, while MPEGACCCtrl
            ' receives the start time later through setSearchParams in showVideoOnBelmeTra.
            If CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MJPEG Then
                MJPGPlaybackCtrl.CURR_DISP_TIME = _
                        New DateTime(mPbStartTime.Year, mPbStartTime.Month, mPbStartTime.Day, _
                                        mPbStartTime.Hour, mPbStartTime.Minute, mPbStartTime.Second)
            End If
        End Set
    End Property

    Public Property PLAYBK_ENDTIME() As Date
        Get
            PLAYBK_ENDTIME = mPbEndTime
        End Get
        Set(ByVal endTime As Date)
            mPbEndTime = endTime
        End Set
    End Property

    Public Property SyncPlayback() As Boolean
        Get
            SyncPlayback = mbSyncPlayback
        End Get
        Set(ByVal setValue As Boolean)
            mbSyncPlayback = setValue
        End Set
    End Property
    ''' <summary>
    ''' Reads from the playback control of the current codec; MPEG and ACC both answer through
    ''' MPEGACCCtrl.
    ''' </summary>
    Public ReadOnly Property PlayBackSpeed() As PelneMex.CommonLib.PlaybackSpeed
        Get
            If CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MJPEG Then
                PlayBackSpeed = MJPGPlaybackCtrl.CURRSPEED
            Else
                PlayBackSpeed = MPEGACCCtrl.CurrPlayBackSpeed
            End If
        End Get
    End Property
    Public ReadOnly Property PlayBackIsForward() As Boolean
        Get
            If CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MJPEG Then
                PlayBackIsForward = MJPGPlaybackCtrl.FORWARD
            Else
                PlayBackIsForward = MPEGACCCtrl.IsForward
            End If
        End Get
    End Property
    Public Property MEGAPIXEL_CAMERA() As Boolean
        Get
            MEGAPIXEL_CAMERA = mbMegaPixelCamera
        End Get
        Set(ByVal IsMegaPixelCam As Boolean)
            mbMegaPixelCamera = IsMegaPixelCam
        End Set
    End Property

    Public Property FISHEYECAM() As Integer
        Get
            FISHEYECAM = miFishEyeCam
        End Get
        Set(ByVal FishEyeCamSelection As Integer)
            miFishEyeCam = FishEyeCamSelection
            ' Only ever turns the load flag on; passing NOFISHEYE later does not turn it off.
            If (miFishEyeCam <> NOFISHEYE) Then mbLoadFishEyeCamLib = True
        End Set
    End Property

    Public Property APPL_ICON() As System.Drawing.Icon
        Get
            APPL_ICON = mIcoAppl
        End Get
        Set(ByVal icoApplication As System.Drawing.Icon)
            mIcoAppl = icoApplication
        End Set
    End Property

    ReadOnly Property CurrVideoCodec() As PelneMex.CommonLib.VideoCodec
        Get
            CurrVideoCodec = mCamCodec
        End Get
    End Property

    Property CurrPlayerMode() As PelneMex.CommonLib.PlayerMode
        Get
            CurrPlayerMode = mPlayerMode
        End Get
        Set(ByVal PlayMode As PelneMex.CommonLib.PlayerMode)
            mPlayerMode = PlayMode
        End Set
    End Property

    Property SlotNumber() As Integer
        Get
            SlotNumber = miSlotNumber
        End Get
        Set(ByVal slotNum As Integer)
            miSlotNumber = slotNum
        End Set
    End Property

    ReadOnly Property IsInitialized() As Boolean
        Get
            IsInitialized = mbCtrlInitialized
        End Get
    End Property

#End Region

#Region "Public Methods - Interface implementation"
    ''' <summary>
    ''' Callers run this before playVideo. It stores every setting through the properties, picks and
    ''' initializes the viewer for the codec and mode, then builds a fresh CGI object for clock and
    ''' joystick calls; calling it again on a running tile first stops and blanks the old camera.
    ''' </summary>
    Public Sub init(ByVal EncryptedComm As Boolean, _
                  ByVal userNameStr As String, _
                  ByVal userPasswdStr As String, _
                  ByVal nvrIPAddr As String, _
                  ByVal camIndex As String, _
                  ByVal camNameStr As String, _
                  ByVal camBrandStr As String, _
                  ByVal nvrNameStr As String, _
                  ByVal camModelStr As String, _
                  ByVal camFPS As Integer, _
                  ByVal camPTZType As PelneMex.CommonLib.EPtzType, _
                  ByVal pbUseIpp As Boolean, _
                  ByVal pbMegaPixelCamera As Boolean, _
                  ByVal piFishEyeCam As Integer, _
                  ByVal CodecType As PelneMex.CommonLib.VideoCodec, _
                  ByVal PlayMode As PelneMex.CommonLib.PlayerMode)
        Try

            ' clearCamera blanks the credentials and address, which are then overwritten below by
            ' the new arguments.
            If SHOWING_VIDEO = True Then
                clearCamera()
            End If

            With Me
                Me.Encrypted = EncryptedComm
                Me.USER_NAME = userNameStr
                Me.USER_PASSWD = userPasswdStr
                Me.NVR_IPADDR = nvrIPAddr
                Me.CAM_INDEX = camIndex
                ' Removes every exact "()" pair, so "Lobby()" becomes "Lobby" while "Lobby (2)" is
                ' left unchanged.
                Me.CAM_NAME = camNameStr.Replace("()", "")
                Me.CAM_BRAND = camBrandStr
                Me.NVR_NAME = nvrNameStr
                Me.CAM_MODEL_NAME = camModelStr
                ' CShort raises an OverflowException for values above 32767, which ends up in the
                ' general handler below and leaves the later steps undone.
                Me.CAM_FPS = CShort(camFPS)
                Me.CAM_PTZ_TYPE = camPTZType
                Me.USE_IPP = pbUseIpp
                Me.MEGAPIXEL_CAMERA = pbMegaPixelCamera
                Me.FISHEYECAM = piFishEyeCam
                mCamCodec = CodecType
                Me.CurrPlayerMode = PlayMode

                ' VB's And does not short-circuit, so all three lengths are read; any one empty
                ' value leaves the control marked as not initialized.
                If (Me.NVR_IPADDR.Length > 0 And Me.USER_NAME.Length > 0 And _
                    Me.USER_PASSWD.Length > 0) Then
                    mbCtrlInitialized = True
                Else : mbCtrlInitialized = False
                End If
            End With


            If Encrypted Then
                MJPGLiveVideoCtrl.Encrypted = True
                MPEGACCCtrl.Encrypted = True
            Else
                MJPGLiveVideoCtrl.Encrypted = False
                MPEGACCCtrl.Encrypted = False
            End If


            ' MJPEG live goes to the live viewer and MJPEG recordings to the playback viewer with
            ' the frame-rate cap; MJPEG with FromFile mode picks no viewer here, and MPEG and ACC
            ' always use MPEGACCCtrl.
            If CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MJPEG Then

                If (CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE) Then
                    setViewerType(TRIDENT_VIEWER_INDEX)
                ElseIf CurrPlayerMode = PelneMex.CommonLib.PlayerMode.RecVideo Then
                    setViewerType(PLAYBACK_VIEWER_INDEX)
                    MJPGPlaybackCtrl.FPSLimit = CAM_FPS
                End If

            ElseIf CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MPEG _
                Or CurrVideoCodec = PelneMex.CommonLib.VideoCodec.ACC Then
                setViewerType(BELMETRA_VIEWER_INDEX)
            End If


            Me.currNvrTime_Timer.Interval = 1000
            ' A new CGI object is built on each init, after the viewer has been picked, with the
            ' same credentials and encryption flag as the viewers.
            mVZCGICtrl = New JaldeVan.VZCGIControl(nvrIPAddr)
            mVZCGICtrl.USERNAME = userNameStr
            mVZCGICtrl.PASSWORD = userPasswdStr
            mVZCGICtrl.ENCRYPTED = Me.Encrypted
            ' Each init resets the alert picture to the default file name, so a path set earlier
            ' through ALERT_IMAGE must be set again after init.
            mAlertImage = ALERT_IMG_FILE
            mRaiseEventForEverySecond = False


        Catch ex As System.Threading.ThreadAbortException
            PelneMex.CommonLib.logError(ex.Source, ex.Message, ex.ToString)

        Catch ex As System.Exception
            HandleError(ex.TargetSite.Name(), ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Width codes 1 and 2 are presets for 320 and 160 pixels; 0 and every other value are passed
    ''' through as a literal width, so 640 stays 640.
    ''' </summary>
    Public Sub downSampleVideo(ByVal pbIsDownsample As Boolean, ByVal piDownsampleWidth As Integer)
        MJPGLiveVideoCtrl.IsDownsample = pbIsDownsample
        Select Case piDownsampleWidth
            Case 0
                MJPGLiveVideoCtrl.DownsampleWidth = piDownsampleWidth

            Case 1
                MJPGLiveVideoCtrl.DownsampleWidth = 320

            Case 2
                MJPGLiveVideoCtrl.DownsampleWidth = 160

            Case Else
                MJPGLiveVideoCtrl.DownsampleWidth = piDownsampleWidth
        End Select
    End Sub

    Public Sub setToolBarHover(ByVal bHover As Boolean)
        MJPGLiveVideoCtrl.setToolBarHover(bHover)
    End Sub

    Public Sub setRecordStatusTxt(ByRef txt As String)
        ' Tests the text against four resource strings in a fixed order and the first match sets
        ' the colored picture; text matching none of them leaves the previous picture in place.
        If InStr(txt, VB6.LoadResString(OpenCamCtrlResStrings.CURR_OFFSET + REC_ON_ICON_ID)) > 0 Then
            recStatus_Pic.Image = Red_PicBox.Image
        ElseIf InStr(txt, VB6.LoadResString(OpenCamCtrlResStrings.CURR_OFFSET + 106)) > 0 Then
            recStatus_Pic.Image = Green_PicBox.Image
        ElseIf InStr(txt, VB6.LoadResString(OpenCamCtrlResStrings.CURR_OFFSET + 115)) > 0 Then
            recStatus_Pic.Image = Yellow_PicBox.Image
        ElseIf InStr(txt, VB6.LoadResString(OpenCamCtrlResStrings.CURR_OFFSET + 107)) > 0 Then
            recStatus_Pic.Image = Orange_PicBox.Image
        End If
    End Sub

    Public Sub setLocalRecordStatusTxt(ByRef txt As String)
        ' The label text is always reset to resource string 108 first, and the incoming text only
        ' chooses its visibility and color; OLE colors are in BGR order, so &HFF is the red named
        ' in the comment.
        currLocalRecStatus_Txt.Text = VB6.LoadResString(OpenCamCtrlResStrings.CURR_OFFSET + 108)
        If InStr(txt, VB6.LoadResString(OpenCamCtrlResStrings.CURR_OFFSET + REC_ON_ICON_ID)) > 0 Then
            currLocalRecStatus_Txt.Visible = False
            currLocalRecStatus_Txt.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
            'Red
        ElseIf InStr(txt, VB6.LoadResString(OpenCamCtrlResStrings.CURR_OFFSET + 106)) > 0 Then
            currLocalRecStatus_Txt.Visible = True
            currLocalRecStatus_Txt.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF00) 'Green
        ElseIf InStr(txt, VB6.LoadResString(OpenCamCtrlResStrings.CURR_OFFSET + 107)) > 0 Then
            currLocalRecStatus_Txt.Visible = True
            currLocalRecStatus_Txt.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80FF)
        End If
    End Sub

    Public Function getRaiseEventForEverySecond() As Boolean
        Return mRaiseEventForEverySecond
    End Function

    ''' <summary>
    ''' Sent to both playback controls, with MPEGACCCtrl only when it exists.
    ''' </summary>
    Public Sub setRaiseEventForEverySecond(ByVal value As Boolean)
        mRaiseEventForEverySecond = value
        MJPGPlaybackCtrl.setRaiseEventForEverySecond(mRaiseEventForEverySecond)
        If Not Me.MPEGACCCtrl Is Nothing Then
            MPEGACCCtrl.RaiseEventForEverySecond = mRaiseEventForEverySecond
        End If


    End Sub

#End Region

#Region "Private methods - Interface implementation"

    ''' <summary>
    ''' Same logic as currNvrTime_Timer_Elapsed: resync at the interval, advance one second only
    ''' once the clock text is non-empty, then show the time or blank it.
    ''' </summary>
    Private Sub currentTime_Timer_Tick(ByVal eventSender As Object, _
                                       ByVal eventArgs As System.EventArgs)
        Try
            If mTotalSecondsElapsed = TIME_UPDATE_INTERAL Then
                updateTimeFromNvr()
                mTotalSecondsElapsed = 0.0
            End If
            If currTime_Txt.Text.Length > 0 Then
                mCurrNvrTime = mCurrNvrTime.AddSeconds(1)
                mTotalSecondsElapsed = CType(mTotalSecondsElapsed + 1, Short)
            End If
            If PanelcurrTimeTxt.Visible = True And NVR_IPADDR <> BLANK_STR Then
                currTime_Txt.Text = mCurrNvrTime.ToString
            Else : currTime_Txt.Text = BLANK_STR
            End If
        Catch E As System.Exception
            stopTimer()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the NVR clock before starting so the first tick shows a fresh time; with a blank
    ''' address the timer is not started at all.
    ''' </summary>
    Private Sub startTimer()
        If NVR_IPADDR <> BLANK_STR Then
            updateTimeFromNvr()
            mTotalSecondsElapsed = 0.0
            currNvrTime_Timer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Reads the NVR's clock into mCurrNvrTime, which the timer then shows and advances. A reply
    ''' that is not a time leaves the clock as it was.
    ''' </summary>
    Private Sub updateTimeFromNvr()
        Dim dtNvrTime As Date
        If Date.TryParse(mVZCGICtrl.getZerverTime(VZ_TIME_FORMAT), dtNvrTime) Then
            mCurrNvrTime = dtNvrTime
        End If
    End Sub

    ''' <summary>
    ''' Builds the browser viewer, seeds Rnd, sets defaults and loads the first resource string;
    ''' errors are logged, not raised, so construction always completes.
    ''' </summary>
    Private Sub UserControl_Initialize()
        Try
            CamBrowser = New AxSHDocVw.AxWebBrowser
            With CamBrowser
                .Location = New System.Drawing.Point(8, 8)
                .Size = New System.Drawing.Size(288, 200)
                .Visible = False
            End With
            Me.Controls.Add(CamBrowser)
            CamBrowser.SendToBack()


            ' The browser sits 3 pixels inside each edge; openCameraCtrl_Resize later moves it to
            ' a 5-pixel inset.
            CamBrowser.SetBounds(Me.ClientRectangle.Left + 3, _
                                 Me.ClientRectangle.Top + 3, _
                                 Me.ClientRectangle.Width - 6, _
                                 Me.ClientRectangle.Height - 6)

            ' Seeds the generator used by Rand.
            Randomize()
            mCurrViewerType = TRIDENT_VIEWER_INDEX


            NVR_IPADDR = BLANK_STR
            SECONDS_COUNTER = 0
            SHOWING_VIDEO = False
            ' Must run before the LoadResString call below, because every resource string ID is
            ' CURR_OFFSET plus a fixed number.
            findLocaleID()
            currRecStatus_Txt.Text = VB6.LoadResString(OpenCamCtrlResStrings.CURR_OFFSET + 101)

            ' The default playback window covers the ten minutes before the control was created.
            PLAYBK_STARTTIME = Date.Now.AddMinutes(-10)
            PLAYBK_ENDTIME = Date.Now
            bringCamSettingsCtrlsToFront()
        Catch ex As System.Exception
            HandleError(ex.Message, ex.Source, ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Routes the status text to the viewer of the current codec; MPEG and ACC both use
    ''' MPEGACCCtrl.
    ''' </summary>
    Public Sub setVideoStatusText(ByVal strMessage As String)
        If CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MJPEG Then
            MJPGLiveVideoCtrl.showStatus(strMessage, True)
        Else
            MPEGACCCtrl.showStatus(strMessage, True)
        End If
    End Sub

    ''' <summary>
    ''' Clears both live-capable controls whatever the codec.
    ''' </summary>
    Public Sub clearVideoStatusText()
        MJPGLiveVideoCtrl.showStatus("", True)
        MPEGACCCtrl.showStatus("", True)
    End Sub

    ''' <summary>
    ''' For recorded video the start, end and record destination must reach MPEGACCCtrl before
    ''' playVideo starts it; live mode skips the search parameters.
    ''' </summary>
    Private Sub showVideoOnBelmeTra(ByVal Mode As PelneMex.CommonLib.PlayerMode)

        MPEGACCCtrl.Visible = True
        If Mode = PelneMex.CommonLib.PlayerMode.RecVideo Then
            MPEGACCCtrl.setSearchParams(PLAYBK_STARTTIME, PLAYBK_ENDTIME, mPbRecordDest)
        End If
        MPEGACCCtrl.SyncPlayback = SyncPlayback
        MPEGACCCtrl.playVideo(Mode)
        SHOWING_VIDEO = True
    End Sub

    ''' <summary>
    ''' The live control's frame rate is set from mFPS before every start, so setFrameRateThreshold
    ''' takes effect on the next start.
    ''' </summary>
    Private Sub showVideoOnMJPGActivex()

        MJPGLiveVideoCtrl.ViewFR = mFPS
        MJPGLiveVideoCtrl.Visible = True
        MJPGLiveVideoCtrl.showLiveVideo()
        SHOWING_VIDEO = True

    End Sub

    ''' <summary>
    ''' The browser shows the NVR's live page of the camera at the browser's size.
    ''' </summary>
    Private Sub showVideoOnBrowser()
        CamBrowser.Visible = True
        CamBrowser.Navigate(mVZCGICtrl.getLiveVideoUrl(CShort(CAM_INDEX), mFPS, getBrowserWidth(), getBrowserHeight(), 1, 1))
        SHOWING_VIDEO = True
    End Sub

    ''' <summary>
    ''' Returns an integer from LOW to HIGH inclusive: for 1 and 6, (6 - 1 + 1) * Rnd ranges over 0
    ''' to just under 6, Int gives 0 to 5, and adding LOW gives 1 to 6.
    ''' </summary>
    Private Function Rand(ByVal LOW As Integer, ByVal HIGH As Integer) As Integer
        Rand = CInt(Int((HIGH - LOW + 1) * Rnd()) + LOW)
    End Function

    Public Sub openFile(ByVal strFileName As String)
        ' The player mode switches to FromFile only when the file opened; on failure the previous
        ' mode stays.
        If MPEGACCCtrl.openFile(strFileName) Then
            Me.CurrPlayerMode = PelneMex.CommonLib.PlayerMode.FromFile
        End If
    End Sub

    Public Sub playVideo()
        Try

            ' With a blank NVR address nothing starts and no message is shown, which is the state
            ' clearCamera leaves the control in.
            If NVR_IPADDR <> BLANK_STR Then
                Dim numAvailable As Integer
                ' Available physical memory in whole megabytes; more than 400 MB is required, so
                ' exactly 400 MB (419,430,400 bytes) shows the high memory message instead.
                numAvailable = CInt(Me.GetAvailMemory / (1024 * 1024))
                Debug.WriteLine("Available Memory MB: " & numAvailable)
                If (numAvailable > 400) Then
                    If CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MJPEG Then
                        If CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE Then
                            If mCurrViewerType = TRIDENT_VIEWER_INDEX Then
                                showVideoOnMJPGActivex()
                            ElseIf mCurrViewerType = BROWSER_VIEWER_INDEX Then 'Annoying browser
                                showVideoOnBrowser()
                            End If
                        ElseIf CurrPlayerMode = PelneMex.CommonLib.PlayerMode.RecVideo Then
                            showVideoOnPlayback()
                        End If
                    ElseIf CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MPEG _
                        Or CurrVideoCodec = PelneMex.CommonLib.VideoCodec.ACC Then
                        showVideoOnBelmeTra(CurrPlayerMode)
                    End If

                    ' Set here for every codec and mode branch, including the MJPEG FromFile case
                    ' that starts no viewer.
                    SHOWING_VIDEO = True
                    ' The status line and the clock are refreshed only for overlays already
                    ' visible; hidden ones stay untouched.
                    If statusTextBox.Visible = True Then setStatusBarText()
                    If Me.PanelcurrTimeTxt.Visible = True Then
                        startTimer()
                    End If
                Else
                    setVideoStatusText("Error Displaying Video: High Memory Usage")
                    Exit Sub
                End If
            End If
        Catch ex As System.Threading.ThreadAbortException 'Raised for MJPGActivex while loading URL in buildCamURLList
            Exit Sub
        Catch ex As System.Exception
            HandleError(ex.TargetSite.Name(), ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub clearMJPGLiveActivexControl()
        ' VB gives And priority over Or, so the live control is stopped when it exists and video
        ' is showing, or whenever the live viewer is current; otherwise only a status message is
        ' shown.
        If MJPGLiveVideoCtrl IsNot Nothing And SHOWING_VIDEO = True Or mCurrViewerType.Equals(TRIDENT_VIEWER_INDEX) = True Then
            MJPGLiveVideoCtrl.stopLiveVideo()
        Else
            setVideoStatusText("Video Stopped")
        End If
        ' Cleared in both branches so later switch routines do not try to stop this viewer again.
        SHOWING_VIDEO = False
    End Sub

    ''' <summary>
    ''' The field is set to Nothing after disposal, so later code that uses it without a check will
    ''' fail.
    ''' </summary>
    Private Sub disposeTridentActivexCtrl()
        MJPGLiveVideoCtrl.Dispose()
        MJPGLiveVideoCtrl = Nothing
    End Sub

    Private Sub clearBelmeTraControl()
        ' Same precedence as the live check: stop when the control exists and video is showing, or
        ' when the MPEG viewer is current; the other branch leaves SHOWING_VIDEO unchanged.
        If MPEGACCCtrl IsNot Nothing And SHOWING_VIDEO = True Or mCurrViewerType.Equals(BELMETRA_VIEWER_INDEX) = True Then
            MPEGACCCtrl.stopVideo()
            SHOWING_VIDEO = False
        Else
            MPEGACCCtrl.showStatus("Video Stopped", True)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Each call puts its control on top, so the last one called, alertLabel, ends up above every
    ''' other overlay.
    ''' </summary>
    Private Sub bringCamSettingsCtrlsToFront()
        statusTextBox.BringToFront()
        PanelcurrTimeTxt.BringToFront()
        currRecStatus_Txt.BringToFront()
        recStatus_Pic.BringToFront()
        currVZRecStatus_Txt.BringToFront()
        currLocalRecStatus_Txt.BringToFront()
        lockStat_Pic.BringToFront()
        alertLabel.BringToFront()
        Me.Invalidate()

    End Sub

    Private Sub clearBrowser()
        Try
            ' Navigating to about:blank stops the browser stream; any error from the browser is
            ' ignored.
            If CamBrowser IsNot Nothing And SHOWING_VIDEO = True Or mCurrViewerType.Equals(BROWSER_VIEWER_INDEX) = True Then
                CamBrowser.Navigate(BLANK_PAGE)
                SHOWING_VIDEO = False
            End If
        Catch e As Exception

        End Try

    End Sub

    Public Sub clearLockStatus()
        lockStat_Pic.Image = Nothing
    End Sub

    ''' <summary>
    ''' Shows the "not logged in" picture from the program folder in the browser viewer.
    ''' </summary>
    Public Sub showNotLoggedInMsg()
        setBrowserVisible()
        CamBrowser.BringToFront()
        CamBrowser.Navigate(formatFolderPath(Application.StartupPath) & NOT_LOGGED_IMAGE)
        bringCamSettingsCtrlsToFront()
    End Sub

    ''' <summary>
    ''' Stops the clock and the video before blanking the address and credentials, so stopVideo
    ''' still sees the current codec and mode; afterwards playVideo does nothing until init is run
    ''' again.
    ''' </summary>
    Public Sub clearCamera()
        Try
            currLocalRecStatus_Txt.Text = BLANK_STR
            currVZRecStatus_Txt.Text = BLANK_STR
            currVZRecStatus_Txt.BackColor = Color.DarkGray
            currLocalRecStatus_Txt.BackColor = Color.DarkGray
            clearLockStatus()
            recStatus_Pic.Image = Nothing
            stopTimer()
            currTime_Txt.Text = BLANK_STR
            clearStatusBarText()
            stopVideo()
            mbCtrlInitialized = False
            USER_NAME = BLANK_STR
            USER_PASSWD = BLANK_STR
            NVR_IPADDR = BLANK_STR
            CAM_INDEX = BLANK_STR
            ' Clears the tooltip set on the control itself; the alert label's tooltip set by
            ' setAlertLblTooltip is not cleared here.
            alertToolTip.SetToolTip(Me, "")
            SHOWING_VIDEO = False
        Catch e As Exception
            HandleError(e.TargetSite.Name(), e.Message, e.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' MJPEG live clears both the browser and the live control since either can be the live viewer;
    ''' MJPEG in any other mode clears the playback control; MPEG and ACC clear MPEGACCCtrl.
    ''' </summary>
    Public Sub stopVideo()
        Select Case Me.CurrVideoCodec
            Case PelneMex.CommonLib.VideoCodec.MJPEG
                If CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE Then
                    clearBrowser()
                    clearMJPGLiveActivexControl()

                Else
                    clearPlaybackControl()

                End If
            Case PelneMex.CommonLib.VideoCodec.MPEG, _
                PelneMex.CommonLib.VideoCodec.ACC
                clearBelmeTraControl()
        End Select
        SHOWING_VIDEO = False
    End Sub
    Private Sub setTimerInterval(ByRef timer_interval As Short)
        currNvrTime_Timer.Interval = timer_interval
    End Sub

    Private Sub stopTimer()
        currNvrTime_Timer.Stop()
    End Sub

#End Region

#Region "Public Methods - Interface implementation"
    ''' <summary>
    ''' When called from a pool thread, such as blinkTimer's Elapsed, it re-enters itself on the UI
    ''' thread through a synchronous Invoke.
    ''' </summary>
    Public Sub setBorderVisible(ByVal isVisible As Boolean)

        If Me.InvokeRequired Then
            Dim params(0) As Object
            params(0) = CType(isVisible, Object)
            Me.Invoke(New setBorderVisibleDelegate(AddressOf setBorderVisible), params)
        Else
            camBrowserBorder.Visible = isVisible
        End If
    End Sub
    Private Delegate Sub setBorderVisibleDelegate(ByVal isVisible As Boolean)
    ''' <summary>
    ''' Converting pixels to twips and dividing by twips per pixel returns the same pixel count, so
    ''' a 288-pixel browser gives 288; widths above 32767 overflow the Short.
    ''' </summary>
    Private Function getBrowserWidth() As Short
        getBrowserWidth = CType(VB6.PixelsToTwipsX(CamBrowser.Width) / VB6.TwipsPerPixelX(), Short)
    End Function

    Private Function getBrowserHeight() As Short
        getBrowserHeight = CType(VB6.PixelsToTwipsY(CamBrowser.Height) / VB6.TwipsPerPixelY(), Short)
    End Function

    Private Function getUserControlHeight() As Short
        getUserControlHeight = CType(VB6.PixelsToTwipsY(Me.Height) / VB6.TwipsPerPixelY(), Short)

    End Function

    Private Function getUserControlWidth() As Short
        getUserControlWidth = CType(VB6.PixelsToTwipsX(Me.Width) / VB6.TwipsPerPixelX(), Short)
    End Function

    ''' <summary>
    ''' Stretches every viewer over the client area with a small inset, fills the border panel to
    ''' the full area, and right-aligns the status items along the top edge.
    ''' </summary>
    Private Sub openCameraCtrl_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Try
            MJPGLiveVideoCtrl.SetBounds(Me.ClientRectangle.Left + 3, _
                                 Me.ClientRectangle.Top + 3, _
                                 Me.ClientRectangle.Width - 5, _
                                 Me.ClientRectangle.Height - 5)

            MJPGPlaybackCtrl.SetBounds(Me.ClientRectangle.Left + 3, _
                                 Me.ClientRectangle.Top + 3, _
                                 Me.ClientRectangle.Width - 5, _
                                 Me.ClientRectangle.Height - 5)
            If Not (Me.MPEGACCCtrl Is Nothing) Then
                MPEGACCCtrl.SetBounds(Me.ClientRectangle.Left + 3, _
                                     Me.ClientRectangle.Top + 3, _
                                     Me.ClientRectangle.Width - 5, _
                                     Me.ClientRectangle.Height - 5)
            End If

            If Not (Me.CamBrowser Is Nothing) Then
                CamBrowser.SetBounds(Me.ClientRectangle.Left + 5, _
                                    Me.ClientRectangle.Top + 5, _
                                    Me.ClientRectangle.Width - 10, _
                                    Me.ClientRectangle.Height - 10)
            End If


            camBrowserBorder.SetBounds(Me.ClientRectangle.Left, _
                                Me.ClientRectangle.Top, _
                                Me.ClientRectangle.Width, _
                                Me.ClientRectangle.Height)

            ' The status items are laid out right to left from the right edge: with width 400,
            ' lock 16, local text 40, record picture 16 and record text 60, the lock picture lands
            ' at x 384, the local text at 344, the picture at 328 and the record text at 268.
            currRecStatus_Txt.SetBounds(Me.ClientRectangle.Right - (currRecStatus_Txt.Width + currLocalRecStatus_Txt.Width + _
                                                                    recStatus_Pic.Width + _
                                                                    lockStat_Pic.Width), Me.ClientRectangle.Top + 2, _
                                    currRecStatus_Txt.Width, _
                                    currRecStatus_Txt.Height)

            recStatus_Pic.SetBounds(Me.ClientRectangle.Right - (currLocalRecStatus_Txt.Width + _
                                                                recStatus_Pic.Width + _
                                                                lockStat_Pic.Width), Me.ClientRectangle.Top + 2, _
                                    recStatus_Pic.Width, _
                                    recStatus_Pic.Height)

            currLocalRecStatus_Txt.SetBounds(Me.ClientRectangle.Right - (lockStat_Pic.Width + _
                                                                         currLocalRecStatus_Txt.Width), Me.ClientRectangle.Top + 2, _
                                    currLocalRecStatus_Txt.Width, _
                                    currLocalRecStatus_Txt.Height)


            lockStat_Pic.SetBounds(Me.ClientRectangle.Right - lockStat_Pic.Width, _
                                    Me.ClientRectangle.Top + 2, _
                                    lockStat_Pic.Width, _
                                    lockStat_Pic.Height)

            PanelcurrTimeTxt.Top = Me.ClientRectangle.Top + 2


            ' Centers the progress bar horizontally: a client width of 400 and a bar width of 100
            ' give a left edge of 150.
            browserProgressBar.SetBounds((Me.ClientRectangle.Width / 2) - (browserProgressBar.Width / 2), Me.ClientRectangle.Top + 2, _
                                         browserProgressBar.Width, _
                                         browserProgressBar.Height)

        Catch ex As System.Exception
            HandleError(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' The wish is always stored, but the panel changes only in live mode; Len of the address is
    ''' used as a Boolean, so any non-empty address starts the clock.
    ''' </summary>
    Public Sub setCurrTimeVisible(ByRef isVisible As Boolean)
        bTimeVisible = isVisible
        If CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE Then
            PanelcurrTimeTxt.Visible = isVisible
            If isVisible And Len(NVR_IPADDR) Then
                startTimer()
            End If
        End If
    End Sub

    Public Function getViewerType() As Short
        getViewerType = mCurrViewerType
    End Function

    ''' <summary>
    ''' Shows and initializes the viewer matching the index, provided the codec fits it; a mismatch
    ''' leaves mCurrViewerType and the overlays unchanged. The overlays are then hidden for playback
    ''' or restored from the saved flags for live.
    ''' </summary>
    Public Sub setViewerType(ByVal viewerType As Short)

        Try
            Select Case viewerType
                Case BROWSER_VIEWER_INDEX
                    If CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MJPEG Then

                        CamBrowser.BringToFront()
                        setBrowserVisible()
                    Else : Exit Sub
                    End If

                Case TRIDENT_VIEWER_INDEX

                    If CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MJPEG Then

                        MJPGLiveVideoCtrl.BringToFront()
                        setTridentActivexVisible()

                        ' The length counts as True when non-zero, so the child is initialized
                        ' only once an address is known.
                        If (NVR_IPADDR.Length) Then
                            MJPGLiveVideoCtrl.init(NVR_IPADDR, CAM_INDEX, CAM_NAME, CAM_BRAND, USER_NAME, USER_PASSWD, CAM_FPS, CAM_PTZ_TYPE, _
                                                   USE_IPP, MEGAPIXEL_CAMERA, FISHEYECAM, mbLoadFishEyeCamLib)
                        End If
                    Else : Exit Sub
                    End If


                Case PLAYBACK_VIEWER_INDEX
                    If CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MJPEG Then

                        MJPGPlaybackCtrl.BringToFront()
                        setPlaybackControlVisible()

                        If NVR_IPADDR.Length Then
                            MJPGPlaybackCtrl.init(NVR_IPADDR, CAM_INDEX, CAM_NAME, CAM_BRAND, _
                                                    USER_NAME, USER_PASSWD, False, USE_IPP, _
                                                    MEGAPIXEL_CAMERA, FISHEYECAM, mbLoadFishEyeCamLib)
                            MJPGPlaybackCtrl.FPSLimit = CAM_FPS
                        End If
                    Else : Exit Sub
                    End If


                Case BELMETRA_VIEWER_INDEX
                    If CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MPEG _
                        Or CurrVideoCodec = PelneMex.CommonLib.VideoCodec.ACC Then
                        Me.MPEGACCCtrl.BringToFront()
                        setBelmeTraVisible()

                        If (NVR_IPADDR.Length) Then
                            ' Recorded MPEG or ACC video is initialized with no PTZ type, so PTZ
                            ' is offered only in live mode.
                            If CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE Then
                                MPEGACCCtrl.init(NVR_IPADDR, CAM_INDEX, CAM_NAME, CAM_BRAND, USER_NAME, USER_PASSWD, _
                                                       CAM_FPS, CAM_PTZ_TYPE, MEGAPIXEL_CAMERA, FISHEYECAM, mbLoadFishEyeCamLib, CurrVideoCodec, CurrPlayerMode, NVR_NAME)
                            Else
                                MPEGACCCtrl.init(NVR_IPADDR, CAM_INDEX, CAM_NAME, CAM_BRAND, USER_NAME, USER_PASSWD, _
                                                       CAM_FPS, PelneMex.CommonLib.EPtzType.None, MEGAPIXEL_CAMERA, FISHEYECAM, mbLoadFishEyeCamLib, CurrVideoCodec, CurrPlayerMode, NVR_NAME)

                            End If
                        End If
                    Else : Exit Sub
                    End If
            End Select
            ' Stored only after a matching branch ran, since a mismatch leaves through Exit Sub.
            mCurrViewerType = viewerType

            ' The overlays are hidden when either the playback viewer is current or the mode is
            ' RecVideo, so MPEG recordings lose them too.
            If mCurrViewerType = PLAYBACK_VIEWER_INDEX Or CurrPlayerMode = PelneMex.CommonLib.PlayerMode.RecVideo Then
                PanelcurrTimeTxt.Visible = NOT_OK_TO_SHOW
                currRecStatus_Txt.Visible = NOT_OK_TO_SHOW
                recStatus_Pic.Visible = NOT_OK_TO_SHOW
                currLocalRecStatus_Txt.Visible = NOT_OK_TO_SHOW
                lockStat_Pic.Visible = NOT_OK_TO_SHOW
                statusTextBox.Visible = NOT_OK_TO_SHOW
            Else
                PanelcurrTimeTxt.Visible = bTimeVisible
                If PanelcurrTimeTxt.Visible = True Then
                    startTimer()
                End If
                currRecStatus_Txt.Visible = bRecStatVisible
                recStatus_Pic.Visible = bRecStatPicVisible
                currLocalRecStatus_Txt.Visible = bLocalRecStatVisible
                lockStat_Pic.Visible = bLockStatVisible
                setStatusBarVisible(bStatusTxtBoxVisible)

            End If
            bringCamSettingsCtrlsToFront()
        Catch ex As System.Exception
            HandleError("setViewerType", ex.Source, ex.Message + "\\n" + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The current settings are read into the arguments before init runs clearCamera, so blanking
    ''' the properties inside init does not lose them.
    ''' </summary>
    Public Sub switchToLive()
        If CurrPlayerMode <> PelneMex.CommonLib.PlayerMode.LIVE Then
            init(Encrypted, USER_NAME, USER_PASSWD, NVR_IPADDR, CAM_INDEX, CAM_NAME, CAM_BRAND, NVR_NAME, CAM_MODEL_NAME, CAM_FPS, _
                 CAM_PTZ_TYPE, USE_IPP, MEGAPIXEL_CAMERA, FISHEYECAM, CurrVideoCodec, PelneMex.CommonLib.PlayerMode.LIVE)
            Me.playVideo()
        End If
    End Sub

    ''' <summary>
    ''' A running video is restarted through playVideo so the new rate reaches the viewer.
    ''' </summary>
    Public Sub setFrameRateThreshold(ByVal fpsThreshold As Short)

        mFPS = fpsThreshold
        MJPGLiveVideoCtrl.ViewFR = mFPS
        If SHOWING_VIDEO = True Then playVideo()
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' As for the other viewers, the others are stopped only on a switch while video is running.
    ''' </summary>
    Private Sub setBrowserVisible()
        ' The other viewers are stopped only when video was running and this viewer was hidden
        ' before the switch.
        Dim viewerVisible As Boolean
        viewerVisible = CamBrowser.Visible
        showHideViewers(BROWSER_VIEWER_INDEX)
        If (SHOWING_VIDEO = True) And viewerVisible = False Then
            clearMJPGLiveActivexControl()
            clearPlaybackControl()
            clearBelmeTraControl()
        End If
    End Sub

    ''' <summary>
    ''' AndAlso skips the codec test when no video is showing; the other viewers are stopped only
    ''' for MPEG or ACC when MPEGACCCtrl was hidden.
    ''' </summary>
    Private Sub setBelmeTraVisible()
        Dim viewerVisible As Boolean
        viewerVisible = MPEGACCCtrl.Visible
        showHideViewers(BELMETRA_VIEWER_INDEX)
        If (SHOWING_VIDEO = True) AndAlso _
       ((CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MPEG _
        Or CurrVideoCodec = PelneMex.CommonLib.VideoCodec.ACC) And _
            viewerVisible = False) Then
            clearBrowser()
            clearPlaybackControl()
            clearMJPGLiveActivexControl()
        End If
    End Sub


    ''' <summary>
    ''' Hides the other three viewers directly instead of through showHideViewers; if video was
    ''' running elsewhere, it stops that video and restarts live video here.
    ''' </summary>
    Private Sub setTridentActivexVisible()

        Dim viewerVisible As Boolean
        viewerVisible = MJPGLiveVideoCtrl.Visible
        MJPGLiveVideoCtrl.Enabled = True
        MJPGLiveVideoCtrl.Visible = True
        CamBrowser.Visible = False
        CamBrowser.SendToBack()
        MJPGPlaybackCtrl.Visible = False
        MJPGPlaybackCtrl.SendToBack()
        MPEGACCCtrl.Visible = False
        MPEGACCCtrl.SendToBack()
        If (SHOWING_VIDEO = True) And viewerVisible = False Then
            clearBrowser()
            clearPlaybackControl()
            clearBelmeTraControl()
            showVideoOnMJPGActivex()
        End If
    End Sub


    ''' <summary>
    ''' Enables and shows only the requested viewer, disabling and sending back the other three, so
    ''' exactly one viewer is enabled afterwards.
    ''' </summary>
    Private Sub showHideViewers(ByVal Viewer As PelneMex.CommonLib.VideoViewer)
        If Viewer = BELMETRA_VIEWER_INDEX Then
            MPEGACCCtrl.Enabled = True
            MPEGACCCtrl.Visible = True
        Else
            MPEGACCCtrl.Enabled = False
            MPEGACCCtrl.Visible = False
            MPEGACCCtrl.SendToBack()
        End If
        If Viewer = BROWSER_VIEWER_INDEX Then
            CamBrowser.Enabled = True
            CamBrowser.Visible = True
        Else
            CamBrowser.Enabled = False
            CamBrowser.Visible = False
            CamBrowser.SendToBack()
        End If

        If Viewer = PLAYBACK_VIEWER_INDEX Then
            MJPGPlaybackCtrl.Enabled = True
            MJPGPlaybackCtrl.Visible = True
        Else
            MJPGPlaybackCtrl.Enabled = False
            MJPGPlaybackCtrl.Visible = False
            MJPGPlaybackCtrl.SendToBack()
        End If

        If Viewer = TRIDENT_VIEWER_INDEX Then
            MJPGLiveVideoCtrl.Enabled = True
            MJPGLiveVideoCtrl.Visible = True
        Else
            MJPGLiveVideoCtrl.Enabled = False
            MJPGLiveVideoCtrl.Visible = False
            MJPGLiveVideoCtrl.SendToBack()
        End If
    End Sub


    ''' <summary>
    ''' Like setTridentActivexVisible, but it only stops the other viewers and does not start
    ''' playback itself.
    ''' </summary>
    Public Sub setPlaybackControlVisible()
        Dim viewerVisible As Boolean
        viewerVisible = MJPGPlaybackCtrl.Visible
        MJPGPlaybackCtrl.Enabled = True
        MJPGPlaybackCtrl.Visible = True

        CamBrowser.Visible = False
        CamBrowser.SendToBack()
        MJPGLiveVideoCtrl.Visible = False
        MJPGLiveVideoCtrl.SendToBack()
        MPEGACCCtrl.Visible = False
        MPEGACCCtrl.SendToBack()
        If (SHOWING_VIDEO = True) And viewerVisible = False Then
            clearMJPGLiveActivexControl()
            clearBrowser()
            clearBelmeTraControl()
        End If
    End Sub

    Public Function getVZRecStatusVisibility() As Boolean
        getVZRecStatusVisibility = recStatus_Pic.Visible
    End Function

    Public Function getLocalRecStatusVisibility() As Boolean
        getLocalRecStatusVisibility = currLocalRecStatus_Txt.Visible
    End Function

    Public Function getCurrTimeVisibility() As Boolean
        getCurrTimeVisibility = PanelcurrTimeTxt.Visible
    End Function

    Public Function getLockStatusVisibility() As Boolean
        getLockStatusVisibility = lockStat_Pic.Visible
    End Function

    Public Function getLockStatus() As Boolean
        getLockStatus = mCurrLockStatus
    End Function

    ''' <summary>
    ''' The wish is kept for later restores, but the picture changes only in live mode.
    ''' </summary>
    Public Sub setLockStatusVisible(ByRef isVisible As Boolean)
        bLockStatVisible = isVisible
        If CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE Then lockStat_Pic.Visible = isVisible
    End Sub

    ''' <summary>
    ''' Loads the lock picture from the resource bitmaps and records the state returned by
    ''' getLockStatus.
    ''' </summary>
    Public Sub setLockStatus(ByRef isLocked As Boolean)
        If isLocked Then
            lockStat_Pic.Image = VB6.LoadResPicture(LOCK_ON_ICON_ID, VB6.LoadResConstants.ResBitmap)
            mCurrLockStatus = True
        Else
            lockStat_Pic.Image = VB6.LoadResPicture(LOCK_OFF_ICON_ID, VB6.LoadResConstants.ResBitmap)
            mCurrLockStatus = False
        End If
    End Sub

    ''' <summary>
    ''' The record text is shown only if either the record picture or the local record text ends up
    ''' visible, which setRecTextVisible works out.
    ''' </summary>
    Public Sub setRecStatusVisible(ByRef isVisible As Boolean)
        bRecStatPicVisible = isVisible
        If CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE Then
            recStatus_Pic.Visible = isVisible
            setRecTextVisible()
        End If

    End Sub
    Public Sub setLocalRecStatusVisible(ByRef isVisible As Boolean)
        bLocalRecStatVisible = isVisible
        If CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE Then
            currLocalRecStatus_Txt.Visible = isVisible
            setRecTextVisible()
        End If
    End Sub

    ''' <summary>
    ''' Also updates bRecStatVisible, so later restores follow the combined state of the two
    ''' indicators.
    ''' </summary>
    Private Sub setRecTextVisible()
        'don't make visible if both are off
        If recStatus_Pic.Visible = NOT_OK_TO_SHOW And currLocalRecStatus_Txt.Visible = NOT_OK_TO_SHOW Then
            currRecStatus_Txt.Visible = NOT_OK_TO_SHOW
            bRecStatVisible = NOT_OK_TO_SHOW
        Else
            currRecStatus_Txt.Visible = OK_TO_SHOW
            bRecStatVisible = OK_TO_SHOW
        End If
    End Sub

    Private Sub clearStatusBarText()
        ' "None" is the literal text shown when there is nothing to describe.
        STATUSBAR_TXT = "None"
    End Sub

    Public Sub showSlotNumber(ByVal bVisible As Boolean)
        bShowSlotNumber = bVisible
    End Sub

    Public Sub showCamModelOnStatusBar(ByVal bVisible As Boolean)
        bCamModelVisible = bVisible
    End Sub

    Public Sub showNvrNameOnStatusBar(ByVal bVisible As Boolean)
        bNvrNameVisible = bVisible
    End Sub
    ''' <summary>
    ''' Builds the line in the label itself step by step; with slot 3 shown, camera "Gate" and model
    ''' "X1" it reads "MONITOR:3-Gate [X1]" followed by resource string 110 and the NVR name; a
    ''' missing camera or NVR name gives "None".
    ''' </summary>
    Private Sub setStatusBarText()
        Try
            If (Len(mCamName) <> 0) And (Len(mVZName) <> 0) Then
                STATUSBAR_TXT = CStr(mCamName)

                If bShowSlotNumber = True Then
                    STATUSBAR_TXT = "MONITOR:" & SlotNumber & "-" & STATUSBAR_TXT
                End If

                If (bCamModelVisible = True) Then
                    STATUSBAR_TXT = (STATUSBAR_TXT + " [" + mCamCompanyModel + "]")
                End If

                If (bNvrNameVisible = True) Then
                    STATUSBAR_TXT = STATUSBAR_TXT & VB6.LoadResString(OpenCamCtrlResStrings.CURR_OFFSET + 110) & mVZName
                End If

            Else
                clearStatusBarText()
            End If
        Catch e As Exception
            HandleError(e.TargetSite.Name(), e.Message, e.StackTrace)
        End Try
    End Sub

    Public Sub changeStatusBarText(ByRef statusTxtStr As String)
        STATUSBAR_TXT = statusTxtStr

    End Sub

    ''' <summary>
    ''' Outside live mode the box is forced hidden and the stored wish is overwritten with False, so
    ''' it is not restored when returning to live.
    ''' </summary>
    Public Sub setStatusBarVisible(ByRef isVisible As Boolean)
        bStatusTxtBoxVisible = isVisible
        If CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE Then
            If isVisible = NOT_OK_TO_SHOW Then
                statusTextBox.SendToBack()
            Else
                statusTextBox.BringToFront()
            End If
            setStatusBarText()
        Else
            bStatusTxtBoxVisible = NOT_OK_TO_SHOW
            statusTextBox.SendToBack()
        End If
        statusTextBox.Visible = bStatusTxtBoxVisible
    End Sub

    ''' <summary>
    ''' Shows the current frame with its time in a print form; the browser viewer uses the browser's
    ''' own print command instead.
    ''' </summary>
    Public Sub printContents()
        Dim dtCurrTime As Date
        Dim bNoImage As Boolean = False
        Dim bmpLiveFrame, bmpPbFrame As Bitmap
        Dim pbCurrTime As Date

        Try
            ' For the browser viewer the browser prints its page with default options and nothing
            ' else runs.
            If CurrVideoCodec.Equals(PelneMex.CommonLib.VideoCodec.MJPEG) And mCurrViewerType.Equals(BROWSER_VIEWER_INDEX) Then
                CamBrowser.ExecWB(SHDocVw.OLECMDID.OLECMDID_PRINT, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DODEFAULT)
                Exit Sub
            End If

            Select Case CurrVideoCodec
                Case PelneMex.CommonLib.VideoCodec.MJPEG
                    If CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE Then
                        dtCurrTime = Date.Now
                        bmpLiveFrame = MJPGLiveVideoCtrl.getCurrentDispFrame(dtCurrTime)
                        If bmpLiveFrame IsNot Nothing Then
                            showPrintForm(bmpLiveFrame, dtCurrTime)
                        Else
                            bNoImage = True
                        End If
                    Else
                        bmpPbFrame = MJPGPlaybackCtrl.getCurrentDispFrame(pbCurrTime)
                        If bmpPbFrame IsNot Nothing Then
                            showPrintForm(bmpPbFrame, pbCurrTime)
                        Else
                            bNoImage = True
                        End If
                    End If

                Case PelneMex.CommonLib.VideoCodec.MPEG
                    dtCurrTime = Date.Now
                    Dim bmpFrame As Bitmap = MPEGACCCtrl.getCurrentDispFrame(dtCurrTime)
                    If bmpFrame IsNot Nothing Then
                        showPrintForm(bmpFrame, dtCurrTime)
                    Else
                        bNoImage = True
                    End If

                ' ACC recordings open the viewer's own image tools instead of the print form; ACC
                ' live does nothing and shows no message.
                Case PelneMex.CommonLib.VideoCodec.ACC
                    If mPlayerMode <> PelneMex.CommonLib.PlayerMode.LIVE Then
                        MPEGACCCtrl.BringUpACCImageTools()
                    End If
            End Select

            ' A missing frame on any branch is reported once here.
            If bNoImage Then
                MessageBox.Show("Could not get current displayed image, Please try again", "Video Control", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
        Catch ex As System.Exception
            HandleError(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the live control, the browser, the blink timer and the print form, in that order;
    ''' any error is logged.
    ''' </summary>
    Private Sub UserControl_Terminate()
        Try
            disposeTridentActivexCtrl()
            If Not CamBrowser Is Nothing Then
                CamBrowser.Dispose()
            End If
            If Not blinkTimer Is Nothing Then
                blinkTimer.Dispose()
            End If
            If Not PrintFrame Is Nothing Then
                PrintFrame.Dispose()
            End If
        Catch ex As System.Exception
            HandleError("UserControl_Terminate", ex.Source, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the resource string offset from the locale name: German 100, Italian 300, French 400,
    ''' Spanish 500 and 200 for all others, so with French, resource 113 is read from ID 513.
    ''' CURR_OFFSET is accessed through its type, so one value is shared by every instance.
    ''' </summary>
    Private Sub findLocaleID()
        Dim pstrlocalStr As String
        pstrlocalStr = winAPICalls.GetLocaleString(4097)
        If InStr(pstrlocalStr, "German") > 0 Then 'german locale
            'Add 100 to Resource File strings
            OpenCamCtrlResStrings.CURR_OFFSET = 100
        ElseIf InStr(pstrlocalStr, "Spanish") > 0 Then
            OpenCamCtrlResStrings.CURR_OFFSET = 500
        ElseIf InStr(pstrlocalStr, "Italian") > 0 Then
            OpenCamCtrlResStrings.CURR_OFFSET = 300
        ElseIf InStr(pstrlocalStr, "French") > 0 Then
            OpenCamCtrlResStrings.CURR_OFFSET = 400
        Else
            OpenCamCtrlResStrings.CURR_OFFSET = 200
        End If
    End Sub

    ''' <summary>
    ''' Appends the text and a "**" separator line to the file, creating its folder first; any
    ''' failure is ignored without logging.
    ''' </summary>
    Private Sub writeInfoToFile(ByRef info As String, ByRef filePath As String)

        Try

            Dim file As System.IO.FileInfo = _
                       New System.IO.FileInfo(filePath)

            If file.Directory.Exists.Equals(False) Then
                System.IO.Directory.CreateDirectory(file.Directory.ToString)
            End If
            Dim logFile As System.IO.StreamWriter = New System.IO.StreamWriter(file.FullName, True)
            logFile.WriteLine(info)
            logFile.WriteLine("**")
            logFile.Close()
        Catch e As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The folder with a closing backslash, for file names to be appended.
    ''' </summary>
    Private Function formatFolderPath(ByVal folderStr As String) As String
        formatFolderPath = folderStr
        If (Strings.Right(folderStr, 1) <> "\") Then
            formatFolderPath = folderStr & "\"
        End If
    End Function
    Private Sub openCameraCtrl_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop

    End Sub

    Private Sub openCameraCtrl_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter
        ' Accepts every drag as a move.
        e.Effect = System.Windows.Forms.DragDropEffects.Move
    End Sub

    Private Sub setBorderColor(ByRef ipBorderColor As System.Drawing.Color)
        camBrowserBorder.BackColor = ipBorderColor
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Draws with the 2-pixel red pen created with the control.
    ''' </summary>
    Private Sub drawBorder(ByVal e As System.Windows.Forms.PaintEventArgs, ByVal xLeft As Single, ByVal yTop As Single, _
                            ByVal ipWidth As Single, ByVal ipHeight As Single)

        e.Graphics.DrawRectangle(redPen, xLeft, yTop, ipWidth, ipHeight)

    End Sub

    ''' <summary>
    ''' The live viewer and the MJPEG playback viewer get the command directly; any other current
    ''' viewer, including the browser, sends it to MPEGACCCtrl.
    ''' </summary>
    Public Sub setPTZCmd(ByVal ptzCmd As PelneMex.CommonLib.PtzCmd)
        If mCurrViewerType.Equals(TRIDENT_VIEWER_INDEX) Then
            MJPGLiveVideoCtrl.setPtzCmd(ptzCmd)
        ElseIf mCurrViewerType.Equals(PLAYBACK_VIEWER_INDEX) Then
            MJPGPlaybackCtrl.setPTZCmd(ptzCmd)
        Else
            MPEGACCCtrl.setPtzCmd(ptzCmd)
        End If
    End Sub
    Public Sub doPTZOperation()
        If mCurrViewerType.Equals(TRIDENT_VIEWER_INDEX) Then
            MJPGLiveVideoCtrl.DoPtzOperation()
        ElseIf mCurrViewerType.Equals(PLAYBACK_VIEWER_INDEX) Then
            MJPGPlaybackCtrl.doPTZOperation()
        Else
            MPEGACCCtrl.doPTZOperation()
        End If
    End Sub

    ''' <summary>
    ''' Presets are set only in live mode; MPEG and ACC use MPEGACCCtrl.
    ''' </summary>
    Public Sub setCamPreset(ByVal presetNum As Integer)
        If CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE Then
            If CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MJPEG Then
                MJPGLiveVideoCtrl.setPreset(presetNum)
            Else
                MPEGACCCtrl.setPreset(presetNum)
            End If
        End If
    End Sub

    Public Sub gotoCamPreset(ByVal presetNum As Integer)
        If CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE Then
            If CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MJPEG Then
                MJPGLiveVideoCtrl.goToPreset(presetNum)
            Else
                MPEGACCCtrl.goToPreset(presetNum)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works only with a non-empty NVR address; converting the camera index to Short raises an
    ''' error for a non-numeric index.
    ''' </summary>
    Public Sub JoystickMoved(ByVal xVal As Integer, ByVal yval As Integer)
        If mVZIPAddr.Length Then
            mVZCGICtrl.moveCamera(CType(mCamIndex, Short), xVal, yval, 0)
        End If
    End Sub

    Public Sub JoystickRotated(ByVal zVal As Integer, ByVal zSense As String)
        If mVZIPAddr.Length Then
            ' Sends the rotation direction through the CGI object, then asks the live MJPEG
            ' control to run its PTZ operation whatever viewer is current.
            mVZCGICtrl.moveCamera(CType(mCamIndex, Short), zSense, "")
            MJPGLiveVideoCtrl.DoPtzOperation()
        End If
    End Sub
    Public Sub setAlertTextVisible(ByVal isVisible As Boolean)
        MJPGLiveVideoCtrl.setAlertTextVisible(isVisible)
    End Sub

    Public Sub setAlertText(ByVal strTxt As String)
        MJPGLiveVideoCtrl.setAlertText(strTxt)
    End Sub

    Public Sub setAlertFont(ByVal alertFont As System.Drawing.Font)
        MJPGLiveVideoCtrl.setAlertFont(alertFont)
    End Sub

    ''' <summary>
    ''' Only the two MJPEG controls receive the alert text color.
    ''' </summary>
    Public Sub setAlertTextColor(ByVal alertTxtColor As System.Drawing.Color)
        MJPGLiveVideoCtrl.setAlertTextColor(alertTxtColor)
        MJPGPlaybackCtrl.setAlertTextColor(alertTxtColor)
    End Sub

    ''' <summary>
    ''' Hides the alert label and text, stops the border blinking, and calls playAlertSound with the
    ''' stop flag set to silence the sound.
    ''' </summary>
    Public Sub stopAlert()
        alertLabel.Visible = False
        setAlertTextVisible(NOT_OK_TO_SHOW)
        showBlinkBorder(NOT_OK_TO_SHOW)
        playAlertSound(NOT_OK_TO_SHOW, OK_TO_SHOW)
    End Sub

    ''' <summary>
    ''' Blinking starts only while video is showing; in every other case the timer stops and the
    ''' border is hidden.
    ''' </summary>
    Public Sub showBlinkBorder(ByVal isVisible As Boolean)

        If isVisible = OK_TO_SHOW And (SHOWING_VIDEO = True) Then
            blinkTimer.Enabled = OK_TO_SHOW
            blinkTimer.Start()
            setBorderVisible(OK_TO_SHOW)
        Else
            blinkTimer.Stop()
            blinkTimer.Enabled = NOT_OK_TO_SHOW
            setBorderVisible(NOT_OK_TO_SHOW)
        End If


    End Sub

    ''' <summary>
    ''' A custom audio file wins over the default file in the program folder's sounds subfolder;
    ''' with the stop flag set, PlaySound gets Nothing and stops instead.
    ''' </summary>
    Public Sub playAlertSound(ByVal pbLoop As Boolean, Optional ByVal pbStop As Boolean = False)
        Try
            If pbStop = False Then
                If mAlertAudioFileName <> BLANK_STR Then
                    PlaySound(mAlertAudioFileName, pbLoop)
                Else
                    PlaySound(formatFolderPath(Application.StartupPath) + ALERT_FILE, pbLoop)
                End If
            Else
                PlaySound(Nothing, NOT_OK_TO_SHOW)
            End If
        Catch ex As System.Exception
            HandleError("playAlertSound", "", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the alert picture, puts the label above the other overlays and stamps its tooltip with
    ''' resource string 113 and the current local time.
    ''' </summary>
    Public Sub showAlert()
        setAlertImage(mAlertImage)
        alertLabel.Visible = OK_TO_SHOW
        alertLabel.BringToFront()
        setAlertLblTooltip(VB6.LoadResString(OpenCamCtrlResStrings.CURR_OFFSET + 113) & Now)
    End Sub

    ''' <summary>
    ''' A path that cannot be loaded leaves the previous picture in place without any message.
    ''' </summary>
    Private Sub setAlertImage(ByVal imgPath As String)
        Try
            alertLabel.Image = New Bitmap(imgPath)
        Catch e As System.Exception
        End Try
    End Sub

    Private Function getAlertImage() As String
        getAlertImage = mAlertImage
    End Function

    ''' <summary>
    ''' Toggles the border for the BlinkBorderTimer component in the same way blinkTimer_Elapsed
    ''' does.
    ''' </summary>
    Private Sub BlinkBorderTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlinkBorderTimer.Tick
        Dim isBorderVisible As Boolean

        isBorderVisible = camBrowserBorder.Visible

        setBorderVisible(Not (isBorderVisible))

    End Sub

    Public Sub doAckAlert()
        stopAlert()
        RaiseEvent Alert_Acknowledged(Me)
    End Sub

    Private Sub setAlertLblTooltip(ByVal toolTipStr As String)
        alertToolTip.SetToolTip(alertLabel, toolTipStr)
    End Sub

    Private Sub clearToolTip()
        alertToolTip.RemoveAll()
    End Sub

    ''' <summary>
    ''' A missing file or a Nothing name both take the stop branch, so a missing alert sound is
    ''' silent rather than an error.
    ''' </summary>
    Private Sub PlaySound(ByVal pstrFileName As String, ByVal pbLoop As Boolean)
        Dim strmPlayer As System.Media.SoundPlayer

        If Not pstrFileName Is Nothing AndAlso System.IO.File.Exists(pstrFileName) Then
            strmPlayer = New System.Media.SoundPlayer(pstrFileName)
            If pbLoop Then
                strmPlayer.PlayLooping()
            Else
                strmPlayer.Play()
            End If
        Else
            strmPlayer = New System.Media.SoundPlayer
            strmPlayer.Stop()
        End If
    End Sub
    ''' <summary>
    ''' Appends one line to the versioned alert log: the NVR address, the camera index, the alert
    ''' time as given, and the local time.
    ''' </summary>
    Private Sub logAlertInfoInFile()
        Dim logInfo As String
        Dim filePath As String

        Try


            ' The file name is the log folder, " VE_Alert_Log_", the file's major version, a dot,
            ' the minor version padded to two digits, the formatted product version, and ".log";
            ' major 3 and minor 5 give "3.05" in the name.
            filePath = formatFolderPath(AppStartupPath) _
                           & ZV_ALERT_LOG_FILE & System.Diagnostics.FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart & _
                           "." & VB6.Format(System.Diagnostics.FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart, "00") & VB6.Format(Application.ProductVersion, "00") & _
              LOG_FILE_EXT


            logInfo = "Nvr:" & mNvrIPAddr & ";CamIndex:" & mCamIndex & _
                        ";Alert time-NVR:" & mAlertTime.ToString & _
                        ";Alert time-local:" & CStr(Now)

            writeInfoToFile(logInfo, filePath)
        Catch e As System.Exception
            HandleError(e.TargetSite.Name, e.Message, e.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' The alert window is stored as one minute either side, e.g. 14:37 gives start 14:36 and end
    ''' minute 38; 15:00 gives start 14:59. The day is that of the start.
    ''' </summary>
    Public Sub setAlertTime(ByVal alertTime As Date)
        ' Taking the window start from a single shifted time keeps its day, month and year
        ' consistent across midnight, e.g. 00:00 on the 5th gives a start of 23:59 on the 4th.
        Dim windowStart As Date = alertTime.AddMinutes(-1)
        mCurrAlertStartHr = windowStart.Hour
        mCurrAlertStartMin = windowStart.Minute
        mCurrAlertEndHr = alertTime.AddMinutes(1).Hour
        mCurrAlertEndMin = alertTime.AddMinutes(1).Minute
        mCurrAlertRecDay = windowStart.Day
        mCurrAlertRecMonth = windowStart.Month
        mCurrAlertRecYear = windowStart.Year

        mAlertTime = alertTime

        ' Each alert time is logged as soon as it is stored.
        logAlertInfoInFile()
    End Sub
    Private Sub alertLabel_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles alertLabel.DoubleClick
        doAckAlert()
    End Sub

    Private Sub playAlertVideo_MnuItm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles playAlertVideo_MnuItm.Click
        playBackCurrentAlertVideo()
    End Sub
    Private Sub ackAlert_MnItm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ackAlert_MnItm.Click
        doAckAlert()
    End Sub
    ''' <summary>
    ''' MJPEG stops live video and plays the recording from the window start; MPEG and ACC search
    ''' one minute either side of the window start and play through playVideo.
    ''' </summary>
    Private Sub playBackCurrentAlertVideo()
        Dim alertStartTime As Date

        If mCamCodec = PelneMex.CommonLib.VideoCodec.MJPEG Then
            MJPGLiveVideoCtrl.stopLiveVideo()
            CurrPlayerMode = PelneMex.CommonLib.PlayerMode.RecVideo
            setViewerType(PLAYBACK_VIEWER_INDEX)
            ' The end is the last second of the start minute plus two minutes: an alert at 14:37
            ' gives a start of 14:36:00 and an end of 14:38:59.
            MJPGPlaybackCtrl.setEndTime(New DateTime(mCurrAlertRecYear, mCurrAlertRecMonth, mCurrAlertRecDay, _
                                                    mCurrAlertStartHr, mCurrAlertStartMin, 59).AddMinutes(2))

            MJPGPlaybackCtrl.showVideo(mCurrAlertRecYear, mCurrAlertRecMonth, mCurrAlertRecDay, mCurrAlertStartHr, mCurrAlertStartMin, 0)
        Else
            alertStartTime = New DateTime(mCurrAlertRecYear, mCurrAlertRecMonth, mCurrAlertRecDay, mCurrAlertStartHr, mCurrAlertStartMin, 0)
            CurrPlayerMode = PelneMex.CommonLib.PlayerMode.RecVideo
            setViewerType(BELMETRA_VIEWER_INDEX)
            ' For the same 14:37 alert the search runs from 14:35:00 to 14:37:00, one minute
            ' either side of the 14:36 start, with the stored record destination.
            setSearchParams(alertStartTime.AddMinutes(-1), alertStartTime.AddMinutes(1), mPbRecordDest)
            playVideo()
        End If
    End Sub

    Private Sub blinkTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles blinkTimer.Elapsed

        Dim isBorderVisible As Boolean

        isBorderVisible = camBrowserBorder.Visible
        setBorderVisible(Not (isBorderVisible))

    End Sub
    ''' <summary>
    ''' MPEG and ACC recordings go to MPEGACCCtrl; everything else uses the MJPEG playback control,
    ''' which receives the end time before showVideo starts it at the stored start time.
    ''' </summary>
    Public Sub showVideoOnPlayback()
        If CurrPlayerMode <> PelneMex.CommonLib.PlayerMode.LIVE AndAlso (CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MPEG Or CurrVideoCodec = PelneMex.CommonLib.VideoCodec.ACC) Then
            showVideoOnBelmeTra(PelneMex.CommonLib.PlayerMode.RecVideo)
        Else
            MJPGPlaybackCtrl.Visible = True
            If PLAYBK_ENDTIME.Year() > 0 And PLAYBK_ENDTIME.Month() > 0 And PLAYBK_ENDTIME.Day() > 0 Then
                MJPGPlaybackCtrl.setEndTime(PLAYBK_ENDTIME)
            End If
            If PLAYBK_STARTTIME.Year() > 0 And PLAYBK_STARTTIME.Month() > 0 And PLAYBK_STARTTIME.Day() > 0 Then
                MJPGPlaybackCtrl.SyncPlayback = SyncPlayback
                MJPGPlaybackCtrl.showVideo(PLAYBK_STARTTIME.Year, PLAYBK_STARTTIME.Month, PLAYBK_STARTTIME.Day, _
                                            PLAYBK_STARTTIME.Hour, PLAYBK_STARTTIME.Minute, PLAYBK_STARTTIME.Second)
                SHOWING_VIDEO = True
            Else
                MessageBox.Show("Search Parameters not set", "OpenCamControl")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the start as parts and leaves the record destination unchanged; parts that form no
    ''' valid date make the DateTime constructor throw.
    ''' </summary>
    Public Sub setSearchParams(ByVal piYear As Integer, ByVal piMonth As Integer, _
                                ByVal piDay As Integer, ByVal piHour As Integer, _
                                ByVal piMin As Integer, ByVal piSec As Integer, ByVal pdtEndTime As Date)
        Dim pbStartTime As Date

        pbStartTime = New DateTime
        pbStartTime = New DateTime(piYear, piMonth, piDay, piHour, piMin, piSec)


        PLAYBK_STARTTIME = pbStartTime
        PLAYBK_ENDTIME = pdtEndTime

    End Sub

    ''' <summary>
    ''' The record destination set here is only used by MPEGACCCtrl searches.
    ''' </summary>
    Public Sub setSearchParams(ByVal pdtStartTime As Date, ByVal pdtEndTime As Date, ByVal RecordDest As String)

        PLAYBK_STARTTIME = pdtStartTime
        PLAYBK_ENDTIME = pdtEndTime
        mPbRecordDest = RecordDest
    End Sub
    ''' <summary>
    ''' Outside MPEG and ACC recordings the MJPEG playback control answers, even in live mode.
    ''' </summary>
    Public Function getCurrPlaybackTime() As Date

        If CurrPlayerMode <> PelneMex.CommonLib.PlayerMode.LIVE AndAlso (Me.CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MPEG Or Me.CurrVideoCodec = PelneMex.CommonLib.VideoCodec.ACC) Then
            Return MPEGACCCtrl.CURR_DISP_TIME
        Else
            Return MJPGPlaybackCtrl.CURR_DISP_TIME
        End If

    End Function

    ''' <summary>
    ''' MPEG and ACC recordings are stopped unconditionally; the MJPEG playback control uses the
    ''' same And-before-Or test as the other clear routines.
    ''' </summary>
    Public Sub clearPlaybackControl()
        If CurrPlayerMode <> PelneMex.CommonLib.PlayerMode.LIVE AndAlso (Me.CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MPEG Or Me.CurrVideoCodec = PelneMex.CommonLib.VideoCodec.ACC) Then
            MPEGACCCtrl.stopVideo()
        Else
            If MJPGPlaybackCtrl IsNot Nothing And SHOWING_VIDEO = True Or mCurrViewerType.Equals(PLAYBACK_VIEWER_INDEX) = True Then
                MJPGPlaybackCtrl.stopPlayback()
                SHOWING_VIDEO = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each playback control receives the offset only if it exists.
    ''' </summary>
    Public Sub setNVRTimeOffset(ByVal plOffsetInTicks As Long)
        ' Only MJPEG4 video and playback CGIs uses NVR time offset
        If Not MJPGPlaybackCtrl Is Nothing Then MJPGPlaybackCtrl.setVZTimeOffset(plOffsetInTicks)
        If Not MPEGACCCtrl Is Nothing Then MPEGACCCtrl.VZTimeOffset = plOffsetInTicks
    End Sub

    ''' <summary>
    ''' Keeps the stored end time and the MJPEG playback control in step.
    ''' </summary>
    Private Sub setPlaybackEndTime(ByVal pdtPbEndTime As Date)
        PLAYBK_ENDTIME = pdtPbEndTime
        MJPGPlaybackCtrl.setEndTime(pdtPbEndTime)
    End Sub

    Public Sub showLiveOnPlayback(ByVal bShowLive As Boolean)
        MJPGPlaybackCtrl.SHOWLIVEVIDEO = bShowLive
    End Sub

    ''' <summary>
    ''' Commands reach the MJPEG playback control only while it is the current viewer, otherwise all
    ''' go to MPEGACCCtrl; PLAY and PlayReverse also clear pause, while FastFwd and Rewind only
    ''' change speed and direction, so a paused video stays paused.
    ''' </summary>
    Public Sub issuePlaybackCommand(ByVal enumPbCmd As PelneMex.CommonLib.PlaybackCmd, ByVal rate As PelneMex.CommonLib.PlaybackSpeed)

        If mCurrViewerType.Equals(PLAYBACK_VIEWER_INDEX) Then
            Select Case enumPbCmd
                Case PelneMex.CommonLib.PlaybackCmd.None

                Case PelneMex.CommonLib.PlaybackCmd.PLAY
                    MJPGPlaybackCtrl.CURRSPEED = rate
                    MJPGPlaybackCtrl.FORWARD = True
                    MJPGPlaybackCtrl.PAUSE = False

                Case PelneMex.CommonLib.PlaybackCmd.PAUSE
                    MJPGPlaybackCtrl.PAUSE = True
                Case PelneMex.CommonLib.PlaybackCmd.StopPB
                    MJPGPlaybackCtrl.stopPlayback()

                Case PelneMex.CommonLib.PlaybackCmd.FastFwd
                    MJPGPlaybackCtrl.CURRSPEED = rate
                    MJPGPlaybackCtrl.FORWARD = True

                Case PelneMex.CommonLib.PlaybackCmd.Rewind
                    MJPGPlaybackCtrl.CURRSPEED = rate
                    MJPGPlaybackCtrl.FORWARD = False

                Case PelneMex.CommonLib.PlaybackCmd.PlayReverse
                    MJPGPlaybackCtrl.CURRSPEED = rate
                    MJPGPlaybackCtrl.FORWARD = False
                    MJPGPlaybackCtrl.PAUSE = False

                Case PelneMex.CommonLib.PlaybackCmd.Search
                    MJPGPlaybackCtrl.CURRSPEED = rate
            End Select
        Else
            MPEGACCCtrl.issuePlaybackCommand(enumPbCmd, rate)
        End If
    End Sub

    ''' <summary>
    ''' Ignored in live mode; MJPEG raises a flag for the playback control to act on, while MPEG and
    ''' ACC step at once.
    ''' </summary>
    Public Sub showNextFrame()
        If Not CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE Then
            If CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MJPEG Then
                MJPGPlaybackCtrl.ShowNextFrame = True

            Else
                MPEGACCCtrl.ShowNextFrame()
            End If
        End If
    End Sub
    Public Sub showNextSecond()
        If Not CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE Then
            If CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MJPEG Then
                MJPGPlaybackCtrl.CANDISPSEC = True

            Else
                MPEGACCCtrl.ShowNextSecond()
            End If
        End If
    End Sub
#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' The playback control's PbThread_End event is answered by stopping its playback.
    ''' </summary>
    Private Sub PlaybackCtrl_PbThread_End() Handles MJPGPlaybackCtrl.PbThread_End
        MJPGPlaybackCtrl.stopPlayback()

    End Sub

    ''' <summary>
    ''' The LIVE button clears playback and sets LIVE mode before setViewerType, so the overlays
    ''' come back, and then starts live video; Print is handled here and other buttons go to the
    ''' host.
    ''' </summary>
    Private Sub PlaybackCtrl_Button_MouseDown(ByVal sender As System.Object, ByVal enumBtnType As PelneMex.CommonLib.BtnType, ByVal e As System.Windows.Forms.MouseEventArgs) _
                                                    Handles MJPGPlaybackCtrl.Button_MouseDown
        Dim switchToLive As Boolean = False
        If enumBtnType.Equals(PelneMex.CommonLib.BtnType.LIVE) Then
            clearPlaybackControl()
            CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE
            setViewerType(TRIDENT_VIEWER_INDEX)

            showVideoOnMJPGActivex()
            switchToLive = True

        ElseIf enumBtnType.Equals(PelneMex.CommonLib.BtnType.Print) Then
            printContents()
        Else
            RaiseEvent ButtonMouseDown(Me, enumBtnType, e)
        End If
    End Sub

    ''' <summary>
    ''' When per-second events are on, the MJPEG control's FIN_DISP_SEC flag is reset after each
    ''' raised event.
    ''' </summary>
    Private Sub PlaybackCtrl_FinDisplayingSec(ByVal sender As Object, ByVal value1 As Boolean) Handles MJPGPlaybackCtrl.FinDisplayingSec

        RaiseEvent PlaybackFinishedDisplayingSec(Me, MJPGPlaybackCtrl.CURR_DISP_TIME)
        If mRaiseEventForEverySecond Then MJPGPlaybackCtrl.FIN_DISP_SEC = False

    End Sub

    Private Sub MPEGACCCtrl_FinDisplayingSec(ByVal sender As Object, ByVal Timestamp As Date) Handles MPEGACCCtrl.FinDisplayingSec
        RaiseEvent PlaybackFinishedDisplayingSec(Me, MPEGACCCtrl.CURR_DISP_TIME)
    End Sub

    ''' <summary>
    ''' The search URL is opened through the shell; ShellExecute returns 32 or less on failure,
    ''' which shows resource message 112.
    ''' </summary>
    Private Sub launchIEWithSearchURL()
        Dim lngHWnd As Integer

        Dim retVal As Integer

        Try
            lngHWnd = Me.Handle.ToInt32
            retVal = winAPICalls.ShellExecute(CInt(lngHWnd), "Open", mCurrAlertSearchVideoURL, 1, 1, 1)

            If retVal >= 0 And retVal <= 32 Then
                MessageBox.Show(VB6.LoadResString(OpenCamCtrlResStrings.CURR_OFFSET + 112))
            End If

        Catch e As System.Exception
            HandleError(e.TargetSite.Name, e.Message, e.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' MPEGACCCtrl gets only the back color; the two MJPEG controls also color their status labels.
    ''' </summary>
    Public Sub setVideoCtrlBackColor(ByVal pColor As System.Drawing.Color)
        MJPGLiveVideoCtrl.BackColor = pColor
        MJPGLiveVideoCtrl.StatusLblBackColor = pColor
        MJPGPlaybackCtrl.BackColor = pColor
        MJPGPlaybackCtrl.StatusLblBackColor = pColor
        MPEGACCCtrl.BackColor = pColor
    End Sub
    ''' <summary>
    ''' InstantPlayback switches to the playback viewer and may start a live thumbnail before
    ''' telling the host; PANIC replays the recording around the NVR's current time; Print is
    ''' handled here and other buttons go to the host.
    ''' </summary>
    Private Sub LiveVideoControl_Button_MouseDown(ByVal sender As Object, ByVal enumBtnType As PelneMex.CommonLib.BtnType, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MJPGLiveVideoCtrl.ButtonMouseDown
        Dim strTime As String
        Dim dtAlertTime As Date
        Dim bShowLive As Boolean
        Dim bSucc As Boolean
        Try
            If (enumBtnType.Equals(PelneMex.CommonLib.BtnType.InstantPlayback)) Then 'PLAYBACK
                setViewerType(PLAYBACK_VIEWER_INDEX)
                CurrPlayerMode = PelneMex.CommonLib.PlayerMode.RecVideo
                bShowLive = MJPGPlaybackCtrl.SHOWLIVEVIDEO
                If bShowLive.Equals(True) Then MJPGPlaybackCtrl.startLiveVideoInThumbnail()
                RaiseEvent ButtonMouseDown(Me, PelneMex.CommonLib.BtnType.InstantPlayback, e)
            ElseIf (enumBtnType.Equals(PelneMex.CommonLib.BtnType.FISHEYE)) Then
                RaiseEvent ButtonMouseDown(Me, PelneMex.CommonLib.BtnType.FISHEYE, e)
            ElseIf (enumBtnType.Equals(PelneMex.CommonLib.BtnType.PANIC)) Then
                ' A reply that does not parse as a date throws a FormatException, which is caught
                ' below without a message, so the panic replay does not start.
                strTime = mVZCGICtrl.getZerverTime(0)
                If strTime IsNot Nothing And Len(strTime) <> 0 Then
                    ' The replay starts at the minute before the server time and ends two minutes
                    ' after that point: a server time of 10:05:30 gives 10:04:00 to 10:06:30.
                    dtAlertTime = Date.Parse(strTime).AddMinutes(-1)
                    setSearchParams(dtAlertTime.Year, dtAlertTime.Month, dtAlertTime.Day, _
                                    dtAlertTime.Hour, dtAlertTime.Minute, 0, _
                                    dtAlertTime.AddMinutes(2))
                    CurrPlayerMode = PelneMex.CommonLib.PlayerMode.RecVideo
                    setViewerType(PLAYBACK_VIEWER_INDEX)
                    playVideo()
                    bSucc = True
                End If
            ElseIf enumBtnType.Equals(PelneMex.CommonLib.BtnType.Print) Then
                printContents()

            Else
                RaiseEvent ButtonMouseDown(Me, enumBtnType, e)
            End If
        Catch e1 As FormatException
        Catch ex As System.Exception
            ' Other errors are logged with the name of the failing method.
            HandleError(ex.TargetSite.Name, ex.Message, ex.StackTrace)
        End Try
    End Sub


    Private Sub LiveVideoControl_MJPGControl_MouseDown(ByVal sender As Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles MJPGLiveVideoCtrl.MJPGControl_MouseDown
        RaiseEvent VideoControl_MouseDown(Me, e)

    End Sub

    Private Sub MJPGPlaybackCtrl_StreamingPbControl_MouseDown(ByVal sender As Object, _
                             ByVal e As System.EventArgs) _
                             Handles MJPGPlaybackCtrl.StreamingPbControl_MouseDown
        RaiseEvent VideoControl_MouseDown(Me, e)

    End Sub

    Private Sub MPEGACCCtrl_MouseDown(ByVal sender As Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles MPEGACCCtrl.BelmeTraControl_MouseDown
        RaiseEvent VideoControl_MouseDown(Me, e)

    End Sub

    ''' <summary>
    ''' Builds a new print form each time, captioned with the camera name, the mode and the frame
    ''' time, and replaces any earlier form reference; a mode outside these three cases leaves the
    ''' previous form to be shown again.
    ''' </summary>
    Private Sub showPrintForm(ByVal bmpFrame As Bitmap, ByVal dtCurrDispTime As Date)

        Select Case CurrPlayerMode
            Case PelneMex.CommonLib.PlayerMode.LIVE
                PrintFrame = New frmPrintFrame(bmpFrame, APPL_ICON, CAM_NAME & "(LIVE), " & dtCurrDispTime.ToString)
            Case PelneMex.CommonLib.PlayerMode.RecVideo
                PrintFrame = New frmPrintFrame(bmpFrame, APPL_ICON, CAM_NAME & "(RECORDED), " & dtCurrDispTime.ToString)
            Case PelneMex.CommonLib.PlayerMode.FromFile
                PrintFrame = New frmPrintFrame(bmpFrame, APPL_ICON, CAM_NAME & "(FROM FILE), " & dtCurrDispTime.ToString)
        End Select

        PrintFrame.Show()

    End Sub

    ''' <summary>
    ''' Hides all the status overlays while the pointer is over the live video; the saved b…Visible
    ''' flags are not touched.
    ''' </summary>
    Private Sub LiveVideoControl_MJPGControl_MouseEnter(ByVal sender As Object, _
                                                        ByVal e As System.EventArgs) Handles MJPGLiveVideoCtrl.MJPGControl_MouseEnter

        PanelcurrTimeTxt.Visible = NOT_OK_TO_SHOW
        currRecStatus_Txt.Visible = NOT_OK_TO_SHOW
        recStatus_Pic.Visible = NOT_OK_TO_SHOW
        currLocalRecStatus_Txt.Visible = NOT_OK_TO_SHOW
        lockStat_Pic.Visible = NOT_OK_TO_SHOW

    End Sub

    ''' <summary>
    ''' Restores only the overlays whose saved flag is set; overlays hidden by the caller stay
    ''' hidden.
    ''' </summary>
    Private Sub LiveVideoControl_MJPGControl_MouseLeave(ByVal sender As Object, _
                                                        ByVal e As System.EventArgs) Handles MJPGLiveVideoCtrl.MJPGControl_MouseLeave

        If bTimeVisible.Equals(OK_TO_SHOW) Then
            PanelcurrTimeTxt.Visible = OK_TO_SHOW
        End If
        If bRecStatVisible.Equals(OK_TO_SHOW) Then
            currRecStatus_Txt.Visible = OK_TO_SHOW
        End If
        If bRecStatPicVisible.Equals(OK_TO_SHOW) Then
            recStatus_Pic.Visible = OK_TO_SHOW
        End If
        If bLocalRecStatVisible.Equals(OK_TO_SHOW) Then
            currLocalRecStatus_Txt.Visible = OK_TO_SHOW
        End If
        If bLockStatVisible.Equals(OK_TO_SHOW) Then
            lockStat_Pic.Visible = OK_TO_SHOW
        End If
    End Sub


#End Region

#Region "New Methods"

    ''' <summary>
    ''' The MJPEG playback control always receives True for its four middle options, and MPEGACCCtrl
    ''' always receives False for search, instant playback and fisheye.
    ''' </summary>
    Public Sub showButtons(ByVal bToolBar As Boolean, ByVal bFullScreen As Boolean, _
                            ByVal bSearchPbControl As Boolean, _
                            ByVal bPanic As Boolean, _
                            ByVal bInstPlayback As Boolean, _
                            ByVal bFishEye As Boolean, _
                            Optional ByVal bPTZButtons As Boolean = True, _
                            Optional ByVal bShowPbSearchTime As Boolean = False, _
                            Optional ByVal bPrint As Boolean = False)

        MJPGLiveVideoCtrl.showToolBarButtons(bToolBar, bFullScreen, bSearchPbControl, _
                             bPanic, bInstPlayback, bFishEye, bPTZButtons, bPrint)

        MJPGPlaybackCtrl.showButtons(bToolBar, bShowPbSearchTime, True, True, True, True, bPrint)

        MPEGACCCtrl.showToolBarButtons(bToolBar, bFullScreen, False, bPanic, False, False, bPTZButtons, bPrint)


    End Sub

    ''' <summary>
    ''' Returns the current frame of the active viewer; ACC, and any error, return Nothing, and
    ''' errors are logged under the module name.
    ''' </summary>
    Public Function getCurrentDispFrame() As System.Drawing.Bitmap
        Dim bmpCurrFrame As Bitmap
        Dim dtCurrTime As Date
        Dim pbCurrTime As Date


        Try
            Select Case CurrVideoCodec
                Case PelneMex.CommonLib.VideoCodec.MJPEG
                    If CurrPlayerMode = PelneMex.CommonLib.PlayerMode.LIVE Then
                        dtCurrTime = Date.Now
                        bmpCurrFrame = MJPGLiveVideoCtrl.getCurrentDispFrame(dtCurrTime)
                    Else
                        bmpCurrFrame = MJPGPlaybackCtrl.getCurrentDispFrame(pbCurrTime)
                    End If

                Case PelneMex.CommonLib.VideoCodec.MPEG
                    dtCurrTime = Date.Now
                    bmpCurrFrame = MPEGACCCtrl.getCurrentDispFrame(dtCurrTime)
            End Select

        Catch ex As System.Exception
            PelneMex.CommonLib.logError(MODULE_NAME, "getCurrentDispFrame", ex)

        End Try

        Return bmpCurrFrame
    End Function

    ''' <summary>
    ''' Selecting also sets the border to blue; deselecting only hides the border, so the color
    ''' stays blue for later use.
    ''' </summary>
    Public Sub showPlayerSelection(ByVal bSelect As Boolean)
        If bSelect = True Then
            BORDER_COLOR = Color.Blue
        End If

        setBorderVisible(bSelect)
        If CurrVideoCodec = PelneMex.CommonLib.VideoCodec.MJPEG Then
            MJPGPlaybackCtrl.SELECTED = bSelect
        End If

    End Sub

    Private Sub DoFetchSpeedTest(ByVal bFetchTest As Boolean)
        MJPGLiveVideoCtrl.FetchSpeedTest = bFetchTest
    End Sub

    Private Sub DoDispSpeedTest(ByVal bDispTest As Boolean)

        MJPGLiveVideoCtrl.DispSpeedTest = bDispTest
    End Sub


    ''' <summary>
    ''' Sets how many times the live MJPEG control retries a lost connection before raising
    ''' RetryLimitReached.
    ''' </summary>
    Public Sub setLiveVideoConnAttempts(ByVal piMaxAttempts As Integer)
        MJPGLiveVideoCtrl.TotalReconnAttempts = piMaxAttempts
    End Sub

    ''' <summary>
    ''' When the retry limit is reached, live video is stopped.
    ''' </summary>
    Private Sub LiveVideoControl_Retry_LimitReached() Handles MJPGLiveVideoCtrl.RetryLimitReached
        MJPGLiveVideoCtrl.stopLiveVideo()
    End Sub

    ''' <summary>
    ''' Only Print and FISHEYE are acted on; other MPEGACCCtrl buttons do not reach the host.
    ''' </summary>
    Private Sub MPEGACCCtrl_ButtonMouseDown(ByVal sender As System.Object, ByVal enumBtnType As PelneMex.CommonLib.BtnType, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MPEGACCCtrl.ButtonMouseDown
        If enumBtnType.Equals(PelneMex.CommonLib.BtnType.Print) Then
            printContents()

        ElseIf enumBtnType.Equals(PelneMex.CommonLib.BtnType.FISHEYE) Then
            RaiseEvent ButtonMouseDown(Me, PelneMex.CommonLib.BtnType.FISHEYE, e)
        End If

    End Sub

    ''' <summary>
    ''' Formats "function--", resource string 102, the error number, resource string 103 and the
    ''' description into one line and logs it under the module name; if that fails, a message box
    ''' shows the failure instead.
    ''' </summary>
    Private Sub HandleError(ByVal fnName As String, ByVal errNum As String, ByVal errDesc As String)
        Dim strMessage As String
        Dim st As StackTrace
        Dim sf As StackFrame
        Dim sf1 As StackFrame

        Try
            'create a StackTrace object for the current thread
            st = New StackTrace(0, True)

            'class StackTrace contains information on StackFrames 
            'ordered by the last-in first-out (LIFO) principal

            'Retrieve StackFrame objects using the GetFrame method
            sf = st.GetFrame(1)
            sf1 = st.GetFrame(2)

            strMessage = fnName & "--" & _
                                VB6.LoadResString(OpenCamCtrlResStrings.CURR_OFFSET + 102) & _
                                errNum & _
                                VB6.LoadResString(OpenCamCtrlResStrings.CURR_OFFSET + 103) & _
                                errDesc

            PelneMex.CommonLib.logError(MODULE_NAME, fnName, strMessage)
        Catch ex As Exception
            ' This is the only place where an error reaches the user directly.
            MessageBox.Show(ex.Message, fnName)
        End Try

    End Sub

    ''' <summary>
    ''' The one-argument form names the calling method and takes the error number from Err.
    ''' </summary>
    Private Sub HandleError(ByVal errDesc As String)
        ' Frame 1 is the method that called this overload, and Err holds the error number VB
        ' records when a Catch block is entered.
        HandleError(New StackFrame(1).GetMethod().Name, CStr(Err.Number), errDesc)
    End Sub

    ''' <summary>
    ''' Runs on a pool thread every second; the clock is only advanced once its text is non-empty,
    ''' so the first tick after startTimer shows the freshly read time unchanged and later ticks add
    ''' one second each.
    ''' </summary>
    Private Sub currNvrTime_Timer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles currNvrTime_Timer.Elapsed
        Try
            If mTotalSecondsElapsed = TIME_UPDATE_INTERAL Then
                updateTimeFromNvr()
                mTotalSecondsElapsed = 0.0
            End If
            If currTime_Txt.Text.Length > 0 Then
                mCurrNvrTime = mCurrNvrTime.AddSeconds(1)
                mTotalSecondsElapsed = CType(mTotalSecondsElapsed + 1, Short)
            End If
            If PanelcurrTimeTxt.Visible = True And NVR_IPADDR <> BLANK_STR Then
                currTime_Txt.Text = mCurrNvrTime.ToString
            Else : currTime_Txt.Text = BLANK_STR
            End If
        Catch ex As System.Exception
            stopTimer()
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Layout for GlobalMemoryStatusEx: two 4-byte integers and seven 8-byte counters, 64 bytes in
    ''' all.
    ''' </summary>
    Structure MEMORYSTATUSEX
        Public dwLength As Integer
        Public dwMemoryLoad As Integer
        Public ullTotalPhys As UInt64
        Public ullAvailPhys As UInt64
        Public ullTotalPageFile As UInt64
        Public ullAvailPageFile As UInt64
        Public ullTotalVirtual As UInt64
        Public ullAvailVirtual As UInt64
        Public ullAvailExtendedVirtual As UInt64
    End Structure

    ''' <summary>
    ''' Fills the structure with the current memory figures and returns False on failure.
    ''' </summary>
    <DllImport("kernel32.dll", SetLastError:=True, CharSet:=CharSet.Ansi)> _
    Private Shared Function GlobalMemoryStatusEx(ByRef lpBuffer As MEMORYSTATUSEX) As Boolean
    End Function

    Private Function GetTotalMemory() As UInt64
        Dim Succeeded As Boolean
        Dim M As New MEMORYSTATUSEX
        ' The API requires the structure size before the call; 64 matches the layout above.
        M.dwLength = 64
        Succeeded = GlobalMemoryStatusEx(M)
        Return M.ullTotalPhys
    End Function

    ''' <summary>
    ''' Returns bytes of available physical memory; if the call fails the field stays 0, which makes
    ''' playVideo report high memory usage.
    ''' </summary>
    Private Function GetAvailMemory() As UInt64
        Dim Succeeded As Boolean
        Dim M As New MEMORYSTATUSEX
        M.dwLength = 64
        Succeeded = GlobalMemoryStatusEx(M)
        Return M.ullAvailPhys
    End Function


    ''' <summary>
    ''' Rounds available over total as a percentage: 2 GB free of 8 GB gives 25; a total of 0 makes
    ''' the conversion fail.
    ''' </summary>
    Private Function GetAvailMemoryPercentage() As Integer
        Return Convert.ToInt32((GetAvailMemory() * 100) / GetTotalMemory())
    End Function
End Class
