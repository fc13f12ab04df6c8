Imports NvrStandIn
Imports TridentVZGenericCGICtrl
Imports Xunit

Public Class TridentVZGenericCGICtrlTests
    <Fact>
    Public Sub SetCamUniqueIDSetsTheCamerasPropertyOnTheNvr()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start()
            Dim cgi As New TridentGenericCGICls(nvr.Address)
            cgi.USERNAME = "admin"
            cgi.PASSWORD = "pw"
            ' The value is stored under camUniqueID for camera 2. Camera 9 does not exist, so that
            ' call returns False.
            Assert.True(cgi.setCamUniqueID("2", "GATE-7", 0S))
            Assert.Equal("GATE-7", nvr.Camera(2).Settings("camUniqueID"))
            Assert.False(cgi.setCamUniqueID("9", "NONE", 0S))
            cgi.ENCRYPTED = True   ' its own protocol: https, which this NVR does not answer
            ' The failed https call leaves the earlier value in place.
            Assert.False(cgi.setCamUniqueID("2", "GATE-8", 0S))
            Assert.Equal("GATE-7", nvr.Camera(2).Settings("camUniqueID"))
        End Using
    End Sub
End Class
