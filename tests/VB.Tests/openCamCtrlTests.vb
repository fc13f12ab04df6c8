Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports NvrStandIn
Imports openCamCtrl
Imports PelneMex
Imports Xunit

''' <summary>
''' Drives openCameraCtrl end to end on a shown form against an NvrServer on a free port, asserting
''' what the viewer, the NVR and the open forms show after each host call. Every test follows the
''' same order: Tile creates and shows the control, Init (or ShowLive) configures it, and only then
''' does playVideo or a command run. WaitFor and Pause pump the WinForms message loop while they
''' wait, so the control's timers and posted callbacks run on the test thread. OnDialog answers
''' modal forms from a timer. Part and Press reach nested child controls by name. Across the tests,
''' viewer type 1 is the browser, 2 is live MJPEG, 3 is MJPEG playback and 4 is MPEG or ACC.
''' </summary>
Public Class openCamCtrlTests
    ''' <summary>The tile on a shown form, as 051 and 010 place it, with the pointer away from it: the pointer over the
    ''' live video hides the overlays (the C# tests, run before on the same screen, leave it where they moved it).</summary>
    Private Shared Function Tile(ByVal form As Form) As openCameraCtrl
        ' Called before New openCameraCtrl(), so the setting is already in place when the
        ' constructor runs.
        CommonLib.Encrypted(False)
        ' Right and Bottom are exclusive bounds, so subtracting 1 gives the last pixel of the
        ' primary screen, as far from the tile as the pointer can go.
        Cursor.Position = New Point(Screen.PrimaryScreen.Bounds.Right - 1, Screen.PrimaryScreen.Bounds.Bottom - 1)
        Dim ctl As New openCameraCtrl()
        ctl.Size = New Size(360, 280)
        ' The client area is sized to the control so the control exactly fills the form.
        form.ClientSize = ctl.Size
        form.Controls.Add(ctl)
        ' The form must be shown: a child's Visible stays False while its parent is hidden, and
        ' the visibility assertions depend on it.
        form.Show()
        Return ctl
    End Function

    ''' <summary>An NVR on port 80 is given as a plain address, as 003's BelmeTra (MPEG and ACC) takes it: it probes
    ''' the RTSP port 5554 + camera there.</summary>
    Private Shared Sub Init(ByVal ctl As openCameraCtrl, ByVal nvr As NvrServer, ByVal codec As CommonLib.VideoCodec, ByVal mode As CommonLib.PlayerMode, Optional ByVal cam As Integer = 0)
        ' Camera cam is passed as its index string and named "Camera " & (cam + 1), so cam 0 gives
        ' "Camera 1", which is where the status bar's "Camera 1 [M1] on NVR1" comes from.
        ctl.init(False, "admin", "pw", If(nvr.Port = 80, "127.0.0.1", nvr.Address), CStr(cam), "Camera " & (cam + 1), "", "NVR1", "M1", 10, CommonLib.EPtzType.Optical, False, False, 0, codec, mode)
    End Sub

    ''' <summary>
    ''' Polls every 20 ms for at most ms milliseconds (30 s by default) and returns as soon as the
    ''' condition holds.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal ms As Integer = 30000)
        Dim endTime As Date = Date.Now.AddMilliseconds(ms)
        While Not condition() AndAlso Date.Now < endTime
            ' DoEvents lets WinForms timers and posted messages run while the test waits;
            ' Thread.Sleep alone would block them on this thread.
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        ' The condition is evaluated once more here, so a timeout fails the test instead of
        ' returning quietly.
        Assert.True(condition())
    End Sub

    ''' <summary>
    ''' Keeps the message loop running for a fixed time; the tests use it where they check that
    ''' something has not happened.
    ''' </summary>
    Private Shared Sub Pause(ByVal ms As Integer)
        Dim endTime As Date = Date.Now.AddMilliseconds(ms)
        While Date.Now < endTime
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Answers each modal form that opens (a message box, the browser's login prompt) as the user does, until disposed.</summary>
    Private Shared Function OnDialog(ByVal answer As Action(Of Form)) As IDisposable
        ' A WinForms timer ticks only while a message loop runs on this thread, for example a
        ' modal form's own loop or WaitFor's DoEvents.
        Dim t As New System.Windows.Forms.Timer With {.Interval = 50}
        ' The modal forms are copied with ToArray before they are answered, because closing a form
        ' changes Application.OpenForms during the enumeration.
        AddHandler t.Tick, Sub() Array.ForEach(Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToArray(), answer)
        t.Start()
        ' The timer itself is the IDisposable, so disposing it stops the answering.
        Return t
    End Function

    ''' <summary>Types the NVR's user name and this password into the browser's login prompt and presses OK.</summary>
    Private Shared Sub Login(ByVal prompt As Form, ByVal password As String)
        ' The Controls key lookup searches only the prompt's direct children named "user" and
        ' "password".
        prompt.Controls("user").Text = "admin"
        prompt.Controls("password").Text = password
        ' Clicking the AcceptButton submits the prompt the way pressing Enter would.
        CType(prompt.AcceptButton, Button).PerformClick()
    End Sub

    Private Shared Function Part(ByVal ctl As Control, ByVal name As String) As Control
        ' Searches all descendants and returns the first match; when nothing matches, indexing the
        ' empty array throws and the test fails.
        Return ctl.Controls.Find(name, True)(0)
    End Function

    ''' <summary>Presses a tool-bar button of a viewer as the user does (its MouseDown).</summary>
    Private Shared Sub Press(ByVal ctl As Control, ByVal name As String)
        ' OnMouseDown is protected, so it is invoked through reflection with a single left click
        ' at (2, 2) and a wheel delta of 0.
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(Part(ctl, name), New Object() {New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)})
    End Sub

    ''' <summary>Recorded video of the camera from a minute ago, for 30 seconds, as a host's search starts it.</summary>
    Private Shared Function PlayRecorded(ByVal ctl As openCameraCtrl, ByVal nvr As NvrServer) As Date
        ' NVR time minus 60 s, then truncated to the whole second: 10:15:42.730 becomes
        ' 10:14:42.000.
        Dim start As Date = nvr.Now.AddSeconds(-60)
        start = start.AddMilliseconds(-start.Millisecond)
        ctl.setSearchParams(start, start.AddSeconds(30), "")
        ctl.playVideo()
        ' Only frames from the recording can move the playback time past start, so this proves
        ' playback has begun.
        WaitFor(Function() ctl.getCurrPlaybackTime() > start)
        Return start
    End Function

    ''' <summary>Live video of camera 0, as a host starts it.</summary>
    Private Shared Sub ShowLive(ByVal ctl As openCameraCtrl, ByVal nvr As NvrServer)
        ' Uses camera 0, because Init's cam defaults to 0.
        Init(ctl, nvr, CommonLib.VideoCodec.MJPEG, CommonLib.PlayerMode.Live)
        ctl.playVideo()
        WaitFor(Function() ctl.getCurrentDispFrame() IsNot Nothing)
    End Sub

    <Fact>
    Public Sub InitChoosesTheViewerByCodecAndModeAndTheLiveButtonShowsLiveVideo()
        ' Start() returns the server, so it can be created and started inside the Using header.
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start(), form As New Form()
            Dim ctl = Tile(form)
            ' MPEG on camera 1 picks viewer 4; MJPEG picks 2 for Live and 3 for RecVideo.
            Init(ctl, nvr, CommonLib.VideoCodec.MPEG, CommonLib.PlayerMode.Live, 1)
            Assert.Equal(4S, ctl.getViewerType())
            Assert.True(Part(ctl, "MPEGACCCtrl").Visible)
            Init(ctl, nvr, CommonLib.VideoCodec.MJPEG, CommonLib.PlayerMode.Live)
            Assert.Equal(2S, ctl.getViewerType())
            Assert.True(ctl.IsInitialized)
            ' Turned on before switching to RecVideo, so the hidden clock asserted below shows
            ' that playback mode itself hides it.
            ctl.setCurrTimeVisible(True)
            Init(ctl, nvr, CommonLib.VideoCodec.MJPEG, CommonLib.PlayerMode.RecVideo)
            Assert.Equal(3S, ctl.getViewerType())
            Assert.True(Part(ctl, "MJPGPlaybackCtrl").Visible)
            Assert.False(Part(ctl, "PanelcurrTimeTxt").Visible)

            ' The LIVE button brings back the NVR's clock hidden during playback.
            PlayRecorded(ctl, nvr)
            ' Part searches recursively, so the LIVE button is found wherever it sits inside the
            ' control.
            Press(ctl, "btnLiveVideo")
            Assert.Equal(CommonLib.PlayerMode.Live, ctl.CurrPlayerMode)
            Assert.Equal(2S, ctl.getViewerType())
            Assert.True(Part(ctl, "PanelcurrTimeTxt").Visible)
            WaitFor(Function() Part(ctl, "currTime_Txt").Text <> "")
            WaitFor(Function() ctl.getCurrentDispFrame() IsNot Nothing)
            ' Exactly one live stream is open on the NVR, so switching back did not leave a
            ' duplicate.
            Assert.Single(nvr.LiveUids)

            ' The browser viewer takes over: the live stream ends on the NVR.
            ctl.setViewerType(1S)
            Assert.Equal(1S, ctl.getViewerType())
            Assert.False(Part(ctl, "MJPGLiveVideoCtrl").Visible)
            ' Waits instead of asserting at once, because the NVR may see the stream close only a
            ' little later.
            WaitFor(Function() nvr.LiveUids.Count = 0)
        End Using
    End Sub

    <Fact>
    Public Sub TheStringsAreReadInTheUsersLanguage()
        Using form As New Form()
            Dim ctl = Tile(form)
            ' English (offset 200) from kernel32's GetLocaleInfo, read before the first string in the constructor.
            Assert.Equal(200S, GetType(openCameraCtrl).Assembly.GetType("openCamCtrl.OpenCamCtrlResStrings").GetField("CURR_OFFSET").GetValue(Nothing))
            ' "REC:" confirms that the English strings are the ones loaded.
            Assert.Equal("REC:", Part(ctl, "currRecStatus_Txt").Text)
        End Using

        ' German, Spanish, Italian and French read the ids of their offsets (100, 500, 300, 400), without a message box.
        Dim boxes As New List(Of String)
        ' Records each modal form's caption and closes it, so any message box makes the final
        ' Assert.Empty fail without halting the loop.
        Dim closeBox As Action(Of Form) = Sub(box)
                                              boxes.Add(box.Text)
                                              box.Close()
                                          End Sub
        ' The closer runs throughout the loop: a message box opened inside the constructor or Init
        ' runs its own message loop, where the timer still ticks.
        Using closer = OnDialog(closeBox), nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start()
            Try
                For Each lang As String In New String() {"de_DE", "es_ES", "it_IT", "fr_FR"}
                    ' For example "de_DE.UTF-8". A new control is built for each language because
                    ' the offset is read in the constructor.
                    Environment.SetEnvironmentVariable("LC_ALL", lang & ".UTF-8")
                    Using form As New Form()
                        Dim ctl = Tile(form)
                        Init(ctl, nvr, CommonLib.VideoCodec.MJPEG, CommonLib.PlayerMode.Live)
                        ctl.setStatusBarVisible(True)
                        ' The status bar text is identical in every language.
                        Assert.Equal("Camera 1 [M1] on NVR1", ctl.STATUSBAR_TXT)
                    End Using
                Next
            Finally
                ' Cleared in Finally so that later tests start with the default language even when
                ' an assertion fails.
                Environment.SetEnvironmentVariable("LC_ALL", Nothing)
            End Try
            Assert.Empty(boxes)
        End Using
    End Sub

    ''' <summary>The kernel32 stand-in reads the memory figures from the file that KERNEL32_MEMINFO names.</summary>
    <Fact>
    Public Sub PlayVideoShowsLiveMjpegOrTheBrowserPageWhenEnoughMemoryIsFree()
        Dim meminfo As String = Path.GetTempFileName()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start(), form As New Form()
            Dim ctl = Tile(form)
            Init(ctl, nvr, CommonLib.VideoCodec.MJPEG, CommonLib.PlayerMode.Live)
            ' 400000 of 8000000 kB available is 5 % free, which the control rejects before it
            ' opens any stream.
            File.WriteAllText(meminfo, "MemTotal: 8000000 kB" & vbLf & "MemAvailable: 400000 kB" & vbLf)
            Environment.SetEnvironmentVariable("KERNEL32_MEMINFO", meminfo)
            Try
                ctl.playVideo()
            Finally
                ' Cleared right after the first call, so only that call sees the low-memory
                ' figures.
                Environment.SetEnvironmentVariable("KERNEL32_MEMINFO", Nothing)
                File.Delete(meminfo)
            End Try
            Dim status As Control = Part(Part(ctl, "MJPGLiveVideoCtrl"), "mLblStatus")
            Assert.Equal("Error Displaying Video: High Memory Usage", status.Text)
            ' Waits half a second to give a stream the chance to open; none may.
            Pause(500)
            Assert.Empty(nvr.LiveUids)

            ' With the variable cleared, the same call now opens the live stream.
            ctl.playVideo()
            WaitFor(Function() ctl.getCurrentDispFrame() IsNot Nothing)
            Assert.Single(nvr.LiveUids)

            ' The NVR's live page asks for the user's name and password: a wrong password keeps the refusal on screen,
            ' the right one shows the camera's picture at the browser's size.
            ctl.setViewerType(1S)
            ' The prompt must appear during playVideo, because the answering timer is disposed as
            ' soon as the call returns.
            Using OnDialog(Sub(prompt) Login(prompt, "wrong"))
                ctl.playVideo()
            End Using
            ' OfType looks only at the control's direct children, and Single requires exactly one
            ' browser there.
            Dim browser = ctl.Controls.OfType(Of AxSHDocVw.AxWebBrowser)().Single()
            Assert.True(browser.Visible)
            ' camIndex=0 matches camera 0 from Init.
            Assert.StartsWith("http://" & nvr.Address & "/vz-cgi/singleCam?camIndex=0&", CStr(Field(browser, "location")))
            Assert.Null(Field(browser, "picture"))
            Using OnDialog(Sub(prompt) Login(prompt, "pw"))
                ctl.playVideo()
            End Using
            Dim picture = CType(Field(browser, "picture"), Image)
            Assert.NotNull(picture)
            ' The picture is drawn at the browser's own size.
            Assert.Equal(browser.Size, picture.Size)
        End Using
    End Sub

    <Fact>
    Public Sub PlayVideoShowsMpegAndAccThroughBelmeTra()
        ' The "N" format gives 32 hex digits without hyphens, so the folder name is unique for
        ' each run; the folder is deleted recursively at the end.
        Dim dest As String = Path.Combine(Path.GetTempPath(), "openCamCtrl" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dest)
        Using nvr As NvrServer = New NvrServer(80, "admin", "pw").Start(), form As New Form()
            Dim ctl = Tile(form)
            Init(ctl, nvr, CommonLib.VideoCodec.MPEG, CommonLib.PlayerMode.Live, 1)
            ctl.playVideo()
            WaitFor(Function() ctl.getCurrentDispFrame() IsNot Nothing)

            ' The recording of three minutes ago, switched to as the alert's playback does it (mode, then viewer); each
            ' second shown is raised to the host.
            Dim seconds As New List(Of Date)
            ' Collects every second the control raises, which only starts after
            ' setRaiseEventForEverySecond(True) below.
            AddHandler ctl.PlaybackFinishedDisplayingSec, Sub(sender, t) seconds.Add(t)
            ctl.CurrPlayerMode = CommonLib.PlayerMode.RecVideo
            ctl.setViewerType(4S)
            ctl.setRaiseEventForEverySecond(True)
            Dim start As Date = nvr.Now.AddMinutes(-3)
            ' Truncated to the whole minute: NVR time 10:17:25 minus 3 minutes gives a start of
            ' 10:14:00 and a window up to 10:15:00.
            start = New Date(start.Year, start.Month, start.Day, start.Hour, start.Minute, 0)
            ctl.setSearchParams(start, start.AddMinutes(1), dest)
            ctl.playVideo()
            ' More than one entry means at least two consecutive seconds were raised.
            WaitFor(Function() seconds.Count > 1)
            Assert.InRange(seconds(0), start, start.AddMinutes(1))
            ' Paused, the recording stays on view: the live stream's 5 s check, left running, took the pause for a lost
            ' connection and brought the live video back over it.
            ctl.issuePlaybackCommand(CommonLib.PlaybackCmd.Pause, CommonLib.PlaybackSpeed.SpeedNormal)
            Dim status As Control = Part(Part(ctl, "adMpegCtrl"), "mLblStatus")
            ' 12 s covers two rounds of the 5 s check; polling every 100 ms catches even a
            ' short-lived status change.
            Dim until As Date = Date.Now.AddSeconds(12)
            While Date.Now < until
                Pause(100)
                ' "econnect" matches both "Reconnect" and "reconnect".
                Assert.DoesNotContain("econnect", status.Text)
            End While

            ' The camera is switched to ACC on the NVR before the control is initialised for ACC.
            nvr.Camera(1).Codec = "acc"
            Init(ctl, nvr, CommonLib.VideoCodec.ACC, CommonLib.PlayerMode.Live, 1)
            ctl.playVideo()
            Dim acc As Control = Part(ctl, "ACCLiveVideoCtrl")
            WaitFor(Function() acc.Visible AndAlso Bright(acc))
            ' Stopped before the NVR and form are disposed at End Using.
            ctl.stopVideo()
        End Using
        Directory.Delete(dest, True)
    End Sub

    ''' <summary>The middle of the upper half of the control's picture is bright (the NVR's test picture).</summary>
    Private Shared Function Bright(ByVal c As Control) As Boolean
        ' The bitmap matches the control's size, so the whole control is drawn into it.
        Using bm As New Bitmap(c.Width, c.Height)
            c.DrawToBitmap(bm, New Rectangle(0, 0, c.Width, c.Height))
            ' Integer division picks the horizontal centre at a quarter of the height;
            ' GetBrightness returns a value from 0 to 1, and 0.3 is the threshold.
            Return bm.GetPixel(c.Width \ 2, c.Height \ 4).GetBrightness() > 0.3F
        End Using
    End Function

    ''' <summary>The panic button of the live viewer plays from the minute before the NVR's time; here the NVR's clock
    ''' is in the first minute of an hour.</summary>
    <Fact>
    Public Sub PanicPlaysTheLastMinutesAndSwitchToLiveGoesBack()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start(), form As New Form()
            ' The start of the current hour, for example 14:00 when the local time is 14:37.
            Dim hour As Date = Date.Today.AddHours(Date.Now.Hour)
            ' Moves the NVR's clock to 20 s past the hour, for example 14:00:20.
            nvr.ClockOffset = hour.AddSeconds(20) - Date.Now
            Dim ctl = Tile(form)
            ShowLive(ctl, nvr)
            Press(Part(ctl, "MJPGLiveVideoCtrl"), "btnPanic")
            Assert.Equal(CommonLib.PlayerMode.RecVideo, ctl.CurrPlayerMode)
            ' The window lies in the previous hour (13:59 to 14:00 in the example), so the panic
            ' start has to cross the hour boundary.
            WaitFor(Function() ctl.getCurrPlaybackTime() > hour.AddMinutes(-1) AndAlso ctl.getCurrPlaybackTime() < hour)

            ctl.switchToLive()
            Assert.Equal(CommonLib.PlayerMode.Live, ctl.CurrPlayerMode)
            Assert.Equal(2S, ctl.getViewerType())
            WaitFor(Function() nvr.LiveUids.Count = 1 AndAlso ctl.getCurrentDispFrame() IsNot Nothing)
        End Using
    End Sub

    <Fact>
    Public Sub PlaybackRunsFromTheSearchParametersAndFollowsTheCommands()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start(), form As New Form()
            Dim ctl = Tile(form)
            Init(ctl, nvr, CommonLib.VideoCodec.MJPEG, CommonLib.PlayerMode.RecVideo)
            Dim start As Date = PlayRecorded(ctl, nvr)
            ' Playback is still inside the 30 s window set by PlayRecorded.
            Assert.True(ctl.getCurrPlaybackTime() < start.AddSeconds(30))

            ctl.issuePlaybackCommand(CommonLib.PlaybackCmd.Pause, CommonLib.PlaybackSpeed.SpeedNormal)
            ' The first 500 ms let the pause take effect; over the next 1500 ms the time must stay
            ' put.
            Pause(500)
            Dim paused As Date = ctl.getCurrPlaybackTime()
            Pause(1500)
            Assert.Equal(paused, ctl.getCurrPlaybackTime())

            ' Play resumes forward at the speed given, here 2x.
            ctl.issuePlaybackCommand(CommonLib.PlaybackCmd.Play, CommonLib.PlaybackSpeed.Speed2x)
            WaitFor(Function() ctl.getCurrPlaybackTime() > paused)
            Assert.Equal(CommonLib.PlaybackSpeed.Speed2x, ctl.PlayBackSpeed)
            Assert.True(ctl.PlayBackIsForward)

            ctl.issuePlaybackCommand(CommonLib.PlaybackCmd.Rewind, CommonLib.PlaybackSpeed.SpeedNormal)
            Assert.False(ctl.PlayBackIsForward)
            Dim reversed As Date = ctl.getCurrPlaybackTime()
            ' After Rewind the playback time must decrease.
            WaitFor(Function() ctl.getCurrPlaybackTime() < reversed)

            ctl.issuePlaybackCommand(CommonLib.PlaybackCmd.Search, CommonLib.PlaybackSpeed.Speed3x)
            Assert.Equal(CommonLib.PlaybackSpeed.Speed3x, ctl.PlayBackSpeed)
            ctl.issuePlaybackCommand(CommonLib.PlaybackCmd.StopPB, CommonLib.PlaybackSpeed.SpeedNormal)
        End Using
    End Sub

    <Fact>
    Public Sub StatusBarShowsTheNvrClockTheCameraAndTheRecordingAndLockStatus()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start(), form As New Form()
            ' A 3-hour offset shows that the clock displays the NVR's time rather than the local
            ' time; the comparison allows 5 s either way.
            nvr.ClockOffset = TimeSpan.FromHours(-3)
            Dim ctl = Tile(form)
            Init(ctl, nvr, CommonLib.VideoCodec.MJPEG, CommonLib.PlayerMode.Live)
            ctl.setCurrTimeVisible(True)
            Dim clock As Control = Part(ctl, "currTime_Txt")
            WaitFor(Function() clock.Text <> "")
            Assert.InRange(Date.Parse(clock.Text), nvr.Now.AddSeconds(-5), nvr.Now.AddSeconds(5))

            ctl.setStatusBarVisible(True)
            Assert.Equal("Camera 1 [M1] on NVR1", ctl.STATUSBAR_TXT)

            ctl.setRecStatusVisible(True)
            Dim recPic = CType(Part(ctl, "recStatus_Pic"), PictureBox)
            Assert.True(recPic.Visible)
            Assert.True(Part(ctl, "currRecStatus_Txt").Visible)
            ' Each pair is a recording status text and the name of the PictureBox whose image
            ' should appear for it.
            For Each status In New String()() {New String() {"REC ON", "Green_PicBox"}, New String() {"EMD", "Yellow_PicBox"},
                                                 New String() {"MD", "Orange_PicBox"}, New String() {"OFF", "Red_PicBox"}}
                ctl.setRecordStatusTxt(status(0))
                ' Assert.Same compares references, so the status picture must share that
                ' PictureBox's Image object.
                Assert.Same(CType(Part(ctl, status(1)), PictureBox).Image, recPic.Image)
            Next

            ctl.setLocalRecStatusVisible(True)
            Dim localRec As Control = Part(ctl, "currLocalRecStatus_Txt")
            ' A local recording status of "MD" shows "L"; "OFF" hides the label.
            ctl.setLocalRecordStatusTxt("MD")
            Assert.True(localRec.Visible)
            Assert.Equal("L", localRec.Text)
            ctl.setLocalRecordStatusTxt("OFF")
            Assert.False(localRec.Visible)

            ctl.setLockStatusVisible(True)
            ctl.setLockStatus(True)
            Assert.True(ctl.getLockStatus())
            Assert.NotNull(CType(Part(ctl, "lockStat_Pic"), PictureBox).Image)
            ctl.setLockStatus(False)
            Assert.False(ctl.getLockStatus())
        End Using
    End Sub

    <Fact>
    Public Sub AlertIsShownLoggedPlayedBackAndAcknowledged()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start(), form As New Form()
            ' Two hours of recording, so an alert one hour back lies inside the recorded range.
            nvr.RecordedSince = nvr.Now.AddHours(-2)
            Dim ctl = Tile(form)
            ShowLive(ctl, nvr)
            Dim acknowledged As Integer = 0
            AddHandler ctl.Alert_Acknowledged, Sub(sender) acknowledged += 1

            Dim alertAt As Date = nvr.Now.AddHours(-1)
            ' 30 minutes and 10 seconds past the hour keeps this alert well away from any hour
            ' boundary, unlike the loop below.
            alertAt = New Date(alertAt.Year, alertAt.Month, alertAt.Day, alertAt.Hour, 30, 10)
            ctl.setAlertTime(alertAt)
            Dim logFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CalraNia\" & Application.ProductName
            ' Single requires exactly one log file matching the pattern in that folder.
            Dim log As String = Directory.GetFiles(logFolder, " VE_Alert_Log_*").Single()
            ' alertAt.ToString uses the current culture's date format.
            Assert.Contains("Alert time-NVR:" & alertAt.ToString, File.ReadAllText(log))

            ctl.showAlert()
            Dim alert As Control = Part(ctl, "alertLabel")
            Assert.True(alert.Visible, "alert label")
            ctl.showBlinkBorder(True)
            Dim border As Control = Part(ctl, "camBrowserBorder")
            ' The border must first appear and then disappear, which shows that it blinks.
            WaitFor(Function() border.Visible)
            WaitFor(Function() Not border.Visible)

            ' "View current alert video" plays the minutes around the alert.
            alert.ContextMenu.MenuItems(0).PerformClick()
            ' For an alert at 13:30:10 the playback time must fall between 13:29:00 and 13:31:10.
            WaitFor(Function() ctl.getCurrPlaybackTime() > alertAt.AddMinutes(-1).AddSeconds(-10) AndAlso ctl.getCurrPlaybackTime() < alertAt.AddMinutes(1))

            alert.ContextMenu.MenuItems(1).PerformClick()
            ' The second menu item raises Alert_Acknowledged exactly once and hides the label.
            Assert.Equal(1, acknowledged)
            Assert.False(alert.Visible)
            ' Still hidden after 1.3 s, so the blinking has stopped rather than being caught
            ' between blinks.
            Pause(1300)
            Assert.False(border.Visible)

            ' The host switches back to live from the alert's video.
            ctl.switchToLive()
            Assert.Equal(2S, ctl.getViewerType())
            WaitFor(Function() nvr.LiveUids.Count = 1)

            ' Alerts in the first and the last minute of an hour (here of a day) play the minutes around them too.
            nvr.RecordedSince = Date.Today.AddDays(-2)
            ' The first alert is yesterday at 00:00:10 and the second is yesterday at 23:59:10, so
            ' the windows of ±1 minute cross midnight.
            For Each alertAt In New Date() {Date.Today.AddDays(-1).AddSeconds(10), Date.Today.AddSeconds(-50)}
                ctl.setAlertTime(alertAt)
                ' Any message box the click opens is closed, and the timer stops once the click
                ' returns.
                Using OnDialog(Sub(box) box.Close())
                    alert.ContextMenu.MenuItems(0).PerformClick()
                End Using
                WaitFor(Function() ctl.getCurrPlaybackTime() > alertAt.AddMinutes(-1).AddSeconds(-8) AndAlso ctl.getCurrPlaybackTime() < alertAt.AddMinutes(1))
                ctl.switchToLive()
            Next
        End Using
    End Sub

    <Fact>
    Public Sub PtzMovesTheCameraOnTheNvr()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start(), form As New Form()
            Dim ctl = Tile(form)
            Init(ctl, nvr, CommonLib.VideoCodec.MJPEG, CommonLib.PlayerMode.Live)
            Dim cam As NvrCamera = nvr.Camera(0)
            ' Preset 2 stores pan 1, tilt 2 and zoom 3, so going to it must move the camera to
            ' exactly those values.
            cam.Presets(2) = New Integer() {1, 2, 3}
            ctl.gotoCamPreset(2)
            WaitFor(Function() cam.Pan = 1 AndAlso cam.Tilt = 2 AndAlso cam.Zoom = 3)
            ctl.setCamPreset(4)
            ' Storing preset 4 from the control adds it to the camera's presets on the NVR.
            WaitFor(Function() cam.Presets.ContainsKey(4))

            ctl.setPTZCmd(CommonLib.PtzCmd.MoveLeft)
            ' The command is only stored by setPTZCmd; doPTZOperation sends it.
            ctl.doPTZOperation()
            WaitFor(Function() cam.Pan <> 1)
            Dim pan As Integer = cam.Pan, tilt As Integer = cam.Tilt
            ' A diagonal joystick move must change both pan and tilt.
            ctl.JoystickMoved(5, -5)
            WaitFor(Function() cam.Pan <> pan AndAlso cam.Tilt <> tilt)
        End Using
    End Sub

    <Fact>
    Public Sub PrintOpensTheFrameOnViewInThePrintForm()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start(), form As New Form()
            Dim ctl = Tile(form)
            ShowLive(ctl, nvr)
            ctl.printContents()
            ' Looked up by Name among the open forms; Single requires exactly one print form.
            Dim printForm As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Name = "frmPrintFrame")
            Assert.StartsWith("Video Frame: Camera 1(LIVE), ", printForm.Text)
            Assert.NotNull(CType(Part(printForm, "picCurrentFrame"), PictureBox).Image)
            ' The print form is closed and the video stopped before the NVR and the host form are
            ' disposed.
            printForm.Close()
            ctl.stopVideo()
        End Using
    End Sub
End Class
