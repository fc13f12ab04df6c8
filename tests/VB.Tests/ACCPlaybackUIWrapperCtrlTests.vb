Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Mivibex.VxPlayListLib
Imports NvrStandIn
Imports Xunit
Imports Wrapper = ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl

''' <summary>
''' 023's jobs on a shown form: the player stand-in plays exports in the stand-in format through the COM
''' stand-ins, and the wrapper's events are logged in the order they come.
''' </summary>
Public Class ACCPlaybackUIWrapperCtrlTests
    Implements IDisposable

    Private ReadOnly mForm As New Form()
    Private ReadOnly mCtrl As New Wrapper()
    ''' <summary>
    ''' Each test instance gets its own temporary folder under a fresh GUID, and Dispose deletes it
    ''' with everything in it, so clip files from one test never reach another.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "accplayback" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mLog As New List(Of String)
    ''' <summary>
    ''' Each frame time the control reports through OnFinishedPlayingSecond, kept in order so the
    ''' tests can compare it with whole lists of expected times.
    ''' </summary>
    Private ReadOnly mSeconds As New List(Of DateTime)
    Private Shared ReadOnly T0 As New DateTime(2024, 3, 5, 10, 15, 0)

    Public Sub New()
        ComStandIns.ComServers.Register()
        Directory.CreateDirectory(mFolder)
        ' The handlers are attached before any playback starts, so no event is missed; each frame
        ' is logged as "second HH:mm:ss.ff", the exact form that the log checks compare against.
        AddHandler mCtrl.OnFinishedPlayingSecond, Sub(t, f)
                                                      mSeconds.Add(t)
                                                      mLog.Add("second " & t.ToString("HH:mm:ss.ff"))
                                                  End Sub
        ' Only the file name is logged, so the expected entries do not depend on the random
        ' temporary folder.
        AddHandler mCtrl.OnClipEndReached, Sub(t, f) mLog.Add("end " & Path.GetFileName(f))
        AddHandler mCtrl.OnCursorAtClipBeginning, Sub(t, f) mLog.Add("beginning " & Path.GetFileName(f))
        mForm.Controls.Add(mCtrl)
        ' Playback runs on a shown form, and the control's work and events reach the test only
        ' while WaitFor pumps messages.
        mForm.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing the form also disposes the control it holds; only then is the clip folder
        ' removed.
        mForm.Dispose()
        Directory.Delete(mFolder, True)
    End Sub

    ''' <summary>An export of one camera in the stand-in format, named as the recorder names an ACC clip.</summary>
    Private Function WriteClip(ByVal start As DateTime, ByVal frames As Integer, ByVal fps As Integer) As String
        ' Names the file "a1-yyyy-MM-dd-HH_mm_ss.mp4" from the clip's start, the same pattern that
        ' the NVR test builds its expected names from.
        Dim file As String = Path.Combine(mFolder, "a1" & start.ToString("-yyyy-MM-dd-HH_mm_ss") & ".mp4")
        Using w As New StreamWriter(file)
            w.Write("VELNERIO EXPORT" & vbLf & "TIMEZONE 0" & vbLf & "STREAM VIDEO 0 Gate" & vbLf)
            For i As Integer = 0 To frames - 1
                ' Frame i is stamped at i*1000\fps ms after start, using integer division. At 10
                ' fps, frame 3 falls at 300 ms; at 15 fps, frames fall at 0, 66 and 133 ms. Times
                ' are written to hundredths in the invariant culture.
                w.Write("FRAME " & start.AddMilliseconds(i * 1000 \ fps).ToString("yyyy-MM-ddTHH:mm:ss.ff", CultureInfo.InvariantCulture) & " K" & vbLf)
            Next
        End Using
        Return file
    End Function

    Private Sub SetPlayList(ByVal ParamArray files() As String)
        Dim list As New VxPlayList()
        For Each f As String In files
            Dim item As New VxPlayListItem()
            item.SetParams(f, f, f)
            list.AddTrack(item)
        Next
        mCtrl.SetPlayList(list)
    End Sub

    ''' <summary>
    ''' Polls the condition every 5 ms while calling Application.DoEvents, so the control's queued
    ''' work runs on the test thread. After the deadline (30 s by default) the condition is asserted
    ''' once more, so a slow pass fails with "timed out". With a time condition, it doubles as a
    ''' message-pumping delay.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30)
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Thread.Sleep(5)
        End While
        Assert.True(condition(), "timed out")
    End Sub

    ''' <summary>
    ''' StopPlayback returns while IsPlaying is still true, so this waits for playback to end before
    ''' clearing both logs; the next phase then starts from empty lists.
    ''' </summary>
    Private Sub StopAndWait()
        mCtrl.StopPlayback()
        WaitFor(Function() Not mCtrl.IsPlaying)
        mLog.Clear()
        mSeconds.Clear()
    End Sub

    Private Function Ends() As String()
        ' Keeps only the "end" and "beginning" entries, dropping the per-frame "second" lines.
        Return mLog.FindAll(Function(l) Not l.StartsWith("second")).ToArray()
    End Function

    ''' <summary>
    ''' Expected frame times at a fixed step; for example, Frames(t, 5, 100) gives t, t+100, t+200,
    ''' t+300 and t+400 ms.
    ''' </summary>
    Private Shared Function Frames(ByVal start As DateTime, ByVal count As Integer, ByVal stepMs As Integer) As List(Of DateTime)
        Dim times As New List(Of DateTime)
        For i As Integer = 0 To count - 1
            times.Add(start.AddMilliseconds(i * stepMs))
        Next
        Return times
    End Function

    <Fact>
    Public Sub DownloadsAnAccRecordingFromTheNvrAndPlaysItsClipsInTurn()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start()
            nvr.Camera(1).Codec = "acc"
            Dim minute As DateTime = nvr.Now.AddMinutes(-3)
            ' Starting at second 58 makes the 4-second range cross into the next minute, giving
            ' two clips named at start and at start+2 s.
            Dim start As DateTime = New DateTime(minute.Year, minute.Month, minute.Day, minute.Hour, minute.Minute, 58)
            mCtrl.DownloadAndStartPlayback(nvr.Address, "1", "Camera 2", "NVR", "", "", mFolder, "admin", "pw", "", start, start.AddSeconds(4))
            WaitFor(Function() Ends().Length = 2)
            Assert.Equal(New String() {"end a1" & start.ToString("-yyyy-MM-dd-HH_mm_ss") & ".mp4", "end a1" & start.AddSeconds(2).ToString("-yyyy-MM-dd-HH_mm_ss") & ".mp4"}, Ends())
            ' 15 frames a second, 2 seconds a clip, from the first second asked for.
            Assert.Equal(60, mSeconds.Count)
            Assert.Equal(start, mSeconds(0))
            ' At 15 frames a second and 2 seconds a clip, index 30 is the first frame of the
            ' second clip.
            Assert.Equal(start.AddSeconds(2), mSeconds(30))
            Assert.True(mSeconds(59) > start.AddSeconds(3.9))
        End Using
    End Sub

    <Fact>
    Public Sub PlaybackThatCaughtUpWithTheDownloadGoesOnWithTheNextClipDownloaded()
        Using nvr As NvrServer = New NvrServer(NvrServer.FreePort(), "admin", "pw").Start()
            nvr.Camera(1).Codec = "acc"
            ' The NVR's clock stands a second before a minute, so a second of the first clip is recorded and
            ' the second clip not yet: its download fails until the user resumes it.
            Dim minute As DateTime = DateTime.Now.AddMinutes(-2)
            ' Drops the ticks past the whole minute, rounding the time down to the start of its
            ' minute.
            minute = minute.AddTicks(-(minute.Ticks Mod TimeSpan.TicksPerMinute))
            nvr.ClockOffset = minute.AddSeconds(-1) - DateTime.Now
            ' The range runs from 2 s before the minute to 2 s after it, so the second clip starts
            ' at the minute itself.
            mCtrl.DownloadAndStartPlayback(nvr.Address, "1", "Camera 2", "NVR", "", "", mFolder, "admin", "pw", "", minute.AddSeconds(-2), minute.AddSeconds(2))
            WaitFor(Function() Ends().Length = 1)
            ' The NVR clock must pass the range's end before the download is resumed, so that the
            ' second clip is fully recorded.
            WaitFor(Function() nvr.Now > minute.AddSeconds(2))
            mCtrl.ResumeDownload()
            WaitFor(Function() Ends().Length = 2)
            Assert.Equal("end a1" & minute.ToString("-yyyy-MM-dd-HH_mm_ss") & ".mp4", Ends()(1))
        End Using
    End Sub

    <Fact>
    Public Sub PlaysAPlayListAcrossClipsAndFromATime()
        ' Three clips one second apart, each holding 5 frames at 10 fps, at 0 to 400 ms of its
        ' second.
        Dim clips() As String = {WriteClip(T0, 5, 10), WriteClip(T0.AddSeconds(1), 5, 10), WriteClip(T0.AddSeconds(2), 5, 10)}
        SetPlayList(clips)
        mCtrl.StartPlayFromPlayList()
        WaitFor(Function() Ends().Length = 3)
        Assert.Equal(clips.Select(Function(c) "end " & Path.GetFileName(c)).ToArray(), Ends())
        Dim expected As New List(Of DateTime)
        For c As Integer = 0 To 2
            expected.AddRange(Frames(T0.AddSeconds(c), 5, 100))
        Next
        Assert.Equal(expected, mSeconds)

        ' From a time: the clip holding it plays from its start, then the rest of the list.
        StopAndWait()
        ' T0+1.3 s falls in the second clip (T0+1 s to T0+1.4 s), so the first frame reported is
        ' T0+1 s and only two clips end.
        mCtrl.StartPlayFromPlayListFromTime(T0.AddSeconds(1.3))
        WaitFor(Function() Ends().Length = 2)
        Assert.Equal(clips.Skip(1).Select(Function(c) "end " & Path.GetFileName(c)).ToArray(), Ends())
        Assert.Equal(T0.AddSeconds(1), mSeconds(0))
    End Sub

    <Fact>
    Public Sub APlayListPlaysOnThePlayerShown()
        SetPlayList(WriteClip(T0, 5, 10), WriteClip(T0.AddSeconds(1), 5, 10))
        mCtrl.StartPlayFromPlayListFromTime(T0)
        WaitFor(Function() mSeconds.Count > 0)
        ' Single fails unless the control holds exactly one player of this type.
        Assert.True(mCtrl.Controls.OfType(Of AxNVRPLAYERUILib.AxVelnerioPlayerUI)().Single().Visible)
    End Sub

    <Fact>
    Public Sub PlaysAFileForwardAndThePlayListInReverse()
        Dim clips() As String = {WriteClip(T0, 6, 10), WriteClip(T0.AddSeconds(1), 6, 10)}
        mCtrl.StartPlayFile(clips(1))
        WaitFor(Function() Ends().Length = 1)
        Assert.Equal(New String() {"end " & Path.GetFileName(clips(1))}, Ends())
        ' Played forward alone, the file reports all 6 frames, 100 ms apart.
        Assert.Equal(Frames(T0.AddSeconds(1), 6, 100), mSeconds)

        ' In reverse each clip runs from its last frame to its second, then the clip before it plays.
        StopAndWait()
        SetPlayList(clips)
        mCtrl.StartPlayReverseFromPlayList()
        WaitFor(Function() Ends().Length = 2)
        Assert.False(mCtrl.IsForward)
        Assert.Equal(New String() {"beginning " & Path.GetFileName(clips(1)), "beginning " & Path.GetFileName(clips(0))}, Ends())
        ' Reverse playback reports each clip's frames from +500 down to +100 ms, without its first
        ' frame. After the reversal the list runs T0+1.5 s down to T0+1.1 s, then T0+0.5 s down to
        ' T0+0.1 s: 10 entries in all.
        Dim expected As List(Of DateTime) = Frames(T0.AddSeconds(0.1), 5, 100)
        expected.AddRange(Frames(T0.AddSeconds(1.1), 5, 100))
        expected.Reverse()
        Assert.Equal(expected, mSeconds)
    End Sub

    <Fact>
    Public Sub AFileThatIsNotAnExportIsNotPlayed()
        Dim file As String = Path.Combine(mFolder, "a1-2024-03-05-10_15_00.mp4")
        System.IO.File.WriteAllText(file, "not an export")
        mCtrl.StartPlayFile(file)
        ' Pumps messages for 300 ms so the control has time to act on the file before the test
        ' asserts that nothing played.
        Dim until As DateTime = DateTime.Now.AddMilliseconds(300)
        WaitFor(Function() DateTime.Now > until)
        Assert.False(mCtrl.IsPlaying)
        Assert.Empty(mLog)
        ' Find searches nested controls too, and Single requires exactly one control named
        ' lblTime.
        Assert.Equal("Error playing back file, please check your log file", mCtrl.Controls.Find("lblTime", True).Single().Text)
    End Sub

    <Fact>
    Public Sub PausesResumesStepsChangesSpeedAndStops()
        ' 100 frames at 10 fps make a 10-second clip, so every step below happens in the middle of
        ' the clip.
        mCtrl.StartPlayFile(WriteClip(T0, 100, 10))
        WaitFor(Function() mSeconds.Count >= 3)
        mCtrl.PausePlayback()
        Assert.True(mCtrl.IsPaused)
        Dim shown As Integer = mSeconds.Count
        Dim last As DateTime = mSeconds(shown - 1)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(500)
        WaitFor(Function() DateTime.Now > until)
        Assert.Equal(shown, mSeconds.Count)

        mCtrl.ShowNextFrame()
        WaitFor(Function() mSeconds.Count = shown + 1)
        ' One frame forward from the last shown frame is 100 ms later; stepping back at 297
        ' returns to that last frame.
        Assert.Equal(last.AddMilliseconds(100), mSeconds(shown))
        mCtrl.ShowPreviousFrame()
        WaitFor(Function() mSeconds.Count = shown + 2)
        Assert.Equal(last, mSeconds(shown + 1))

        mCtrl.ResumePlayback()
        Assert.False(mCtrl.IsPaused)
        WaitFor(Function() mSeconds.Count >= shown + 4)
        ' Resuming continues from the frame stepped back to, so entry shown+3 is two frames, or
        ' 200 ms, past it.
        Assert.Equal(last.AddMilliseconds(200), mSeconds(shown + 3))

        ' At 4X every fourth frame shows.
        mCtrl.setSpeed(Wrapper.ePlayback_Speeds.Fwd4X)
        Assert.Equal(Wrapper.ePlayback_Speeds.Fwd4X, mCtrl.getSpeed())
        shown = mSeconds.Count
        WaitFor(Function() mSeconds.Count >= shown + 3)
        ' At 4X each reported frame is four 100 ms frames later, so two successive frames after
        ' the switch are 400 ms apart.
        Assert.Equal(400.0, (mSeconds(shown + 2) - mSeconds(shown + 1)).TotalMilliseconds)

        mCtrl.StopPlayback()
        ' Stopping takes effect later, so IsPlaying is still true right after the call.
        Assert.True(mCtrl.IsPlaying)
        WaitFor(Function() Not mCtrl.IsPlaying)
        shown = mSeconds.Count
        until = DateTime.Now.AddMilliseconds(300)
        WaitFor(Function() DateTime.Now > until)
        Assert.Equal(shown, mSeconds.Count)
    End Sub

    <Fact>
    Public Sub RaisesEachFrameBeforeTheClipEndAndThePaneSelected()
        Dim clip As String = WriteClip(T0, 3, 10)
        Dim pane As String = Nothing
        AddHandler mCtrl.OnPaneSelected, Sub(camera, paneNumber) pane = camera & "/" & paneNumber
        mCtrl.StartPlayFile(clip)
        WaitFor(Function() Ends().Length = 1)
        ' The three frames at 0, 100 and 200 ms are all logged before the clip's end event.
        Assert.Equal(New String() {"second 10:15:00.00", "second 10:15:00.10", "second 10:15:00.20", "end " & Path.GetFileName(clip)}, mLog)

        Dim player As Control = mCtrl.Controls.OfType(Of AxNVRPLAYERUILib.AxVelnerioPlayerUI)().Single()
        ' Invokes the protected OnMouseDown by reflection, raising a left-button press at (5,5) on
        ' the player without real mouse input.
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(player, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
        ' The camera of the stream on the pane (stream 0 is camera 1), and the one pane.
        Assert.Equal("1/0", pane)
    End Sub
End Class
