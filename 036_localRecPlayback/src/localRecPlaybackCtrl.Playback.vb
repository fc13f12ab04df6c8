' Drives frame-by-frame playback of recorded images in the control, either from file paths
' gathered by a completed search (SEARCH_RESULTS_COLLECTION) or from entries of a pre-search
' collection passed to handleSecondsForPreSearch or its container-mode counterpart. Button
' handlers set PLAY_DIR, START_FRAME, STOP_FRAME and the enabled state of the transport buttons,
' then call one of the play loops, which walk the frame range on the UI thread, move frames_Slider
' and sleep between frames. The loops share PAUSE_PRESSED, STOPSEARCH_PRESSED and
' mPlayVideoInProgress with the pause, stop and stop-search handlers, which end playback by
' setting flags that a loop checks on each frame. The remaining code builds the time-stamp label
' from image names or folder paths and loads resource captions during init.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports VECommonLib
Imports System.IO
Imports Scripting
Imports System.Drawing.Printing

Partial Public Class localRecPlaybackCtrl
    Inherits System.Windows.Forms.UserControl

    Private Sub handlePauseClick()
        SetPauseButtonState()
        ' Saving the slider position as START_FRAME lets the next play or reverse resume from the
        ' paused frame instead of from an end of the range.
        START_FRAME = frames_Slider.Value
        mPlayVideoInProgress = False
        frames_Slider.Enabled = True
        ' The Contains check keeps repeated pause clicks from appending the marker more than once.
        If Not timeStamp_Txt.Text.Contains("Paused") Then
            timeStamp_Txt.Text = timeStamp_Txt.Text & " [Paused]"
        End If
    End Sub

    Private Sub SetPlayFwdButtonState()
        zbtnPlay.Enabled = True
        zbtnRewind.Enabled = True
        zbtnForward.Enabled = True
        zbtnPause.Enabled = True
        zBtnSingleStep.Enabled = False
        ' Clearing the flag before a loop starts is required, because every play loop exits on its
        ' first frame while PAUSE_PRESSED is still True.
        PAUSE_PRESSED = False
    End Sub

    Public Sub handlePlayFwd()
        Try
            PLAY_DIR = ePlayDir.eForward

            ' With no search of either kind finished, forward play starts from the first frame;
            ' otherwise START_FRAME keeps its value, such as a position saved by pause.
            If Not PRE_SEARCH_COMPLETE And Not SEARCH_COMPLETE Then
                START_FRAME = 1
            End If

            SetPlayFwdButtonState()

            ' A finished search takes priority over pre-search results, and STOP_FRAME is set to
            ' the last index of whichever collection will be played.
            If SEARCH_COMPLETE Then
                STOP_FRAME = SEARCH_RESULTS_COLLECTION.Count
                Me.doPlayVideo()
            Else
                STOP_FRAME = PRE_SEARCH_COLLECTION.Count
                If Me.mIsContainerModeSet = False Then
                    Me.doPlayVideoFromDB()
                Else
                    Me.doPlayVideoFromDBForContainerMode()
                End If
            End If
        Catch ex As Exception
            handleError(ex)
        End Try
    End Sub

    Private Sub SetReverseButtonState()
        PAUSE_PRESSED = False
        zbtnPlay.Enabled = True
        zbtnRewind.Enabled = True
        zbtnForward.Enabled = True
        zbtnPause.Enabled = True
        zBtnSingleStep.Enabled = False
    End Sub

    Private Sub handlePlayBackwd()
        Try
            PLAY_DIR = ePlayDir.eReverse ' Playing in reverse (backward)
            ' Reverse always runs down to frame 1; the loop counts down only because START_FRAME
            ' is set at or above STOP_FRAME and the eReverse value is used as a negative loop
            ' step.
            STOP_FRAME = 1

            SetReverseButtonState()

            If Not PRE_SEARCH_COMPLETE And Not SEARCH_COMPLETE Then
                If IS_ISO_MODE Then
                    START_FRAME = PRE_SEARCH_COLLECTION.Count
                Else
                    START_FRAME = SEARCH_RESULTS_COLLECTION.Count
                End If
            Else
                ' In container mode START_FRAME is left unchanged, so reverse begins from the
                ' value the previous run or pause left behind.
                If Me.mIsContainerModeSet = False Then
                    START_FRAME = frames_Slider.Value
                End If
            End If

            ' The pre-search check comes before the search check here, which is the reverse of the
            ' forward handler's order.
            If PRE_SEARCH_COMPLETE Then
                If Me.mIsContainerModeSet = False Then
                    Me.doPlayVideoFromDB()
                Else
                    Me.doPlayVideoFromDBForContainerMode()
                End If
            ElseIf SEARCH_COMPLETE Then
                doPlayVideo()
            End If
        Catch ex As Exception
            handleError(ex)
        End Try

    End Sub

    Private Sub initAllButtons()
        zbtnSearch.Enabled = True
        zbtnStopSearch.Enabled = True
        zbtnPlay.Enabled = True
        zbtnStop.Enabled = True
        zbtnPause.Enabled = True
    End Sub

    Private Sub doPlayVideoFromDB()
        Dim SN As Integer
        Try
            If Not PRE_SEARCH_COMPLETE Then
                Exit Sub
            End If
            mPlayVideoInProgress = True
            ' PLAY_DIR is the loop step, so its sign decides whether frames count up or down; the
            ' collection is indexed from 1, matching the slider range.
            For SN = START_FRAME To STOP_FRAME Step PLAY_DIR

                frames_Slider.Value = SN

                ' Pause or stop-search ends the loop at the next frame, leaving START_FRAME
                ' untouched so a pause handler's saved position is kept.
                If Not PAUSE_PRESSED And Not STOPSEARCH_PRESSED Then
                    Me.handleSecondsForPreSearch(PRE_SEARCH_COLLECTION.Item(SN))

                    ' At 1 fps the fixed kSleepFactor delay is used; otherwise the argument falls
                    ' as the rate rises, e.g. 2 fps gives 250/14 ≈ 17.9 and 5 fps gives 250/35 ≈
                    ' 7.1.
                    If FRAMES_PER_SEC = 1 Then
                        sysFunctions.Sleep(kSleepFactor)
                    Else
                        sysFunctions.Sleep(250 / (FRAMES_PER_SEC * 7))
                    End If
                Else
                    mPlayVideoInProgress = False
                    Exit Sub
                End If
            Next SN

            zbtnPlay.Enabled = True

            ' After a full pass, the range resets to the whole collection in the current
            ' direction, so the next play starts over from an end rather than from the frame where
            ' this pass finished.
            If PLAY_DIR = ePlayDir.eForward Then
                START_FRAME = 1
                STOP_FRAME = PRE_SEARCH_COLLECTION.Count
            Else
                START_FRAME = PRE_SEARCH_COLLECTION.Count
                STOP_FRAME = 1
            End If
            frames_Slider.Value = START_FRAME
            mPlayVideoInProgress = False
        Catch ex As Exception
            ' The error text is written to the label before handleError runs, so it stays visible
            ' even if that handler shows nothing.
            timeStamp_Txt.Text = "Error# 19:" & ex.Message

            handleError(ex)
        End Try
    End Sub

    Private Sub doPlayVideoFromDBForContainerMode()
        Dim SN As Integer
        If Not PRE_SEARCH_COMPLETE Then
            Exit Sub
        End If

        mPlayVideoInProgress = True


        For SN = START_FRAME To STOP_FRAME Step PLAY_DIR
            ' Unlike the non-container loop, the slider only moves for frames that are actually
            ' shown, so after a pause it stays on the last displayed frame.
            If Not PAUSE_PRESSED And Not STOPSEARCH_PRESSED Then
                frames_Slider.Value = SN

                Me.handleSecondsContainerForPreSearch(PRE_SEARCH_COLLECTION.Item(SN).ToString)
                ' DoEvents lets the pause and stop-search clicks run during the loop, and only
                ' they can set the flags it checks on the next frame.
                System.Windows.Forms.Application.DoEvents()

                sysFunctions.Sleep(250 / (FRAMES_PER_SEC * 7))
            Else
                mPlayVideoInProgress = False
                Exit Sub
            End If
        Next SN

        If PLAY_DIR = ePlayDir.eForward Then
            START_FRAME = 1
            STOP_FRAME = PRE_SEARCH_COLLECTION.Count
        Else
            START_FRAME = PRE_SEARCH_COLLECTION.Count
            STOP_FRAME = 1
        End If
        frames_Slider.Value = START_FRAME
        mPlayVideoInProgress = False
    End Sub

    Private Sub doPostPlayFunctions()
        frames_Slider.Enabled = True
        zbtnPause.Enabled = False
        zbtnPlay.Enabled = True
        zbtnRewind.Enabled = True
        zbtnForward.Enabled = True
    End Sub

    Private Sub doPlayVideo()
        On Error GoTo PLAYBACK_ERROR
        Dim SN As Integer

        Dim f As IO.FileInfo
        Dim picPath As String

        If Not SEARCH_COMPLETE Then
            Exit Sub
        End If

        mPlayVideoInProgress = True
        ' The slider range is rebuilt from the search results before moving to START_FRAME;
        ' setting Value outside the current Minimum..Maximum would raise an error and jump to
        ' PLAYBACK_ERROR.
        frames_Slider.Minimum = 1
        frames_Slider.Maximum = SEARCH_RESULTS_COLLECTION.Count
        frames_Slider.Value = START_FRAME

        For SN = START_FRAME To STOP_FRAME Step PLAY_DIR
            frames_Slider.Value = SN
            System.Windows.Forms.Application.DoEvents()
            ' Only PAUSE_PRESSED ends this loop; STOPSEARCH_PRESSED is checked just by the
            ' database loops.
            If Not PAUSE_PRESSED Then
                picPath = SEARCH_RESULTS_COLLECTION.Item(SN)
                f = New IO.FileInfo(picPath)
                updateTimeStampLabel(f.Name, False)
                ' Stored paths use backslashes; replacing them with the platform separator lets
                ' Image.FromFile resolve them, and on Windows the replacement changes nothing.
                jpegVideo_Picture.Image = Image.FromFile(picPath.Replace("\", IO.Path.DirectorySeparatorChar))
            ElseIf PAUSE_PRESSED Then
                mPlayVideoInProgress = False
                Exit Sub
            End If

            If FRAMES_PER_SEC = 1 Then
                sysFunctions.Sleep(kSleepFactor)
            Else
                sysFunctions.Sleep(250 / (FRAMES_PER_SEC * 7))
            End If
        Next SN

        zbtnPlay.Enabled = True

        mPlayVideoInProgress = False
        Exit Sub

PLAYBACK_ERROR:

        ' Any failure in the loop, such as an unreadable image file, ends playback here with
        ' resource string 118 plus code -14 and the error description.
        MessageBox.Show(VB6.LoadResString(118 + ResourceStrings.CURR_OFFSET) & " -14: " & Err.Description)

    End Sub

    Private Sub doPlayVideoForContainerMode()
        On Error GoTo PLAYBACK_ERROR
        Dim SN As Integer

        Dim f As IO.FileInfo
        Dim picPath As String

        If Not SEARCH_COMPLETE Then
            Exit Sub
        End If

        mPlayVideoInProgress = True
        frames_Slider.Minimum = 1
        frames_Slider.Maximum = SEARCH_RESULTS_COLLECTION.Count
        frames_Slider.Value = START_FRAME

        For SN = START_FRAME To STOP_FRAME Step PLAY_DIR
            frames_Slider.Value = SN
            System.Windows.Forms.Application.DoEvents()
            If Not PAUSE_PRESSED Then
                picPath = SEARCH_RESULTS_COLLECTION.Item(SN)
                f = New IO.FileInfo(picPath)
                updateTimeStampLabel(f.Name, False)
                jpegVideo_Picture.Image = Image.FromFile(picPath.Replace("\", IO.Path.DirectorySeparatorChar))
            ElseIf PAUSE_PRESSED Then
                mPlayVideoInProgress = False
                Exit Sub
            End If

            If FRAMES_PER_SEC = 1 Then
                sysFunctions.Sleep(kSleepFactor)
            Else
                sysFunctions.Sleep(250 / (FRAMES_PER_SEC * 7))
            End If
        Next SN

        zbtnPlay.Enabled = True

        mPlayVideoInProgress = False
        Exit Sub

PLAYBACK_ERROR:

        MessageBox.Show(VB6.LoadResString(118 + ResourceStrings.CURR_OFFSET) & " -14: " & Err.Description)

    End Sub

    Public Sub clearVideoPanel()
        ' The blank image is loaded from the application's startup folder, so BLANK_IMAGE must
        ' exist there or Image.FromFile throws.
        jpegVideo_Picture.Image = Image.FromFile((formatFolderPath(System.Windows.Forms.Application.StartupPath) & BLANK_IMAGE).Replace("\", IO.Path.DirectorySeparatorChar))
    End Sub

    Public Sub clearAll()
        Me.clearVideoPanel()
        Me.clearTimeStampLabel()
    End Sub

    Public Sub updateTimeStampLabelForContainerMode(ByRef fullFileNameStr As String, ByRef isSearching As Boolean)
        Dim curTime As String
        Dim date1 As String
        Dim timeStr As String
        Dim dateStr As String
        Dim minuteStr As String
        Dim secondStr As String
        Dim hourStr As String
        Dim saveStr As String
        Dim fstr As String
        Dim camNoStr As String
        Dim accNumStr As String
        Dim monthStr As String
        Dim yearStr As String
        Dim separateString() As String
        Dim playDirStr As String
        Dim playDirStr2 As String
        On Error GoTo TimeStampError

        ' The path is read from its end: the last part is the file name and the seven folders
        ' above it give minute, hour, year, day, month, camera and account in that order, so any
        ' path with fewer than eight parts jumps to TimeStampError.
        separateString = Split(fullFileNameStr, "\")

        fstr = separateString(separateString.Length - 1)
        ' The first character of the file name is dropped and the rest is shown as seconds without
        ' stripping the extension, e.g. "\...\h\n\X12.jpg" shows "h:n:12.jpg".
        fstr = fstr.Substring(1)

        minuteStr = separateString(separateString.Length - 2)
        hourStr = separateString(separateString.Length - 3)
        yearStr = separateString(separateString.Length - 4)
        dateStr = separateString(separateString.Length - 5)
        monthStr = separateString(separateString.Length - 6)
        camNoStr = separateString(separateString.Length - 7)
        accNumStr = separateString(separateString.Length - 8)

        If PLAY_DIR = ePlayDir.eReverse Then
            playDirStr = " <<< "
        Else
            playDirStr = " >>> "
        End If

        ' Resource ids 130 to 132 are loaded without CURR_OFFSET, unlike the error message below.
        playDirStr2 = VB6.LoadResString(130) 'IMAGE_SEARCH_TXT

        saveStr = VB6.LoadResString(131) & monthStr & "-" & dateStr & "-" & yearStr & VB6.LoadResString(132) & hourStr & ":" & minuteStr & ":" & fstr

        If isSearching = True Then
            timeStamp_Txt.Text = playDirStr2 & saveStr
        Else
            timeStamp_Txt.Text = playDirStr & "  " & saveStr
        End If
        Exit Sub

TimeStampError:
        MessageBox.Show(VB6.LoadResString(118 + ResourceStrings.CURR_OFFSET) & " -15: " & Err.Description)

    End Sub

    Public Sub updateTimeStampLabel(ByRef fileNameStr As String, ByRef isSearching As Boolean)

        Dim timeStr As String
        Dim curTime As String
        Dim playDirStr As String
        Dim playDirStr2 As String
        Dim separateString() As String
        Dim dirStr As String()
        Dim monthStr As String
        Dim yearStr As String
        Dim camNoStr As String
        Dim dateStr As String
        Dim hourStr As String
        Dim minuteStr As String
        Dim secondStr As String
        Dim saveStr As String

        Const hourIndex = 0
        Const minuteIndex = 1
        Const secondIndex = 2
        Const millisecIndex = 3

        Try
            ' The name is expected as camera-month-day-year-time with dashes, e.g.
            ' "c2-mm-dd-yyyy-hh_nn_ss_fff.jpg"; fewer than five dash parts raise an index error
            ' that the Catch reports with code -15.
            dirStr = Split(fileNameStr, "-")

            camNoStr = dirStr(0)
            monthStr = dirStr(1)
            dateStr = dirStr(2)
            yearStr = dirStr(3)

            ' The time part is split on underscores into hour, minute, second and milliseconds;
            ' the milliseconds still carry the extension, which the split on "." below removes.
            separateString = Split(dirStr(4), "_")

            hourStr = separateString(hourIndex)
            minuteStr = separateString(minuteIndex)
            secondStr = separateString(secondIndex)
            timeStr = separateString(millisecIndex)

            separateString = Split(timeStr, ".")
            timeStr = separateString(0)

            If PLAY_DIR = ePlayDir.eReverse Then
                playDirStr = " <<< "
            Else
                playDirStr = " >>> "
            End If

            playDirStr2 = VB6.LoadResString(130) 'IMAGE_SEARCH_TXT

            ' For the example name the text becomes resource 131, "mm-dd-yyyy", resource 132, then
            ' "hh:nn:ss-fff [C2]", with the camera upper-cased.
            saveStr = VB6.LoadResString(131) & monthStr & "-" & dateStr & "-" & yearStr & VB6.LoadResString(132) & hourStr & ":" & minuteStr & ":" & secondStr & "-" & timeStr & " [" & UCase(camNoStr) & "]"

            ' The search-in-progress prefix replaces the direction arrows, so the label shows
            ' either search progress or play direction, never both.
            If isSearching = True Then
                'Search is in progress
                timeStamp_Txt.Text = playDirStr2 & saveStr
            Else
                'Streaming already-collected images
                timeStamp_Txt.Text = playDirStr & "  " & saveStr
            End If
        Catch ex As Exception
            handleError(ex)
            MessageBox.Show(VB6.LoadResString(118 + ResourceStrings.CURR_OFFSET) & " -15: " & Err.Description)
        End Try

    End Sub


    Public Sub setStatusText(ByVal strStatus As String)
        timeStamp_Txt.Text = strStatus
        ' Refresh repaints at once, so the status shows even while a long loop keeps the UI thread
        ' busy.
        timeStamp_Txt.Refresh()
    End Sub

    Private Sub SetPlayBtnState()

        ' During forward play from the Play button, only Pause stays enabled, unlike
        ' SetPlayFwdButtonState, which leaves all transport buttons clickable.
        zbtnPause.Enabled = True

        zBtnSingleStep.Enabled = False
        zbtnRewind.Enabled = False
        zbtnForward.Enabled = False
        zbtnPlay.Enabled = False

        PAUSE_PRESSED = False

    End Sub

    Private Sub handlePlayClicked()
        Try
            SetPlayBtnState()
            PLAY_DIR = ePlayDir.eForward
            ' START_FRAME is not reset here, so Play resumes from the paused frame or from the
            ' range left by the last full pass.
            If SEARCH_COMPLETE Then
                STOP_FRAME = SEARCH_RESULTS_COLLECTION.Count
                doPlayVideo()
            Else
                STOP_FRAME = PRE_SEARCH_COLLECTION.Count
                ' Pre-search results are played only in MJPEG_Player mode; in any other mode this
                ' handler changes button state but plays nothing.
                If mCurrPlayerMode = ePlayerMode.MJPEG_Player Then
                    If mIsContainerModeSet = True Then
                        doPlayVideoFromDBForContainerMode()
                    Else
                        doPlayVideoFromDB()
                    End If
                End If
            End If
        Catch ex As Exception
            handleError(ex)
        End Try
    End Sub

    Private Sub doPrint()
        Try
            image_print.Print()
        Catch ex As Exception
            handleError(ex)
            MessageBox.Show(VB6.LoadResString(118 + ResourceStrings.CURR_OFFSET) & " -17: " & Err.Description)
        End Try

    End Sub

    Private Sub SetStopButtonState()
        ' Stop reuses the pause flag to end the running loop but, unlike pause, does not save the
        ' slider position into START_FRAME.
        PAUSE_PRESSED = True
        zbtnPlay.Enabled = True
    End Sub

    Private Sub doStop()
        SetStopButtonState()
        mPlayVideoInProgress = False
    End Sub

    Public Sub init()
        Try
            ' The locale offset must be set before the load routines below, since every caption
            ' lookup adds ResourceStrings.CURR_OFFSET to its id.
            findLocaleID()

            Me.FRAME_COUNT = 1
            Me.SECONDS_COUNT = 1

            ' The FileSystemObject is created late-bound through COM, so Scripting runtime errors
            ' surface only at run time and are caught below.
            fs = CreateObject("Scripting.FileSystemObject")

            ' The rate slider and FRAMES_PER_SEC start together at 1, which selects the fixed
            ' kSleepFactor delay in the play loops.
            frameRate_Slider.Value = 1
            FRAMES_PER_SEC = 1

            Call loadLblStrs()
            Call loadBtnStrs()
            Call loadTooltips()
            Call loadConstStrings()

            initAllButtons()

            startDate_DT.Value = Now.Date
            endDate_DT.Value = Now.Date
            ' Start and end times are rebuilt from the current clock to drop the fractional
            ' second, leaving a search range of zero width at the current moment.
            startTime_DT.Value = New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second)
            endTime_DT.Value = New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second)

            mSearchInProgress = False
            mPlayVideoInProgress = False
            jpegVideo_Picture.SizeMode = PictureBoxSizeMode.CenterImage
            ' Selecting index 0 requires comboZoom to hold at least one item; an empty list throws
            ' and is reported by the Catch.
            comboZoom.SelectedIndex = 0

        Catch ex As Exception
            handleError(ex)
            MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub allowDrops()
        AdMpegVideoCtrl.AllowDrop = True
        AccPlayback.AllowDrop = True
        Me.PanelBottom.AllowDrop = True
        Me.PanelFill.AllowDrop = True
        Me.PanelRight.AllowDrop = True
        Me.PanelTop.AllowDrop = True
    End Sub

    Private Sub findLocaleID()
        ' With the offset fixed at 0, every resource lookup in the control uses its base id.
        ResourceStrings.CURR_OFFSET = 0
    End Sub

    Private Sub doStopSearch()
        ' Only the database play loops test this flag, so stopping a search also halts pre-search
        ' playback at its next frame.
        STOPSEARCH_PRESSED = True
        zbtnSearch.Enabled = True
        zbtnStopSearch.Enabled = False
        mSearchInProgress = False
        Exit Sub
    End Sub

    Private Function checkForStartDateDir(ByVal recordingFolderName As String) As Boolean
        Dim recDateStr As String
        Dim recTimeStr As String
        Dim separateStr() As String
        Dim dirStr1() As String
        Dim dirStr2() As String
        Dim startDateStr As String
        Dim startTimeStr As String
        Dim startVal As Date
        Dim recStartVal As Date
        Dim isStartDateValid As Boolean
        Dim isStartTimeValid As Boolean

        Try
            ' The folder name is read as two dash-separated halves, each holding two parts joined
            ' by a double underscore, giving recording date, recording time, start date and start
            ' time in that order.
            separateStr = Split(recordingFolderName, "-")
            dirStr1 = Split(separateStr(0), "__")
            dirStr2 = Split(separateStr(1), "__")

            recDateStr = dirStr1(0)
            recTimeStr = dirStr1(1)
            startDateStr = dirStr2(0)
            startTimeStr = dirStr2(1)

            ' In each part, the pieces after the first underscore are joined with "/", and the
            ' first piece is dropped, so a part with fewer than four pieces throws and the
            ' function returns False.
            separateStr = Split(recDateStr, "_")           '<-- solely to generate expected format
            recDateStr = separateStr(1) & "/" & separateStr(2) & "/" & separateStr(3)

            separateStr = Split(recTimeStr, "_")           '<-- solely to generate expected format
            recTimeStr = separateStr(1) & "/" & separateStr(2) & "/" & separateStr(3)

            separateStr = Split(startDateStr, "_")           '<-- solely to generate expected format
            startDateStr = separateStr(1) & "/" & separateStr(2) & "/" & separateStr(3)

            separateStr = Split(startTimeStr, "_")           '<-- solely to generate expected format
            startTimeStr = separateStr(1) & "/" & separateStr(2) & "/" & separateStr(3)
            ' Under Option Strict Off this assignment converts the string to a Date implicitly, so
            ' an unparseable start time also lands in the Catch.
            recStartVal = startTimeStr

            ' DateDiff in days counts from the recording date to SEARCH_START_DATE, so a folder
            ' dated two days before the search start gives 2 and passes, while one dated a day
            ' later gives -1 and fails.
            If DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(recDateStr), CDate(SEARCH_START_DATE)) >= 0 Then
                isStartDateValid = True
            Else
                isStartDateValid = False
            End If

            If DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(recTimeStr), CDate(SEARCH_START_TIME)) >= 0 Then
                isStartTimeValid = True
            Else
                isStartTimeValid = False
            End If

            ' The folder qualifies only if both the date check and the time check pass; any
            ' parsing failure reports "Error -19" and returns False.
            If isStartDateValid = True And isStartTimeValid = True Then
                checkForStartDateDir = True
            Else
                checkForStartDateDir = False
            End If
        Catch ex As Exception
            timeStamp_Txt.Text = "Error -19:" & Err.Description
            handleError(ex)
            checkForStartDateDir = False
        End Try
    End Function

    Private Sub UserControl_Initialize()
        Call init()
    End Sub

    Private Sub loadLblStrs()
        ' Label ids 101 to 104 and 110 are offset by CURR_OFFSET, so a different locale offset
        ' would select a parallel block of strings.
        startDate_Lbl.Text = VB6.LoadResString(101 + ResourceStrings.CURR_OFFSET)
        endDate_Lbl.Text = VB6.LoadResString(102 + ResourceStrings.CURR_OFFSET)
        startTime_Lbl.Text = VB6.LoadResString(103 + ResourceStrings.CURR_OFFSET)
        endTime_Lbl.Text = VB6.LoadResString(104 + ResourceStrings.CURR_OFFSET)
        playbackSpeed_FPS_Lbl.Text = VB6.LoadResString(110 + ResourceStrings.CURR_OFFSET)
    End Sub

    Private Sub loadBtnStrs()
        zbtnPlay.Text = VB6.LoadResString(105 + ResourceStrings.CURR_OFFSET)
        zbtnPause.Text = VB6.LoadResString(107 + ResourceStrings.CURR_OFFSET)
        zbtnRewind.Text = VB6.LoadResString(108 + ResourceStrings.CURR_OFFSET)
        zbtnForward.Text = VB6.LoadResString(109 + ResourceStrings.CURR_OFFSET)
    End Sub

    Private Sub loadTooltips()
        Me.ToolTip1.SetToolTip(Me.zbtnClearPicture, VB6.LoadResString(111 + ResourceStrings.CURR_OFFSET))
        Me.ToolTip1.SetToolTip(Me.zbtnPrint, VB6.LoadResString(112 + ResourceStrings.CURR_OFFSET))
        Me.ToolTip1.SetToolTip(Me.zbtnSnapshot, VB6.LoadResString(113 + ResourceStrings.CURR_OFFSET))
        Me.ToolTip1.SetToolTip(Me.zbtnSearch, VB6.LoadResString(114 + ResourceStrings.CURR_OFFSET))
        Me.ToolTip1.SetToolTip(Me.zbtnStopSearch, VB6.LoadResString(115 + ResourceStrings.CURR_OFFSET))
    End Sub

    Private Sub loadConstStrings()
        ' These strings are stored in fields used elsewhere in the control, so they must be loaded
        ' before any search or playback reads them.
        CAM_TXT = VB6.LoadResString(116 + ResourceStrings.CURR_OFFSET)
        VZR_CONTAINER_FOLDER = VB6.LoadResString(117 + ResourceStrings.CURR_OFFSET)
        VZR_REC_STR = VB6.LoadResString(133 + ResourceStrings.CURR_OFFSET)
    End Sub

    Private Function LoadResourceString(ByRef id As Short) As String
        ' The id itself is returned as text, e.g. 118 gives "118"; no resource is read.
        LoadResourceString = CStr(CInt(id))
    End Function

End Class
