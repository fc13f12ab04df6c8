' Sends camera-property requests to a CGI endpoint on the server address held by the base control,
' using its inherited request helper. ENCRYPTED picks the URL scheme for requests built after it
' is set.
Imports System.ComponentModel
Imports JaldeVan

Public Class TridentGenericCGICls

    Inherits VZCGIControl

    Private PROTOCOL As String
    ''' <summary>
    ''' Setting this switches PROTOCOL between https and http.
    ''' </summary>
    <CategoryAttribute("Custom")> <Description("Get/Set the type of communication mode")> Public Property ENCRYPTED As Boolean
        Set(value As Boolean)
            bEncrypted = value
            If bEncrypted.Equals(True) Then
                PROTOCOL = "https://"
            Else
                PROTOCOL = "http://"
            End If
        End Set
        Get
            Return bEncrypted
        End Get
    End Property

    Private bEncrypted As Boolean

    Sub New(pZerverIP As String)
        MyBase.new(pZerverIP)
        ' Starts on http, which matches bEncrypted's default of False.
        PROTOCOL = "http://"
    End Sub


    Public Function setCamUniqueID(ByVal psicamIndex As String, ByVal psiUniqueID As String, ByVal psiClientType As Int16) As Boolean
        Dim sZQueryString As String
        ' For example, camIndex "2", ID "abc" and clientType 1 end in
        ' "?camIndex=2&propertyName=camUniqueID&propertyValue=abc&clientType=1".
        sZQueryString = PROTOCOL & NVRIP & "/vz-cgi/setGenericCameraProperty?camIndex=" & psicamIndex & "&propertyName=camUniqueID" & "&propertyValue=" & psiUniqueID & "&clientType=" & psiClientType
        Return makeHttpRequest(sZQueryString)
    End Function

End Class
