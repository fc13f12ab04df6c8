Option Strict Off
Option Explicit On

' The handlers and the search and playback helpers that localRecPlaybackCtrln.vb calls, written against this
' control's own fields after the same-named members of localRecPlaybackCtrl (036).
Partial Public Class localRecPlaybackCtrln

    ''' <summary>
    ''' Every control keeps its place and size in proportion to the control, scaled by the change from the
    ''' last size (the designed size 404 x 390 at first).
    ''' </summary>
    Private Sub localRecPlaybackCtrln_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If Not DoResize Then
            MyCtrlSize.Width_Renamed = 404
            MyCtrlSize.Height_Renamed = 390
            DoResize = True
        End If
        If Width = 0 Or Height = 0 Then Exit Sub
        ScaleFactorX = Width / MyCtrlSize.Width_Renamed
        ScaleFactorY = Height / MyCtrlSize.Height_Renamed
        For Each ctrl As Control In Controls
            ctrl.SetBounds(CInt(ctrl.Left * ScaleFactorX), CInt(ctrl.Top * ScaleFactorY), CInt(ctrl.Width * ScaleFactorX), CInt(ctrl.Height * ScaleFactorY))
        Next
        MyCtrlSize.Width_Renamed = Width
        MyCtrlSize.Height_Renamed = Height
    End Sub

    Private Sub cmdClearPicture_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        On Error GoTo errHandler
        clearVideoPanel()
        clearTimeStampLabel()
        resetFramesSlider()
        Exit Sub
