Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Threading
Imports JaldeVan
Imports Mivibex.Controls
Imports Mivibex.Lib
Imports NvrStandIn
Imports Xunit

Public Class JaldeVanTests
    ''' <summary>
    ''' Turns the shared protocol flag off before the control is built, so controls made here talk
    ''' plain http. The password can be overridden to test a failed login.
    ''' </summary>
    Private Shared Function Connect(ByVal nvr As NvrServer, Optional ByVal password As String = "pw") As VZCGIControl
        PelneMex.CommonLib.Encrypted(False)
        Dim cgi As New VZCGIControl(nvr.Address)
        cgi.USERNAME = "admin"
        cgi.PASSWORD = password
        Return cgi
    End Function

    ''' <summary>
    ''' Exposes getLiveJpegImage through a public method, so the tests can read one live frame.
    ''' </summary>
    Private Class LiveCgi
        Inherits VZCGIControl
        Public Sub New(ByVal address As String)
            MyBase.New(address)
            USERNAME = "admin"
            PASSWORD = "pw"
        End Sub
        Public Function LiveImage(ByVal camIndex As Integer) As Image
            Return getLiveJpegImage(camIndex)
        End Function
    End Class

    ''' <summary>Answers one request with a live MJPEG stream that ends after body, as when the NVR goes down; its address.</summary>
    Private Shared Function EndingStream(ByVal body As String) As String
        ' Port 0 lets the system choose a free port, and the function reads that port back from
        ' LocalEndpoint for the returned address.
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim t As New Thread(Sub()
                                Using c = l.AcceptTcpClient(), s = c.GetStream()
                                    Dim r As New StreamReader(s)
                                    ' Reads request header lines until the blank line that ends
                                    ' them. It then sends a multipart reply with no length and
                                    ' closes the connection, so the client sees the stream end
                                    ' right after body.
                                    While r.ReadLine() <> ""
                                    End While
                                    Dim b = System.Text.Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Type: multipart/x-mixed-replace; boundary=myboundary" & vbCrLf & vbCrLf & body)
                                    s.Write(b, 0, b.Length)
                                End Using
                                ' The listener stops after its one client, so only a single
                                ' request is answered.
                                l.Stop()
                            End Sub)
        ' A background thread cannot keep the test process alive if no client ever connects.
        t.IsBackground = True
        t.Start()
        Return "127.0.0.1:" & CType(l.LocalEndpoint, IPEndPoint).Port
    End Function

    Private Shared Function CamLines(ByVal cgi As VZCGIControl) As String()
        ' The camera list has one line per camera separated by line feeds. Empty entries are
        ' dropped, so a trailing newline is not counted as a camera.
        Return cgi.getCamList().Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub CameraControlMovesAndLocksTheCameraOnTheNvr()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start()
            Dim cgi = Connect(nvr)
            Dim cam = nvr.Camera(0)
            ' This overload answers "True", while the coordinate calls below answer "TRUE". Each
            ' assertion spells the result as that call returns it.
            Assert.Equal("True", cgi.moveCamera(0S, "", "LEFT"))
            cgi.moveCamera(0S, "ZIN", "")
            ' The expected pan and tilt are the click's offsets from the centre with their signs
            ' reversed: 50 - 55 = -5 and 50 - 45 = 5.
            Assert.Equal("TRUE", cgi.moveCamera(0S, 55, 45, 1S))   ' a point right of and above the centre (50, 50) of the picture
            Assert.Equal(New Integer() {-5, 5, 2}, New Integer() {cam.Pan, cam.Tilt, cam.Zoom})
            ' Absolute coordinates set pan, tilt and zoom directly.
            Assert.Equal("TRUE", cgi.moveCameraToCoord(0S, 30, 10, 4, 1S))
            Assert.Equal(New Integer() {30, 10, 4}, New Integer() {cam.Pan, cam.Tilt, cam.Zoom})
            Assert.True(cgi.setAxisMoveSpeed(0, "pan", 70))
            Assert.Equal("70", cgi.getAxisMoveSpeed(0, "pan"))
            ' Speed -1 leaves the speed set just before, so the camera moves at 70.
            Assert.True(cgi.startAxisMove(0, "right", -1))
            Assert.Equal(70, cam.MoveSpeed)
            Assert.True(cgi.stopAxisMove(0))
            ' Moving right between the start and stop calls raised pan above the 30 set earlier.
            Assert.True(cam.Pan > 30)
            cam.Presets(2) = New Integer() {1, 2, 3}
            Assert.True(cgi.goToPreset(0, 2))
            Assert.Equal(New Integer() {1, 2, 3}, New Integer() {cam.Pan, cam.Tilt, cam.Zoom})
            ' Preset 5 was never stored, so the call fails.
            Assert.False(cgi.goToPreset(0, 5))
            Assert.Equal("TRUE", cgi.cameraLockOut(0S, 1S, 1S))
            Assert.True(cam.LockedOut)
            Assert.Equal("False", cgi.moveCamera(1S, "", "LEFT"))   ' camera 2 has no PTZ
        End Using
    End Sub

    <Fact>
    Public Sub RecordingSettingsChangeWhatTheCameraListReports()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start()
            Dim cgi = Connect(nvr)
            Dim cam = nvr.Camera(1)
            ' Stopping recording, then motion recording, then continuous-plus-motion recording
            ' leaves both recording flags on.
            Assert.Equal("TRUE", cgi.stopRecording(1S, 1S))
            Assert.False(cam.Recording)
            Assert.Equal("TRUE", cgi.startCamMDRecording(1S))
            Assert.True(cam.MotionRecording)
            Assert.Equal("TRUE", cgi.startContinuousMDRecording(1S, 1S))
            Assert.True(cam.Recording And cam.MotionRecording)
            Assert.True(cgi.setFrameRate(1S, 10S))
            Assert.True(cgi.setFrameRate(1S, 0S, 12S, 3S))
            Assert.Equal("TRUE", cgi.setRecordingResolution(1S, 2S, 1S))
            Assert.Equal("TRUE", cgi.setAlertRecordingRes(1S, 0S, 1S))
            Assert.Equal("TRUE", cgi.setPresetRestoreTime(1S, 30S, 1S))
            Dim f = CamLines(cgi)(1).Split("|"c)
            ' The fields compared are record mode and flag, resolution, motion flag, frame rate,
            ' preset restore time, alert frame rate and alert resolution. They carry the values
            ' set above: 2, 10, 30, 12 and 0.
            Assert.Equal(New String() {"MD", "RECYES", "2", "MOTIONYES", "10", "30", "12", "0"}, New String() {f(4), f(5), f(6), f(11), f(12), f(20), f(21), f(22)})
            ' Camera 3 was never addressed, yet it holds the alert frame rate of 12 set through
            ' camera 1.
            Assert.Equal("12", nvr.Camera(3).Settings("alertRecordFPS"))   ' allCams
            Assert.Equal("TRUE", cgi.startRecording(1S, 1S))
            ' startRecording switches the mode field from MD to CONT.
            Assert.Equal("CONT", CamLines(cgi)(1).Split("|"c)(4))
        End Using
    End Sub

    <Fact>
    Public Sub UrlsFollowTheProtocolAndReachTheNvr()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start()
            Dim cgi = Connect(nvr)
            ' A control built while the shared flag is on produces an https URL. The flag is
            ' turned off again right after, so the remaining calls here use http.
            PelneMex.CommonLib.Encrypted(True)
            Assert.Equal("https://" & nvr.Address & "/vz-cgi/livemjpg?camIndex=2&viewFR=5&UID=77", New VZCGIControl(nvr.Address).getLiveMjpgUrl(2S, 5S, "77"))
            PelneMex.CommonLib.Encrypted(False)
            ' Two minutes before the NVR's clock lies within its recordings, so the snapshot URL
            ' returns a frame that is 352 pixels wide.
            Dim t As DateTime = nvr.Now.AddMinutes(-2)
            Dim url = cgi.getSnapshotUrl(1S, CShort(t.Year), CShort(t.Month), CShort(t.Day), CShort(t.Hour), CShort(t.Minute), CShort(t.Second))
            Assert.StartsWith("http://" & nvr.Address & "/vz-cgi/snapshot?camIndex=1&year=", url)
            ' The URL is fetched directly with the same credentials, which shows that it reaches
            ' the NVR as built.
            Using wc As New WebClient()
                wc.Credentials = New NetworkCredential("admin", "pw")
                Using img = Image.FromStream(New MemoryStream(wc.DownloadData(url)))
                    Assert.Equal(352, img.Width)
                End Using
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub EncryptedCallsAndUrlsGoOverHttpsWhateverTheSharedProtocol()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start()
            Dim cgi = Connect(nvr)
            ' The control's own ENCRYPTED flag makes its calls and URLs use https at the NVR's
            ' https address, even though Connect turned the shared flag off.
            cgi.NVRIP = nvr.HttpsAddress
            cgi.ENCRYPTED = True
            Assert.Equal("https://" & nvr.HttpsAddress & "/vz-cgi/livemjpg?camIndex=2&viewFR=5&UID=77", cgi.getLiveMjpgUrl(2S, 5S, "77"))
            Assert.StartsWith("NvrStandIn", cgi.getVersion())
            Assert.True(cgi.setFrameRate(1S, 10S))
            Assert.Equal(10, nvr.Camera(1).FrameRate)
            Assert.NotNull(cgi.getCurrentSnapshot(1))
        End Using
    End Sub

    <Fact>
    Public Sub QueriesAnswerFromTheNvrAndFailWithAWrongPassword()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start()
            Dim cgi = Connect(nvr)
            Assert.True(Math.Abs((DateTime.Parse(cgi.getZerverTime(0S)) - nvr.Now).TotalSeconds) < 5)
            Assert.StartsWith("NvrStandIn", cgi.getVersion())
            ' The RTSP port is the NVR's base port plus the camera index; here that is base + 1
            ' for camera 1.
            Assert.Equal("SUCCESS: rtsp://127.0.0.1:" & (nvr.RtspBasePort + 1) & "/camera1.sdp", cgi.getLiveViewRTSP_URL(1))
            Assert.Equal("TRUE", cgi.doCameraUserAuth())
            Assert.True(cgi.isUserAdmin())
            Dim t As DateTime = nvr.Now.AddMinutes(-30)
            ' The first recording found from 30 minutes ago comes back at that minute with seconds
            ' 00.
            Assert.Equal(t.ToString("yyyy-MM-dd HH:mm:00"), cgi.findFirstRecording(0S, CShort(t.Month), CShort(t.Day), t.Year, CShort(t.Hour), CShort(t.Minute), 23S, 59S))
            Assert.Equal(4, CamLines(cgi).Length)
            ' Only the first seven fields of camera 0's line are compared.
            Assert.Equal("Camera 1|0|StandIn|Model0|CONT|RECYES|1", String.Join("|", CamLines(cgi)(0).Split("|"c), 0, 7))

            Dim wrong = Connect(nvr, "nope")
            Assert.StartsWith("FAILURE", wrong.doCameraUserAuth())
            Assert.False(wrong.isUserAdmin())
        End Using
        ' A password holding & and + must reach the NVR unchanged, so the login still succeeds.
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "p&w+1").Start()
            Assert.True(Connect(nvr, "p&w+1").isUserAdmin())
        End Using
    End Sub

    <Fact>
    Public Sub LiveImageIsTheCamerasFrameAndItsStreamIsClosed()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start()
            PelneMex.CommonLib.Encrypted(False)
            Using img = New LiveCgi(nvr.Address).LiveImage(0)
                Assert.Equal(New Size(352, 240), img.Size)
            End Using
            ' Polls up to 100 times at 50 ms, about 5 seconds, for the NVR to drop the live
            ' stream's UID.
            For i = 1 To 100
                If nvr.LiveUids.IsEmpty Then Exit For
                Thread.Sleep(50)
            Next
            Assert.Empty(nvr.LiveUids)   ' the NVR's stream ended with the call
        End Using
    End Sub

    <Fact>
    Public Sub LiveImageOfAStreamThatEndsBeforeItsFrameIsNothing()
        Dim part = "--myboundary" & vbCrLf & "Content-Type: image/jpeg" & vbCrLf
        ' One body ends inside the part's headers. The other promises 5000 bytes but sends only
        ' 100. Both must give Nothing.
        For Each body In New String() {part, part & "Content-Length: 5000" & vbCrLf & vbCrLf & New String("x"c, 100)}
            PelneMex.CommonLib.Encrypted(False)
            Dim cgi As New LiveCgi(EndingStream(body))
            ' The read runs on a task with a 10-second wait, so a read that hangs fails the test
            ' instead of blocking it.
            Dim read = Tasks.Task.Run(Function() cgi.LiveImage(0))
            Assert.True(read.Wait(10000))
            Assert.Null(read.Result)
        Next
    End Sub

    <Fact>
    Public Sub SnapshotsAreTheCamerasFramesOfNowAndOfARecordedTime()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start()
            Dim cgi = Connect(nvr)
            Using img = cgi.getCurrentSnapshot(1)
                Assert.Equal(New Size(352, 240), img.Size)
            End Using
            ' A frame from a minute ago exists, but one an hour ahead does not, and camera 9 has
            ' none.
            Assert.NotNull(cgi.getSnapshot(1, nvr.Now.AddMinutes(-1)))
            Assert.Null(cgi.getSnapshot(1, nvr.Now.AddHours(1)))
            Assert.Null(cgi.getCurrentSnapshot(9))
        End Using
    End Sub

    <Fact>
    Public Sub AdminCallsDeleteAndDiscoverCamerasSetTheNetworkKeepStreamsAndRaiseAlarms()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start()
            Dim cgi = Connect(nvr)
            ' A second delete of the same camera fails. The list drops from 4 to 3 lines, and
            ' discovery brings it back to 4.
            Assert.True(cgi.deleteCamera(3S))
            Assert.False(cgi.deleteCamera(3S))
            Assert.Equal(3, CamLines(cgi).Length)
            Assert.Equal("TRUE", cgi.discoverAllCams())
            Assert.Equal(4, CamLines(cgi).Length)

            ' Over plain http this call answers with an error text. Over https, and with a DNS
            ' server given, it succeeds and the NVR stores the mask and the DNS address.
            Assert.StartsWith("Error", cgi.setZerverStaticIP("255.255.255.0", 0S, 0, "Y"c))
            cgi.NVRIP = nvr.HttpsAddress
            cgi.ENCRYPTED = True
            Assert.Equal("TRUE", cgi.setZerverStaticIP("255.255.255.0", 0S, 0, "Y"c, "127.0.0.53"))
            Assert.Equal("255.255.255.0", nvr.Network("subnetMask"))
            Assert.Equal("127.0.0.53", nvr.Network("dns"))

            ' A MinValue stamp makes the refresh by doKeepVideoAlive visible.
            nvr.LiveUids("u1") = DateTime.MinValue
            cgi.doKeepVideoAlive("u1")
            Assert.True(nvr.LiveUids("u1") > DateTime.MinValue)
            cgi.killLiveMjpg("u1")
            Assert.False(nvr.LiveUids.ContainsKey("u1"))

            ' A raw request reads the NVR's alert lines directly, so the VIZIONX line's trailing
            ' fields can be checked beyond the description.
            Dim raw = WebRequest.Create("http://" & nvr.Address & "/vz-cgi/receiveAlerts?camIndex=2")
            raw.Credentials = New NetworkCredential("admin", "pw")
            Dim lines As New StreamReader(raw.GetResponse().GetResponseStream())
            Dim got As New List(Of VZAlert)
            Dim rx As New AlertReceiver(nvr.Address, New Short() {2}, "admin", "pw")
            AddHandler rx.AlertReceived, Sub(a)
                                             SyncLock got
                                                 got.Add(a)
                                             End SyncLock
                                         End Sub
            rx.startAlerts(False)
            Try
                For i = 1 To 200
                    ' Alarms are raised only once both listeners, the raw request and the
                    ' AlertReceiver, are registered on the NVR. Otherwise an alert could be
                    ' missed. The wait is up to 200 times 50 ms.
                    If nvr.AlertListeners > 1 Then Exit For
                    Thread.Sleep(50)
                Next
                Assert.True(cgi.raiseAlarm(2, "Door forced"))
                Assert.True(cgi.raiseAlarmVizionX(2, "Car & van", "north", "30", 100, 200))
                ' Camera 9 does not exist, so no alarm is raised for it.
                Assert.False(cgi.raiseAlarm(9, "none"))
                For i = 1 To 200
                    If got.Count >= 2 Then Exit For
                    Thread.Sleep(50)
                Next
                ' Alerts arrive in the order they were raised: the user panic first, then the
                ' VIZIONX alert.
                Assert.Equal("USERPANIC from admin: Door forced", got(0).getDescription())
                Assert.Equal("VIZIONX Alert: Car & van north 30", got(1).getDescription())
                Dim line As String
                ' Skips the raw lines until the VIZIONX alert.
                Do
                    line = lines.ReadLine()
                Loop Until line.Contains(",VIZIONX:")
                Assert.EndsWith(":100:200:0", line)   ' x, y and people count
            Finally
                ' The receiver is stopped and the raw stream closed even when an assertion fails.
                rx.stopAlerts()
                lines.Dispose()
            End Try
        End Using
    End Sub
End Class
