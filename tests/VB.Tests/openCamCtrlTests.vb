Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports NvrStandIn
Imports openCamCtrl
Imports PelneMex
Imports Xunit

Public Class openCamCtrlTests
    ''' <summary>The tile on a shown form, as 051 and 010 place it.</summary>
    Private Shared Function Tile(ByVal form As Form) As openCameraCtrl
        CommonLib.Encrypted(False)
        Dim ctl As New openCameraCtrl()
        ctl.Size = New Size(360, 280)
        form.ClientSize = ctl.Size
        form.Controls.Add(ctl)
        form.Show()
        Return ctl
    End Function

    Private Shared Sub Init(ByVal ctl As openCameraCtrl, ByVal nvr As NvrServer, ByVal codec As CommonLib.VideoCodec, ByVal mode As CommonLib.PlayerMode, Optional ByVal cam As Integer = 0)
        ctl.init(False, "admin", "pw", nvr.Address, CStr(cam), "Camera " & (cam + 1), "", "NVR1", "M1", 10, CommonLib.EPtzType.Optical, False, False, 0, codec, mode)
    End Sub

    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal ms As Integer = 30000)
        Dim endTime As Date = Date.Now.AddMilliseconds(ms)
        While Not condition() AndAlso Date.Now < endTime
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Assert.True(condition())
    End Sub

    Private Shared Sub Pause(ByVal ms As Integer)
        Dim endTime As Date = Date.Now.AddMilliseconds(ms)
        While Date.Now < endTime
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    Private Shared Function Part(ByVal ctl As Control, ByVal name As String) As Control
        Return ctl.Controls.Find(name, True)(0)
    End Function

    ''' <summary>Presses a tool-bar button of a viewer as the user does (its MouseDown).</summary>
    Private Shared Sub Press(ByVal ctl As Control, ByVal name As String)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(Part(ctl, name), New Object() {New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)})
    End Sub

    ''' <summary>Recorded video of the camera from a minute ago, for 30 seconds, as a host's search starts it.</summary>
    Private Shared Function PlayRecorded(ByVal ctl As openCameraCtrl, ByVal nvr As NvrServer) As Date
        Dim start As Date = nvr.Now.AddSeconds(-60)
        start = start.AddMilliseconds(-start.Millisecond)
        ctl.setSearchParams(start, start.AddSeconds(30), "")
        ctl.showVideoOnPlayback()
        WaitFor(Function() ctl.getCurrPlaybackTime() > start)
        Return start
    End Function

    ''' <summary>Live video of camera 0 as the user gets it here: recorded play, then the Live button of the
    ''' playback viewer (playVideo's memory check calls kernel32, which Mono lacks).</summary>
    Private Shared Sub ShowLive(ByVal ctl As openCameraCtrl, ByVal nvr As NvrServer)
        Init(ctl, nvr, CommonLib.VideoCodec.MJPEG, CommonLib.PlayerMode.RecVideo)
        PlayRecorded(ctl, nvr)
        Press(ctl, "btnLiveVideo")
        WaitFor(Function() ctl.getCurrentDispFrame() IsNot Nothing)
    End Sub

    <Fact>
    Public Sub InitChoosesTheViewerByCodecAndModeAndTheLiveButtonShowsLiveVideo()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start(), form As New Form()
            Dim ctl = Tile(form)
            Init(ctl, nvr, CommonLib.VideoCodec.MPEG, CommonLib.PlayerMode.Live, 1)
            Assert.Equal(4S, ctl.getViewerType())
            Assert.True(Part(ctl, "MPEGACCCtrl").Visible)
            Init(ctl, nvr, CommonLib.VideoCodec.MJPEG, CommonLib.PlayerMode.Live)
            Assert.Equal(2S, ctl.getViewerType())
            Assert.True(ctl.IsInitialized)
            Init(ctl, nvr, CommonLib.VideoCodec.MJPEG, CommonLib.PlayerMode.RecVideo)
            Assert.Equal(3S, ctl.getViewerType())
            Assert.True(Part(ctl, "MJPGPlaybackCtrl").Visible)

            PlayRecorded(ctl, nvr)
            Press(ctl, "btnLiveVideo")
            Assert.Equal(CommonLib.PlayerMode.Live, ctl.CurrPlayerMode)
            Assert.Equal(2S, ctl.getViewerType())
            WaitFor(Function() ctl.getCurrentDispFrame() IsNot Nothing)
            Assert.Single(nvr.LiveUids)

            ' The browser viewer takes over: the live stream ends on the NVR.
            ctl.setViewerType(1S)
            Assert.Equal(1S, ctl.getViewerType())
            Assert.False(Part(ctl, "MJPGLiveVideoCtrl").Visible)
            WaitFor(Function() nvr.LiveUids.Count = 0)
        End Using
    End Sub

    <Fact>
    Public Sub PlaybackRunsFromTheSearchParametersAndFollowsTheCommands()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start(), form As New Form()
            Dim ctl = Tile(form)
            Init(ctl, nvr, CommonLib.VideoCodec.MJPEG, CommonLib.PlayerMode.RecVideo)
            Dim start As Date = PlayRecorded(ctl, nvr)
            Assert.True(ctl.getCurrPlaybackTime() < start.AddSeconds(30))

            ctl.issuePlaybackCommand(CommonLib.PlaybackCmd.Pause, CommonLib.PlaybackSpeed.SpeedNormal)
            Pause(500)
            Dim paused As Date = ctl.getCurrPlaybackTime()
            Pause(1500)
            Assert.Equal(paused, ctl.getCurrPlaybackTime())

            ctl.issuePlaybackCommand(CommonLib.PlaybackCmd.Play, CommonLib.PlaybackSpeed.Speed2x)
            WaitFor(Function() ctl.getCurrPlaybackTime() > paused)
            Assert.Equal(CommonLib.PlaybackSpeed.Speed2x, ctl.PlayBackSpeed)
            Assert.True(ctl.PlayBackIsForward)

            ctl.issuePlaybackCommand(CommonLib.PlaybackCmd.Rewind, CommonLib.PlaybackSpeed.SpeedNormal)
            Assert.False(ctl.PlayBackIsForward)
            Dim reversed As Date = ctl.getCurrPlaybackTime()
            WaitFor(Function() ctl.getCurrPlaybackTime() < reversed)

            ctl.issuePlaybackCommand(CommonLib.PlaybackCmd.Search, CommonLib.PlaybackSpeed.Speed3x)
            Assert.Equal(CommonLib.PlaybackSpeed.Speed3x, ctl.PlayBackSpeed)
            ctl.issuePlaybackCommand(CommonLib.PlaybackCmd.StopPB, CommonLib.PlaybackSpeed.SpeedNormal)
        End Using
    End Sub

    <Fact>
    Public Sub StatusBarShowsTheNvrClockTheCameraAndTheRecordingAndLockStatus()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start(), form As New Form()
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
            For Each status In New String()() {New String() {"REC ON", "Green_PicBox"}, New String() {"EMD", "Yellow_PicBox"},
                                                 New String() {"MD", "Orange_PicBox"}, New String() {"OFF", "Red_PicBox"}}
                ctl.setRecordStatusTxt(status(0))
                Assert.Same(CType(Part(ctl, status(1)), PictureBox).Image, recPic.Image)
            Next

            ctl.setLocalRecStatusVisible(True)
            Dim localRec As Control = Part(ctl, "currLocalRecStatus_Txt")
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
            nvr.RecordedSince = nvr.Now.AddHours(-2)
            Dim ctl = Tile(form)
            ShowLive(ctl, nvr)
            Dim acknowledged As Integer = 0
            AddHandler ctl.Alert_Acknowledged, Sub(sender) acknowledged += 1

            Dim alertAt As Date = nvr.Now.AddHours(-1)
            alertAt = New Date(alertAt.Year, alertAt.Month, alertAt.Day, alertAt.Hour, 30, 10)
            ctl.setAlertTime(alertAt)
            Dim logFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CalraNia\" & Application.ProductName
            Dim log As String = Directory.GetFiles(logFolder, " VE_Alert_Log_*").Single()
            Assert.Contains("Alert time-NVR:" & alertAt.ToString, File.ReadAllText(log))

            ctl.showAlert()
            Dim alert As Control = Part(ctl, "alertLabel")
            Assert.True(alert.Visible, "alert label")
            ctl.showBlinkBorder(True)
            Dim border As Control = Part(ctl, "camBrowserBorder")
            WaitFor(Function() border.Visible)
            WaitFor(Function() Not border.Visible)

            ' "View current alert video" plays the minutes around the alert.
            alert.ContextMenu.MenuItems(0).PerformClick()
            WaitFor(Function() ctl.getCurrPlaybackTime() > alertAt.AddMinutes(-1).AddSeconds(-10) AndAlso ctl.getCurrPlaybackTime() < alertAt.AddMinutes(1))

            alert.ContextMenu.MenuItems(1).PerformClick()
            Assert.Equal(1, acknowledged)
            Assert.False(alert.Visible)
            Pause(1300)
            Assert.False(border.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub PtzMovesTheCameraOnTheNvr()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start(), form As New Form()
            Dim ctl = Tile(form)
            Init(ctl, nvr, CommonLib.VideoCodec.MJPEG, CommonLib.PlayerMode.Live)
            Dim cam As NvrCamera = nvr.Camera(0)
            cam.Presets(2) = New Integer() {1, 2, 3}
            ctl.gotoCamPreset(2)
            WaitFor(Function() cam.Pan = 1 AndAlso cam.Tilt = 2 AndAlso cam.Zoom = 3)
            ctl.setCamPreset(4)
            WaitFor(Function() cam.Presets.ContainsKey(4))

            ctl.setPTZCmd(CommonLib.PtzCmd.MoveLeft)
            ctl.doPTZOperation()
            WaitFor(Function() cam.Pan <> 1)
            Dim pan As Integer = cam.Pan, tilt As Integer = cam.Tilt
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
            Dim printForm As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Name = "frmPrintFrame")
            Assert.StartsWith("Video Frame: Camera 1(LIVE), ", printForm.Text)
            Assert.NotNull(CType(Part(printForm, "picCurrentFrame"), PictureBox).Image)
            printForm.Close()
            ctl.stopVideo()
        End Using
    End Sub
End Class