errHandler:
        MessageBox.Show("Error-11: " & Err.Description)
    End Sub

    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            img_prnt.Print()
        Catch ex As Exception
            MessageBox.Show("Error-17: " & Err.Description)
        End Try
    End Sub

    Private Sub cmdPlay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        handlePlayFwd()
    End Sub

    Private Sub frames_Slider_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim picPath As String
        Try
            If SEARCH_RESULTS_COLLECTION Is Nothing OrElse SEARCH_RESULTS_COLLECTION.Count = 0 Then Exit Sub
            ' The next play starts from the frame shown here.
            START_FRAME = frames_Slider.Value
            picPath = CStr(SEARCH_RESULTS_COLLECTION(CInt(frames_Slider.Value)))
            updateTimeStampLabel(New IO.FileInfo(picPath).Name)
            jpegVideo_Picture.Image = System.Drawing.Image.FromFile(picPath.Replace("\", IO.Path.DirectorySeparatorChar))
        Catch ex As Exception
            timeStamp_Txt.Text = "Error-20: " & ex.Message
        End Try
    End Sub

    Private Sub handlePlayFwd()
        PLAY_DIR = DIR_FWD
        STOP_FRAME = SEARCH_RESULTS_COLLECTION.Count
        doPlayVideo()
    End Sub

    ''' <summary>Plays backward from the frame the slider shows.</summary>
    Private Sub handlePlayBackwd()
        PLAY_DIR = DIR_BACK
        START_FRAME = frames_Slider.Value
        STOP_FRAME = 1
        doPlayVideo()
    End Sub

    ''' <summary>
    ''' Shows the found frames from START_FRAME to STOP_FRAME in steps of PLAY_DIR at FRAMES_PER_SEC. Pause
    ''' keeps the next frame for the next play; after Stop or the end the next play starts where this one did.
    ''' </summary>
    Private Sub doPlayVideo()
        Dim SN As Short
        Dim picPath As String
        Try
            PAUSE_PRESSED = False
            STOP_PRESSED = False
            cmdPlay.Enabled = False
            cmdPause.Enabled = True
            cmdStop.Enabled = True
            frames_Slider.Minimum = 1
            frames_Slider.Maximum = SEARCH_RESULTS_COLLECTION.Count
            For SN = START_FRAME To STOP_FRAME Step PLAY_DIR
                System.Windows.Forms.Application.DoEvents()
                If STOP_PRESSED Then Exit Sub
                If PAUSE_PRESSED Then
                    START_FRAME = SN
                    Exit Sub
                End If
                frames_Slider.Value = SN
                picPath = SEARCH_RESULTS_COLLECTION.Item(SN)
                updateTimeStampLabel(New IO.FileInfo(picPath).Name)
                jpegVideo_Picture.Image = System.Drawing.Image.FromFile(picPath.Replace("\", IO.Path.DirectorySeparatorChar))
                jpegVideo_Picture.Refresh()
                System.Threading.Thread.Sleep(CInt(1000 / FRAMES_PER_SEC))
            Next SN
            cmdPlay.Enabled = True
            cmdPause.Enabled = False
        Catch ex As Exception
            timeStamp_Txt.Text = "Error-14: " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Expects a frame file name such as c1-MM-DD-YYYY-HH_mm_ss_fff.jpg and shows its date and time with
    ''' the play direction.
    ''' </summary>
    Private Sub updateTimeStampLabel(ByVal fileNameStr As String)
        Dim dirStr() As String = Split(fileNameStr, "-")
        Dim timeParts() As String = Split(Split(dirStr(4), ".")(0), "_")
        Dim playDirStr As String = IIf(PLAY_DIR = DIR_BACK, " <<< ", " >>> ")
        timeStamp_Txt.Text = playDirStr & "  Date: " & dirStr(1) & "-" & dirStr(2) & "-" & dirStr(3) & " Time: " & timeParts(0) & ":" & timeParts(1) & ":" & timeParts(2) & "-" & timeParts(3) & " [" & UCase(dirStr(0)) & "]"
    End Sub

    ''' <summary>Pads single digits: "7" becomes "07", while "12" and "2024" are unchanged.</summary>
    Private Function appendZeroToInteger(ByVal numberStr As String) As String
        If CShort(numberStr) < 10 Then
            numberStr = "0" & numberStr
        End If
        appendZeroToInteger = numberStr
    End Function

    ''' <summary>
    ''' Fills the search's date and time fields from the pickers and checks that the start is not after the
    ''' end and that they lie at most one calendar month apart.
    ''' </summary>
    Private Function compareStartEndDates() As Boolean
        Try
            Dim compareStartEndDates_Cond As Boolean
            Dim compareStartEndTimes_Cond As Boolean = True

            STARTTIME_HOUR = CStr(startTime_DT.Value.Hour)
            STARTTIME_MINS = CStr(startTime_DT.Value.Minute)
            STARTTIME_SECS = CStr(startTime_DT.Value.Second)
            ENDTIME_HOUR = CStr(endTime_DT.Value.Hour)
            ENDTIME_MINS = CStr(endTime_DT.Value.Minute)
            ENDTIME_SECS = CStr(endTime_DT.Value.Second)

            STARTDATE_YEAR = appendZeroToInteger(startDate_DT.Value.Year)
            STARTDATE_MONTH = appendZeroToInteger(startDate_DT.Value.Month)
            STARTDATE_DAY = appendZeroToInteger(startDate_DT.Value.Day)
            ENDDATE_YEAR = appendZeroToInteger(endDate_DT.Value.Year)
            ENDDATE_MONTH = appendZeroToInteger(endDate_DT.Value.Month)
            ENDDATE_DAY = appendZeroToInteger(endDate_DT.Value.Day)

            SEARCH_START_DATE = STARTDATE_YEAR & "/" & STARTDATE_MONTH & "/" & STARTDATE_DAY
            SEARCH_END_DATE = CDate(ENDDATE_YEAR & "/" & ENDDATE_MONTH & "/" & ENDDATE_DAY)
            SEARCH_START_TIME = STARTTIME_HOUR & ":" & STARTTIME_MINS & ":" & STARTTIME_SECS
            SEARCH_END_TIME = CDate(ENDTIME_HOUR & ":" & ENDTIME_MINS & ":" & ENDTIME_SECS)

            compareStartEndDates_Cond = DateDiff(DateInterval.Day, CDate(SEARCH_START_DATE), SEARCH_END_DATE) >= 0 And DateDiff(DateInterval.Month, CDate(SEARCH_START_DATE), SEARCH_END_DATE) <= 1
            If Not compareStartEndDates_Cond Then
                MessageBox.Show("Start date must be less than end date and the difference cannot be more than one month")
            End If
            If CDate(SEARCH_START_DATE) = SEARCH_END_DATE Then
                ' On one day the start hour must not be after the end hour.
                If DateDiff(DateInterval.Hour, CDate(SEARCH_START_TIME), SEARCH_END_TIME) < 0 Then
                    compareStartEndTimes_Cond = False
                    MessageBox.Show("Start time must be less than end time")
                End If
            End If
            compareStartEndDates = compareStartEndDates_Cond And compareStartEndTimes_Cond
        Catch ex As Exception
            MessageBox.Show("Error-2: " & Err.Description)
            compareStartEndDates = False
        End Try
    End Function

    ''' <summary>Makes sure the path ends with a backslash, so that folders can be appended to it.</summary>
    Private Function formatFolderPath(ByVal folderStr As String) As String
        formatFolderPath = folderStr
        If Strings.Right(folderStr, 1) <> "\" Then
            formatFolderPath = folderStr & "\"
        End If
    End Function

    ''' <summary>Empties the results of the last search; the frame keys start again at "1".</summary>
    Private Sub clearSeachResultsCollection()
        SEARCH_RESULTS_COLLECTION = New Collection
        FRAME_COUNT = 1
    End Sub

    ''' <summary>
    ''' Walks the day folders of the start date's month folder, then their hour, minute and second folders,
    ''' within the search's dates, hours and minutes. Each level returns at once after Pause or Stop search.
    ''' </summary>
    Private Sub handleMonths(ByRef monthsFolderName As String)
        Try
            Dim thisDay As String
            Dim monthFolder As Scripting.Folder
            If STOPSEARCH_PRESSED Or PAUSE_PRESSED Then Exit Sub
            If fs.FolderExists(monthsFolderName) Then
                monthFolder = fs.GetFolder(monthsFolderName)
                For Each dayFolder As Scripting.Folder In monthFolder.SubFolders
                    thisDay = dayFolder.Name
                    System.Windows.Forms.Application.DoEvents()
                    If CShort(STARTDATE_MONTH) < CShort(ENDDATE_MONTH) Then
                        ' Across months: from the start day on in the start month, up to the end day in the end month.
                        If CShort(monthFolder.Name) = CShort(STARTDATE_MONTH) Then
                            If CShort(thisDay) >= CShort(STARTDATE_DAY) Then handleDays(monthsFolderName & "\" & thisDay)
                        ElseIf CShort(monthFolder.Name) = CShort(ENDDATE_MONTH) Then
                            If CShort(thisDay) <= CShort(ENDDATE_DAY) Then handleDays(monthsFolderName & "\" & thisDay)
                        Else
                            handleDays(monthsFolderName & "\" & thisDay)
                        End If
                    ElseIf CShort(thisDay) >= CShort(STARTDATE_DAY) And CShort(thisDay) <= CShort(ENDDATE_DAY) Then
                        handleDays(monthsFolderName & "\" & thisDay)
                    End If
                    If CShort(monthFolder.Name) = CShort(ENDDATE_MONTH) And CShort(thisDay) = CShort(ENDDATE_DAY) Then
                        SEARCH_COMPLETE = True
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Error-6: " & Err.Description)
        End Try
    End Sub

    Private Sub handleDays(ByRef daysFolderName As String)
        Try
            Dim currDay, currHour As Short
            Dim dayFolder As Scripting.Folder
            If STOPSEARCH_PRESSED Or PAUSE_PRESSED Then Exit Sub
            If fs.FolderExists(daysFolderName) Then
                dayFolder = fs.GetFolder(daysFolderName)
                currDay = CShort(dayFolder.Name)
                For Each hourFolder As Scripting.Folder In dayFolder.SubFolders
                    System.Windows.Forms.Application.DoEvents()
                    currHour = CShort(hourFolder.Name)
                    If CShort(STARTDATE_MONTH) = CShort(ENDDATE_MONTH) And CShort(STARTDATE_DAY) = CShort(ENDDATE_DAY) Then
                        ' One day: only the hours from the start hour to the end hour.
                        If currHour >= CShort(STARTTIME_HOUR) And currHour <= CShort(ENDTIME_HOUR) Then handleHours(daysFolderName & "\" & hourFolder.Name)
                    ElseIf CShort(STARTDATE_MONTH) = CShort(ENDDATE_MONTH) And currDay = CShort(STARTDATE_DAY) Then
                        If currHour >= CShort(STARTTIME_HOUR) Then handleHours(daysFolderName & "\" & hourFolder.Name)
                    ElseIf CShort(STARTDATE_MONTH) = CShort(ENDDATE_MONTH) And currDay = CShort(ENDDATE_DAY) Then
                        If currHour <= CShort(ENDTIME_HOUR) Then handleHours(daysFolderName & "\" & hourFolder.Name)
                    Else
                        handleHours(daysFolderName & "\" & hourFolder.Name)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Error-7: " & Err.Description)
        End Try
    End Sub

    Private Sub handleHours(ByRef hoursFolderName As String)
        Try
            Dim currHour, thisMinute As Short
            Dim hourFolder As Scripting.Folder
            If STOPSEARCH_PRESSED Or PAUSE_PRESSED Then Exit Sub
            If fs.FolderExists(hoursFolderName) Then
                hourFolder = fs.GetFolder(hoursFolderName)
                currHour = CShort(hourFolder.Name)
                For Each minuteFolder As Scripting.Folder In hourFolder.SubFolders
                    System.Windows.Forms.Application.DoEvents()
                    thisMinute = CShort(minuteFolder.Name)
                    If currHour = CShort(STARTTIME_HOUR) Then
                        ' The start hour takes this branch also when it is the end hour; the end check finishes it.
                        If thisMinute >= CShort(STARTTIME_MINS) Then
                            handleMinutes(hoursFolderName & "\" & minuteFolder.Name)
                            If currHour = CShort(ENDTIME_HOUR) And thisMinute = CShort(ENDTIME_MINS) Then
                                SEARCH_COMPLETE = True
                                Exit Sub
                            End If
                        End If
                    ElseIf currHour = CShort(ENDTIME_HOUR) Then
                        If thisMinute <= CShort(ENDTIME_MINS) Then
                            handleMinutes(hoursFolderName & "\" & minuteFolder.Name)
                            If thisMinute = CShort(ENDTIME_MINS) Then
                                SEARCH_COMPLETE = True
                                Exit Sub
                            End If
                        End If
                    Else
                        handleMinutes(hoursFolderName & "\" & minuteFolder.Name)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Error-8: " & Err.Description)
        End Try
    End Sub

    ''' <summary>Each subfolder of a minute folder holds the frames of one second.</summary>
    Private Sub handleMinutes(ByRef minutesFolderName As String)
        On Error GoTo errHandler
        If STOPSEARCH_PRESSED Or PAUSE_PRESSED Then Exit Sub
        If fs.FolderExists(minutesFolderName) Then
            For Each secondFolder As Scripting.Folder In fs.GetFolder(minutesFolderName).SubFolders
                handleSeconds(minutesFolderName & "\" & secondFolder.Name)
            Next
        End If
        Exit Sub
errHandler:
        timeStamp_Txt.Text = "Error occured-L9:" & Err.Description
    End Sub

    ''' <summary>Shows each frame of a second's folder as it is found and adds it to the search results.</summary>
    Private Sub handleSeconds(ByRef folderName As String)
        Dim currSecFolderNameFullPath As String
        Try
            If fs.FolderExists(folderName) Then
                For Each scFile As Scripting.File In fs.GetFolder(folderName).Files
                    If PAUSE_PRESSED Or STOPSEARCH_PRESSED Then Exit Sub
                    ' A frame is named like c1-MM-DD-YYYY-HH_mm_ss_fff.jpg; other files are passed over.
                    If Strings.Right(scFile.Name, 4) = ".jpg" And UBound(Split(scFile.Name, "-")) = 4 And UBound(Split(scFile.Name, "_")) = 3 Then
                        currSecFolderNameFullPath = folderName & "\" & scFile.Name
                        RECORDINGS_FOUND = True
                        updateTimeStampLabel(scFile.Name)
                        jpegVideo_Picture.Image = System.Drawing.Image.FromFile(currSecFolderNameFullPath.Replace("\", IO.Path.DirectorySeparatorChar))
                        SEARCH_RESULTS_COLLECTION.Add(currSecFolderNameFullPath, CStr(FRAME_COUNT))
                        FRAME_COUNT = FRAME_COUNT + 1
                        ' The slider follows the search and ends at the last frame found.
                        frames_Slider.Maximum = SEARCH_RESULTS_COLLECTION.Count
                        frames_Slider.Value = frames_Slider.Maximum
                        System.Windows.Forms.Application.DoEvents()
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Error-L20: " & Err.Description)
        End Try
    End Sub

End Class
