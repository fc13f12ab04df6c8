' Handles the user events of a playback control that can run one of three back ends, MJPEG frames
' in a picture box, an MPEG control or an ACC player. Almost every handler branches on
' mCurrPlayerMode and sends the same button action to whichever back end is active. State is
' shared across handlers. PLAY_DIR is set by the forward and reverse buttons and read by the
' frame-rate slider and single step. mPlayVideoInProgress blocks slider browsing while frames
' play, and mPlayList, built by Search, is reused by Play. Drops on any of the child panels,
' labels or players are funnelled into the single LocalRecPlayback_DragDropped event.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.IO

Partial Public Class localRecPlaybackCtrl
    Inherits System.Windows.Forms.UserControl

#Region "Events"
    ''' <summary>
    ''' These change delegates take no arguments, so a handler is told that a value changed but has
    ''' to read the new value from the control itself.
    ''' </summary>
    Public Delegate Sub BackColorChangeEventHandler()
    Public Delegate Sub INITIAL_FRAMES_PER_SECChangeEventHandler()
    Public Delegate Sub VZ_NAMEChangeEventHandler()
    Public Delegate Sub CAMERA_INDEXChangeEventHandler()
    Public Delegate Sub VIDEO_PATHChangeEventHandler()
    Public Delegate Sub VZ_MAC_ADDRESSChangeEventHandler()

    ''' <summary>
    ''' Every DragDrop handler below raises the event built on this delegate with no arguments, so a
    ''' subscriber cannot tell which child control received the drop or what was dropped.
    ''' </summary>
    Public Delegate Sub LocalRecPlayback_DragDroppedEventHandler()

    'Copy Clipboard
    Public Delegate Sub ImageInClipboardEventHandler(ByVal Sender As Object, ByVal e As System.EventArgs)
    'Copy Clipboard btn is clicked
    Public Delegate Sub cpToClipBtnClickEventHandler(ByVal Sender As Object, ByVal e As System.EventArgs)
#End Region

    ''' <summary>
    ''' Holds five Integer values for one recorded image: camera index, a time value, a frame number
    ''' within its second, a lockout value and the image size.
    ''' </summary>
    Private Structure RecordedImageHeader
        Dim camIndex As Integer
        Dim time_t As Integer
        Dim subSecondFrameNumber As Integer
        Dim lockout As Integer
        Dim imageSize As Integer
    End Structure

    ''' <summary>
    ''' Pairs a frame height with a frame width, both as Integer.
    ''' </summary>
    Public Structure FRMSIZE
        Dim HeightR As Integer
        Dim WidthR As Integer
    End Structure

    ''' <summary>
    ''' Selects which back end the button, slider and print handlers drive; the active value is kept
    ''' in mCurrPlayerMode.
    ''' </summary>
    Public Enum ePlayerMode
        MJPEG_Player
        MPEG_Player
        ACC_Player
    End Enum
#Region "Private Members"
#End Region

#Region "Controls"
#End Region

#Region "Print Routine"
    ''' <summary>
    ''' Draws the frame now on screen at offset (10, 10) of the printed page. MJPEG mode takes the
    ''' picture box image, and MPEG mode asks the MPEG control for its displayed frame. ACC mode has
    ''' no case here, so that page is left blank.
    ''' </summary>
    Private Sub image_print_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles image_print.PrintPage
        Dim myImg As Bitmap
        Dim myDTime As DateTime
        Select Case mCurrPlayerMode
            Case ePlayerMode.MJPEG_Player
                e.Graphics.DrawImage(jpegVideo_Picture.Image, New Point(10, 10))
            Case ePlayerMode.MPEG_Player
                myImg = AdMpegVideoCtrl.getCurrentDispFrame(myDTime)
                e.Graphics.DrawImage(myImg, New Point(10, 10))
        End Select
    End Sub
#End Region

