' Searches a recordings folder for captured frames between a start and an end date and time, then
' steps through the matches as a picture sequence inside a Windows Forms user control. Host code
' sets VIDEO_PATH and the camera properties, and each setter raises its own change event.
' doSearchPlayBack validates the dates, hands handleMonths a path built from the start year and
' month, and then reads RECORDINGS_FOUND and SEARCH_RESULTS_COLLECTION for the outcome. On success
' the playback range spans result 1 to the collection count, and the play, step and slider
' controls are enabled. The stop, pause and stop-search buttons only set shared flags and adjust
' button states.
<System.Runtime.InteropServices.ProgIdAttribute("localRecPlaybackCtrln_NET.localRecPlaybackCtrln")> _
Partial Public Class localRecPlaybackCtrln
    Inherits System.Windows.Forms.UserControl

    Public Event BackColorChange()
    Public Event VZ_NAMEChange()
    Public Event VZ_MAC_ADDRESSChange()
    Public Event INITIAL_FRAMES_PER_SECChange()
    Public Event VIDEO_PATHChange()
    Public Event CAMERA_INDEXChange()

    '*** DEFAULT size of search control ***
    Structure FRMSIZE
        Dim Height_Renamed As Integer
        Dim Width_Renamed As Integer
    End Structure

    Structure CTRLSIZE
        Dim Height_Renamed As Integer
        Dim Width_Renamed As Integer
    End Structure

    ''' <summary>
    ''' The date and time parts of the search window are kept as separate fields; the start year and
    ''' month become the first folder levels searched.
    ''' </summary>
    Dim STARTTIME_HOUR, STARTTIME_MINS As Object
    Dim STARTTIME_SECS As String
    Dim ENDTIME_HOUR, ENDTIME_MINS As Object
    Dim ENDTIME_SECS As String
    Dim STARTDATE_YEAR, STARTDATE_MONTH As Object
    Dim STARTDATE_DAY As String
    Dim ENDDATE_YEAR, ENDDATE_MONTH As Object
    Dim ENDDATE_DAY As String
    Public Xtwips As Short
    Public Ytwips As Short
    Public Xpixels As Short
    Public Ypixels As Short
    Dim ScaleFactorX As Single
    Dim ScaleFactorY As Single
    Dim ScaleMode As Object
    ''' <summary>
    ''' RePosCtrl and DoResize gate the resize handler wired in New.
    ''' </summary>
    Dim RePosCtrl As Boolean
    Dim DoResize As Boolean
    Dim MyCtrlSize As CTRLSIZE

    Dim SEARCH_START_DATE As Object
    Dim SEARCH_END_DATE As DateTime
    Dim SEARCH_START_TIME As Object
    Dim SEARCH_END_TIME As DateTime

    Dim VIDEO_RECORDING_PATH As String
    Dim CAM_INDEX As String
    Dim VZ_MAC_ADDR As String
    Dim VZ_NAME_STR As String

    ''' <summary>
    ''' Holds either CONTAINER_FOLDER_TYPE or VZREC_FOLDER_TYPE, telling which kind of folder is
    ''' being walked.
    ''' </summary>
    Dim CURRENT_FOLDER_TYPE As Object
    Const CONTAINER_FOLDER_TYPE As Short = 0
    Const VZREC_FOLDER_TYPE As Short = 1
    Const UNDERSCORE_CHAR = "_"
    Const HYPHEN_CHAR = "-"
    Const BACKSLASH_CHAR = "\"
    Const CAM_TXT = "cam"
    Const VZR_CONTAINER_FOLDER = "VZR.CTR"
    Const VZR_REC_STR = "VZR_REC"
    Const BLANK_IMAGE = "blank.jpg"

    Const IS_SEARCHING As Boolean = True
    Const IS_NOT_SEARCHING As Boolean = False

    ''' <summary>
    ''' Unit codes 1 to 5 pick seconds, minutes, hours, days or months when two dates are
    ''' differenced.
    ''' </summary>
    Const DATE_DIFF_SECS As Short = 1
    Const DATE_DIFF_MINS As Short = 2
    Const DATE_DIFF_HOURS As Short = 3
    Const DATE_DIFF_DAYS As Short = 4
    Const DATE_DIFF_MONTHS As Short = 5

    Private STOPSEARCH_PRESSED As Boolean
    Private SEARCH_COMPLETE As Boolean
    Private RECORDINGS_FOUND As Boolean

    Private FRAMES_PER_SEC As Short

    Dim PAUSE_PRESSED As Object

    Private STOP_PRESSED As Boolean

    ''' <summary>
    ''' PLAY_DIR is +1 or -1, the step added to the current frame index.
    ''' </summary>
    Const DIR_FWD As Short = 1
    Const DIR_BACK As Short = -1
    Dim PLAY_DIR As Short
    Dim START_FRAME As Object
    ''' <summary>
    ''' STOP_FRAME is the 1-based index of the last result; as a Short it holds counts up to 32767.
    ''' </summary>
    Dim STOP_FRAME As Short

    ''' <summary>
    ''' A VB Collection is 1-based, which is why START_FRAME is set to 1 rather than 0.
    ''' </summary>
    Dim SEARCH_RESULTS_COLLECTION As Collection
    Dim FRAME_COUNT As Short

    ''' <summary>
    ''' Created with the control; init replaces it with a late-bound instance of the same COM class.
    ''' </summary>
    Dim fs As New Scripting.FileSystemObject()


    Public Event cpToClipBtnClick(ByVal Sender As Object, ByVal e As System.EventArgs)

    Public Event ImageInClipboard(ByVal Sender As Object, ByVal e As System.EventArgs)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        AddHandler MyBase.Resize, AddressOf localRecPlaybackCtrln_Resize
        AddHandler cmdClearPicture.Click, AddressOf cmdClearPicture_Click
        AddHandler cmdPrint.Click, AddressOf cmdPrint_Click
        AddHandler cmdPlay.Click, AddressOf cmdPlay_Click
        AddHandler frames_Slider.Scroll, AddressOf frames_Slider_Scroll
    End Sub

    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.BackColor = Value
            RaiseEvent BackColorChange()
        End Set
    End Property

    Public Property INITIAL_FRAMES_PER_SEC() As String
        Get
            Return CStr(FRAMES_PER_SEC)
        End Get
        Set(ByVal Value As String)
            ' CShort throws on a non-numeric string or a value outside the Short range, and then
            ' no change event is raised.
            FRAMES_PER_SEC = CShort(Value)
            RaiseEvent INITIAL_FRAMES_PER_SECChange()
        End Set
    End Property

    Public Property VIDEO_PATH() As String
        Get
            Return VIDEO_RECORDING_PATH
        End Get
        Set(ByVal Value As String)
            VIDEO_RECORDING_PATH = Value
            RaiseEvent VIDEO_PATHChange()
        End Set
    End Property

    Public Property VZ_NAME() As String
        Get
            Return VZ_NAME_STR
        End Get
        Set(ByVal Value As String)
            VZ_NAME_STR = Value
            RaiseEvent VZ_NAMEChange()
        End Set
    End Property

    Public Property CAMERA_INDEX() As String
        Get
            Return CAM_INDEX
        End Get
        Set(ByVal Value As String)
            CAM_INDEX = Value
            RaiseEvent CAMERA_INDEXChange()
        End Set
    End Property

    Public Property VZ_MAC_ADDRESS() As String
        Get
            Return VZ_MAC_ADDR
        End Get
        Set(ByVal Value As String)
            VZ_MAC_ADDR = Value
            RaiseEvent VZ_MAC_ADDRESSChange()
        End Set
    End Property

    ''' <summary>
    ''' Switches the four playback controls together; cmdStop and cmdPause are not included, so
    ''' callers set cmdStop separately.
    ''' </summary>
    Public Function doEnablePlayButtons(ByRef isEnabled As Boolean) As Object
        cmdPlay.Enabled = isEnabled
        cmdBack.Enabled = isEnabled
        cmdFwd.Enabled = isEnabled
        frames_Slider.Enabled = isEnabled
    End Function

    Public Function clearTimeStampLabel() As Object
        timeStamp_Txt.Text = ""
    End Function

    ''' <summary>
    ''' Date compatibility is checked before the folder path, so a bad date range is reported even
    ''' when no path is set.
    ''' </summary>
    Public Function doSearchPlayBack() As Object
        Dim searchPath As String
        Dim msg As Object
        Dim monthPath As String
        Dim folderPath As Object
        Try
            clearTimeStampLabel()
            If Not compareStartEndDates() Then
                clearVideoPanel()
                doEnablePlayButtons(False)
                cmdStop.Enabled = False
                cmdStop.Enabled = False
                timeStamp_Txt.Text = "Start and End dates are not compatible"
                Exit Function
            End If
            If VIDEO_RECORDING_PATH = "" Then
                msg = "Please specify a search directory first!"
                MessageBox.Show(msg, "No search directory specified")
                timeStamp_Txt.Text = msg
                Exit Function
            End If
            ' Results and all stop, pause and found flags are reset before searching, so state
            ' left from an earlier run does not carry into this one.
            clearSeachResultsCollection()
            STOP_PRESSED = False
            PAUSE_PRESSED = False
            RECORDINGS_FOUND = False
            STOPSEARCH_PRESSED = False
            frames_Slider.Enabled = False
            folderPath = formatFolderPath(VIDEO_RECORDING_PATH)
            searchPath = folderPath
            If fs.FolderExists(searchPath) Then
                ' Year and month are appended straight onto the formatted folder, e.g. folder
                ' "X\", year Y, month M gives "X\Y\M".
                monthPath = searchPath & STARTDATE_YEAR & "\" & STARTDATE_MONTH
                timeStamp_Txt.Text = "Searching, please wait..."
                doEnablePlayButtons(False)
                cmdStopSearch.Enabled = True
                handleMonths(monthPath)
                ' RECORDINGS_FOUND is read only after handleMonths returns, so that call is what
                ' sets it.
                If RECORDINGS_FOUND Then
                    timeStamp_Txt.Text = "Searching done..recordings found!"
                    PLAY_DIR = DIR_FWD
                    START_FRAME = 1
                    STOP_FRAME = SEARCH_RESULTS_COLLECTION.Count
                    frames_Slider.Enabled = True
                    doEnablePlayButtons(True)
                Else
                    timeStamp_Txt.Text = "No recordings found in the given time period"
                    frames_Slider.Enabled = False
                    doEnablePlayButtons(False)
                    cmdStop.Enabled = False
                    clearVideoPanel()
                End If
            Else
                ' When the folder is missing, the buttons keep whatever state they had before the
                ' search.
                timeStamp_Txt.Text = "Folder not found - No recording found for this camera"
            End If
        Catch exp As Exception
            ' Any failure during the search shows the stack trace, and the function then returns
            ' Nothing.
            MessageBox.Show("Error-5: " & exp.StackTrace, exp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Takes the text after the last underscore, or the whole name if there is none: "cam1_3.jpg"
    ''' leaves "3.jpg" (5 characters, True), while "cam1_12.jpg" leaves "12.jpg" (6, False).
    ''' </summary>
    Public Function checkFrameNumLessThanTen(ByRef fileName As String) As Boolean
        Dim frameNumLen As Short
        Dim nameParts() As String = Split(fileName, "_")
        frameNumLen = Len(nameParts(UBound(nameParts)))
        If frameNumLen = 5 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub cmdBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBack.Click
        handlePlayBackwd()
    End Sub
    ''' <summary>
    ''' Has no parameters or Handles clause, so it runs only when called directly.
    ''' </summary>
    Private Sub cmdCPToClipBoard_Click()
        RaiseEvent ImageInClipboard(Me, Nothing)

    End Sub

    Private Sub cmdFwd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFwd.Click
        handlePlayFwd()
    End Sub


    Private Sub cmdPause_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPause.Click
        ' Play is re-enabled so playback can be resumed after pausing.
        PAUSE_PRESSED = True
        cmdPlay.Enabled = True
    End Sub
    Sub clearVideoPanel()
        ' Loads blank.jpg from the application folder, with backslashes turned into the platform
        ' separator; a missing file throws, and inside doSearchPlayBack that lands in its Catch.
        jpegVideo_Picture.Image = System.Drawing.Image.FromFile((formatFolderPath(Application.StartupPath) & BLANK_IMAGE).Replace("\", IO.Path.DirectorySeparatorChar))
    End Sub
    Private Sub cmdSearchPlayback_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearchPlayback.Click
        doSearchPlayBack()
    End Sub

    Private Sub cmdStop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStop.Click
        STOP_PRESSED = True
        cmdPlay.Enabled = True
    End Sub


    Function resetFramesSlider() As Object
        ' Setting 1 throws if 1 lies outside the slider's Minimum to Maximum range.
        frames_Slider.Value = 1
    End Function
    Function init() As Object
        Try
            FRAME_COUNT = 1
            fs = CreateObject("Scripting.FileSystemObject")
            ' Assigning the slider raises ValueChanged only when the value changes; FRAMES_PER_SEC
            ' is also set directly so it is 15 even if the slider already showed 15.
            frameRate_Slider.Value = 15
            FRAMES_PER_SEC = frameRate_Slider.Value
        Catch exp As Exception
            MessageBox.Show(exp.Message, exp.StackTrace, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Function
    Private Sub cmdStopSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStopSearch.Click
        ' Stop Search is disabled at once so it cannot be pressed again until doSearchPlayBack
        ' re-enables it.
        STOPSEARCH_PRESSED = True
        cmdStopSearch.Enabled = False
    End Sub
    Private Sub localRecPlaybackCtrln_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Click
        ' A click on the control's own surface, outside its child controls, is passed to the host
        ' as cpToClipBtnClick.
        RaiseEvent cpToClipBtnClick(Me, Nothing)

    End Sub
    Private Sub img_prnt_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles img_prnt.PrintPage
        ' Draws the current frame at its own size, 10 units from the top-left corner of the
        ' printable page.
        e.Graphics.DrawImage(jpegVideo_Picture.Image, New Point(10, 10))
    End Sub

    Private Sub frameRate_Slider_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frameRate_Slider.ValueChanged
        ' The integer slider value is converted implicitly to the label text, and FRAMES_PER_SEC
        ' follows each change.
        frameRate_Lbl.Text = frameRate_Slider.Value
        FRAMES_PER_SEC = frameRate_Slider.Value
    End Sub
End Class
