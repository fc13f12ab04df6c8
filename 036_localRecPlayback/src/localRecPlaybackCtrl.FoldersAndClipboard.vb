' Searches a recording folder tree laid out as month\day\hour\timestamp\..., showing and
' collecting the image frames that fall inside a start and end month, day, hour and minute window,
' and also holds helpers for clearing the picture, copying a frame to the clipboard and setting
' the pause buttons. The walk descends handleMonths → handleDays → handleHours → handleMinutes or
' handleMinutesContainer → handleSeconds, and each level narrows its subfolders against the range
' fields. Every level reads the shared STOPSEARCH_PRESSED and PAUSE_PRESSED flags, and DoEvents
' calls let button clicks set them during the walk. Reaching the end minute sets SEARCH_COMPLETE,
' and found frames go into SEARCH_RESULTS_COLLECTION.
#Region "Imports"
Imports System.IO
Imports Scripting
Imports PelneMex.VideoControls
Imports Microsoft.VisualBasic.Compatibility.VB6

#End Region

Partial Public Class localRecPlaybackCtrl
    Inherits System.Windows.Forms.UserControl

#Region "Component Declarations"

#End Region


    'MJPEG Playback Related Fields
    ''' <summary>
    ''' Kept as Object and converted with CShort at each comparison, so they must hold numeric
    ''' text or numbers. A non-numeric value throws, and the search level doing the comparison
    ''' ends through its catch block.
    ''' </summary>
    Private STARTTIME_HOUR, STARTTIME_MINS As Object
    ''' <summary>
    ''' The end fields are inclusive bounds: folders equal to ENDTIME_HOUR, ENDTIME_MINS or
    ''' ENDDATE_MONTH are still handled.
    ''' </summary>
    Private ENDTIME_HOUR, ENDTIME_MINS As Object
    Private STARTDATE_MONTH As Object
    Private ENDDATE_MONTH As Object

    ''' <summary>
    ''' Takes the path of one month folder, uses its own name as the month, and sends each
    ''' qualifying day subfolder to handleDays.
    ''' </summary>
    Private Sub handleMonths(ByRef monthsFolderName As String)
        Try
            Dim thisDay, anotherFolder, thisObjectName, month_Renamed, Folder As Object
            ' The flags are checked only on entry, so a stop or pause during the loop takes effect
            ' when the next handleDays call checks them.
            If STOPSEARCH_PRESSED = True Or PAUSE_PRESSED = True Then
                Exit Sub
            End If
            If fs.FolderExists(monthsFolderName) Then
                Folder = fs.GetFolder(monthsFolderName)
                month_Renamed = Folder.Name
                thisObjectName = Folder.SubFolders
                For Each anotherFolder In thisObjectName

                    thisDay = anotherFolder.Name
                    ' Lets the form process clicks between days so Stop or Pause can set their
                    ' flags mid-search.
                    System.Windows.Forms.Application.DoEvents()

                    ' A range spanning months: for 3/28 to 4/2, folder 3 handles days 28 to 31,
                    ' folder 4 handles days 1 and 2 and then sets SEARCH_COMPLETE, and any month
                    ' in between takes every day.
                    If (CShort(STARTDATE_MONTH) <> CShort(ENDDATE_MONTH) And CShort(STARTDATE_MONTH) < CShort(ENDDATE_MONTH)) = True Then
                        If CShort(month_Renamed) = CShort(STARTDATE_MONTH) Then
                            If CShort(thisDay) >= CShort(STARTDATE_DAY) Then
                                handleDays(monthsFolderName & "\" & thisDay)
                                If (CShort(Folder.Name) = CShort(ENDDATE_MONTH)) And (CShort(thisDay) = CShort(ENDDATE_DAY)) Then
                                    SEARCH_COMPLETE = True
                                    Exit Sub
                                End If
                            End If
                        ElseIf CShort(month_Renamed) = CShort(ENDDATE_MONTH) Then
                            If CShort(thisDay) <= CShort(ENDDATE_DAY) Then
                                handleDays(monthsFolderName & "\" & thisDay)
                                If (CShort(Folder.Name) = CShort(ENDDATE_MONTH)) And (CShort(thisDay) = CShort(ENDDATE_DAY)) Then
                                    SEARCH_COMPLETE = True
                                    Exit Sub
                                End If
                            End If
                        Else
                            handleDays(monthsFolderName & "\" & thisDay)
                        End If
                    Else
                        ' Start and end in the same month: only days from STARTDATE_DAY through
                        ' ENDDATE_DAY inclusive are handled.
                        If (CShort(thisDay) >= CShort(STARTDATE_DAY) And CShort(thisDay) <= CShort(ENDDATE_DAY)) = True Then
                            handleDays(monthsFolderName & "\" & thisDay)
                            If (CShort(Folder.Name) = CShort(ENDDATE_MONTH)) And (CShort(thisDay) = CShort(ENDDATE_DAY)) Then
                                SEARCH_COMPLETE = True
                                Exit Sub
                            End If
                        End If
                    End If
                Next

            End If
        Catch ex As Exception
            ' Any failure, including CShort on a non-numeric folder name, ends this month's scan
            ' after the message and handleError.
            MessageBox.Show(LoadResString(118S + ResourceStrings.CURR_OFFSET) & "-6: " & Err().Description)
            handleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes one day folder path and passes its hour subfolders to handleHours, trimming hours only
    ''' on the start and end days of a range within a single month.
    ''' </summary>
    Private Sub handleDays(ByRef daysFolderName As String)
        Try
            Dim currDayFolder, anotherChildFolder, thisObjectName, currDay, DayFolder As Object
            If STOPSEARCH_PRESSED = True Or PAUSE_PRESSED = True Then
                Exit Sub
            End If

            If fs.FolderExists(daysFolderName) Then
                DayFolder = fs.GetFolder(daysFolderName)
                currDay = DayFolder.Name
                thisObjectName = DayFolder.SubFolders
                For Each anotherChildFolder In thisObjectName
                    System.Windows.Forms.Application.DoEvents()

                    currDayFolder = anotherChildFolder.Name
                    ' Single-day range: only hours from STARTTIME_HOUR through ENDTIME_HOUR are
                    ' kept, for example 9 to 11 keeps folders 9, 10 and 11.
                    If (CShort(STARTDATE_MONTH) = CShort(ENDDATE_MONTH) And CShort(STARTDATE_DAY) = CShort(ENDDATE_DAY)) = True Then
                        If (CShort(currDayFolder) >= CShort(STARTTIME_HOUR) And CShort(currDayFolder) <= CShort(ENDTIME_HOUR)) = True Then
                            handleHours(daysFolderName & "\" & currDayFolder)
                        End If
                    ElseIf CShort(STARTDATE_MONTH) = CShort(ENDDATE_MONTH) And CShort(STARTDATE_DAY) < CShort(ENDDATE_DAY) Then
                        If CShort(currDay) = STARTDATE_DAY Then
                            If CShort(currDayFolder) >= CShort(STARTTIME_HOUR) Then
                                handleHours(daysFolderName & "\" & currDayFolder)
                            End If
                        ElseIf CShort(currDay) = ENDDATE_DAY Then
                            If CShort(currDayFolder) <= CShort(ENDTIME_HOUR) Then
                                handleHours(daysFolderName & "\" & currDayFolder)
                            End If
                        Else
                            handleHours(daysFolderName & "\" & currDayFolder)
                        End If
                    Else
                        ' When the months differ, every hour folder is passed on and the minute
                        ' filtering in handleHours is left to bound the range.
                        handleHours(daysFolderName & "\" & currDayFolder)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(LoadResString(118S + ResourceStrings.CURR_OFFSET) & "-7: " & Err().Description)
            handleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes one hour folder path and handles its timestamp subfolders, applying STARTTIME_MINS
    ''' only in the start hour of the start day and ENDTIME_MINS only in the end hour of the end
    ''' day.
    ''' </summary>
    Private Sub handleHours(ByRef hoursFolderName As String)
        Try
            Dim timeStampFolder, anotherChildFolder, CurrHour, thisObjectName, hourFolder As Object
            ' The month and day folders above this hour tell whether it is on the start or the end
            ' day, the only days on which the start and end minutes apply.
            Dim dayParts() As String = Split(hoursFolderName, "\")
            ' For a path ending in ...\3\28\9, the month is 3 and the day is 28; a path with fewer
            ' than three parts makes the index negative and lands in the catch block.
            Dim isStartDay As Boolean = CShort(dayParts(UBound(dayParts) - 2)) = CShort(STARTDATE_MONTH) And CShort(dayParts(UBound(dayParts) - 1)) = CShort(STARTDATE_DAY)
            Dim isEndDay As Boolean = CShort(dayParts(UBound(dayParts) - 2)) = CShort(ENDDATE_MONTH) And CShort(dayParts(UBound(dayParts) - 1)) = CShort(ENDDATE_DAY)

            If STOPSEARCH_PRESSED = True Or PAUSE_PRESSED = True Then
                Exit Sub
            End If

            If fs.FolderExists(hoursFolderName) Then
                hourFolder = fs.GetFolder(hoursFolderName)
                CurrHour = hourFolder.Name
                thisObjectName = hourFolder.SubFolders
                For Each anotherChildFolder In thisObjectName
                    System.Windows.Forms.Application.DoEvents()
                    timeStampFolder = anotherChildFolder.Name
                    ' The start hour of the start day takes this branch even when it is also the
                    ' end hour. Its minutes past ENDTIME_MINS are then left out, and the end check
                    ' below finishes the scan at ENDTIME_MINS.
                    If (isStartDay And CShort(CurrHour) = CShort(STARTTIME_HOUR)) = True Then
                        If CShort(timeStampFolder) >= CShort(STARTTIME_MINS) And Not (isEndDay And CShort(CurrHour) = CShort(ENDTIME_HOUR) And CShort(timeStampFolder) > CShort(ENDTIME_MINS)) Then
                            ' Only this branch checks the player mode and calls
                            ' findMJPGRecordingType before choosing; the other branches use
                            ' mIsContainerModeSet as it already stands.
                            If mCurrPlayerMode = ePlayerMode.MJPEG_Player Then
                                findMJPGRecordingType(hoursFolderName & "\" & timeStampFolder & "\")
                                If mIsContainerModeSet = False Then
                                    handleMinutes(hoursFolderName & "\" & timeStampFolder)
                                Else
                                    handleMinutesContainer(hoursFolderName & "\" & timeStampFolder & "\", 0)
                                End If
                            End If
                            ' Pauses between timestamp folders, for example 250 / 5 frames per
                            ' second gives 50 ms.
                            Sleep(CInt(250 / FRAMES_PER_SEC))
                            System.Windows.Forms.Application.DoEvents()

                            If isEndDay And (CShort(hourFolder.Name) = CShort(ENDTIME_HOUR)) And (CShort(timeStampFolder) = CShort(ENDTIME_MINS)) Then
                                SEARCH_COMPLETE = True
                                Exit Sub
                            End If
                        End If
                    ElseIf isEndDay And CShort(CurrHour) = CShort(ENDTIME_HOUR) Then
                        If CShort(timeStampFolder) <= CShort(ENDTIME_MINS) Then
                            If mIsContainerModeSet = False Then
                                handleMinutes(hoursFolderName & "\" & timeStampFolder)
                            Else
                                handleMinutesContainer(hoursFolderName & "\" & timeStampFolder & "\", 0)
                            End If
                            Sleep(CInt(250 / FRAMES_PER_SEC))
                            System.Windows.Forms.Application.DoEvents()

                            If CShort(timeStampFolder) = CShort(ENDTIME_MINS) Then
                                SEARCH_COMPLETE = True
                                Exit Sub
                            End If
                        End If
                    Else
                        ' Hours strictly inside the range take every timestamp folder, and in
                        ' container mode the folder path is also added to
                        ' SEARCH_RESULTS_COLLECTION without a key.
                        If mIsContainerModeSet = False Then
                            handleMinutes(hoursFolderName & "\" & timeStampFolder)
                        Else
                            handleMinutesContainer(hoursFolderName & "\" & timeStampFolder & "\", 0)
                            SEARCH_RESULTS_COLLECTION.Add(hoursFolderName & "\" & timeStampFolder & "\")
                        End If
                        Sleep(CInt(250 / FRAMES_PER_SEC))
                        System.Windows.Forms.Application.DoEvents()

                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(LoadResString(118S + ResourceStrings.CURR_OFFSET) & "-8: " & Err().Description)
            handleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends every subfolder of a timestamp folder to handleSeconds in folder order, with no range
    ''' filtering and no DoEvents at this level.
    ''' </summary>
    Private Sub handleMinutes(ByRef minutesFolderName As String)
        On Error GoTo errHandler
        Dim minuteFolder, thisMinute, anotherChildFolder, thisObjectName As Object
        If STOPSEARCH_PRESSED = True Or PAUSE_PRESSED = True Then
            Exit Sub
        End If

        If fs.FolderExists(minutesFolderName) Then
            minuteFolder = fs.GetFolder(minutesFolderName)
            thisObjectName = minuteFolder.SubFolders
            For Each anotherChildFolder In thisObjectName
                thisMinute = anotherChildFolder.Name
                handleSeconds(minutesFolderName & "\" & thisMinute)
            Next
        End If
        Exit Sub
errHandler:
        ' Errors here only show text in timeStamp_Txt and end this folder without stopping the
        ' search.
        timeStamp_Txt.Text = "Error occured-L9:" & Err().Description
    End Sub

    ''' <summary>
    ''' Plays the frames of one folder like handleSeconds but only shows them: nothing is added to
    ''' the results, FRAME_COUNT is not changed and the label update is passed False.
    ''' </summary>
    Private Sub handleSecondsForPreSearch(ByRef folderName As String)
        Try
            Dim scFile As Scripting.File
            Dim files As Scripting.Files
            Dim currSecond, currSecFolderNameFullPath As String
            Dim thisSecondFolder As Scripting.Folder

            If fs.FolderExists(folderName) Then
                thisSecondFolder = fs.GetFolder(folderName)
                files = thisSecondFolder.Files
                For Each scFile In files
                    ' Checked per file, so a stop or pause leaves the folder at the next frame.
                    If PAUSE_PRESSED = False And STOPSEARCH_PRESSED = False Then
                        currSecond = scFile.Name
                        currSecFolderNameFullPath = folderName & "\" & currSecond
                        If isFileFormatOK(currSecond) = True Then
                            updateTimeStampLabel(currSecond, False)
                            ' The path is built with backslashes and then converted to the
                            ' platform's directory separator before loading.
                            jpegVideo_Picture.Image = Image.FromFile(currSecFolderNameFullPath.Replace("\", IO.Path.DirectorySeparatorChar))

                            ' Frame delay: 1 frame per second waits 300 ms, otherwise 300 / (fps ×
                            ' 7), so 5 fps gives 300 / 35 ≈ 8.57, which CInt rounds to 9 ms.
                            If FRAMES_PER_SEC = 1 Then
                                Sleep(CInt(300))
                            Else
                                Sleep(CInt(300 / (FRAMES_PER_SEC * 7)))
                            End If
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    Else
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
            ' Failures are only written to the debug output, so a bad image ends this folder
            ' silently.
            Debug.WriteLine("Exception L10:" & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shows each correctly named .jpg in one folder, records it in SEARCH_RESULTS_COLLECTION keyed
    ''' by the current FRAME_COUNT, and waits between frames.
    ''' </summary>
    Private Sub handleSeconds(ByRef folderName As String)
        Try
            Dim scFile As Scripting.File
            Dim files As Scripting.Files
            Dim currSecond, currSecFolderNameFullPath As String
            Dim thisSecondFolder As Scripting.Folder

            If fs.FolderExists(folderName) Then
                thisSecondFolder = fs.GetFolder(folderName)
                files = thisSecondFolder.Files
                For Each scFile In files
                    If PAUSE_PRESSED = False And STOPSEARCH_PRESSED = False Then
                        currSecond = scFile.Name
                        currSecFolderNameFullPath = folderName & "\" & currSecond
                        If isFileFormatOK(currSecond) = True Then
                            ' Set once any valid frame is shown; nothing here resets it.
                            RECORDINGS_FOUND = True
                            updateTimeStampLabel(currSecond, True)
                            jpegVideo_Picture.Image = Image.FromFile(currSecFolderNameFullPath.Replace("\", IO.Path.DirectorySeparatorChar))
                            Debug.WriteLine("displayed " & currSecFolderNameFullPath)
                            ' The key is FRAME_COUNT as text, so the count must not repeat while
                            ' the collection holds that key, or Add throws and the catch below
                            ' stops the search.
                            SEARCH_RESULTS_COLLECTION.Add(currSecFolderNameFullPath, CStr(FRAME_COUNT))
                            FRAME_COUNT = FRAME_COUNT + 1
                            If FRAMES_PER_SEC = 1 Then
                                Sleep(CInt(300))
                            Else
                                Sleep(CInt(300 / (FRAMES_PER_SEC * 7)))
                            End If
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    Else
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
            ' Unlike handleSecondsForPreSearch, a failure here shows a message and calls
            ' stopSearchOrPlay, ending the whole search or playback.
            Debug.WriteLine(ex.ToString & "; " & ex.StackTrace)
            MessageBox.Show(LoadResString(118S + ResourceStrings.CURR_OFFSET) & "-L20: " & Err().Description)
            stopSearchOrPlay()
        End Try
    End Sub

    ''' <summary>
    ''' Counts how often ch occurs in fileName by splitting on it: "a-b-c" splits into three parts,
    ''' so the result is 2.
    ''' </summary>
    Private Function countChars(ByRef fileName As String, ByRef ch As String) As Short
        On Error GoTo errHandler
        Dim splitRes() As String

        splitRes = Split(fileName, ch)
        countChars = UBound(splitRes) - LBound(splitRes)
        Exit Function
errHandler:
        MessageBox.Show(LoadResString(118S + ResourceStrings.CURR_OFFSET) & "-cc: " & Err().Description)
        ' A failed split returns -1, which never matches the counts isFileFormatOK asks for.
        countChars = -1
    End Function

    ''' <summary>
    ''' Accepts a frame file name only if it ends in ".jpg" and holds exactly four "-" and exactly
    ''' three "_".
    ''' </summary>
    Private Function isFileFormatOK(ByRef fileName As String) As Boolean
        On Error GoTo errHandler
        Dim fileExtLen As Object

        fileExtLen = Len(".jpg")

        ' StrComp with its default binary compare is case-sensitive, so a name ending in ".JPG" is
        ' rejected.
        If StrComp(Microsoft.VisualBasic.Right(fileName, 4), ".jpg") <> 0 Then
            isFileFormatOK = False
            Exit Function
        ElseIf countChars(fileName, "-") <> 4 Then
            isFileFormatOK = False
            Exit Function
        ElseIf countChars(fileName, "_") <> 3 Then
            isFileFormatOK = False
            Exit Function
        Else
            isFileFormatOK = True
        End If
        Exit Function
errHandler:
        ' After an error the message is shown and the function returns False, the Boolean default.
        MessageBox.Show(LoadResString(118S + ResourceStrings.CURR_OFFSET) + LoadResString(135S + ResourceStrings.CURR_OFFSET) + Err().Description)
    End Function

    ''' <summary>
    ''' Empties the video panel, the timestamp label and the picture, and moves the frame slider
    ''' back to 1.
    ''' </summary>
    Private Sub doClearPicture()
        On Error GoTo errHandler
        clearVideoPanel()
        clearTimeStampLabel()
        jpegVideo_Picture.Image = Nothing
        ' Setting a value outside the slider's range throws and goes to the message handler.
        frames_Slider.Value = 1

        Exit Sub
errHandler:
        MessageBox.Show(LoadResString(118S + ResourceStrings.CURR_OFFSET) & "-11: " & Err().Description)

    End Sub

    Private Sub cmdCPToClipBoard_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        doCopyImgToClipBd()
    End Sub

    Private Sub doCopyImgToClipBd()

        ' Copies only when a frame is showing, and raises ImageInClipboard only after the copy.
        If jpegVideo_Picture.Image Is Nothing = False Then

            Clipboard.SetDataObject(jpegVideo_Picture.Image)

            RaiseEvent ImageInClipboard(Me, Nothing)
        End If
    End Sub

    Private Sub copyMp4FrameToClipBd()
        Dim bm As System.Drawing.Bitmap
        Dim frameTime As DateTime
        ' frameTime is filled in by the call but not used; a null bitmap means no frame is
        ' displayed and nothing is copied.
        bm = AdMpegVideoCtrl.getCurrentDispFrame(frameTime)
        If Not bm Is Nothing Then
            Clipboard.SetDataObject(bm)
            RaiseEvent ImageInClipboard(Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Setting PAUSE_PRESSED makes the search and playback loops above leave at their next flag
    ''' check; only Pause is disabled so the user can resume, step or seek.
    ''' </summary>
    Private Sub SetPauseButtonState()
        PAUSE_PRESSED = True
        zbtnPlay.Enabled = True
        zbtnRewind.Enabled = True
        zbtnForward.Enabled = True
        zbtnPause.Enabled = False
        zBtnSingleStep.Enabled = True
    End Sub

End Class