#Region "Frame Rate Scroll Slide Control"
    ''' <summary>
    ''' The same slider value means something different in each mode. MJPEG takes it as frames per
    ''' second, MPEG as a zero-based speed index, and ACC as a signed speed whose sign follows
    ''' PLAY_DIR. Any failure is written to the timestamp box with the prefix "Error -20:" and then
    ''' passed to handleError.
    ''' </summary>
    Private Sub frameRate_Slider_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles frameRate_Slider.ValueChanged
        Try

            Me.frameRate_Lbl.Text = CStr(Me.frameRate_Slider.Value)
            If mCurrPlayerMode = ePlayerMode.MJPEG_Player Then
                FRAMES_PER_SEC = CShort(Me.frameRate_Slider.Value)
            ElseIf mCurrPlayerMode = ePlayerMode.MPEG_Player Then
                ' The slider is one-based, so a value of 1 becomes speed index 0 and a value of 4
                ' becomes index 3.
                AdMpegVideoCtrl.CURRSPEED = (Me.frameRate_Slider.Value - 1)
            Else
                '2 from left for slow speed, 5 from left (5th is 1X for normal speed) for fast forward
                If PLAY_DIR = -1 Then
                    ' Reverse play is expressed by a negative speed, so with PLAY_DIR = -1 a
                    ' slider value of 3 is sent as -3.
                    AccPlayback.setSpeed(-Me.frameRate_Slider.Value)
                Else
                    AccPlayback.setSpeed(Me.frameRate_Slider.Value)
                End If
            End If
        Catch ex As Exception
            Me.timeStamp_Txt.Text = "Error -20:" & ex.Message
            handleError(ex)
        End Try

    End Sub
#End Region

