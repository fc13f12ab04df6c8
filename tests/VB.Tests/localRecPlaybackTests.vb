Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' A local recording tree root\yyyy\mm\dd\hh\mm\ss\c1-MM-DD-YYYY-HH_mm_ss_fff.jpg in a temporary folder, with
''' blank.jpg in the program folder (the test host's) while it lives. A message box that the controls show is
''' closed and its text kept in Messages, so that an error path fails the test instead of waiting.
''' </summary>
Public Class RecordingTree
    Implements IDisposable

    ''' <summary>
    ''' A new GUID in "N" format gives each tree its own folder under the temp path, so trees made
    ''' by tests running at the same time do not share files; Dispose deletes this folder with
    ''' everything under it.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "localrec-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Filled by the closer timer's Tick with the text of each modal form it closes. Tests assert
    ''' it is empty to show that no message box came up, or count it where one is expected.
    ''' </summary>
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly mBlank As String = Path.Combine(Application.StartupPath, "blank.jpg")
    ''' <summary>
    ''' Field initializers run in declaration order, so mBlank is already set here. The flag records
    ''' whether blank.jpg was missing from the program folder before this tree, and it decides both
    ''' the copy in the constructor and the delete in Dispose, so a file that was already there is
    ''' left alone.
    ''' </summary>
    Private ReadOnly mCopiedBlank As Boolean = Not File.Exists(mBlank)
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread whenever messages are pumped, and a modal box
    ''' pumps its own loop. Tick therefore runs while a box is up and closes it within about 100 ms,
    ''' instead of leaving the test blocked.
    ''' </summary>
    Private WithEvents mCloser As New Timer With {.Interval = 100, .Enabled = True}

    ''' <summary>Frames at these times (one JPEG each, its grey level 20 times its place in the list).</summary>
    Public Sub New(ByVal ParamArray frames() As DateTime)
        ' The file is copied from the test assembly's base directory to Application.StartupPath,
        ' the host program's folder, which can be a different folder.
        If mCopiedBlank Then File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "blank.jpg"), mBlank)
        Directory.CreateDirectory(Root)
        For i As Integer = 0 To frames.Length - 1
            Dim t As DateTime = frames(i)
            ' There is one folder per second of the frame's time, so frames in the same second,
            ' such as 10:00:00.000 and 10:00:00.500, share a folder and differ only by the
            ' milliseconds in their names.
            Dim dir As String = Path.Combine(Root, t.ToString("yyyy"), t.ToString("MM"), t.ToString("dd"), t.ToString("HH"), t.ToString("mm"), t.ToString("ss"))
            Directory.CreateDirectory(dir)
            Using bmp As New Bitmap(32, 24)
                Using g As Graphics = Graphics.FromImage(bmp)
                    ' The grey level 20 × i must stay within 0 to 255. Color.FromArgb throws
                    ' ArgumentException from the fourteenth frame on (i = 13 gives 260), so a tree
                    ' holds at most 13 frames.
                    g.Clear(Color.FromArgb(20 * i, 20 * i, 20 * i))
                End Using
                ' The name carries the time to the millisecond: a frame at 10:00:00.500 gets a
                ' name ending in 10_00_00_500.jpg.
                bmp.Save(Path.Combine(dir, "c1-" & t.ToString("MM-dd-yyyy-HH_mm_ss_fff") & ".jpg"), Imaging.ImageFormat.Jpeg)
            End Using
        Next
    End Sub

    Private Sub mCloser_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mCloser.Tick
        ' ToList takes a snapshot, because closing a form removes it from Application.OpenForms
        ' while the loop is still going over it.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Modal Then
                ' The text is gathered from the string-typed non-public instance fields that
                ' reflection finds on the form's type, joined with spaces. The tests here only
                ' count these entries or check that there are none.
                Messages.Add(String.Join(" ", f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) x.GetValue(f))))
                ' Closing ends the modal loop, so the code that showed the box goes on and the
                ' test can check what it did next.
                f.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer is disposed first, so no tick runs while the files are being removed.
        mCloser.Dispose()
        ' Removes blank.jpg only if this tree put it there.
        If mCopiedBlank Then File.Delete(mBlank)
        ' The delete is recursive, so the whole dated folder tree goes with the root.
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>Reads and calls the controls' private members, and finds their child controls by name.</summary>
Public Module ControlAccess
    ''' <summary>
    ''' GetField returns Nothing when the runtime type has no such non-public instance field, and
    ''' GetValue then throws NullReferenceException, which fails the calling test.
    ''' </summary>
    Public Function Field(ByVal obj As Object, ByVal name As String) As Object
        Return obj.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(obj)
    End Function

    Public Function Child(ByVal parent As Control, ByVal name As String) As Control
        ' Searches the whole child tree, not just the direct children, and takes the first match.
        ' When no control has the name, the empty array makes (0) throw IndexOutOfRangeException.
        Return parent.Controls.Find(name, True)(0)
    End Function

    Public Sub Invoke(ByVal obj As Object, ByVal name As String, ByVal ParamArray args() As Object)
        ' Used to call protected On… methods such as OnScroll or OnPrintPage, so that a control
        ' raises its event as a user action would. The arguments must fit the method's parameters,
        ' or Invoke throws.
        obj.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(obj, args)
    End Sub

    ''' <summary>Sets the search's start and end (date and time pickers).</summary>
    Public Sub SetRange(ByVal ctrl As Control, ByVal startT As DateTime, ByVal endT As DateTime)
        ' The date pickers get the day at midnight and the time pickers get the full value. For
        ' example, a start of 10:00:00 gives startDate the day's 00:00 and startTime 10:00:00.
        CType(Child(ctrl, "startDate_DT"), DateTimePicker).Value = startT.Date
        CType(Child(ctrl, "startTime_DT"), DateTimePicker).Value = startT
        CType(Child(ctrl, "endDate_DT"), DateTimePicker).Value = endT.Date
        CType(Child(ctrl, "endTime_DT"), DateTimePicker).Value = endT
    End Sub

    ''' <summary>Clicks a button once the running play loop has shown the given frame of the slider.</summary>
    Public Function ClickAtFrame(ByVal ctrl As Control, ByVal button As String, ByVal frame As Integer) As Timer
        ' A Windows Forms timer ticks on the UI thread. It can run during a Play click that has
        ' not yet returned only when the play loop processes pending messages.
        Dim tmr As New Timer With {.Interval = 10}
        AddHandler tmr.Tick, Sub()
                                 ' The slider is compared for equality on each 10 ms tick. If it
                                 ' moves past the frame between two ticks, no click happens and
                                 ' the timer goes on until the caller disposes it.
                                 If CType(Child(ctrl, "frames_Slider"), TrackBar).Value = frame Then
                                     ' The timer is stopped before the click, so a later tick at
                                     ' the same slider value cannot click a second time.
                                     tmr.Stop()
                                     CType(Child(ctrl, button), Button).PerformClick()
                                 End If
                             End Sub
        tmr.Start()
        ' Returned so that the caller's Using disposes it once the blocking Play click comes back.
        Return tmr
    End Function
End Module

Public Class localRecPlaybacknTests
    ''' <summary>
    ''' Frame times in these tests are offsets from T0, which is 10:00:00 on its day, so the folders
    ''' and names of the frames follow from each offset.
    ''' </summary>
    Private Shared ReadOnly T0 As New DateTime(2026, 12, 15, 10, 0, 0)

    Private Shared Function Show(ByVal ctrl As Control) As Form
        ' The form's client area is made exactly the control's size, and the control keeps its own
        ' layout.
        Dim form As New Form With {.ClientSize = ctrl.Size}
        form.Controls.Add(ctrl)
        ' The form is shown and given one DoEvents, so the control's handle exists and pending
        ' layout and paint messages are handled before the test drives it.
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Private Shared Function Frames(ByVal ctrl As localRecPlaybackn.localRecPlaybackCtrln) As Collection
        ' The search results are a Visual Basic Collection, whose items are numbered from 1, not
        ' 0.
        Return CType(Field(ctrl, "SEARCH_RESULTS_COLLECTION"), Collection)
    End Function

    <Fact>
    Public Sub SearchFindsTheFramesBetweenStartAndEndAndTellsWhenThereAreNone()
        ' Six frames with greys 0, 20, 40, 60, 80 and 100, at 10:00:00.000, 10:00:00.500,
        ' 10:00:01, 10:01:05, 10:02:00 and 11:00:00.
        Using tree As New RecordingTree(T0, T0.AddMilliseconds(500), T0.AddSeconds(1), T0.AddMinutes(1).AddSeconds(5), T0.AddMinutes(2), T0.AddHours(1)),
              form As Form = Show(New localRecPlaybackn.localRecPlaybackCtrln())
            ' Show added the control as the form's only child, so index 0 is that control.
            Dim ctrl = CType(form.Controls(0), localRecPlaybackn.localRecPlaybackCtrln)
            ctrl.init()
            ctrl.VIDEO_PATH = tree.Root
            ' The range runs from 10:00:00 to 10:01:59 on the same day.
            SetRange(ctrl, T0, T0.AddMinutes(1).AddSeconds(59))
            ctrl.doSearchPlayBack()
            Assert.Equal("Searching done..recordings found!", Child(ctrl, "timeStamp_Txt").Text)
            Assert.Equal(4, Frames(ctrl).Count)  ' 10:00:00.000 to 10:01:05; not 10:02 nor 11:00
            ' With numbering from 1, item 4 is the last of the four found, the 10:01:05 frame. Its
            ' name ends in _000 because that frame was made at a whole second.
            Assert.EndsWith("c1-12-15-2026-10_01_05_000.jpg", CStr(Frames(ctrl)(4)))
            Assert.True(Child(ctrl, "cmdPlay").Enabled)

            ' 10:03 to 10:50 holds no frame; the nearest frames lie at 10:02 and 11:00.
            SetRange(ctrl, T0.AddMinutes(3), T0.AddMinutes(50))
            ctrl.doSearchPlayBack()
            Assert.Equal("No recordings found in the given time period", Child(ctrl, "timeStamp_Txt").Text)
            Assert.False(Child(ctrl, "cmdPlay").Enabled)

            ' The "absent" folder is not created under the root.
            ctrl.VIDEO_PATH = Path.Combine(tree.Root, "absent")
            ctrl.doSearchPlayBack()
            Assert.Equal("Folder not found - No recording found for this camera", Child(ctrl, "timeStamp_Txt").Text)
            ' Up to this point, the three outcomes are reported only through the label, and no
            ' message box was shown.
            Assert.Empty(tree.Messages)

            ' An end before the start is refused before the folder is looked at.
            SetRange(ctrl, T0, T0.AddHours(-2))
            ctrl.doSearchPlayBack()
            Assert.Equal("Start and End dates are not compatible", Child(ctrl, "timeStamp_Txt").Text)
            ' The refused range is the one outcome in this test that shows a message box. The
            ' closer timer closed it and left its text as the single entry.
            Assert.Equal(1, tree.Messages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub PlaysForwardAndBackWithPauseSpeedAndStepping()
        ' Six frames one second apart, from 10:00:00 to 10:00:05, with greys 0 to 100 in steps of
        ' 20.
        Using tree As New RecordingTree(T0, T0.AddSeconds(1), T0.AddSeconds(2), T0.AddSeconds(3), T0.AddSeconds(4), T0.AddSeconds(5)),
              form As Form = Show(New localRecPlaybackn.localRecPlaybackCtrln())
            Dim ctrl = CType(form.Controls(0), localRecPlaybackn.localRecPlaybackCtrln)
            ctrl.init()
            ctrl.VIDEO_PATH = tree.Root
            SetRange(ctrl, T0, T0.AddSeconds(59))
            ctrl.doSearchPlayBack()
            Dim slider = CType(Child(ctrl, "frames_Slider"), TrackBar)
            Dim picture = CType(Child(ctrl, "jpegVideo_Picture"), PictureBox)
            Dim label As Control = Child(ctrl, "timeStamp_Txt")

            ' Speed: the frame-rate slider sets the frames a second.
            CType(Child(ctrl, "frameRate_Slider"), TrackBar).Value = 5
            ' The frames-a-second property is a string, and moving the frame-rate slider to 5 is
            ' expected to set it to "5".
            Assert.Equal("5", ctrl.INITIAL_FRAMES_PER_SEC)
            Dim watch = Diagnostics.Stopwatch.StartNew()
            CType(Child(ctrl, "cmdPlay"), Button).PerformClick()
            ' The elapsed time is read right after PerformClick, so the click is expected to
            ' return only when playback has reached the last frame. Six frames at 200 ms each take
            ' about 1200 ms, and the range leaves room for timing.
            Assert.InRange(watch.ElapsedMilliseconds, 1100, 5000)  ' six frames at 5 a second
            ' The label gives the direction, the date, the time with milliseconds after the dash,
            ' and the camera; 10:00:05-000 is the last frame.
            Assert.Equal(" >>>   Date: 12-15-2026 Time: 10:00:05-000 [C1]", label.Text)
            ' The slider counts frames from 1, so 6 is the sixth and last frame, in step with the
            ' collection's numbering.
            Assert.Equal(6, slider.Value)
            ' JPEG compression shifts the grey a little, so a band of ±8 around 100 (20 × 5) is
            ' accepted.
            Assert.InRange(CType(picture.Image, Bitmap).GetPixel(5, 5).R, 92, 108)  ' the sixth frame's grey

            ' Pause at the third frame; Play goes on from there to the end.
            CType(Child(ctrl, "frameRate_Slider"), TrackBar).Value = 30
            ' Pause is clicked from the timer while the Play click is still running, and the Using
            ' disposes the timer after Play returns.
            Using ClickAtFrame(ctrl, "cmdPause", 3)
                CType(Child(ctrl, "cmdPlay"), Button).PerformClick()
            End Using
            ' After pausing with the slider at 3, START_FRAME holds 4, the frame Play resumes
            ' from, while the label still shows frame 3, 10:00:02.
            Assert.Equal(4, Field(ctrl, "START_FRAME"))
            Assert.Contains("10:00:02", label.Text)
            ' The forward button resumes from START_FRAME and runs to the last frame.
            CType(Child(ctrl, "cmdFwd"), Button).PerformClick()
            Assert.Contains("10:00:05", label.Text)

            ' Back from the frame the slider shows, stopped after the fourth; Back again goes on to the first.
            Using ClickAtFrame(ctrl, "cmdStop", 4)
                CType(Child(ctrl, "cmdBack"), Button).PerformClick()
            End Using
            Assert.Contains(" <<< ", label.Text)
            ' Frame n is at 10:00:00 plus n − 1 seconds, so frame 4 is 10:00:03.
            Assert.Contains("10:00:03", label.Text)
            ' A second Back continues from the stopped frame down to frame 1, 10:00:00.
            CType(Child(ctrl, "cmdBack"), Button).PerformClick()
            Assert.Contains("10:00:00", label.Text)

            ' Stepping: moving the frame slider shows that frame.
            slider.Value = 2
            Invoke(slider, "OnScroll", EventArgs.Empty)
            Assert.Contains("10:00:01", label.Text)
            ' Frame 2 has grey 20, accepted within ±8.
            Assert.InRange(CType(picture.Image, Bitmap).GetPixel(5, 5).R, 12, 28)
            Assert.Empty(tree.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub PrintsTheFrameClearsThePanelAndAsksTheHostToCopy()
        ' A single frame at T0 with i = 0, so its grey is 0, which is black.
        Using tree As New RecordingTree(T0),
              form As Form = Show(New localRecPlaybackn.localRecPlaybackCtrln())
            Dim ctrl = CType(form.Controls(0), localRecPlaybackn.localRecPlaybackCtrln)
            ctrl.init()
            ctrl.VIDEO_PATH = tree.Root
            SetRange(ctrl, T0, T0.AddSeconds(1))
            ctrl.doSearchPlayBack()
            Dim picture = CType(Child(ctrl, "jpegVideo_Picture"), PictureBox)
            ' Kept so the check below can show that Clear puts a different image in the box.
            Dim frame As Image = picture.Image

            ' Mono prints through a CUPS printer (none here: Print throws InvalidPrinterException), so the page is
            ' handed to the document's PrintPage handlers on a bitmap.
            Dim doc = CType(ctrl.GetType().GetProperty("img_prnt", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(ctrl), Printing.PrintDocument)
            Using page As New Bitmap(200, 200), g As Graphics = Graphics.FromImage(page)
                g.Clear(Color.White)
                ' OnPrintPage raises PrintPage with a Graphics on the 200 × 200 bitmap as the
                ' page, with both the page and margin bounds covering the whole bitmap.
                Invoke(doc, "OnPrintPage", New Printing.PrintPageEventArgs(g, New Rectangle(0, 0, 200, 200), New Rectangle(0, 0, 200, 200), New Printing.PageSettings()))
                ' (20, 20) is 10 pixels into the frame in both directions, inside even its own 32
                ' × 24 size, while (5, 5) lies above and to the left of the frame.
                Assert.InRange(page.GetPixel(20, 20).R, 0, 10)  ' the black frame from (10, 10)
                Assert.Equal(Color.White.ToArgb(), page.GetPixel(5, 5).ToArgb())
            End Using

            ' Clearing puts blank.jpg in the picture box, which is why RecordingTree makes sure
            ' the file is in the program folder.
            CType(Child(ctrl, "cmdClearPicture"), Button).PerformClick()
            Assert.NotSame(frame, picture.Image)
            Assert.Equal(352, picture.Image.Width)  ' blank.jpg from the program folder
            Assert.Equal("", Child(ctrl, "timeStamp_Txt").Text)

            Dim asked As Integer = 0
            AddHandler ctrl.cpToClipBtnClick, Sub(s, e) asked += 1
            ' Raising the control's own Click is expected to raise cpToClipBtnClick exactly once.
            Invoke(ctrl, "OnClick", EventArgs.Empty)
            Assert.Equal(1, asked)
            Assert.Empty(tree.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub EachPropertyRaisesItsChangeEvent()
        ' No form or init is used here, because the property setters are expected to raise their
        ' events on a bare control.
        Using ctrl As New localRecPlaybackn.localRecPlaybackCtrln()
            Dim raised As New List(Of String)
            AddHandler ctrl.VIDEO_PATHChange, Sub() raised.Add("VIDEO_PATH")
            AddHandler ctrl.VZ_NAMEChange, Sub() raised.Add("VZ_NAME")
            AddHandler ctrl.CAMERA_INDEXChange, Sub() raised.Add("CAMERA_INDEX")
            AddHandler ctrl.VZ_MAC_ADDRESSChange, Sub() raised.Add("VZ_MAC_ADDRESS")
            AddHandler ctrl.INITIAL_FRAMES_PER_SECChange, Sub() raised.Add("INITIAL_FRAMES_PER_SEC")
            AddHandler ctrl.BackColorChange, Sub() raised.Add("BackColor")
            ctrl.VIDEO_PATH = "rec"
            ctrl.VZ_NAME = "nvr1"
            ctrl.CAMERA_INDEX = "3"
            ctrl.VZ_MAC_ADDRESS = "00:11"
            ctrl.INITIAL_FRAMES_PER_SEC = "12"
            ctrl.BackColor = Color.Black
            ' One event is raised per assignment, in the order of the assignments.
            Assert.Equal({"VIDEO_PATH", "VZ_NAME", "CAMERA_INDEX", "VZ_MAC_ADDRESS", "INITIAL_FRAMES_PER_SEC", "BackColor"}, raised)
            Assert.Equal("12", ctrl.INITIAL_FRAMES_PER_SEC)
            ' "fast" cannot be converted to a number. The setter is expected to throw
            ' InvalidCastException, as Visual Basic's string-to-number conversion does.
            Assert.Throws(Of InvalidCastException)(Sub() ctrl.INITIAL_FRAMES_PER_SEC = "fast")
        End Using
    End Sub
End Class

''' <summary>
''' 036's jobs on a shown form. Its search and play loops wait between frames through kernel32's Sleep
''' (sysFunctions.vb, the stand-in in stubs/NativeDlls).
''' </summary>
Public Class localRecPlaybackTests
    Private Shared ReadOnly T0 As New DateTime(2026, 12, 15, 10, 0, 0)

    Private Shared Function Show(ByVal ctrl As Control) As Form
        ' Unlike the first class, the form has a fixed 640 × 520 client area and the control is
        ' docked to fill it.
        Dim form As New Form With {.ClientSize = New Size(640, 520)}
        ctrl.Dock = DockStyle.Fill
        form.Controls.Add(ctrl)
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Private Shared Sub Click(ByVal ctrl As Control, ByVal button As String)
        CType(Child(ctrl, button), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Polls the condition every 5 ms for up to 30 s, pumping messages in between so that UI-thread
    ''' work such as label updates can run. If the time runs out, the final assertion fails the
    ''' test.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As DateTime = DateTime.Now.AddSeconds(30)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
        Assert.True(condition())
    End Sub

    ''' <summary>A container recording: root\yyyy\mm\dd\hh\mm\rSS, each a run of header (20 bytes, the image size at 16) and JPEG.</summary>
    Private Shared Sub WriteContainer(ByVal root As String, ByVal t As DateTime, ByVal ParamArray greys() As Integer)
        ' The folders stop at the minute and the second goes into the file name, so one file holds
        ' the frames of one second.
        Dim dir As String = Path.Combine(root, t.ToString("yyyy"), t.ToString("MM"), t.ToString("dd"), t.ToString("HH"), t.ToString("mm"))
        Directory.CreateDirectory(dir)
        ' For example, a container at 10:00:30 is written as r30 in the 10\00 folders of its day.
        Using file As New BinaryWriter(IO.File.Create(Path.Combine(dir, "r" & t.ToString("ss"))))
            For Each grey As Integer In greys
                ' Each JPEG is written to memory first, so its length is known for the header
                ' before its bytes are written.
                Dim jpeg As New MemoryStream()
                Using bmp As New Bitmap(32, 24), g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.FromArgb(grey, grey, grey))
                    bmp.Save(jpeg, Imaging.ImageFormat.Jpeg)
                End Using
                ' Each Integer is written as four little-endian bytes, so 1, 0, 0 and 0 fill bytes
                ' 0 to 15, the length fills bytes 16 to 19, and the JPEG follows.
                file.Write(1) : file.Write(0) : file.Write(0) : file.Write(0) : file.Write(CInt(jpeg.Length))
                file.Write(jpeg.ToArray())
            Next
        End Using
    End Sub

    Private Shared Function Grey(ByVal ctrl As Control) As Integer
        ' The frames are drawn with equal red, green and blue, so the red of pixel (5, 5) stands
        ' for the grey level.
        Return CType(CType(Child(ctrl, "jpegVideo_Picture"), PictureBox).Image, Bitmap).GetPixel(5, 5).R
    End Function

    <Fact>
    Public Sub SearchShowsEachFrameInTheRangeAndTellsWhenThereIsNone()
        ' Greys follow the order given: 10:00:00 is 0, 10:00:00.500 is 20, 11:00 is 40 and 10:45
        ' is 60.
        Using tree As New RecordingTree(T0, T0.AddMilliseconds(500), T0.AddHours(1), T0.AddMinutes(45)),
              form As Form = Show(New localRecPlayback.localRecPlaybackCtrl())
            Dim ctrl = CType(form.Controls(0), localRecPlayback.localRecPlaybackCtrl)
            Dim label As Control = Child(ctrl, "timeStamp_Txt")
            ctrl.VIDEO_PATH = Path.Combine(tree.Root, "absent")
            ctrl.VZ_MAC_ADDRESS = "00:11"
            ctrl.CAMERA_INDEX = "1"
            ' 09:00 to 09:59 holds no frame, and the missing folder is reported before this range
            ' matters.
            SetRange(ctrl, T0.AddHours(-1), T0.AddMinutes(-1))
            Click(ctrl, "zbtnSearch")
            Assert.Equal("Folder not found - No recording found for this camera", label.Text)

            ctrl.VIDEO_PATH = tree.Root
            Click(ctrl, "zbtnSearch")
            Assert.Equal("No recordings found in the given time period", label.Text)
            ' With nothing found, the picture box shows blank.jpg, which is 352 pixels wide.
            Assert.Equal(352, CType(Child(ctrl, "jpegVideo_Picture"), PictureBox).Image.Width)  ' blank.jpg

            ' 10:00 to 10:30 takes the two frames of 10:00 and leaves out 10:45 and 11:00.
            SetRange(ctrl, T0, T0.AddMinutes(30))
            Click(ctrl, "zbtnSearch")
            ' This is a reference to the control's own collection. Because it is read again after
            ' later searches, those searches must empty and refill this same object rather than
            ' replace it.
            Dim found = CType(Field(ctrl, "SEARCH_RESULTS_COLLECTION"), Collection)
            Assert.Equal(2, found.Count)  ' not 10:45 nor 11:00
            ' The label ends on the last frame found, 10:00:00-500, and the picture shows its
            ' grey, 20.
            Assert.Equal("Searching: Date: 12-15-2026 Time: 10:00:00-500 [C1]", label.Text)
            Assert.InRange(Grey(ctrl), 12, 28)

            ' After a search that found 32767 frames the next one empties the list and numbers its frames from 1.
            For i As Integer = 3 To 32767
                found.Add("", CStr(i))
            Next
            Click(ctrl, "zbtnSearch")
            ' The count is back to two entries, read through the same reference.
            Assert.Equal(2, found.Count)
            Assert.True(found.Contains("1"))
            Assert.Empty(tree.Messages)
        End Using
    End Sub

    ''' <summary>A search over three days keeps the start time on the first day and the end time on the last; the day
    ''' between, and the other hours of the first and last day, are searched whole.</summary>
    <Fact>
    Public Sub SearchOverSeveralDaysAppliesTheStartAndEndTimesOnTheirOwnDays()
        ' Frames on the first day at 10:20, 10:40 and 12:40, on the second day at 10:10 and 12:40,
        ' and on the third day at 10:10, 12:10 and 12:20.
        Using tree As New RecordingTree(T0.AddMinutes(20), T0.AddMinutes(40), T0.AddHours(2).AddMinutes(40), T0.AddDays(1).AddMinutes(10),
                                        T0.AddDays(1).AddHours(2).AddMinutes(40), T0.AddDays(2).AddMinutes(10), T0.AddDays(2).AddHours(2).AddMinutes(10),
                                        T0.AddDays(2).AddHours(2).AddMinutes(20)),
              form As Form = Show(New localRecPlayback.localRecPlaybackCtrl())
            Dim ctrl = CType(form.Controls(0), localRecPlayback.localRecPlaybackCtrl)
            ctrl.VIDEO_PATH = tree.Root
            ctrl.VZ_MAC_ADDRESS = "00:11"
            ctrl.CAMERA_INDEX = "1"
            ' The range runs from 10:30 on the first day to 12:15 on the third.
            SetRange(ctrl, T0.AddMinutes(30), T0.AddDays(2).AddHours(2).AddMinutes(15))
            Click(ctrl, "zbtnSearch")
            ' Keeps the text after the last backslash of each result, so the expected list
            ' compares file names; a result with no backslash would keep its whole path.
            Dim found = CType(Field(ctrl, "SEARCH_RESULTS_COLLECTION"), Collection).Cast(Of String)().Select(Function(f) f.Substring(f.LastIndexOf("\") + 1))
            ' 10:20 on the first day falls before the start and 12:20 on the third day after the
            ' end, so both are left out. 10:10 on the later days and 12:40 on the earlier days are
            ' kept, because the start time binds the first day only and the end time the last day
            ' only.
            Assert.Equal({"c1-12-15-2026-10_40_00_000.jpg", "c1-12-15-2026-12_40_00_000.jpg", "c1-12-16-2026-10_10_00_000.jpg",
                          "c1-12-16-2026-12_40_00_000.jpg", "c1-12-17-2026-10_10_00_000.jpg", "c1-12-17-2026-12_10_00_000.jpg"}, found)
            Assert.Empty(tree.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub PlaysTheFramesFoundForwardAndBackWithPauseAndSpeed()
        ' Six frames, one a second from 10:00:00, with greys 0 to 100.
        Using tree As New RecordingTree(T0, T0.AddSeconds(1), T0.AddSeconds(2), T0.AddSeconds(3), T0.AddSeconds(4), T0.AddSeconds(5)),
              form As Form = Show(New localRecPlayback.localRecPlaybackCtrl())
            Dim ctrl = CType(form.Controls(0), localRecPlayback.localRecPlaybackCtrl)
            Dim label As Control = Child(ctrl, "timeStamp_Txt")
            ctrl.VIDEO_PATH = tree.Root
            ctrl.VZ_MAC_ADDRESS = "00:11"
            ctrl.CAMERA_INDEX = "1"
            SetRange(ctrl, T0, T0.AddMinutes(1))
            Click(ctrl, "zbtnSearch")
            Click(ctrl, "zbtnPause")

            ' At 1 frame a second each frame shows for 250 ms: paused at the third, Play goes on from there.
            Dim watch = Diagnostics.Stopwatch.StartNew()
            Using ClickAtFrame(ctrl, "zbtnPause", 3)
                Click(ctrl, "zbtnPlay")
            End Using
            ' Two frames at 250 ms each take about 500 ms, so 450 ms is the lower bound.
            Assert.InRange(watch.ElapsedMilliseconds, 450, 5000)
            ' With the slider at 3, the label still shows the second frame, 10:00:01, marked as
            ' paused.
            Assert.Equal(" >>>   Date: 12-15-2026 Time: 10:00:01-000 [C1] [Paused]", label.Text)
            Click(ctrl, "zbtnPlay")
            ' Play resumes and runs to the last frame, whose grey is 100.
            Assert.Contains("10:00:05", label.Text)
            Assert.InRange(Grey(ctrl), 92, 108)

            ' Paused at the end, back to the first frame at 4 frames a second.
            Click(ctrl, "zbtnPause")
            ' The rate is changed while paused, and the Rewind below is expected to finish within
            ' a second.
            CType(Child(ctrl, "frameRate_Slider"), TrackBar).Value = 4
            watch.Restart()
            Click(ctrl, "zbtnRewind")
            Assert.InRange(watch.ElapsedMilliseconds, 0, 1000)
            ' Rewind shows the "<<<" direction and ends on the first frame, which is black.
            Assert.Equal(" <<<   Date: 12-15-2026 Time: 10:00:00-000 [C1]", label.Text)
            Assert.InRange(Grey(ctrl), 0, 8)
            ' Forward runs from the first frame to the last.
            Click(ctrl, "zbtnForward")
            Assert.Contains(" >>> ", label.Text)
            Assert.Contains("10:00:05", label.Text)
            Assert.Empty(tree.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub IsoModeFindsTheRecordingsSpanPlaysItAndStepsThroughItsSeconds()
        ' Frames at 10:00:02, 03, 04 and 07, with greys 0, 20, 40 and 60; there are no frames at
        ' 05 and 06.
        Using tree As New RecordingTree(T0.AddSeconds(2), T0.AddSeconds(3), T0.AddSeconds(4), T0.AddSeconds(7)),
              form As Form = Show(New localRecPlayback.localRecPlaybackCtrl())
            Dim ctrl = CType(form.Controls(0), localRecPlayback.localRecPlaybackCtrl)
            ctrl.VIDEO_PATH = tree.Root
            ' Outside ISO mode, the traversal sets the time pickers to the first and last frame
            ' times and the span label to the 5 seconds between them.
            ctrl.autoTraverseBaseFolder()
            Assert.Equal(T0.AddSeconds(2), CType(Child(ctrl, "startTime_DT"), DateTimePicker).Value)
            Assert.Equal(T0.AddSeconds(7), CType(Child(ctrl, "endTime_DT"), DateTimePicker).Value)
            Assert.StartsWith("Duration: 0 Minutes, 5 Seconds", Child(ctrl, "TimeSpan_Lbl").Text)
            ' The tree holds JPEG files and no "r" container files, so container mode stays off.
            Assert.False(ctrl.IS_CONTAINER_MODE)

            ' In ISO mode the top panel hides and the span plays a second at a time, to its last frame.
            ctrl.ISO_PLAYBACK_MODE = True
            Assert.False(Child(ctrl, "PanelTop").Visible)
            ' Traversed again in ISO mode, the span plays to its last frame, 10:00:07.
            ctrl.autoTraverseBaseFolder()
            Assert.Contains("10:00:07", Child(ctrl, "timeStamp_Txt").Text)
            ' Paused, single steps show the next seconds' frames.
            Click(ctrl, "zbtnPause")
            Click(ctrl, "zBtnSingleStep")
            Assert.Contains("10:00:03", Child(ctrl, "timeStamp_Txt").Text)
            Click(ctrl, "zBtnSingleStep")
            Assert.Contains("10:00:04", Child(ctrl, "timeStamp_Txt").Text)
            Assert.InRange(Grey(ctrl), 32, 48)
            Assert.Empty(tree.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub IsoModePlaysTheRecordingsFirstSecond()
        Using tree As New RecordingTree(T0, T0.AddSeconds(1)),
              form As Form = Show(New localRecPlayback.localRecPlaybackCtrl())
            Dim ctrl = CType(form.Controls(0), localRecPlayback.localRecPlaybackCtrl)
            ' Each text the label takes is collected, because the play moves on past 10:00:00
            ' before the traversal returns.
            Dim shown As New List(Of String)
            AddHandler Child(ctrl, "timeStamp_Txt").TextChanged, Sub(s, e) shown.Add(CType(s, Control).Text)
            ctrl.VIDEO_PATH = tree.Root
            ctrl.ISO_PLAYBACK_MODE = True
            ctrl.autoTraverseBaseFolder()
            Assert.Contains(shown, Function(t) t.Contains("10:00:00"))
            Assert.Empty(tree.Messages)
        End Using
        ' A recording of 9.5 hours (34201 seconds): paused at its first frame, a step from the second last shows its last.
        Using tree As New RecordingTree(T0, T0.AddHours(9.5)),
              form As Form = Show(New localRecPlayback.localRecPlaybackCtrl())
            Dim ctrl = CType(form.Controls(0), localRecPlayback.localRecPlaybackCtrl)
            ' The handler pauses the play as soon as the label shows the first frame,
            ' 10:00:00-000, so the traversal does not run through the whole span.
            AddHandler Child(ctrl, "timeStamp_Txt").TextChanged, Sub(s, e) If CType(s, Control).Text.EndsWith("10:00:00-000 [C1]") Then Click(ctrl, "zbtnPause")
            ctrl.VIDEO_PATH = tree.Root
            ctrl.ISO_PLAYBACK_MODE = True
            ctrl.autoTraverseBaseFolder()
            Dim slider = CType(Child(ctrl, "frames_Slider"), TrackBar)
            ' 10:00:00 to 19:30:00 is 34200 seconds, and counting both ends gives 34201 slider
            ' positions, one per second.
            Assert.Equal(34201, slider.Maximum)
            ' Position 34200 is the second-to-last second. One step moves to 34201, the 19:30:00
            ' frame, whose grey is 20 as the tree's second frame.
            slider.Value = 34200
            Click(ctrl, "zBtnSingleStep")
            Assert.Contains("12-15-2026 Time: 19:30:00", Child(ctrl, "timeStamp_Txt").Text)
            Assert.InRange(Grey(ctrl), 12, 28)
            Assert.Empty(tree.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ContainerModeReadsTheFramesOfAContainerFile()
        ' The tree starts empty, so the two container files written next are its only recordings.
        Using tree As New RecordingTree(),
              form As Form = Show(New localRecPlayback.localRecPlaybackCtrl())
            ' A container at 10:00:00 holding two frames, greys 200 then 100, and one at 10:00:30
            ' holding one frame of grey 50.
            WriteContainer(tree.Root, T0, 200, 100)
            WriteContainer(tree.Root, T0.AddSeconds(30), 50)
            Dim ctrl = CType(form.Controls(0), localRecPlayback.localRecPlaybackCtrl)
            ' Written as on Windows, so that the time stamp finds its eight path segments.
            ctrl.VIDEO_PATH = tree.Root.Replace("/", "\")
            ctrl.ISO_PLAYBACK_MODE = True
            ctrl.autoTraverseBaseFolder()
            ' The "r" files put the control in container mode.
            Assert.True(ctrl.IS_CONTAINER_MODE)
            ' The end picker is expected at 10:00:59, the end of the minute the containers lie in,
            ' though the last file is at 10:00:30; the span is 59 seconds.
            Assert.Equal(T0.AddSeconds(59), CType(Child(ctrl, "endTime_DT"), DateTimePicker).Value)
            Assert.StartsWith("Duration: 0 Minutes, 59 Seconds", Child(ctrl, "TimeSpan_Lbl").Text)
            ' Every frame of the span is shown in turn, the last that of 10:00:30.
            Assert.InRange(Grey(ctrl), 42, 58)
            Assert.Empty(tree.Messages)
        End Using
    End Sub

    ''' <summary>A recording over midnight, of frames or in containers, is played on into the next day's folder, to its
    ''' last frame.</summary>
    <Fact>
    Public Sub IsoModePlaysARecordingOverMidnight()
        ' One frame a second before the midnight that starts T0's day and one a second after it,
        ' with greys 0 and 20.
        Using tree As New RecordingTree(T0.Date.AddSeconds(-1), T0.Date.AddSeconds(1)),
              form As Form = Show(New localRecPlayback.localRecPlaybackCtrl())
            Dim ctrl = CType(form.Controls(0), localRecPlayback.localRecPlaybackCtrl)
            ctrl.VIDEO_PATH = tree.Root
            ctrl.ISO_PLAYBACK_MODE = True
            ctrl.autoTraverseBaseFolder()
            ' The frame after midnight, grey 20 in the next day's folder, is the last one shown.
            Assert.InRange(Grey(ctrl), 12, 28)
            Assert.Contains("12-15-2026 Time: 00:00:01", Child(ctrl, "timeStamp_Txt").Text)
        End Using
        Using tree As New RecordingTree(),
              form As Form = Show(New localRecPlayback.localRecPlaybackCtrl())
            ' Over the new year: its end is in the next year's folder.
            WriteContainer(tree.Root, New DateTime(2027, 1, 1).AddSeconds(-2), 100)
            WriteContainer(tree.Root, New DateTime(2027, 1, 1).AddSeconds(1), 200)
            Dim ctrl = CType(form.Controls(0), localRecPlayback.localRecPlaybackCtrl)
            ctrl.VIDEO_PATH = tree.Root.Replace("/", "\")
            ctrl.ISO_PLAYBACK_MODE = True
            ctrl.autoTraverseBaseFolder()
            ' The last frame shown is the grey 200 frame from the next year's folder.
            Assert.InRange(Grey(ctrl), 192, 208)
            Assert.Empty(tree.Messages)
        End Using
    End Sub

    ''' <summary>A second's container file that another reader has open for reading only, as a disc's files are: its
    ''' frame is read and shown.</summary>
    <Fact>
    Public Sub ContainerModeReadsAContainerFileOpenForReadingElsewhere()
        Using tree As New RecordingTree(),
              form As Form = Show(New localRecPlayback.localRecPlaybackCtrl())
            WriteContainer(tree.Root, T0, 200)
            Dim ctrl = CType(form.Controls(0), localRecPlayback.localRecPlaybackCtrl)
            ctrl.VIDEO_PATH = tree.Root.Replace("/", "\")
            ctrl.ISO_PLAYBACK_MODE = True
            ' While this stream is open with read sharing only, a second open of the file succeeds
            ' only if it asks for read access alone and allows read sharing. Grey 200 below shows
            ' that the frame was read through such an open.
            Using reader As New FileStream(Path.Combine(tree.Root, "2026", "12", "15", "10", "00", "r00"), FileMode.Open, FileAccess.Read, FileShare.Read)
                ctrl.autoTraverseBaseFolder()
            End Using
            Assert.InRange(Grey(ctrl), 192, 208)
            Assert.Empty(tree.Messages)
        End Using
    End Sub

    ''' <summary>A recording tree root\yyyy\mm\dd\hh of copies of the test clip, named prefix-yyyy-MM-dd-HH_mm_ss.mp4 from the
    ''' given seconds after T0.</summary>
    Private Shared Sub WriteClips(ByVal root As String, ByVal prefix As String, ByVal ParamArray seconds() As Integer)
        Dim data As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        ' Walks up from the test assembly's folder until one holds tests\data\testsrc-mpeg4.mp4.
        ' At the top of the disk, Parent is Nothing and the next check throws
        ' NullReferenceException.
        While Not File.Exists(Path.Combine(data.FullName, "tests", "data", "testsrc-mpeg4.mp4"))
            data = data.Parent
        End While
        ' The clips go straight into the 10 o'clock hour folder of T0's day, with no minute or
        ' second folders.
        Dim hour As String = Path.Combine(root, "2026", "12", "15", "10")
        Directory.CreateDirectory(hour)
        For Each s As Integer In seconds
            ' For example, prefix m1 and 6 seconds give a name ending in -10_00_06.mp4, a copy of
            ' the same clip.
            File.Copy(Path.Combine(data.FullName, "tests", "data", "testsrc-mpeg4.mp4"), Path.Combine(hour, prefix & T0.AddSeconds(s).ToString("-yyyy-MM-dd-HH_mm_ss") & ".mp4"))
        Next
    End Sub

    <Fact>
    Public Sub SearchesAndPlaysMpegRecordingsThroughTheMpegPlayer()
        Using tree As New RecordingTree(),
              form As Form = Show(New localRecPlayback.localRecPlaybackCtrl())
            ' Three copies of the clip, starting at 10:00:00, 10:00:06 and 10:00:12.
            WriteClips(tree.Root, "m1", 0, 6, 12)
            Dim ctrl = CType(form.Controls(0), localRecPlayback.localRecPlaybackCtrl)
            Dim label As Control = Child(ctrl, "timeStamp_Txt")
            ctrl.VIDEO_PATH = tree.Root
            ' The "m" files choose the MPEG player and the tree's mp4 files make its playlist.
            ctrl.autoTraverseBaseFolder()
            Assert.True(Child(ctrl, "AdMpegVideoCtrl").Visible)
            Assert.False(Child(ctrl, "jpegVideo_Picture").Visible)
            ' The duration runs from the first clip's start to the last clip's start as the names
            ' give them, 12 seconds.
            Assert.StartsWith("Duration: 0 Minutes, 12 Seconds", Child(ctrl, "TimeSpan_Lbl").Text)

            ' The search plays the playlist from the start time; each second shown is on the label.
            SetRange(ctrl, T0.AddSeconds(4), T0.AddSeconds(12))
            Click(ctrl, "zbtnSearch")
            WaitFor(Function() label.Text.Contains("10:00:08"))
            Click(ctrl, "zbtnPause")
            Dim player = CType(Child(ctrl, "AdMpegVideoCtrl"), PelneMex.VideoControls.ADMpegVideo)
            ' PAUSE is expected to be true after zbtnPause.
            Assert.True(player.PAUSE)
            ' Play plays the playlist from its first clip.
            Click(ctrl, "zbtnPlay")
            ' From the first clip, 10:00:02 shows before 10:00:08 would, showing that Play started
            ' back at the beginning.
            WaitFor(Function() label.Text.Contains("10:00:02"))
            Click(ctrl, "zbtnStop")

            ' Play takes its start from the time picker: from 10:00:08 it plays the second clip (10:00:06), not the first.
            Dim seconds As New Concurrent.ConcurrentQueue(Of DateTime)
            AddHandler player.FinDisplayingSec, Sub(s, t) seconds.Enqueue(t)
            SetRange(ctrl, T0.AddSeconds(8), T0.AddSeconds(12))
            Click(ctrl, "zbtnPlay")
            ' Waits until 10:00:09, inside the second clip, has been displayed.
            WaitFor(Function() seconds.Contains(T0.AddSeconds(9)))
            Click(ctrl, "zbtnStop")
            ' The earliest second reported is 10:00:06, the second clip's start, so the first clip
            ' was not played.
            Assert.Equal(T0.AddSeconds(6), seconds.Min())
            Assert.Empty(tree.Messages)
        End Using
    End Sub

    ''' <summary>A tree of one clip: ISO mode plays it on load, and a search over it plays it.</summary>
    <Fact>
    Public Sub ASingleMpegRecordingPlaysInIsoModeAndFromASearch()
        Using tree As New RecordingTree(),
              form As Form = Show(New localRecPlayback.localRecPlaybackCtrl())
            ' One clip, starting at 10:00:00.
            WriteClips(tree.Root, "m1", 0)
            Dim ctrl = CType(form.Controls(0), localRecPlayback.localRecPlaybackCtrl)
            Dim label As Control = Child(ctrl, "timeStamp_Txt")
            ctrl.VIDEO_PATH = tree.Root
            ctrl.ISO_PLAYBACK_MODE = True
            ctrl.autoTraverseBaseFolder()
            ' ISO mode starts playing during the traversal, and WaitFor pumps messages until
            ' 10:00:03 shows.
            WaitFor(Function() label.Text.Contains("10:00:03"))
            Click(ctrl, "zbtnStop")

            ' Back in search mode on the same control, a search over 10:00:00 to 10:00:10 plays
            ' the clip again.
            ctrl.ISO_PLAYBACK_MODE = False
            SetRange(ctrl, T0, T0.AddSeconds(10))
            Click(ctrl, "zbtnSearch")
            WaitFor(Function() label.Text.Contains("10:00:04"))
            Click(ctrl, "zbtnStop")
            Assert.Empty(tree.Messages)
        End Using
    End Sub

    ''' <summary>Clips of 6 s at 10:00:00 and 10:00:20. A search from inside the first plays it from its start with its own
    ''' seconds, then the next one; Play after Pause plays the list once more, as one playback. The seconds shown go up in
    ''' order.</summary>
    <Fact>
    Public Sub MpegSearchFromInsideAClipAndPlayAfterPauseShowTheClipsInOrder()
        Using tree As New RecordingTree(),
              form As Form = Show(New localRecPlayback.localRecPlaybackCtrl())
            ' Clips at 10:00:00 and 10:00:20, each 6 seconds long.
            WriteClips(tree.Root, "m1", 0, 20)
            Dim ctrl = CType(form.Controls(0), localRecPlayback.localRecPlaybackCtrl)
            ctrl.VIDEO_PATH = tree.Root
            ctrl.autoTraverseBaseFolder()
            Dim player = CType(Child(ctrl, "AdMpegVideoCtrl"), PelneMex.VideoControls.ADMpegVideo)
            ' The list is filled from the player's event and read by the test, so each access is
            ' under SyncLock.
            Dim seconds As New List(Of DateTime)
            AddHandler player.FinDisplayingSec, Sub(s, t)
                                                    SyncLock seconds
                                                        seconds.Add(t)
                                                    End SyncLock
                                                End Sub
            Dim shown = Function(t As DateTime)
                            SyncLock seconds
                                Return seconds.Contains(t)
                            End SyncLock
                        End Function
            ' Checks that the first second shown is T0 and that the list is in ascending order,
            ' then empties it for the next phase.
            Dim inOrderFromT0 = Sub()
                                    SyncLock seconds
                                        Assert.Equal(T0, seconds(0))
                                        Assert.Equal(seconds.OrderBy(Function(t) t), seconds)
                                        seconds.Clear()
                                    End SyncLock
                                End Sub
            ' The start, 10:00:02, lies inside the first clip.
            SetRange(ctrl, T0.AddSeconds(2), T0.AddSeconds(40))
            Click(ctrl, "zbtnSearch")
            ' 10:00:25 lies in the second clip. Waiting also for PlayingVideo to turn false means
            ' the playback has ended, not just passed that second.
            WaitFor(Function() shown(T0.AddSeconds(25)) AndAlso Not player.PlayingVideo)
            ' The first second is T0, not 10:00:02, because the clip holding the start is played
            ' from its own beginning.
            inOrderFromT0()

            ' Paused in the first clip.
            Click(ctrl, "zbtnPlay")
            WaitFor(Function() shown(T0.AddSeconds(1)))
            Click(ctrl, "zbtnPause")
            ' The player's own time label shows "Paused" once the pause has taken effect, and the
            ' seconds gathered up to then are cleared next.
            WaitFor(Function() Child(player, "lblTime").Text.Contains("Paused"))
            SyncLock seconds
                seconds.Clear()
            End SyncLock
            ' After Pause, Play is expected to start the list again from T0 rather than resume
            ' past 10:00:01, as inOrderFromT0 checks.
            Click(ctrl, "zbtnPlay")
            WaitFor(Function() shown(T0.AddSeconds(25)) AndAlso Not player.PlayingVideo)
            inOrderFromT0()
            Assert.Empty(tree.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub SearchesAndPlaysAccRecordingsThroughTheAccPlayer()
        ' Registered before the Using below creates the control, so the servers are in place when
        ' it loads.
        ComStandIns.ComServers.Register()
        Using tree As New RecordingTree(),
              form As Form = Show(New localRecPlayback.localRecPlaybackCtrl())
            Dim hour As String = Path.Combine(tree.Root, "2026", "12", "15", "10")
            Directory.CreateDirectory(hour)
            ' Two files named with the "a1" prefix, starting at 10:00:00 and 10:00:03.
            For Each start As DateTime In {T0, T0.AddSeconds(3)}
                Using w As New StreamWriter(Path.Combine(hour, "a1" & start.ToString("-yyyy-MM-dd-HH_mm_ss") & ".mp4"))
                    ' A text header naming the export, a time zone of 0 and one video stream,
                    ' followed by one line per frame.
                    w.Write("VELNERIO EXPORT" & vbLf & "TIMEZONE 0" & vbLf & "STREAM VIDEO 0 Gate" & vbLf)
                    For i As Integer = 0 To 5
                        ' Six frames 500 ms apart, up to 2.5 s after the start, with times in
                        ' hundredths, such as 10:00:03.50. The invariant culture keeps the format
                        ' independent of the machine's culture settings.
                        w.Write("FRAME " & start.AddMilliseconds(i * 500).ToString("yyyy-MM-ddTHH:mm:ss.ff", Globalization.CultureInfo.InvariantCulture) & " K" & vbLf)
                    Next
                End Using
            Next
            Dim ctrl = CType(form.Controls(0), localRecPlayback.localRecPlaybackCtrl)
            Dim label As Control = Child(ctrl, "timeStamp_Txt")
            ctrl.VIDEO_PATH = tree.Root
            ctrl.autoTraverseBaseFolder()
            ' The "a" files lead the traversal to show the AccPlayback control.
            Assert.True(Child(ctrl, "AccPlayback").Visible)

            ' The range runs from 10:00:01 to 10:00:10.
            SetRange(ctrl, T0.AddSeconds(1), T0.AddSeconds(10))
            Click(ctrl, "zbtnSearch")
            ' 10:00:05 falls in the second file, whose last frame is at 10:00:05.50.
            WaitFor(Function() label.Text.Contains("10:00:05"))
            Click(ctrl, "zbtnPause")
            Dim player = CType(Child(ctrl, "AccPlayback"), ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl)
            ' IsPaused is expected to be true after zbtnPause.
            Assert.True(player.IsPaused)
            Click(ctrl, "zbtnStop")
            Assert.Empty(tree.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub PrintsAndCopiesTheFrameOnView()
        Using tree As New RecordingTree(),
              form As Form = Show(New localRecPlayback.localRecPlaybackCtrl())
            Dim ctrl = CType(form.Controls(0), localRecPlayback.localRecPlaybackCtrl)
            Dim picture = CType(Child(ctrl, "jpegVideo_Picture"), PictureBox)
            ' The picture box is given a plain red 40 × 30 bitmap directly, with no recording
            ' loaded.
            picture.Image = New Bitmap(40, 30)
            Using g As Graphics = Graphics.FromImage(picture.Image)
                g.Clear(Color.Red)
            End Using

            Dim copied As Integer = 0
            AddHandler ctrl.ImageInClipboard, Sub(s, e) copied += 1
            ' The snapshot button is expected to raise ImageInClipboard once.
            CType(Child(ctrl, "zbtnSnapshot"), Button).PerformClick()
            Assert.Equal(1, copied)  ' (Mono's clipboard gives no image back to read)

            ' Mono prints through a CUPS printer (none here), so the page goes to the PrintPage handlers on a bitmap.
            Dim doc = CType(ctrl.GetType().GetProperty("image_print", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(ctrl), Printing.PrintDocument)
            Using page As New Bitmap(100, 100), g As Graphics = Graphics.FromImage(page)
                ' OnPrintPage raises PrintPage with a Graphics on a 100 × 100 bitmap as the page.
                Invoke(doc, "OnPrintPage", New Printing.PrintPageEventArgs(g, New Rectangle(0, 0, 100, 100), New Rectangle(0, 0, 100, 100), New Printing.PageSettings()))
                ' Red is expected at (30, 20), which lies inside the image's 40 × 30 area measured
                ' from the page's top left.
                Assert.Equal(Color.Red.ToArgb(), page.GetPixel(30, 20).ToArgb())
            End Using
            Assert.Empty(tree.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub EachPropertyRaisesItsChangeEventAndDropsAreHandedOn()
        Using ctrl As New localRecPlayback.localRecPlaybackCtrl()
            Dim raised As New List(Of String)
            AddHandler ctrl.VIDEO_PATHChange, Sub() raised.Add("VIDEO_PATH")
            AddHandler ctrl.VZ_NAMEChange, Sub() raised.Add("VZ_NAME")
            AddHandler ctrl.CAMERA_INDEXChange, Sub() raised.Add("CAMERA_INDEX")
            AddHandler ctrl.VZ_MAC_ADDRESSChange, Sub() raised.Add("VZ_MAC_ADDRESS")
            AddHandler ctrl.INITIAL_FRAMES_PER_SECChange, Sub() raised.Add("INITIAL_FRAMES_PER_SEC")
            AddHandler ctrl.BackColorChange, Sub() raised.Add("BackColor")
            AddHandler ctrl.LocalRecPlayback_DragDropped, Sub() raised.Add("dropped")
            ctrl.VIDEO_PATH = "rec"
            ctrl.VZ_NAME = "nvr1"
            ctrl.CAMERA_INDEX = "3"
            ctrl.VZ_MAC_ADDRESS = "00:11"
            ctrl.INITIAL_FRAMES_PER_SEC = "12"
            ctrl.BackColor = Color.Black
            ' OnDragDrop on PanelFill, with no data and the Move effect, is expected to raise
            ' LocalRecPlayback_DragDropped on the control.
            Invoke(Child(ctrl, "PanelFill"), "OnDragDrop", New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move))
            ' The drop event comes last, after the six property events in assignment order.
            Assert.Equal({"VIDEO_PATH", "VZ_NAME", "CAMERA_INDEX", "VZ_MAC_ADDRESS", "INITIAL_FRAMES_PER_SEC", "BackColor", "dropped"}, raised)
            ' The labels come from the control's string table.
            Assert.Equal("Start date", Child(ctrl, "startDate_Lbl").Text)
            Assert.Equal("Speed (FPS)", Child(ctrl, "playbackSpeed_FPS_Lbl").Text)
        End Using
    End Sub
End Class
