' Exposes the playback control's configurable properties and finds recorded video under a
' date-organised recording folder. autoTraverseBaseFolder walks the folder tree under
' VIDEO_RECORDING_PATH, taking the first and the last subfolder at each level to get the start and
' end timestamps. It then fills the date and time pickers and the duration label and, in ISO mode,
' starts playback. SetPlayerMode shows one of three viewers, using the codec that
' getRecCodecTypeFromFileName reads from the first leaf file it finds. For the mp4 viewers it
' rebuilds mPlayList with a recursive folder search. VIDEO_PATH must be set before traversal, and
' mCurrPlayerMode and mIsContainerModeSet carry state from one step to the next.
Imports PelneMex.CommonLib
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class localRecPlaybackCtrl
    Inherits System.Windows.Forms.UserControl
    Private mReservedState As Integer



    ''' <summary>
    ''' The new colour is stored in the base control before BackColorChange is raised, so handlers
    ''' already read the new value.
    ''' </summary>
    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.BackColor = Value
            RaiseEvent BackColorChange()
        End Set
    End Property

    ''' <summary>
    ''' Setting this also runs handlePlayBackModeChanged, which hides PanelTop when ISO mode is on.
    ''' autoTraverseBaseFolder starts playback only when this is True.
    ''' </summary>
    Public Property ISO_PLAYBACK_MODE() As Boolean
        Get
            Return IS_ISO_MODE
        End Get
        Set(ByVal Value As Boolean)
            IS_ISO_MODE = Value
            handlePlayBackModeChanged()
        End Set
    End Property

    ''' <summary>
    ''' The same backing field is overwritten by findMJPGRecordingType during traversal, so a value
    ''' set here can be replaced by what is found on disk.
    ''' </summary>
    Public Property IS_CONTAINER_MODE() As Boolean
        Get
            Return mIsContainerModeSet
        End Get
        Set(ByVal Value As Boolean)
            mIsContainerModeSet = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter converts with CShort, so a non-numeric string or one outside the Int16 range
    ''' throws before INITIAL_FRAMES_PER_SECChange is raised.
    ''' </summary>
    Public Property INITIAL_FRAMES_PER_SEC() As String
        Get
            Return CStr(FRAMES_PER_SEC)
        End Get
        Set(ByVal Value As String)
            FRAMES_PER_SEC = CShort(Value)
            RaiseEvent INITIAL_FRAMES_PER_SECChange()
        End Set
    End Property

    ''' <summary>
    ''' This is the root folder that BuildPlayListForBaseDir and autoTraverseBaseFolder read. It is
    ''' stored without checking that it exists, and those methods do that check themselves.
    ''' </summary>
    Public Property VIDEO_PATH() As String
        Get
            Return VIDEO_RECORDING_PATH
        End Get
        Set(ByVal Value As String)
            VIDEO_RECORDING_PATH = Value
            RaiseEvent VIDEO_PATHChange()
        End Set
    End Property

    ''' <summary>
    ''' Like the camera index and address properties below, the string is stored as given and its
    ''' change event is raised afterwards.
    ''' </summary>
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
    ''' In ISO mode the top panel is hidden; otherwise it is shown.
    ''' </summary>
    Private Sub handlePlayBackModeChanged()
        PanelTop.Visible = Not IS_ISO_MODE
    End Sub

    ''' <summary>
    ''' The timestamp text and the frame slider apply only to the MJPEG viewer.
    ''' BuildPlayListForBaseDir briefly shows timeStamp_Txt again to report search progress.
    ''' </summary>
    Private Sub SetMJPGControlsVisisble(ByVal isVisible As Boolean)
        timeStamp_Txt.Visible = isVisible
        frames_Slider.Visible = isVisible
    End Sub

    ''' <summary>
    ''' Stores the mode before stopping, so doStopBasedOnCodec acts on the new codec. Each branch
    ''' shows one viewer, hides the other two and brings the shown one to the front of its
    ''' overlapping siblings. Every branch resets frameRate_Slider to maximum 4 and value 1. With
    ''' bIsMultiFile, the two mp4 modes rebuild mPlayList right away.
    ''' </summary>
    Public Sub SetPlayerMode(ByVal iVidCodec As ePlayerMode, ByVal bIsMultiFile As Boolean)
        mCurrPlayerMode = iVidCodec
        doStopBasedOnCodec()
        mPlaybackViewerTypeSet = True

        Select Case iVidCodec
            Case ePlayerMode.MJPEG_Player

                jpegVideo_Picture.BringToFront()


                jpegVideo_Picture.Visible = True

                Me.AdMpegVideoCtrl.Visible = False
                Me.AccPlayback.Visible = False
                SetMJPGControlsVisisble(True)
                frameRate_Slider.Maximum = 4
                frameRate_Slider.Value = 1
                lblImgPosition.Visible = True
                comboZoom.Visible = True
            Case ePlayerMode.MPEG_Player
                jpegVideo_Picture.Visible = False
                Me.AccPlayback.Visible = False
                Me.AdMpegVideoCtrl.Visible = True

                Me.AdMpegVideoCtrl.BringToFront()

                ' The MPEG viewer is put into playlist mode before any playlist is built or
                ' attached.
                AdMpegVideoCtrl.init(PlayerMode.FromPlaylist)

                If bIsMultiFile Then BuildPlayListForBaseDir("*.mp4")

                SetMJPGControlsVisisble(False)
                frameRate_Slider.Maximum = 4
                frameRate_Slider.Value = 1
                lblImgPosition.Visible = False
                comboZoom.Visible = False
            Case ePlayerMode.ACC_Player
                jpegVideo_Picture.Visible = False
                Me.AdMpegVideoCtrl.Visible = False
                Me.AccPlayback.Visible = True
                Me.AccPlayback.BringToFront()
                If bIsMultiFile Then BuildPlayListForBaseDir("*.mp4")
                SetMJPGControlsVisisble(False)
                frameRate_Slider.Maximum = 4
                frameRate_Slider.Value = 1
                lblImgPosition.Visible = False
                comboZoom.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Does nothing when the recording path does not exist, so mPlayList keeps its earlier contents
    ''' or stays Nothing. Otherwise it stops any running search or playback, clears the existing
    ''' playlist object and reuses it, and fills it from every subfolder with a wait cursor shown.
    ''' </summary>
    Private Sub BuildPlayListForBaseDir(ByVal sFileExtension As String)
        If Directory.Exists(VIDEO_RECORDING_PATH) Then
            stopSearchOrPlay()

            If mPlayList Is Nothing Then
                mPlayList = New Mivibex.VxPlayListLib.VxPlayList
            Else
                mPlayList.ClearPlayList()
            End If
            timeStamp_Txt.Visible = True

            timeStamp_Txt.Text = "Searching for video, please wait.."
            timeStamp_Txt.Invalidate()
            mSearchInProgress = True
            Cursor.Current = Cursors.WaitCursor

            SearchFolderAddFilesToPlayList(VIDEO_RECORDING_PATH, sFileExtension)

            timeStamp_Txt.Text = "Searching complete, playing video.."
            timeStamp_Txt.Visible = False
            Cursor.Current = Cursors.Default
            ' Pauses after the search has finished and before the status text is cleared.
            sysFunctions.Sleep(1500)
            timeStamp_Txt.Text = ""

        End If
    End Sub

    ''' <summary>
    ''' Depth-first search. For each subfolder, in sorted string order, its matching files are added
    ''' in sorted order before the search goes into that subfolder's own subfolders. For example,
    ''' with subfolders A and B, the files of A come first, then those in A's subtree, then B. Files
    ''' lying directly in the starting folder are never added.
    ''' </summary>
    Private Sub SearchFolderAddFilesToPlayList(ByVal folderStr As String, ByVal fileExtension As String)
        Dim dirPath As String
        Dim pfileName As String
        Dim directoryList() As String 'To store the files and folders in the specified Path
        Dim itemCount As Integer
        Dim oPlayListItem As Mivibex.VxPlayListLib.VxPlayListItem

        directoryList = Directory.GetDirectories(folderStr)
        Array.Sort(directoryList)


        For itemCount = 0 To directoryList.Length - 1
            dirPath = directoryList(itemCount)

            Dim pFiles() As String = Directory.GetFiles(dirPath, fileExtension)
            Array.Sort(pFiles)

            For Each pfileName In pFiles
                oPlayListItem = New Mivibex.VxPlayListLib.VxPlayListItem
                ' The file path is passed for all three playlist item parameters.
                oPlayListItem.SetParams(pfileName, pfileName, pfileName)
                mPlayList.Add(oPlayListItem)
                timeStamp_Txt.Text = "Buffering.."
                System.Diagnostics.Debug.WriteLine(pfileName)
            Next 'each file in sub directory; row 

            Call SearchFolderAddFilesToPlayList(dirPath, fileExtension)

        Next 'each subdirectory item
    End Sub

    ''' <summary>
    ''' A minute folder that holds subfolders means separate seconds folders, so container mode is
    ''' off. An empty one sets container mode on. A missing folder makes GetDirectories throw to the
    ''' caller.
    ''' </summary>
    Private Sub findMJPGRecordingType(ByVal minuteFolderPath As String)
        Dim secondsFolderList() As String = Directory.GetDirectories(minuteFolderPath)
        If secondsFolderList.Length <> 0 Then
            mIsContainerModeSet = False
        Else
            mIsContainerModeSet = True
        End If
    End Sub

    ''' <summary>
    ''' Plain substring matching. VZR_REC_STR is tested first, so a name containing both markers
    ''' gets type 1. When neither matches, it returns False and leaves CURRENT_FOLDER_TYPE
    ''' unchanged. A Nothing argument or marker throws, and that exception is reported here with a
    ''' message box and a False result.
    ''' </summary>
    Public Function checkFolderType(ByVal folderName As String) As Boolean
        Try
            If folderName.IndexOf(VZR_REC_STR) >= 0 Then
                CURRENT_FOLDER_TYPE = CShort(1)
                checkFolderType = True
            ElseIf folderName.IndexOf(VZR_CONTAINER_FOLDER) >= 0 Then
                CURRENT_FOLDER_TYPE = CShort(0)
                checkFolderType = True
            Else
                checkFolderType = False
            End If
        Catch ex As Exception
            MessageBox.Show(LoadResString(118 + CURR_OFFSET) & " -1: " & Err.Description)
            checkFolderType = False
        End Try
    End Function

    ''' <summary>
    ''' The date picker gets the date at midnight and the time picker gets the full date and time. A
    ''' component out of range, such as month 13, throws ArgumentOutOfRangeException from the Date
    ''' constructor.
    ''' </summary>
    Private Sub setStartDateAndTime(ByVal startYear As Integer, _
                                   ByVal startMonth As Integer, _
                                   ByVal startDay As Integer, _
                                   ByVal startHour As Integer, _
                                   ByVal startMin As Integer, _
                                   ByVal startSecs As Integer)
        startDate_DT.Value = New Date(startYear, startMonth, startDay)
        startTime_DT.Value = New Date(startYear, startMonth, startDay, startHour, startMin, startSecs)
    End Sub

    Private Sub setEndDateAndTime(ByVal endYear As Integer, _
                                ByVal endMonth As Integer, _
                                ByVal endDay As Integer, _
                                ByVal endHour As Integer, _
                                ByVal endMin As Integer, _
                                ByVal endSec As Integer)

        endDate_DT.Value = New Date(endYear, endMonth, endDay)
        endTime_DT.Value = New Date(endYear, endMonth, endDay, endHour, endMin, endSec)
    End Sub

    ''' <summary>
    ''' Returns only the folder name, not its full path, or Nothing when there are no subfolders.
    ''' Full paths are sorted as strings, so the first entry is the earliest in time only when
    ''' numeric folder names have the same width.
    ''' </summary>
    Private Function getFirstSubDir(ByVal pathStr As String) As String
        Dim subDirList() As String = Directory.GetDirectories(pathStr)
        Array.Sort(subDirList)
        If (subDirList.Length <> 0) Then
            Dim di As New IO.DirectoryInfo(subDirList(0))
            Return di.Name
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Mirrors getFirstSubDir but takes the last entry after sorting, which is the newest folder
    ''' under the same equal-width naming rule.
    ''' </summary>
    Private Function getLastSubDir(ByVal pathStr As String) As String
        Dim subDirList() As String = Directory.GetDirectories(pathStr)
        Array.Sort(subDirList)
        If (subDirList.Length <> 0) Then
            Dim di As New IO.DirectoryInfo(subDirList(subDirList.Length - 1))
            Return di.Name
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Goes down through the first subfolder that GetDirectories returns, which is not sorted here,
    ''' until it reaches a folder with no subfolders. It then classifies the first file in that
    ''' folder. An mp4 name starting with m, UM or LM gives MPEG, and one starting with a, UA or LA
    ''' gives ACC. For example, LM0001.mp4 is MPEG only because of the explicit LM test. jpg files,
    ''' other mp4 prefixes and other extensions give MJPEG.
    ''' </summary>
    Private Function getRecCodecTypeFromFileName(ByVal ipDirPathStr As String) As ePlayerMode
        Try
            Dim ipFilePathStr As String

            Dim directoryList() As String = System.IO.Directory.GetDirectories(ipDirPathStr)
            ' A root with no subfolders throws IndexOutOfRangeException here, which the general
            ' handler turns into MJPEG_Player.
            Dim subDirPath As String = directoryList(0)
            While directoryList.Length <> 0
                subDirPath = directoryList(0)
                directoryList = System.IO.Directory.GetDirectories(directoryList(0))
            End While
            If subDirPath IsNot Nothing Then
                ' An empty leaf folder makes GetValue(0) throw, and that also ends in the general
                ' handler.
                ipFilePathStr = System.IO.Directory.GetFiles(subDirPath).GetValue(0)
            End If

            If ipFilePathStr IsNot Nothing Then
                Dim oFile As FileInfo = New FileInfo(ipFilePathStr)

                If oFile.Extension.Contains("mp4") Then
                    If oFile.Name.StartsWith("m", StringComparison.OrdinalIgnoreCase) Or oFile.Name.StartsWith("UM", StringComparison.OrdinalIgnoreCase) Or oFile.Name.StartsWith("LM", StringComparison.OrdinalIgnoreCase) Then
                        Return ePlayerMode.MPEG_Player
                    ElseIf oFile.Name.StartsWith("a", StringComparison.OrdinalIgnoreCase) Or oFile.Name.StartsWith("UA", StringComparison.OrdinalIgnoreCase) Or oFile.Name.StartsWith("LA", StringComparison.OrdinalIgnoreCase) Then
                        Return ePlayerMode.ACC_Player
                    End If
                ElseIf oFile.Extension.Contains("jpg") Then
                    Return ePlayerMode.MJPEG_Player
                End If
            End If
            Return ePlayerMode.MJPEG_Player

        Catch ex As IO.FileNotFoundException

        Catch ex As NullReferenceException

        Catch ex As Exception

            ' Only the general handler returns a value. The FileNotFoundException and
            ' NullReferenceException handlers fall through, so the function returns the default
            ' value of ePlayerMode.
            Return ePlayerMode.MJPEG_Player


        End Try
    End Function

    ''' <summary>
    ''' Expects the last path segment to look like
    ''' &lt;name&gt;-&lt;year&gt;-&lt;month&gt;-&lt;day&gt;-&lt;hour&gt;_&lt;minute&gt;_&lt;second&gt;.&lt;extension&gt;.
    ''' Extra hyphens in the name part shift every field. A missing part raises
    ''' IndexOutOfRangeException and a non-numeric part raises FormatException. Both return
    ''' DateTime.MinValue, whose minute and second are 0.
    ''' </summary>
    Private Function parseFileNameGetStartTime(ByVal sfileNameStr As String) As DateTime

        Try
            Dim pathParts() As String = sfileNameStr.Split("\")
            Dim tmpFileName As String = pathParts(pathParts.Length - 1)
            Dim fileNameParts() As String = tmpFileName.Split("-")
            Dim sName As String = fileNameParts(0)
            Dim sYear As String = fileNameParts(1)
            Dim sMonth As String = fileNameParts(2)
            Dim sDay As String = fileNameParts(3)
            Dim tmpsFileName As String = fileNameParts(4)

            Dim tmpfsileNameParts() As String = tmpsFileName.Split("_")
            Dim sHour As String = tmpfsileNameParts(0)
            Dim sMins As String = tmpfsileNameParts(1)

            Dim tmpSeconds As String = tmpfsileNameParts(2)

            Dim sSec As String = tmpSeconds.Split(".").GetValue(0).ToString()

            Return New DateTime(Integer.Parse(sYear), Integer.Parse(sMonth), Integer.Parse(sDay), Integer.Parse(sHour), Integer.Parse(sMins), Integer.Parse(sSec))


        Catch ex As FormatException
            Debug.WriteLine("Error parsing filename" & ex.ToString)
            Return DateTime.MinValue
        Catch ex As Exception
            Debug.WriteLine("Error parsing filename" & ex.ToString)
            Return DateTime.MinValue
        End Try
    End Function

    ''' <summary>
    ''' clearAll runs first so that an early exit leaves no stale results. The start timestamp comes
    ''' from the first folder at each level: year, month, day and hour. The minute and second come
    ''' from folders for MJPEG, or from the earliest file name for mp4. The end timestamp uses the
    ''' last folder at each level in the same way.
    ''' </summary>
    Public Sub autoTraverseBaseFolder()
        clearAll()
        Dim recFileName As String = Nothing

        Dim currPath As String = VIDEO_RECORDING_PATH
        Dim startYears As Integer
        Dim startMonth As Integer
        Dim startDates2 As Integer
        Dim startHour2 As Integer
        Dim startMinutes2 As Integer
        Dim startSecondss2 As Integer
        Dim startMinString As String = Nothing
        'verify the folder exists
        If Not Directory.Exists(currPath) Then
            ' A missing root shows the resource message and ends before any viewer is switched.
            timeStamp_Txt.Text = LoadResString(126 + CURR_OFFSET)
            Exit Sub
        Else 'Go in the first level of the directory
            ' At least one year folder is required; otherwise the else branch shows a message and
            ' exits.
            If Directory.Exists(currPath) And Directory.GetDirectories(currPath).Length > 0 Then
                ' With bIsMultiFile set to True, SetPlayerMode already builds the mp4 playlist
                ' here, before the timestamps are known.
                SetPlayerMode(getRecCodecTypeFromFileName(currPath), True)
                doStopBasedOnCodec()
                ' The folder name is converted to Integer implicitly, so a non-numeric year folder
                ' throws InvalidCastException, and nothing in this method catches it.
                startYears = getFirstSubDir(currPath)
                recFileName = currPath & "\" & startYears
                Dim firstMonth As String = getFirstSubDir(recFileName)
                startMonth = firstMonth
                recFileName = recFileName & "\" & firstMonth

                Dim startDates As String = getFirstSubDir(recFileName)
                startDates2 = startDates
                recFileName = recFileName & "\" & startDates

                ' The day folder path is kept because the MJPEG file list is built from this
                ' level, together with separate hour, minute and second bounds.
                startMinString = recFileName 'store the day folder path for the MJPEG file list

                Dim startHour As String = getFirstSubDir(recFileName)
                startHour2 = startHour
                recFileName = recFileName & "\" & startHour

                'time stamp holders definition for mjpg vs mpg
                'MJPG codec
                If mCurrPlayerMode = ePlayerMode.MJPEG_Player Then
                    'find look at what kind of recording folder
                    Dim startMinutes As String = getFirstSubDir(recFileName)
                    startMinutes2 = startMinutes

                    recFileName = recFileName & "\" & startMinutes

                    ' Container recordings are handed off completely. The end date, the label and
                    ' the playback steps below are skipped.
                    findMJPGRecordingType(recFileName)
                    If mIsContainerModeSet Then
                        autoTraverseISOCDForContainerMode()
                        Exit Sub
                    End If
                    Dim startSecondss As String = getFirstSubDir(recFileName)
                    startSecondss2 = startSecondss
                    recFileName = recFileName & "\" & startSecondss
                Else
                    Dim fileNameStr As String
                    Dim firstStartTime As DateTime
                    Try
                        ' The smallest full path in string order is taken as the earliest file. An
                        ' empty folder makes Min throw, and a name that cannot be parsed yields 0
                        ' minutes and 0 seconds.
                        fileNameStr = Directory.GetFiles(recFileName).Min()
                        firstStartTime = parseFileNameGetStartTime(fileNameStr)
                        startMinutes2 = firstStartTime.Minute
                        startSecondss2 = firstStartTime.Second
                    Catch ex As Exception
                        ' The error is only reported. The minutes and seconds stay 0 and traversal
                        ' continues.
                        timeStamp_Txt.Text = LoadResString(135 + CURR_OFFSET) & "; Start minutes, sseconds not found"
                    End Try

                End If
            Else
                timeStamp_Txt.Text = LoadResString(135 + CURR_OFFSET)

                Exit Sub
            End If

            'set the start date, time -- start at the very beginning 
            Call setStartDateAndTime(startYears, startMonth, startDates2, startHour2, startMinutes2, startSecondss2)

            ' This is built from the same components as the pickers, so the duration below matches
            ' what the user sees.
            Dim startDate As New Date(startYears, startMonth, startDates2, startHour2, startMinutes2, startSecondss2)

            ' find the end date and time and set

            Dim endYears As Integer = getLastSubDir(currPath)
            ' The end traversal must descend to the same depth as the start traversal, through the
            ' year, month, day and hour folders, so that both timestamps cover the same fields.
            recFileName = currPath & "\" & endYears
            Dim endmonth As String = getLastSubDir(recFileName)
            Dim endMonth1 As Integer = endmonth
            recFileName = recFileName & "\" & endmonth

            Dim endDates As String = getLastSubDir(recFileName)
            Dim endDates2 As Integer = endDates
            recFileName = recFileName & "\" & endDates

            Dim endHour As String = getLastSubDir(recFileName)
            Dim endHour1 As Integer = endHour
            recFileName = recFileName & "\" & endHour

            Dim endMinutes2 As Integer
            Dim endSecondss2 As Integer
            ' No container check is needed here because container mode has already exited above.
            If mCurrPlayerMode = ePlayerMode.MJPEG_Player Then
                Dim endMinutes As String = getLastSubDir(recFileName)
                endMinutes2 = endMinutes
                recFileName = recFileName & "\" & endMinutes

                Dim endSecondss As String = getLastSubDir(recFileName)
                endSecondss2 = endSecondss
                recFileName = recFileName & "\" & endSecondss
            Else
                Try
                    Dim fileNames() As String = Directory.GetFiles(recFileName)
                    ' An empty last hour folder leaves the end minute and second at 0.
                    If fileNames.Length > 0 Then
                        ' The last file by name in the last hour folder supplies the end minute
                        ' and second, even though the variable is named firstStartTime.
                        Dim firstStartTime As DateTime = parseFileNameGetStartTime(fileNames.Max())
                        endMinutes2 = firstStartTime.Minute
                        endSecondss2 = firstStartTime.Second
                    End If
                Catch ex As Exception
                    timeStamp_Txt.Text = LoadResString(135 + CURR_OFFSET) & "; End minutes, seconds not found"
                End Try

            End If
            Call setEndDateAndTime(endYears, endMonth1, endDates2, endHour1, endMinutes2, endSecondss2)
            Dim endDate As New Date(endYears, endMonth1, endDates2, endHour1, endMinutes2, endSecondss2)
            ' The label uses only the Hours, Minutes and Seconds components of the difference, and
            ' leaves out hours when that component is 0.
            Dim odiff As TimeSpan = endDate.Subtract(startDate)
            Debug.WriteLine("time span hours = " & odiff.Hours & " minutes = " & odiff.Minutes & " seconds = " & odiff.Seconds)

            TimeSpan_Lbl.Visible = True

            Dim datesSt As String = " - START: " & startDate.ToString & ", END: " & endDate.ToString
            If odiff.Hours > 0 Then
                TimeSpan_Lbl.Text = "Duration: " & odiff.Hours & " Hours, " & odiff.Minutes & " Minutes, " & odiff.Seconds & " Seconds" & datesSt
            Else
                TimeSpan_Lbl.Text = "Duration: " & odiff.Minutes & " Minutes, " & odiff.Seconds & " Seconds" & datesSt
            End If


            ' The search state flags are reset before any playback begins.
            PAUSE_PRESSED = False
            RECORDINGS_FOUND = False
            STOPSEARCH_PRESSED = False

            ' In non-ISO mode the method stops after filling the pickers and the duration label,
            ' and playback is not started.
            If IS_ISO_MODE = False Then
                Exit Sub
            Else
                Select Case mCurrPlayerMode
                    Case ePlayerMode.ACC_Player
                        ' The playlist is rebuilt from the whole root, replacing the one
                        ' SetPlayerMode already built.
                        BuildPlayListForBaseDir("*.mp4")
                        ' The playlist is handed to the player only when it holds a track.
                        If mPlayList.GetNumTracks > 0 Then
                            AccPlayback.SetPlayList(mPlayList)
                            AccPlayback.StartPlayFromPlayList()
                        End If
                        SetButtonsStatePostSearch()

                    Case ePlayerMode.MJPEG_Player
                        ' MJPEG playback receives the stored day folder path plus the start and
                        ' end hour, minute and second. The start and end dates are not passed.
                        BuildMJPEGFileListPlayVideo(startMinString, startHour2, startMinutes2, startSecondss2, endHour1, endMinutes2, endSecondss2)

                    Case ePlayerMode.MPEG_Player
                        BuildPlayListForBaseDir("*.mp4")
                        If mPlayList.GetNumTracks > 0 Then
                            ' The MPEG viewer is initialised with empty connection values and
                            ' playlist mode. It then plays the playlist limited to the range in
                            ' the time pickers.
                            AdMpegVideoCtrl.init("", 0, "", "", "", "", False, False, PlayerMode.FromPlaylist, EPtzType.None)
                            AdMpegVideoCtrl.setPlayList(mPlayList)
                            AdMpegVideoCtrl.showVideo(PlayerMode.FromPlaylist, "", mPlayList, startTime_DT.Value, endTime_DT.Value, "", "")

                        End If
                        ' The transport buttons are enabled even when the search found no tracks.
                        SetButtonsStatePostSearch()
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' The two mp4 branches of autoTraverseBaseFolder call this after a search to enable the play,
    ''' pause, rewind and forward buttons.
    ''' </summary>
    Private Sub SetButtonsStatePostSearch()
        zbtnPlay.Enabled = True
        zbtnPause.Enabled = True
        zbtnRewind.Enabled = True
        zbtnForward.Enabled = True
    End Sub

#Region "3 COMPONENTS CF PLAYER MODE"

#End Region


End Class