#Region "Frame Slider Control Routines"
    ''' <summary>
    ''' While frames are playing, pressing on the frame slider only shows a stop message asking the
    ''' user to pause first.
    ''' </summary>
    Private Sub frames_Slider_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles frames_Slider.MouseDown
        If mPlayVideoInProgress Then
            MessageBox.Show("Video play in progress. Please PAUSE it first", "Video play in progress", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Captures the slider position when the mouse is released, so START_FRAME holds the last frame
    ''' the user settled on after a drag.
    ''' </summary>
    Private Sub frames_Slider_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles frames_Slider.MouseUp
        START_FRAME = CType(frames_Slider.Value, Integer)

    End Sub

    ''' <summary>
    ''' User scrolling of the frame slider redraws the frame at the new position through the shared
    ''' routine below.
    ''' </summary>
    Private Sub frames_Slider_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles frames_Slider.Scroll
        handleFrameSliderScroll()
    End Sub
    ''' <summary>
    ''' Shows the single MJPEG frame at the slider position. It does nothing while playback runs and
    ''' nothing in the other two modes. Once pre-search has completed, frames come from
    ''' PRE_SEARCH_COLLECTION; otherwise they come from SEARCH_RESULTS_COLLECTION. Single step also
    ''' calls this routine after it moves the slider in code.
    ''' </summary>
    Private Sub handleFrameSliderScroll()
        If mPlayVideoInProgress Then
            Exit Sub
        End If
        'Show image only when play buttons pressed or when playing back....if recording no playback ok!
        Try
            Select Case Me.mCurrPlayerMode
                Case ePlayerMode.MJPEG_Player
                    Dim curr_frm_path As String
                    Dim curr_frm_dir As String
                    Dim file As IO.FileInfo
                    Dim strLen As Integer
                    Dim files() As String
                    If PRE_SEARCH_COMPLETE Then
                        ' An empty pre-search result leaves the current picture untouched.
                        If PRE_SEARCH_COLLECTION.Count = 0 Then
                            Exit Sub
                        End If
                        If mIsContainerModeSet = False Then
                            ' Outside container mode each pre-search entry is a directory. The
                            ' slider value is used directly as the collection index, so the slider
                            ' range has to line up with the collection indices.
                            curr_frm_dir = CStr(PRE_SEARCH_COLLECTION(CInt(frames_Slider.Value)))
                            ' check directory exists 
                            If fs.FolderExists(curr_frm_dir) Then
                                'to get picture file at this index
                                files = IO.Directory.GetFiles(curr_frm_dir)
                                'the if block is to handle user NOT viewing mode selection in proper sequence
                                If files.Length() >= 1 Then
                                    ' The first file in the directory is tried first; its name is
                                    ' also what the timestamp label is built from.
                                    file = New System.IO.FileInfo(files(0))
                                    curr_frm_path = file.Name()
                                    Dim isFormatOk As Boolean = isFileFormatOK(curr_frm_path)
                                    'If picture file obtained is 
                                    If isFormatOk Then
                                        Me.updateTimeStampLabel(curr_frm_path, False) 'image
                                        ' Backslashes are turned into the platform separator
                                        ' before loading. Image.FromFile keeps the file open for
                                        ' as long as the returned Image lives.
                                        Me.jpegVideo_Picture.Image = System.Drawing.Image.FromFile(files(0).Replace("\", IO.Path.DirectorySeparatorChar))
                                    Else
                                        'if the file not ok and does not contain the proper format
                                        '.jpg just display video
                                        file = New System.IO.FileInfo(files(1))
                                        ' When the first file's name fails isFileFormatOK, the
                                        ' second file in the same directory is shown instead.
                                        curr_frm_path = file.Name()
                                        Me.updateTimeStampLabel(curr_frm_path, False) 'image
                                        Me.jpegVideo_Picture.Image = System.Drawing.Image.FromFile(files(1).Replace("\", IO.Path.DirectorySeparatorChar))
                                    End If
                                    ' Refresh repaints at once, so the frame follows the slider
                                    ' while the user is still dragging it.
                                    Me.jpegVideo_Picture.Refresh()
                                End If 'for if file.length>=1 block
                            End If 'for if dir exists block
                        Else
                            ' In container mode each entry is a file path, which
                            ' handleSecondsContainerForPreSearch opens only if the file exists.
                            curr_frm_path = CStr(PRE_SEARCH_COLLECTION(CInt(frames_Slider.Value)))
                            If fs.FileExists(curr_frm_path) Then
                                handleSecondsContainerForPreSearch(curr_frm_path)
                            End If
                        End If
                    Else
                        ' An empty search result leaves the current picture untouched.
                        If SEARCH_RESULTS_COLLECTION.Count = 0 Then
                            Exit Sub
                        End If
                        If mIsContainerModeSet = False Then
                            ' Search results outside container mode are image file paths, so each
                            ' one is loaded directly with no directory scan or format check.
                            curr_frm_path = CStr(SEARCH_RESULTS_COLLECTION(CInt(frames_Slider.Value)))
                            file = New System.IO.FileInfo(curr_frm_path)
                            Me.updateTimeStampLabel(file.Name(), False) 'image
                            Me.jpegVideo_Picture.Image = System.Drawing.Image.FromFile(curr_frm_path.Replace("\", IO.Path.DirectorySeparatorChar))
                        Else
                            ' Container-mode search results go through the same container handler
                            ' that pre-search entries use.
                            curr_frm_path = CStr(SEARCH_RESULTS_COLLECTION(CInt(frames_Slider.Value)))
                            If fs.FileExists(curr_frm_path) = True Then
                                handleSecondsContainerForPreSearch(curr_frm_path)
                            End If
                        End If

                    End If
                ' The ACC and MPEG back ends need no work here, because they position themselves
                ' through their own controls.
                Case ePlayerMode.ACC_Player
                Case ePlayerMode.MPEG_Player
            End Select
        Catch ex As Exception
            handleError(ex)
        End Try

    End Sub
#End Region

#Region "Main Search & playback combo Button Routines"

    '  
    '  1) SEARCH 2)FORWARD PLAY 3)REVERSE PLAY 4)PAUSE 5)STOP 6)CLEAR 7)PRINT 8)SNAPSHOT 

#Region "SEARCH Button Routines"
    ''' <summary>
    ''' The start and end times each combine the date from one picker with the clock time from
    ''' another. Seconds are kept and milliseconds are dropped. In ACC and MPEG modes the search
    ''' builds an .mp4 playlist and starts playing it from the start time. MJPEG mode hands the
    ''' whole search to doSearchPlayBack.
    ''' </summary>
    Private Sub zbtnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zbtnSearch.Click
        'if search is clicked...set the pause flag to false; Make sure this flag is set everytime search is initiaed
        'rationale: user may have pressed pause or scanned images using the slider..then this flag is true
        'then when you start a new search....this flag becomes false thereby indicating the fact that user changed
        'or started playing out a different set of images
        PAUSE_PRESSED = False
        Dim startT As DateTime = New Date(startDate_DT.Value.Year, startDate_DT.Value.Month, startDate_DT.Value.Day, startTime_DT.Value.Hour, startTime_DT.Value.Minute, startTime_DT.Value.Second)
        Dim endT As DateTime = New Date(endDate_DT.Value.Year, endDate_DT.Value.Month, endDate_DT.Value.Day, endTime_DT.Value.Hour, endTime_DT.Value.Minute, endTime_DT.Value.Second)
        ' Equal times are rejected as well; for example, a start and end of 10:15:30 on the same
        ' day fail this check.
        If endT <= startT Then
            MessageBox.Show("Start time cannot be greater than end time", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Select Case Me.mCurrPlayerMode
            Case ePlayerMode.ACC_Player
                Me.zbtnSearch.Enabled = False
                ' Fills mPlayList from files matching *.mp4; the Play button later reuses this
                ' same list.
                Call BuildPlayListForBaseDir("*.mp4")
                Me.zbtnStopSearch.Enabled = True
                ' Playback starts only when the list has a track. With none the search shows
                ' nothing.
                If mPlayList.GetNumTracks > 0 Then
                    AccPlayback.SetPlayList(mPlayList)
                    ' The ACC player receives only the start time; the end time is not passed to
                    ' it.
                    AccPlayback.StartPlayFromPlayListFromTime(New DateTime(startDate_DT.Value.Year, startDate_DT.Value.Month, startDate_DT.Value.Day, startTime_DT.Value.Hour, startTime_DT.Value.Minute, startTime_DT.Value.Second))
                End If
            Case ePlayerMode.MJPEG_Player
                doSearchPlayBack()
            Case ePlayerMode.MPEG_Player
                Me.zbtnSearch.Enabled = False
                Call BuildPlayListForBaseDir("*.mp4")
                Me.zbtnStopSearch.Enabled = True
                If mPlayList.GetNumTracks > 0 Then
                    ' MPEG playback needs three calls in order: init in playlist mode, then
                    ' setPlayList, then showVideo with the start and end times. The Play handler
                    ' repeats the same sequence.
                    AdMpegVideoCtrl.init("", 0, "", "", "", "", False, False, PelneMex.CommonLib.PlayerMode.FromPlaylist, PelneMex.CommonLib.EPtzType.None)
                    AdMpegVideoCtrl.setPlayList(mPlayList)
                    AdMpegVideoCtrl.showVideo(PelneMex.CommonLib.PlayerMode.FromPlaylist, "", mPlayList, New DateTime(startDate_DT.Value.Year, startDate_DT.Value.Month, startDate_DT.Value.Day, startTime_DT.Value.Hour, startTime_DT.Value.Minute, startTime_DT.Value.Second), New DateTime(endDate_DT.Value.Year, endDate_DT.Value.Month, endDate_DT.Value.Day, endTime_DT.Value.Hour, endTime_DT.Value.Minute, endTime_DT.Value.Second), "", "")
                End If

        End Select
        ' The buttons are reset whichever mode ran, including MJPEG, where they were not changed
        ' above.
        Me.zbtnSearch.Enabled = True
        Me.zbtnStopSearch.Enabled = False
    End Sub

#End Region

#Region "Jpeg Video Off Screen play routines"
    ''' <summary>
    ''' PLAY_DIR is set before dispatch, so later slider-speed and single-step actions see forward
    ''' direction even in MJPEG mode.
    ''' </summary>
    Private Sub zbtnForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zbtnForward.Click
        'Positive to indicate forward play
        PLAY_DIR = 1
        Select Case Me.mCurrPlayerMode
            Case ePlayerMode.ACC_Player
                AccPlayback.PlayForward()
                SetPlayFwdButtonState()
            Case ePlayerMode.MJPEG_Player
                handlePlayFwd()
            Case ePlayerMode.MPEG_Player
                SetPlayFwdButtonState()
                ' The MPEG control is steered by properties: FORWARD sets the direction and
                ' clearing PAUSE lets frames run.
                AdMpegVideoCtrl.FORWARD = True
                AdMpegVideoCtrl.PAUSE = False

        End Select

    End Sub
    ''' <summary>
    ''' Mirrors the forward handler. PLAY_DIR = -1 later turns the slider speed negative in ACC mode
    ''' and makes single step move backwards.
    ''' </summary>
    Private Sub zbtnRewind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zbtnRewind.Click
        'Negative to indicate reverse play
        PLAY_DIR = -1
        Select Case Me.mCurrPlayerMode
            Case ePlayerMode.ACC_Player
                AccPlayback.PlayReverse()
                SetReverseButtonState()
            Case ePlayerMode.MJPEG_Player
                handlePlayBackwd()
            Case ePlayerMode.MPEG_Player
                AdMpegVideoCtrl.FORWARD = False
                AdMpegVideoCtrl.PAUSE = False
                SetReverseButtonState()
        End Select
    End Sub
    ''' <summary>
    ''' The button state is updated before the back end is paused, for every mode.
    ''' </summary>
    Private Sub zbtnPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zbtnPause.Click
        SetPauseButtonState()

        Select Case Me.mCurrPlayerMode
            Case ePlayerMode.ACC_Player
                AccPlayback.PausePlayback()
            Case ePlayerMode.MJPEG_Player
                handlePauseClick()
            Case ePlayerMode.MPEG_Player
                AdMpegVideoCtrl.PAUSE = True
        End Select

    End Sub

    ''' <summary>
    ''' ACC playback is paused before it is exited. MJPEG clears its picture, and MPEG stops its
    ''' playback.
    ''' </summary>
    Private Sub zbtnClearPicture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zbtnClearPicture.Click
        Select Case Me.mCurrPlayerMode
            Case ePlayerMode.ACC_Player
                AccPlayback.PausePlayback()
                AccPlayback.ExitPlayback()
            Case ePlayerMode.MJPEG_Player
                doClearPicture()
            Case ePlayerMode.MPEG_Player
                AdMpegVideoCtrl.stopPlayback()
        End Select

    End Sub

    ''' <summary>
    ''' In ACC mode, Play resumes a paused player; otherwise it restarts the playlist and plays
    ''' forward. In MPEG mode, any running playback is stopped and the control is set up again from
    ''' mPlayList. It then plays the range chosen in the date pickers, so Play restarts at the start
    ''' time rather than at the current frame.
    ''' </summary>
    Private Sub zbtnPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zbtnPlay.Click
        SetPlayBtnState()

        Select Case Me.mCurrPlayerMode
            Case ePlayerMode.ACC_Player
                If AccPlayback.IsPaused Then
                    AccPlayback.ResumePlayback()
                Else
                    AccPlayback.StartPlayFromPlayList()
                    AccPlayback.PlayForward()
                End If
            Case ePlayerMode.MJPEG_Player
                handlePlayClicked()
            Case ePlayerMode.MPEG_Player
                AdMpegVideoCtrl.PAUSE = False
                If AdMpegVideoCtrl.PlayingVideo Then
                    AdMpegVideoCtrl.stopPlayback()
                End If

                AdMpegVideoCtrl.FORWARD = True
                AdMpegVideoCtrl.init("", 0, "", "", "", "", False, False, PelneMex.CommonLib.PlayerMode.FromPlaylist, PelneMex.CommonLib.EPtzType.None)
                AdMpegVideoCtrl.setPlayList(mPlayList)
                AdMpegVideoCtrl.showVideo(PelneMex.CommonLib.PlayerMode.FromPlaylist, "", mPlayList, New DateTime(startDate_DT.Value.Year, startDate_DT.Value.Month, startDate_DT.Value.Day, startTime_DT.Value.Hour, startTime_DT.Value.Minute, startTime_DT.Value.Second), New DateTime(endDate_DT.Value.Year, endDate_DT.Value.Month, endDate_DT.Value.Day, endTime_DT.Value.Hour, endTime_DT.Value.Minute, endTime_DT.Value.Second), "", "")

        End Select

    End Sub

    ''' <summary>
    ''' In ACC mode the player is paused and its image tools are opened, and any exception is
    ''' swallowed. Both MJPEG and MPEG use doPrint, which prints through the image_print page
    ''' handler above.
    ''' </summary>
    Private Sub zbtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zbtnPrint.Click
        Select Case Me.mCurrPlayerMode
            Case ePlayerMode.ACC_Player
                Try
                    AccPlayback.PausePlayback()
                    AccPlayback.ShowImageTools()
                Catch ex As Exception
                End Try
            Case ePlayerMode.MJPEG_Player
                doPrint()
            Case ePlayerMode.MPEG_Player
                doPrint()
        End Select
    End Sub
    'Copy Image to clipboard
    Private Sub zbtnSnapshot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zbtnSnapshot.Click
        ' In ACC mode this opens the same image tools as Print, again after pausing. The other
        ' modes copy the frame now on screen to the clipboard.
        Select Case Me.mCurrPlayerMode
            Case ePlayerMode.ACC_Player
                AccPlayback.PausePlayback()
                AccPlayback.ShowImageTools()
            Case ePlayerMode.MJPEG_Player
                doCopyImgToClipBd()
            Case ePlayerMode.MPEG_Player
                'copies the current image(on the viewer) to clipboard
                copyMp4FrameToClipBd()
        End Select
    End Sub


    ''' <summary>
    ''' Stops the back end selected by the current mode.
    ''' </summary>
    Private Sub zbtnStopPlayingVideo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        doStopBasedOnCodec()
    End Sub

    ''' <summary>
    ''' The search is stopped first and then the mode-specific stop runs. In MJPEG mode that stop
    ''' checks mSearchInProgress again, so an already stopped search is not stopped twice.
    ''' </summary>
    Private Sub zbtnStopSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zbtnStopSearch.Click
        doStopSearch()
        doStopBasedOnCodec()
    End Sub

    ''' <summary>
    ''' This is the shared mode switch used by both stop handlers. ACC is paused and exited, MJPEG
    ''' stops its search or play, and MPEG stops its playback.
    ''' </summary>
    Private Sub doStopBasedOnCodec()
        Select Case Me.mCurrPlayerMode
            Case ePlayerMode.ACC_Player
                AccPlayback.PausePlayback()
                AccPlayback.ExitPlayback()
            Case ePlayerMode.MJPEG_Player
                stopSearchOrPlay()
            Case ePlayerMode.MPEG_Player
                AdMpegVideoCtrl.stopPlayback()
        End Select
    End Sub

    ''' <summary>
    ''' Each stop is guarded by its own flag, so calling this while idle does nothing, and a running
    ''' search and a running play can both be stopped in one call.
    ''' </summary>
    Public Sub stopSearchOrPlay()
        If mSearchInProgress Then
            Me.doStopSearch()
        End If
        If mPlayVideoInProgress Then
            Me.doStop()
        End If
    End Sub



#End Region

#End Region

#Region "Picture Box Zoom"
    ''' <summary>
    ''' Index 0 centres the image, 1 stretches it and 2 zooms it. Any other index, including -1 for
    ''' no selection, leaves the mode as it was. Only the MJPEG picture box is affected.
    ''' </summary>
    Private Sub comboZoom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboZoom.SelectedIndexChanged
        Select Case Me.comboZoom.SelectedIndex
            Case 0
                Me.setImageMode(PictureBoxSizeMode.CenterImage)
            Case 1
                Me.setImageMode(PictureBoxSizeMode.StretchImage)
            Case 2
                Me.setImageMode(PictureBoxSizeMode.Zoom)
        End Select
    End Sub

    ''' <summary>
    ''' Sets the sizing mode of the MJPEG picture box only.
    ''' </summary>
    Public Overloads Sub setImageMode(ByVal mode As System.Windows.Forms.PictureBoxSizeMode)
        Me.jpegVideo_Picture.SizeMode = mode
    End Sub

    ''' <summary>
    ''' Drops on the control's own surface are reported as the same parameterless event as drops on
    ''' its children.
    ''' </summary>
    Private Sub localRecPlaybackCtrl_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        RaiseEvent LocalRecPlayback_DragDropped()
    End Sub
#End Region

    ''' <summary>
    ''' PAUSE_PRESSED is set before the stop, so it is already True when any running search or play
    ''' is shut down during disposal.
    ''' </summary>
    Private Sub localRecPlaybackCtrl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Me.PAUSE_PRESSED = True
        stopSearchOrPlay()
    End Sub


    ''' <summary>
    ''' A drop on the MJPEG picture box is reported like every other drop in the control.
    ''' </summary>
    Private Sub jpegVideo_Picture_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles jpegVideo_Picture.DragDrop
        RaiseEvent LocalRecPlayback_DragDropped()
    End Sub

    ''' <summary>
    ''' The button state is updated first. MJPEG stops through stopSearchOrPlay, so the stop depends
    ''' on which of the search and play flags are set.
    ''' </summary>
    Private Sub zbtnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zbtnStop.Click
        SetStopButtonState()
        Select Case Me.mCurrPlayerMode
            Case ePlayerMode.ACC_Player
                AccPlayback.StopPlayback()
            Case ePlayerMode.MJPEG_Player
                'stopping<->stopSearchOrplay stops the refreshing of image
                stopSearchOrPlay()
            Case ePlayerMode.MPEG_Player
                AdMpegVideoCtrl.stopPlayback()
        End Select
    End Sub
    ''' <summary>
    ''' Steps one frame in the direction held in PLAY_DIR. In MJPEG mode it pauses, moves the slider
    ''' by one within Minimum and Maximum, and redraws. Setting Value from code does not raise
    ''' Scroll, so the redraw has to be called directly. That redraw only happens if
    ''' mPlayVideoInProgress is False by then. For example, with Value 5 and Maximum 5 going
    ''' forward, the value stays 5 and the same frame is shown again. MPEG always steps forward,
    ''' whatever PLAY_DIR holds.
    ''' </summary>
    Private Sub zBtnSingleStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zBtnSingleStep.Click
        Try
            SetPauseButtonState()
            Select Case Me.mCurrPlayerMode
                Case ePlayerMode.ACC_Player
                    If PLAY_DIR = -1 Then
                        AccPlayback.ShowPreviousFrame()
                    Else
                        AccPlayback.ShowNextFrame()
                    End If
                Case ePlayerMode.MJPEG_Player
                    handlePauseClick()
                    If PLAY_DIR = -1 Then
                        If Me.frames_Slider.Value <> Me.frames_Slider.Minimum Then
                            Me.frames_Slider.Value -= 1
                        End If
                    Else
                        If Me.frames_Slider.Value <> Me.frames_Slider.Maximum Then
                            Me.frames_Slider.Value += 1
                        End If
                    End If
                    handleFrameSliderScroll()
                Case ePlayerMode.MPEG_Player
                    AdMpegVideoCtrl.ShowNextFrame = True
            End Select

        Catch ex As Exception
            handleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets mPlaybackViewerTypeSet and turns on AllowDrop for both players, so their drag events
    ''' reach the handlers below.
    ''' </summary>
    Private Sub localRecPlaybackCtrl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.mPlaybackViewerTypeSet = False
        Me.AdMpegVideoCtrl.AllowDrop = True
        Me.AccPlayback.AllowDrop = True
        ' This makes the MPEG control raise its per-second event, which
        ' AdMpegVideoCtrl_FinDisplayingSec turns into the timestamp text.
        Me.AdMpegVideoCtrl.setRaiseEventForEverySecond(True)

    End Sub

    ''' <summary>
    ''' This has no Handles clause. Drops on the ACC player arrive through
    ''' OnVelnerioVideoPlaybackUIDragDropped instead.
    ''' </summary>
    Private Sub AccPlayback_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        RaiseEvent LocalRecPlayback_DragDropped()
    End Sub

    ''' <summary>
    ''' Shows the second the ACC player has just finished; the file name it passes is not used.
    ''' </summary>
    Private Sub AccPlaybackCtrl_OnFinishedPlayingSecond(ByVal dtTime As Date, ByVal sFileName As String) Handles AccPlayback.OnFinishedPlayingSecond
        Me.timeStamp_Txt.Text = dtTime.ToString
    End Sub

    ''' <summary>
    ''' A drop on the MPEG control is reported like every other drop in the control.
    ''' </summary>
    Private Sub AdMpegVideoCtrl_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles AdMpegVideoCtrl.DragDrop
        RaiseEvent LocalRecPlayback_DragDropped()
    End Sub

    ''' <summary>
    ''' The text comes from the control's CURR_DISP_TIME property rather than from the date passed
    ''' with the event.
    ''' </summary>
    Private Sub AdMpegVideoCtrl_FinDisplayingSec(ByVal sender As Object, ByVal value1 As Date) Handles AdMpegVideoCtrl.FinDisplayingSec
        Me.timeStamp_Txt.Text = AdMpegVideoCtrl.CURR_DISP_TIME.ToString
    End Sub

    ''' <summary>
    ''' Drops on the ACC player arrive through this player event and are reported like all other
    ''' drops.
    ''' </summary>
    Private Sub AccPlayback_OnVelnerioVideoPlaybackUIDragDropped(ByVal Sender As System.Object, ByVal e As AxNVRPLAYERUILib._IVelnerioPlayerUIEvents_OnDropCameraEvent) Handles AccPlayback.OnVelnerioVideoPlaybackUIDragDropped
        RaiseEvent LocalRecPlayback_DragDropped()
    End Sub

    Private Sub AccPlayback_OnPaneSelected(ByVal sCamera As Short, ByVal sPane As Short)

    End Sub

    ''' <summary>
    ''' The MPEG control offers Copy, while the other targets offer Move. A drag whose source does
    ''' not permit the chosen effect cannot be dropped there.
    ''' </summary>
    Private Sub AdMpegVideoCtrl_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles AdMpegVideoCtrl.DragEnter
        e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' A drop on the right panel is reported like every other drop in the control.
    ''' </summary>
    Private Sub PanelRight_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PanelRight.DragDrop
        RaiseEvent LocalRecPlayback_DragDropped()
    End Sub

    ''' <summary>
    ''' Setting Move here is what lets a drop land on this panel; the same pattern repeats for each
    ''' target below.
    ''' </summary>
    Private Sub PanelRight_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PanelRight.DragEnter
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' A drop on the top panel is reported like every other drop in the control.
    ''' </summary>
    Private Sub PanelTop_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PanelTop.DragDrop
        RaiseEvent LocalRecPlayback_DragDropped()
    End Sub

    Private Sub PanelTop_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PanelTop.DragEnter
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' A drop on the bottom panel is reported like every other drop in the control.
    ''' </summary>
    Private Sub PanelBottom_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PanelBottom.DragDrop
        RaiseEvent LocalRecPlayback_DragDropped()
    End Sub

    Private Sub PanelBottom_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PanelBottom.DragEnter
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' Drops on the timestamp box are reported as well, so the whole surface of the control accepts
    ''' drops.
    ''' </summary>
    Private Sub timeStamp_Txt_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles timeStamp_Txt.DragDrop
        RaiseEvent LocalRecPlayback_DragDropped()
    End Sub

    Private Sub timeStamp_Txt_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles timeStamp_Txt.DragEnter
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' A drop on the time-span label is reported like every other drop in the control.
    ''' </summary>
    Private Sub TimeSpan_Lbl_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TimeSpan_Lbl.DragDrop
        RaiseEvent LocalRecPlayback_DragDropped()
    End Sub

    Private Sub TimeSpan_Lbl_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TimeSpan_Lbl.DragEnter
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' The MJPEG picture box offers Move, unlike the MPEG control, which offers Copy.
    ''' </summary>
    Private Sub jpegVideo_Picture_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles jpegVideo_Picture.DragEnter
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' A drop on the fill panel is reported like every other drop in the control.
    ''' </summary>
    Private Sub PanelFill_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PanelFill.DragDrop
        RaiseEvent LocalRecPlayback_DragDropped()
    End Sub

    ''' <summary>
    ''' Offers Move for the fill panel so drops are accepted on it too.
    ''' </summary>
    Private Sub PanelFill_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PanelFill.DragEnter
        e.Effect = DragDropEffects.Move
    End Sub
End Class
