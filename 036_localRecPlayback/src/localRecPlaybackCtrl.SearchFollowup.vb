' Turns a tree of recording folders laid out as year\month\day\hour\minute\second into an ordered
' list of per-second file paths and drives playback and its controls from that list.
' BuildMJPEGFileListPlayVideo covers a picked time range, and autoTraverseISOCDForContainerMode
' covers everything between the first and last folders it finds. Both number their entries "1" to
' "N" in PRE_SEARCH_COLLECTION, call doSearchFollowup to size the frame slider, then start
' playback. doSearchPlayBack instead validates the pickers and hands the start month folder to
' handleMonths, while handleMinutesContainer and handleSecondsContainer record each seconds file
' in SEARCH_RESULTS_COLLECTION and show its frames. The methods share module-level state:
' SECONDS_COUNT, RECORDINGS_FOUND, PRE_SEARCH_COMPLETE, PAUSE_PRESSED and STOPSEARCH_PRESSED;
' clearSeachResultsCollection must run before a list is numbered, because it resets the counter.
#Region "Imports"
Imports System
Imports System.IO
Imports System.Drawing
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports AxNVRPLAYERUILib
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Runtime.InteropServices
Imports PelneMex
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.ComponentModel.Component
#End Region

Partial Public Class localRecPlaybackCtrl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Builds one path for every second from the start time to the end time and then plays the
    ''' list. The start day comes from startDate_DT, not from startDayPath, so both must refer to
    ''' the same day. The time parts arrive as strings and are converted to Integer implicitly, so
    ''' they must be numeric.
    ''' </summary>
    Private Sub BuildMJPEGFileListPlayVideo(ByVal startDayPath As String, ByVal hourStartFolder As String, ByVal minuteStartFolder As String, ByVal secondsStartFolder As String, ByVal hourEndFolder As String, ByVal minuteEndFolder As String, ByVal secondsEndFolder As String)
        PRE_SEARCH_COLLECTION = New Collection
        PRE_SEARCH_COMPLETE = False

        ' Resets SECONDS_COUNT to 1, so the keys of the list built below start at "1".
        clearSeachResultsCollection()
        initAllButtons()

        Dim hourFolder As String
        Dim hourStartFolderInt As Integer = hourStartFolder
        Dim minuteFolder As String
        Dim minuteStartFolderInt As Integer = minuteStartFolder
        Dim secondsFolder As String
        Dim secondsStartFolderInt As Integer = secondsStartFolder
        Dim imgFileName As String
        ' dayObj tracks which day folder the counters are in. Comparing it with the end picker's
        ' date keeps the loop running past midnight even while the current hour is above the end
        ' hour.
        Dim dayObj As DateTime = startDate_DT.Value.Date

        timeStamp_Txt.Text = "Loading.."
        PRE_SEARCH_COMPLETE = False
        PRE_SEARCH_COLLECTION = New Collection
        imgFileName = startDayPath & "\" & appendZeroToInteger(hourStartFolder) & "\" & appendZeroToInteger(minuteStartFolder) & "\" & appendZeroToInteger(secondsStartFolder)
        PRE_SEARCH_COLLECTION.Add(imgFileName, CStr(SECONDS_COUNT))
        SECONDS_COUNT += 1
        ' End is inclusive: the check runs before the increment, so the last name added is the end
        ' second. For example, 10:00:58 to 10:01:01 adds the start second from the line above plus
        ' 10:00:59, 10:01:00 and 10:01:01.
        While (dayObj < endDate_DT.Value.Date Or hourStartFolderInt <= CInt(hourEndFolder))
            ' The While condition only bounds the hour, so this exact match on day, hour, minute
            ' and second is what stops the loop on the end second.
            If (dayObj = endDate_DT.Value.Date And (hourStartFolderInt = hourEndFolder) And (minuteStartFolderInt = minuteEndFolder) And (secondsStartFolderInt = secondsEndFolder)) Then
                Exit While
            End If

            'Handle seconds to end of Recording here
            secondsStartFolderInt = secondsStartFolderInt + 1

            ' Carries overflow upward. For example, 10:59:59 plus one gives seconds 60, which
            ' becomes 0, then minute 60, which becomes 0, so the time is 11:00:00.
            If (secondsStartFolderInt > 59) Then
                secondsStartFolderInt = 0
                minuteStartFolderInt = minuteStartFolderInt + 1
                If (minuteStartFolderInt > 59) Then
                    minuteStartFolderInt = 0
                    hourStartFolderInt = hourStartFolderInt + 1
                    If (hourStartFolderInt > 23) Then
                        hourStartFolderInt = 0
                        dayObj = dayObj.AddDays(1)
                        ' On a day rollover the day path is rebuilt from VIDEO_RECORDING_PATH with
                        ' zero-padded month and day, for example month 3 and day 7 give \03\07.
                        startDayPath = VIDEO_RECORDING_PATH & "\" & dayObj.Year & "\" & appendZeroToInteger(dayObj.Month) & "\" & appendZeroToInteger(dayObj.Day)
                    End If
                End If
            End If
            secondsFolder = appendZeroToInteger(secondsStartFolderInt)
            minuteFolder = appendZeroToInteger(minuteStartFolderInt)
            hourFolder = appendZeroToInteger(hourStartFolderInt)

            ' Each name is built under the day folder of its day. After hour 23 the hour wraps to
            ' 00 of the next day's folder.
            imgFileName = startDayPath & "\" & hourFolder & "\" & minuteFolder & "\" & secondsFolder
            PRE_SEARCH_COLLECTION.Add(imgFileName, CStr(SECONDS_COUNT))
            SECONDS_COUNT += 1
            ' The flag is set only inside the loop. A range whose start equals its end adds one
            ' name and leaves RECORDINGS_FOUND as it was.
            RECORDINGS_FOUND = True
        End While

        ' Must be True before doSearchFollowup so the slider maximum is taken from
        ' PRE_SEARCH_COLLECTION.Count.
        PRE_SEARCH_COMPLETE = True
        doSearchFollowup()
        zbtnSearch.Enabled = True
        doPlayVideoFromDB()
    End Sub
    ''' <summary>
    ''' Finds the earliest recording by following the first subfolder at each level from year down
    ''' to minute, and the latest by following the last subfolder. It shows both times and the
    ''' duration, and in ISO mode lists every second between them and starts container playback. Any
    ''' exception, such as a non-numeric folder name, ends in the Catch with only an error text.
    ''' </summary>
    Public Function autoTraverseISOCDForContainerMode() As Boolean
        Try
            Dim startSearchDateFilePath As String
            Dim minuteFolderPath As String
            Dim endSearchDateObj As DateTime
            Dim startSearchDateObj As DateTime
            Dim tmSpan As TimeSpan
            Dim startAndEndDates As String

            Dim fsContainerPath As String
            Dim searchYYYYDir As Integer
            Dim searchMMDir As Integer
            Dim searchDDDir As Integer
            Dim searchHODir As Integer
            Dim searchMIDir As Integer
            Dim endSearchYYYYDir As Integer
            Dim endSearchMMDir As Integer
            Dim endSearchDDDir As Integer
            Dim endSearchHODir As Integer
            Dim endSearchMIDir As Integer
            Dim subDir1 As String
            Dim subDir2 As String
            Dim startSearchSS As Integer = 0

            Dim hourFolder As String
            Dim hourStartFolderInt As Integer
            Dim minuteFolder As String
            Dim minuteStartFolderInt As Integer
            Dim secondsStartFolderInt As Integer
            '********************************
            clearAll()
            fsContainerPath = VIDEO_RECORDING_PATH

            If (Not Directory.Exists(fsContainerPath)) Then
                timeStamp_Txt.Text = LoadResString(ResourceStrings.CURR_OFFSET + 126)
            Else
                If (Directory.Exists(fsContainerPath)) Then
                    stopSearchOrPlay()

                    ' Folder names are converted to Integer here. Below year level the path keeps
                    ' the original folder string, so a month folder "03" becomes 3 for the date
                    ' while the path still uses "03".
                    searchYYYYDir = getFirstSubDir(fsContainerPath)
                    subDir1 = fsContainerPath & "\" & searchYYYYDir
                    subDir2 = getFirstSubDir(subDir1)
                    searchMMDir = subDir2
                    subDir1 = subDir1 & "\" & subDir2
                    subDir2 = getFirstSubDir(subDir1)
                    searchDDDir = subDir2
                    subDir1 = subDir1 & "\" & subDir2
                    ' Ends at the day folder and is the base to which the ISO loop adds hour and
                    ' minute folders.
                    startSearchDateFilePath = subDir1


                    subDir2 = getFirstSubDir(subDir1)
                    searchHODir = subDir2
                    subDir1 = subDir1 & "\" & subDir2
                    subDir2 = getFirstSubDir(subDir1)
                    searchMIDir = subDir2
                    subDir1 = subDir1 & "\" & subDir2
                    minuteFolderPath = subDir1


                Else
                    timeStamp_Txt.Text = LoadResString(ResourceStrings.CURR_OFFSET + 135)
                    Exit Function
                End If

                ' The start is set to second 0 and the end to second 59 below, so the first and
                ' last minute folders are covered in full.
                setStartDateAndTime(searchYYYYDir, searchMMDir, searchDDDir, searchHODir, searchMIDir, startSearchSS)

                startSearchDateObj = New DateTime(searchYYYYDir, searchMMDir, searchDDDir, searchHODir, searchMIDir, 0)

                '******************************
                endSearchYYYYDir = getLastSubDir(fsContainerPath)
                subDir1 = fsContainerPath & "\" & endSearchYYYYDir
                subDir2 = getLastSubDir(subDir1)
                endSearchMMDir = subDir2
                subDir1 = subDir1 & "\" & subDir2
                subDir2 = getLastSubDir(subDir1)
                endSearchDDDir = subDir2
                subDir1 = subDir1 & "\" & subDir2


                subDir2 = getLastSubDir(subDir1)
                endSearchHODir = subDir2
                subDir1 = subDir1 & "\" & subDir2
                subDir2 = getLastSubDir(subDir1)
                endSearchMIDir = subDir2
                subDir1 = subDir1 & "\" & subDir2

                setEndDateAndTime(endSearchYYYYDir, endSearchMMDir, endSearchDDDir, endSearchHODir, endSearchMIDir, 59)
                endSearchDateObj = New DateTime(endSearchYYYYDir, endSearchMMDir, endSearchDDDir, endSearchHODir, endSearchMIDir, 59)

                ' For example, 10:15:00 to 11:40:59 gives a span of 1:25:59, which shows as
                ' "Duration: 1 Hours, 25 Minutes, 59 Seconds" followed by both times.
                tmSpan = endSearchDateObj.Subtract(startSearchDateObj)
                Debug.WriteLine("time span hours = " & tmSpan.Hours & " minutes = " & tmSpan.Minutes & " seconds = " & tmSpan.Seconds)
                TimeSpan_Lbl.Visible = True
                startAndEndDates = " - START: " & startSearchDateObj.ToString & ", END: " & endSearchDateObj.ToString
                ' Only the Hours, Minutes and Seconds components of the span are shown, and the
                ' hours part is included only when that component is above zero.
                If (tmSpan.Hours > 0) Then
                    TimeSpan_Lbl.Text = "Duration: " & tmSpan.Hours & " Hours, " & tmSpan.Minutes & " Minutes, " & tmSpan.Seconds & " Seconds" & startAndEndDates
                Else
                    TimeSpan_Lbl.Text = "Duration: " & tmSpan.Minutes & " Minutes, " & tmSpan.Seconds & " Seconds" & startAndEndDates
                End If


                'set globals 
                PRE_SEARCH_COLLECTION = New Collection
                PRE_SEARCH_COMPLETE = False
                PAUSE_PRESSED = False
                RECORDINGS_FOUND = False
                STOPSEARCH_PRESSED = False
                ' Sets SECONDS_COUNT back to 1 before the ISO list is numbered.
                clearSeachResultsCollection()
                initAllButtons() 'initialize control buttons back to original state to handle user input
                '***********traverse iso

                If (IS_ISO_MODE) Then
                    hourStartFolderInt = searchHODir
                    minuteStartFolderInt = searchMIDir
                    secondsStartFolderInt = startSearchSS

                    ' The first entry is r00 in the first minute folder, which matches
                    ' startSearchSS being 0.
                    Dim sampleFileName As String = minuteFolderPath & "\r00"

                    timeStamp_Txt.Text = "Loading.."
                    PRE_SEARCH_COMPLETE = False
                    PRE_SEARCH_COLLECTION = New Collection
                    PRE_SEARCH_COLLECTION.Add(sampleFileName, CStr(SECONDS_COUNT))
                    SECONDS_COUNT += 1
                    Dim imgFileName As String
                    Dim dayObj As DateTime = startSearchDateObj.Date
                    ' From 10:15:00 to 11:40:59 this produces 5160 names, r00 to r59 in each
                    ' minute folder, under the day folder of each day the recording spans.
                    While (dayObj < endSearchDateObj.Date Or hourStartFolderInt <= endSearchHODir)
                        ' The end second is fixed at 59, so the loop stops after adding r59 of the
                        ' last minute folder.
                        If (dayObj = endSearchDateObj.Date And (hourStartFolderInt = endSearchHODir) And (minuteStartFolderInt = endSearchMIDir) And (secondsStartFolderInt = 59)) Then
                            Exit While
                        End If

                        'Handle seconds to end of Recording here
                        secondsStartFolderInt = secondsStartFolderInt + 1

                        If (secondsStartFolderInt > 59) Then
                            secondsStartFolderInt = 0
                            minuteStartFolderInt = minuteStartFolderInt + 1
                            If (minuteStartFolderInt > 59) Then
                                minuteStartFolderInt = 0
                                hourStartFolderInt = hourStartFolderInt + 1
                                If (hourStartFolderInt > 23) Then
                                    hourStartFolderInt = 0
                                    dayObj = dayObj.AddDays(1)
                                    startSearchDateFilePath = fsContainerPath & "\" & dayObj.Year & "\" & appendZeroToInteger(dayObj.Month) & "\" & appendZeroToInteger(dayObj.Day)
                                End If
                            End If
                        End If
                        minuteFolder = appendZeroToInteger(minuteStartFolderInt)
                        hourFolder = appendZeroToInteger(hourStartFolderInt)

                        ' The path is rebuilt on every pass so that a change of hour, minute or
                        ' day is picked up. Names have no extension, for example ...\11\05\r07.
                        minuteFolderPath = startSearchDateFilePath & "\" & hourFolder & "\" & minuteFolder
                        sampleFileName = minuteFolderPath & "\r" & appendZeroToInteger(secondsStartFolderInt.ToString)
                        imgFileName = sampleFileName
                        PRE_SEARCH_COLLECTION.Add(imgFileName, CStr(SECONDS_COUNT))
                        SECONDS_COUNT += 1
                        RECORDINGS_FOUND = True
                    End While

                    PRE_SEARCH_COMPLETE = True
                    doSearchFollowup()
                    zbtnSearch.Enabled = True
                    ' Container mode plays through doPlayVideoFromDBForContainerMode, not
                    ' doPlayVideoFromDB.
                    doPlayVideoFromDBForContainerMode()
                End If
            End If
        Catch ex As Exception
            ' Any exception in the traversal ends here, with only this text shown and nothing
            ' logged.
            timeStamp_Txt.Text = "Error occured in displaying video"
        End Try

    End Function
    ''' <summary>
    ''' Prepares the slider and buttons after a list has been built. With recordings it sizes the
    ''' slider to the list that was filled; without them it shows the not-found text and disables
    ''' playback.
    ''' </summary>
    Private Sub doSearchFollowup()
        If (RECORDINGS_FOUND) Then
            PLAY_DIR = 1 'set default search direction, 1(++) or -1(--) used for reverse back
            START_FRAME = 1
            'if search is complete then set stop frame back to maximize value.
            If (PRE_SEARCH_COMPLETE) Then
                STOP_FRAME = PRE_SEARCH_COLLECTION.Count
            Else
                STOP_FRAME = SEARCH_RESULTS_COLLECTION.Count
            End If

            ' Each slider step is one entry, which is one second. For example, a 5160-entry list
            ' gives a maximum of 5160.
            frames_Slider.Maximum = STOP_FRAME
            frames_Slider.Visible = True
            frames_Slider.Enabled = True

            'Enable forward rev play pause
            zbtnPlay.Enabled = False
            ' Play, rewind and forward stay disabled and pause is enabled, because playback starts
            ' right after this in every caller that builds a list.
            zbtnPause.Enabled = True
            zbtnRewind.Enabled = False
            zbtnForward.Enabled = False
        Else
            timeStamp_Txt.Text = LoadResString(ResourceStrings.CURR_OFFSET + 134) 'cant find any recording
            ' Hiding the slider and disabling the buttons stops the user from seeking in an empty
            ' list.
            frames_Slider.Visible = False
            doEnablePlayButtons(False)
            clearVideoPanel()
        End If
    End Sub
#Region "Handle seconds Folder: setting time stamp, loading image prep jpegVideo_Picture, playing video, and saving search data"
    ''' <summary>
    ''' Reads a seconds file as a sequence of records, each a fixed-size RecordedImageHeader
    ''' followed by one JPEG. It shows each JPEG in turn with a delay, so one file plays as a short
    ''' clip. Any exception is swallowed and the rest of the file is skipped.
    ''' </summary>
    Private Sub handleSecondsContainerForPreSearch(ByVal secondsFileName As String)
        Try
            Debug.WriteLine("imgFileName = " & secondsFileName)
            updateTimeStampLabelForContainerMode(secondsFileName, False)
            Dim iFileStream As New FileStream(secondsFileName, FileMode.Open, FileAccess.Read)
            Dim recImgHdr As RecordedImageHeader
            Debug.WriteLine("recImgHdr = " & Marshal.SizeOf(recImgHdr))
            Debug.WriteLine("iFileStream.Length()=" & iFileStream.Length())
            ' VB array bounds are inclusive, so the buffer has one spare byte. Only Marshal.SizeOf
            ' bytes are read into it.
            Dim aHdrByte(Marshal.SizeOf(recImgHdr)) As Byte
            Dim groupLen As Integer
            Dim frameCount As Integer = 0
            'Read stream data into a byte array buffer
            While (iFileStream.Position < iFileStream.Length)

                iFileStream.Read(aHdrByte, 0, Marshal.SizeOf(recImgHdr))

                Debug.WriteLine("imagesize = " & BitConverter.ToInt32(aHdrByte, 16))
                ' The Int32 at byte offset 16 of the header is the JPEG length. Reading exactly
                ' that many bytes next leaves the stream position on the following header.
                groupLen = BitConverter.ToInt32(aHdrByte, 16)

                ' Has groupLen + 1 elements, so the MemoryStream carries one trailing zero byte
                ' after the JPEG data.
                Dim aByteImage(groupLen) As Byte
                iFileStream.Read(aByteImage, 0, groupLen)
                Debug.WriteLine("frameCount = " & frameCount)
                frameCount += 1
                Dim m As MemoryStream = New System.IO.MemoryStream(aByteImage)
                Dim objImage As Image = Image.FromStream(m)
                jpegVideo_Picture.Image = objImage
                jpegVideo_Picture.Refresh()

                ' At 1 frame per second the fixed kSleepFactor is used. Otherwise the delay is 250
                ' / (FRAMES_PER_SEC * 7), for example 250 / 35, which is about 7.1 at 5 frames per
                ' second.
                If (FRAMES_PER_SEC = 1) Then
                    sysFunctions.Sleep(kSleepFactor)
                Else
                    sysFunctions.Sleep(250 / (FRAMES_PER_SEC * 7))
                End If

                ' Lets the picture repaint and lets button clicks run between frames. Those clicks
                ' can set PAUSE_PRESSED or STOPSEARCH_PRESSED, which handleMinutesContainer checks
                ' between files.
                System.Windows.Forms.Application.DoEvents()
            End While
            iFileStream.Close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Records one seconds file in SEARCH_RESULTS_COLLECTION under the current counter, then plays
    ''' it. The slider is set first, so if setting it throws, the file is neither added nor played
    ''' and the error is logged.
    ''' </summary>
    Private Sub handleSecondsContainer(ByVal secondsFileName As String)
        Try
            ' set slider val only when a valid second video object from DB was found.
            frames_Slider.Value = SECONDS_COUNT
            SEARCH_RESULTS_COLLECTION.Add(secondsFileName, CStr(SECONDS_COUNT)) 'for sliding and faster retrieval rather than DB.
            SECONDS_COUNT += 1
            RECORDINGS_FOUND = True

            handleSecondsContainerForPreSearch(secondsFileName)
        Catch ex As Exception
            handleError(ex)
        End Try

    End Sub
#End Region
#Region "Error Handler"
    ''' <summary>
    ''' Writes the exception to LocalRecPlayback.log under the application's product name through
    ''' CommonLib.
    ''' </summary>
    Private Sub handleError(ByVal ex As Exception)
        CommonLib.logError(Application.ProductName, "LocalRecPlayback.log", ex.Source, ex)
    End Sub
#End Region

#Region "Handle minutes Folder: setting time stamp, loading image prep jpegVideo_Picture, playing video, and saving search data"
    ''' <summary>
    ''' Walks the files of one minute folder with the Scripting FileSystemObject and hands each one
    ''' to handleSecondsContainer. A missing folder does nothing.
    ''' </summary>
    Private Sub handleMinutesContainer(ByRef minutesFolderName As String, ByVal minuteOffSet As Integer)

        Try

            If (fs.FolderExists(minutesFolderName)) Then 'm1\0#\1#\2#\3# 0#,1#,2#,..59#
                Dim thisfolder As Scripting.Folder = fs.GetFolder((minutesFolderName))
                Dim thisCollection As Scripting.Files = thisfolder.Files
                Dim fsItem As Scripting.File

                For Each fsItem In thisCollection
                    ' Checked before each file, so a pause or stop takes effect only once the file
                    ' being played has finished.
                    If (PAUSE_PRESSED Or STOPSEARCH_PRESSED) Then
                        Exit Sub
                    Else
                        ' The file name is appended with no separator, so minutesFolderName must
                        ' already end in a backslash.
                        handleSecondsContainer(minutesFolderName + fsItem.Name)
                    End If
                Next fsItem

            End If
        Catch ex As Exception
            handleError(ex)
        End Try
    End Sub
#End Region


#Region "Time Stamp Formating & String Handling Calls"

    ''' <summary>
    ''' Pads values below 10 with one leading zero, for example "5" becomes "05" while "12" and
    ''' "2024" are unchanged. Integer arguments are converted to strings implicitly.
    ''' </summary>
    Private Function appendZeroToInteger(ByVal numberStr As String) As String

        If (CShort(numberStr) < 10) Then
            numberStr = "0" & numberStr
        End If

        appendZeroToInteger = numberStr

    End Function

    ''' <summary>
    ''' Copies the picker values into the global search fields, then accepts the range only if the
    ''' end date is not before the start date, the range crosses at most one month boundary, and on
    ''' a single day the end time is not earlier. Each rule that fails shows its own message.
    ''' </summary>
    Private Function compareStartEndDates() As Boolean
        Try
            Dim compareStartEndDates_Cond As Object

            ' These globals are also read by doSearchPlayBack, which builds its start month folder
            ' from STARTDATE_YEAR and STARTDATE_MONTH.
            STARTTIME_HOUR = CStr(startTime_DT.Value.Hour)
            STARTTIME_MINS = CStr(startTime_DT.Value.Minute)
            STARTTIME_SECS = CStr(startTime_DT.Value.Second)

            ENDTIME_HOUR = CStr(endTime_DT.Value.Hour)
            ENDTIME_MINS = CStr(endTime_DT.Value.Minute)
            ENDTIME_SECS = CStr(endTime_DT.Value.Second)

            STARTDATE_YEAR = CStr(startDate_DT.Value.Year)
            STARTDATE_MONTH = CStr(startDate_DT.Value.Month)
            STARTDATE_DAY = CStr(startDate_DT.Value.Day)

            ENDDATE_YEAR = endDate_DT.Value.Year
            ENDDATE_MONTH = endDate_DT.Value.Month
            ENDDATE_DAY = CStr(endDate_DT.Value.Day)

            STARTDATE_YEAR = appendZeroToInteger(STARTDATE_YEAR)
            STARTDATE_MONTH = appendZeroToInteger(STARTDATE_MONTH)
            STARTDATE_DAY = appendZeroToInteger(STARTDATE_DAY)

            ENDDATE_YEAR = appendZeroToInteger(ENDDATE_YEAR)
            ENDDATE_MONTH = appendZeroToInteger(ENDDATE_MONTH)
            ENDDATE_DAY = appendZeroToInteger(ENDDATE_DAY)

            SEARCH_START_DATE = STARTDATE_YEAR & "/" & STARTDATE_MONTH & "/" & STARTDATE_DAY
            SEARCH_END_DATE = CDate(ENDDATE_YEAR & "/" & ENDDATE_MONTH & "/" & ENDDATE_DAY)

            SEARCH_START_TIME = STARTTIME_HOUR & ":" & STARTTIME_MINS & ":" & STARTTIME_SECS
            SEARCH_END_TIME = CDate(ENDTIME_HOUR & ":" & ENDTIME_MINS & ":" & ENDTIME_SECS)

            ' DateDiff counts calendar boundaries, not elapsed time. From the 1st of one month to
            ' the 28th of the next gives 1 and passes, while from the 31st of one month to the 1st
            ' of the month after next gives 2 and fails.
            If (DateDiff(DateInterval.Day, CDate(SEARCH_START_DATE), SEARCH_END_DATE) >= 0 And DateDiff(DateInterval.Month, CDate(SEARCH_START_DATE), SEARCH_END_DATE) <= 1) Then
                compareStartEndDates_Cond = True
            Else
                compareStartEndDates_Cond = False
                System.Windows.Forms.MessageBox.Show("Start date must be less than end date and the difference cannot be more than one month")

            End If

            Dim compareStartEndTimes_Cond As Boolean = True

            ' The time check applies only when both dates are the same day. On different days any
            ' pair of times passes.
            If (SEARCH_START_DATE = SEARCH_END_DATE) Then
                'if start and end same day then evaluate the times 
                If (DateDiff(DateInterval.Hour, CDate(SEARCH_START_TIME), SEARCH_END_TIME) < 0) Then
                    compareStartEndTimes_Cond = False
                    System.Windows.Forms.MessageBox.Show("Start time must be less than end time")
                End If
            End If

            ' Both conditions are always evaluated, so an invalid date and an invalid time can
            ' each show a message in the same call.
            If (compareStartEndDates_Cond = True And compareStartEndTimes_Cond = True) Then

                compareStartEndDates = True
            Else
                compareStartEndDates = False
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(LoadResString(ResourceStrings.CURR_OFFSET + 118) & " -2: " & Err.Description)
            handleError(ex)
            ' Any conversion or DateDiff error counts as an invalid range.
            compareStartEndDates = False
        End Try
    End Function

    ''' <summary>
    ''' Switches play, rewind, forward and the slider together. The pause button is left as it is.
    ''' </summary>
    Private Sub doEnablePlayButtons(ByRef isEnabled As Boolean)
        zbtnPlay.Enabled = isEnabled
        zbtnRewind.Enabled = isEnabled
        zbtnForward.Enabled = isEnabled
        frames_Slider.Enabled = isEnabled
    End Sub

    Private Sub clearTimeStampLabel()
        timeStamp_Txt.Text = ""
    End Sub

    ''' <summary>
    ''' Ensures a trailing backslash so that callers can append names directly, for example "C:\rec"
    ''' becomes "C:\rec\". On error it returns an empty string.
    ''' </summary>
    Private Function formatFolderPath(ByVal folderStr As String) As String
        Try

            formatFolderPath = folderStr
            If (Strings.Right(folderStr, 1) <> "\") Then
                formatFolderPath = folderStr & "\"
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(LoadResString(ResourceStrings.CURR_OFFSET + 118) & " -3: " & Err.Description)
            handleError(ex)
            formatFolderPath = String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Empties the search results and restarts both counters at 1, so the next list's keys begin at
    ''' "1".
    ''' </summary>
    Private Sub clearSeachResultsCollection()
        Dim j As Integer
        Try
            ' empty or remove all in collection..
            If (RECORDINGS_FOUND) Then 'delete all from start to stop ON FULL playback or go back to zero index on part playback.
                ' The bound is read once, so removing index 1 Count times empties the collection.
                For j = 1 To SEARCH_RESULTS_COLLECTION.Count
                    ' Removing by index shifts the remaining items down, so position 1 always
                    ' holds the next item to remove.
                    SEARCH_RESULTS_COLLECTION.Remove(1)
                Next
            Else
                SEARCH_RESULTS_COLLECTION = New Collection
            End If

            FRAME_COUNT = 1
            SECONDS_COUNT = 1

        Catch ex As Exception
            handleError(ex)
            System.Windows.Forms.MessageBox.Show(LoadResString(ResourceStrings.CURR_OFFSET + 118) & " -4: " & Err.Description)
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Runs a search for the picked range. It validates the range, the recording path and the
    ''' device identifiers, clears the previous results, and then has handleMonths walk the start
    ''' month folder. The slider and buttons are set up only after the walk returns.
    ''' </summary>
    Private Sub doSearchPlayBack()
        Try
            If (compareStartEndDates() = False) Then 'Start date can not be greater than end date and diff between dates cannot be more than 1 month.
                clearVideoPanel()
                doEnablePlayButtons(False)
                timeStamp_Txt.Text = LoadResString(ResourceStrings.CURR_OFFSET + 121)
                Exit Sub
            End If

            If (VIDEO_RECORDING_PATH = "") Then
                Dim s As Object = LoadResString(122)
                MessageBox.Show(s, LoadResString(ResourceStrings.CURR_OFFSET + 123))
                timeStamp_Txt.Text = s
                Exit Sub
            End If

            If (VZ_MAC_ADDR = "" Or CAM_INDEX = "") Then
                Dim s As Object = LoadResString(124)
                MessageBox.Show(s, LoadResString(ResourceStrings.CURR_OFFSET + 125))
                timeStamp_Txt.Text = s
                Exit Sub
            End If

            ' Runs before RECORDINGS_FOUND is reset, so it still sees the previous search's value
            ' when deciding how to empty the collection.
            clearSeachResultsCollection()
            PAUSE_PRESSED = False
            RECORDINGS_FOUND = False
            STOPSEARCH_PRESSED = False
            frames_Slider.Visible = False

            Dim hdPath As String

            hdPath = formatFolderPath(VIDEO_RECORDING_PATH)

            '***** build full path for local hard drive********************
            'set slider back to start since the format will be yyyy\mm\dd and for the next search call  
            frames_Slider.Value = 1
            '*****************
            If (fs.FolderExists(hdPath) = True) Then
                mSearchInProgress = True
                zbtnSearch.Enabled = False
                Dim yyyy_mm_File_Folder As String
                ' Uses the zero-padded year and month set by compareStartEndDates, which is why
                ' the range check has to run first.
                yyyy_mm_File_Folder = hdPath & STARTDATE_YEAR & "\" & STARTDATE_MONTH
                timeStamp_Txt.Text = LoadResString(ResourceStrings.CURR_OFFSET + 127)
                zbtnStopSearch.Enabled = True
                PRE_SEARCH_COMPLETE = False
                SEARCH_COMPLETE = False
                ' Runs to completion before the next line. During the walk, handleSecondsContainer
                ' plays each file and DoEvents keeps the stop button active.
                handleMonths(yyyy_mm_File_Folder)

                SEARCH_COMPLETE = True
                mSearchInProgress = False
                zbtnSearch.Enabled = True
                ' PRE_SEARCH_COMPLETE is still False here, so doSearchFollowup sizes the slider
                ' from SEARCH_RESULTS_COLLECTION.
                doSearchFollowup()

            Else
                timeStamp_Txt.Text = LoadResString(ResourceStrings.CURR_OFFSET + 135)
            End If
        Catch ex As Exception
            ' Errors here are shown with the full stack trace but are not passed to handleError.
            System.Windows.Forms.MessageBox.Show(LoadResString(ResourceStrings.CURR_OFFSET + 118) & "-5: " & ex.StackTrace & "; " & ex.ToString)
        End Try
    End Sub

End Class
