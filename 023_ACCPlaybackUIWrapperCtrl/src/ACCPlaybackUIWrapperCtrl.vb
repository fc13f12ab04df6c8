' Wraps the Velnerio player ActiveX control so a form can play a sequence of exported video files,
' forward or in reverse, while the ACCDownloader exports them to disk. Files reach a VxPlayList
' either through SetPlayList or through ACCDownloader_OnFileDownloadedToDisk, with each file
' wrapped in an ACCPlayListItem whose Play calls back into this control. OnFrameDetails watches
' every frame for the end or the start of the current file, then moves the playlist on and raises
' the clip events. The SPEED property and mPLAY_DIR_FWD together hold the speed and direction, and
' InitCtrl must run before playback or stopping, since it creates the playlist and the stop timer.
Imports Microsoft.Win32
Imports System.IO
Imports Mivibex
Imports PelneMex

Public Class ACCPlaybackUIWrapperCtrl
    ''
    ''ACC Playback control. Composed of AMCCameraPlayback User Ctrl and AxVelnerioPlayerUI ActiveX control
    ''
    ''Known Issues : Tested only for portrait dimensions of 378W x 334H pixels
    Public Enum ePlayback_Speeds
        Rev5X = -5
        Rev4X = -4
        Rev3X = -3
        Rev2X = -2
        Rev1X = -1
        Regular = 0
        Fwd1X = 1
        Fwd2X = 2
        Fwd3X = 3
        Fwd4X = 4
        Fwd5X = 5
    End Enum

    Public Enum ControlsEnabled
        EnabledOrShown = 1
        DisabledOrHidden = 0
    End Enum

    Public Enum VelnerioPlaybackUIDisplayMode
        One = 1
        TwoByTwo = 4
        ThreeByThree = 9
        FourByFour = 16

    End Enum

    Public Enum PositionCallbackRates
        NoCallback = 0
        OnDisplayUpdateCallbck = 1 ''Will call back on each update**
        OnKeyFrameCallback = 2 '' Will call back only when a key frame is encountered**
    End Enum

    ''' <summary>
    ''' Shared by all instances; the common application data folder is resolved once, when the class
    ''' is first used.
    ''' </summary>
    Private Shared AppDataPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    ''' <summary>
    ''' Folder handed to CommonLib.logError as the log location: a product-named folder under the
    ''' common application data folder.
    ''' </summary>
    Private Shared AppStartupPath As String = AppDataPath & "/CalraNia/" & Application.ProductName
    ''' <summary>
    ''' Steps StopPlaybackStates through its three states, one per 100 ms tick; it is created in
    ''' InitCtrl, so stopping before Load has run fails inside StopPlaybackStates' Try and is
    ''' logged.
    ''' </summary>
    Dim WithEvents mTmrStopPlayback As Timers.Timer
    ''' <summary>
    ''' Highest state index: ticks handle states 0, 1 and 2, so a full stop takes three ticks, about
    ''' 300 ms.
    ''' </summary>
    Private Const kMaxStopPlaybackStates As Integer = 2
    
    Dim mPlayList As VxPlayListLib.VxPlayList
    Dim mNumFrames As Integer
    Dim mNumText As Integer
    Dim mNumOfAudio As Integer
    Dim mNumOfVideo As Integer
    Dim mlNvrTimeOffset As Long
    Dim msFileName As String
    Dim mClipStartTime As DateTime
    Dim mClipEndTime As DateTime

    ''State machines for playing, stopping playback*
    Dim mNEvtStateSeq As Integer
    ''' <summary>
    ''' Current state of the stop sequence; StopPlayback resets it to 0 and each timer tick advances
    ''' it until it reaches kMaxStopPlaybackStates.
    ''' </summary>
    Dim mNEvtStateSeqStopPlayback As Integer
    Dim mNEvtStateSeqPlayReverse As Integer
  
    ''Indicates whether OnFinishedPlayingSecond should be raised or not.**
    Dim mbSetOnFinishedPlayingTime As Boolean

    ''This variable stores the starting time for the currently playing video file. It holds the Start time even if the user visually resets the slide back to the beginning of the file
    Dim mFileStartTime As DateTime
    ''' <summary>
    ''' Added to each frame time in OnFrameDetails before the tick offset; nothing in this class
    ''' assigns it.
    ''' </summary>
    Dim mdtNvrPlayerUIOffset As TimeSpan
    ''Current speed - Neg value indicates reverse playback**
    ''Properties are used for all playback controls**
    Public miSpeed As Integer
    Dim mbIsPaused As Boolean
    Dim mSEQUENCE_PLAY As Boolean
    Dim mPLAY_DIR_FWD As Boolean
    Dim prevDownloadedFileName As String
    Dim bFirstTimeInit As Boolean
    ''' <summary>
    ''' Current-user registry subkey that DownloadInit reads the Show_Overlay value from.
    ''' </summary>
    Private Const KEYVALUE As String = "Software\CalraNia\NvrObjects\NvrPlayerUI\Options\"
    Dim strShowOverLay As String
    Dim regOptions As RegistryKey
    ''' <summary>
    ''' Set once a boundary frame has started the next or previous track, so later boundary frames
    ''' of the same pass do nothing; cleared by the first non-boundary frame.
    ''' </summary>
    Dim mbRaisedEndofFileEvent As Boolean
    ''' <summary>
    ''' True when forward playback stopped at the end of the last track with no next track queued;
    ''' OnFileDownloadedToDisk then starts the next downloaded file.
    ''' </summary>
    Dim mbAwaitingNextTrack As Boolean
    ''' <summary>
    ''' Serialises the end-of-clip and start-of-clip handling in OnFrameDetails.
    ''' </summary>
    Dim mLockObject As Object = New Object()
    ''' <summary>
    ''' Download window after the NVR tick offset is removed; also the fallback start time when a
    ''' file name can't be parsed.
    ''' </summary>
    Dim mSearchStartDateTime As DateTime
    Dim mSearchEndDateTime As DateTime
    Dim ModuleName As String

    ''' <summary>
    ''' Playlist item that hands the playlist's play, pause, stop and state calls to its owning
    ''' ACCPlaybackUIWrapperCtrl.
    ''' </summary>
    Public Class ACCPlayListItem
        Inherits VxPlayListLib.VxPlayListItem

        Dim mCtrlRecPlayBackUI As ACCPlaybackUIWrapperCtrl

        ''' <summary>
        ''' Reports zero for every track.
        ''' </summary>
        Public Overrides Function GetTrackLength() As Integer
            Return 0
        End Function

        Public Overrides Sub Pause()
            mCtrlRecPlayBackUI.PausePlayback()
        End Sub

        ''' <summary>
        ''' Records this track's start time on the owner, then starts the file forward or from its
        ''' end according to the owner's current direction; errors are logged, not rethrown.
        ''' </summary>
        Public Overrides Sub Play()
            Try
                mCtrlRecPlayBackUI.mFileStartTime = Me.TrackStartTime
                If mCtrlRecPlayBackUI.IsForward Then
                    mCtrlRecPlayBackUI.StartPlayFile(Me.GetPlaylistItemName())
                    Debug.WriteLine("PlayFile: " & Me.GetPlaylistItemName)
                Else ''Play Reverse from end
                    mCtrlRecPlayBackUI.StartPlayFileReverseFromEnd(Me.GetPlaylistItemName())
                    Debug.WriteLine("PlayReverse: " & Me.GetPlaylistItemName)
                End If
            Catch ex As Exception
                CommonLib.logError("ACCPlayListItem", AppStartupPath, "Play", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Always plays from the end, whatever direction the owner holds.
        ''' </summary>
        Public Sub PlayReverse()
            mCtrlRecPlayBackUI.StartPlayFileReverseFromEnd(Me.GetPlaylistItemName())
        End Sub


        Public Overrides Sub StopPlayback()
            mCtrlRecPlayBackUI.StopPlayback()
        End Sub

        Public Overrides Function IsPlaying() As Boolean
            Return mCtrlRecPlayBackUI.IsPlaying
        End Function

       
        ''' <summary>
        ''' Sets no owner control and no item parameters.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Stores name, URL and info in the base item and binds the item to the control that will
        ''' play it.
        ''' </summary>
        Sub New(ByVal strItmName As String, ByVal strItmURL As String, ByVal strItmInfo As String, ByVal ctrlRecPlayBackUI As ACCPlaybackUIWrapperCtrl)
            MyBase.SetParams(strItmName, strItmURL, strItmInfo)
            mCtrlRecPlayBackUI = ctrlRecPlayBackUI
        End Sub

    End Class

#Region "Custom Events"

    ''' <summary>
    ''' Raised from OnFrameDetails with the clip end time when forward playback reaches the last
    ''' frames of a file, before the next track is started.
    ''' </summary>
    Public Event OnClipEndReached(ByVal dtEndTime As DateTime, ByVal sFileName As String)
    ''' <summary>
    ''' Raised with the offset-adjusted clip start time when reverse playback reaches the first
    ''' frames of a file.
    ''' </summary>
    Public Event OnCursorAtClipBeginning(ByVal dtStartTime As DateTime, ByVal sFileName As String)
    Public Event OnVelnerioVideoPlaybackUIDragDropped(ByVal Sender As Object, ByVal e As AxNVRPLAYERUILib._IVelnerioPlayerUIEvents_OnDropCameraEvent)
    ''' <summary>
    ''' Raised for every frame details callback with the offset-adjusted frame time.
    ''' </summary>
    Public Event OnFinishedPlayingSecond(ByVal dtTime As DateTime, ByVal sFileName As String)
    Public Event OnPaneSelected(ByVal sCamera As Int16, ByVal sPane As Int16)

#End Region

    Dim msServerIP As String
    Dim msCamIndex As String
    Dim mstrCamName As String
    Dim mstrVZName As String
    Dim msVZMac As String
    Dim msCamMacAddr As String
    Dim msDownloadDestFlder As String
    Dim msUsrName As String
    Dim msPassword As String
    Dim msCamCompanyName As String

    ''' <summary>
    ''' Speed and direction move together: setting 0 or more marks playback forward, a negative
    ''' value marks it reverse.
    ''' </summary>
    Private Property SPEED() As Integer
        Get
            Return Me.miSpeed
        End Get
        Set(ByVal value As Integer)
            Me.miSpeed = value
            mPLAY_DIR_FWD = IIf(miSpeed >= 0, True, False)
        End Set
    End Property

    Public Property RaiseOnFinishedPlayingSecond() As Boolean
        Get
            Return mbSetOnFinishedPlayingTime
        End Get
        Set(ByVal value As Boolean)
            mbSetOnFinishedPlayingTime = value
        End Set
    End Property

    ''' <summary>
    ''' Any player state other than 0 counts as playing.
    ''' </summary>
    Public ReadOnly Property IsPlaying() As Boolean
        Get
            Return Not (Me.VelnerioPlaybackInteropCtrl.CurrentState = 0)
        End Get
    End Property

    Public ReadOnly Property IsPaused() As Boolean
        Get
            Return mbIsPaused
        End Get
    End Property

    Public ReadOnly Property IsForward() As Boolean
        Get
            Return mPLAY_DIR_FWD
        End Get
    End Property

    ''' <summary>
    ''' Exceptions from initialisation are swallowed here, leaving the control unusable without any
    ''' message.
    ''' </summary>
    Private Sub ACCPlaybackUIWrapperCtrl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            InitCtrl()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Starts with the player hidden and disabled; DownloadInit, DownloadAndStartPlayback and
    ''' SetPlayList make it visible when there is something to play.
    ''' </summary>
    Private Sub InitCtrl()        
        mNumText = 0
        mNumOfAudio = 0
        mNumOfVideo = 0
        Me.VelnerioPlaybackInteropCtrl.Enabled = False
        Me.VelnerioPlaybackInteropCtrl.Visible = False
        Me.VelnerioPlaybackInteropCtrl.Dock = DockStyle.Fill
        Me.VelnerioPlaybackInteropCtrl.EnableControls = 0
        SPEED = 0
        Me.VelnerioPlaybackInteropCtrl.EnableFileDrop = 1
        Me.VelnerioPlaybackInteropCtrl.UseDirectDraw = 1
        ' Rate 1 is OnDisplayUpdateCallbck, so position callbacks come on every display update.
        Me.VelnerioPlaybackInteropCtrl.SetPositionCallbackRate(1)
        Me.VelnerioPlaybackInteropCtrl.SendToBack()
        ResizeComponents()
        mbSetOnFinishedPlayingTime = True
        mPlayList = New VxPlayListLib.VxPlayList()
        ' Only created here; it is enabled later by StopPlaybackStates.
        mTmrStopPlayback = New Timers.Timer(100)
    End Sub

    ''' <summary>
    ''' The Boolean is stored into the player's numeric EnableControls property.
    ''' </summary>
    Public Sub ShowControls(ByVal isVisible As Boolean)
        Me.VelnerioPlaybackInteropCtrl.EnableControls = isVisible
    End Sub


    Private Sub ACCPlaybackUIWrapperCtrl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            Me.VelnerioPlaybackInteropCtrl.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Reads the speed from the player itself, which can differ from the speed held in SPEED.
    ''' </summary>
    Public Function getSpeed() As ePlayback_Speeds
        Return VelnerioPlaybackInteropCtrl.Speed
    End Function

    ''' <summary>
    ''' Calls Play before setting the speed, and stores the value in SPEED so later resumes and file
    ''' starts reuse it; a negative value also switches the direction to reverse.
    ''' </summary>
    Public Sub setSpeed(ByVal value As ePlayback_Speeds)
        Try
            Me.VelnerioPlaybackInteropCtrl.Play()
            Me.VelnerioPlaybackInteropCtrl.Speed = value
            SPEED = value
        Catch ex As Exception
            CommonLib.logError(ModuleName, AppStartupPath, "setSpeed", ex)
        End Try


    End Sub

    ''' <summary>
    ''' Does nothing while playing, or when the playlist already has a current track; otherwise asks
    ''' the playlist for its next track.
    ''' </summary>
    Public Sub StartPlayFromPlayList()
        If Not Me.IsPlaying Then
            mPLAY_DIR_FWD = True

            mSEQUENCE_PLAY = True
            ''Set a particular track as the currently playing one ( Current track )

            If Me.mPlayList.GetCurrentTrackPos() = -1 Then
                Me.mPlayList.PlayNextTrack()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the track whose time range holds dtStartTime and starts it at the offset into that
    ''' track, in whole seconds; nothing happens when no track covers the time.
    ''' </summary>
    Public Sub StartPlayFromPlayListFromTime(ByVal dtStartTime As DateTime)
        If Not Me.IsPlaying Then
            mPLAY_DIR_FWD = True

            mSEQUENCE_PLAY = True
            ''Set a particular track as the currently playing one ( Current track )

            Dim oPlayListItem As ACCPlayListItem
            Dim nTrackNum As Integer

            oPlayListItem = Me.mPlayList.SearchForTrackWithinTime(dtStartTime, nTrackNum)
            If Not oPlayListItem Is Nothing Then  ''We found a track within the requested time range
                Me.mFileStartTime = oPlayListItem.TrackStartTime
                Me.mPlayList.Seek(nTrackNum, False)
                ' A track starting at 10:00:00 and a requested time of 10:05:30 give 330 seconds,
                ' rounded by CInt to the nearest whole second.
                Dim tsOffset As TimeSpan = dtStartTime.Subtract(oPlayListItem.TrackStartTime)
                StartPlayFromTime(oPlayListItem.GetPlaylistItemName, CInt(tsOffset.TotalSeconds))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reverse playback through the playlist starts from the end of its last track; an empty
    ''' playlist starts nothing.
    ''' </summary>
    Public Sub StartPlayReverseFromPlayList()
        If Not Me.IsPlaying Then
            mPLAY_DIR_FWD = False
            mSEQUENCE_PLAY = True
            ''Set a particular track as the currently playing one ( Current track )
            If Me.mPlayList.GetNumTracks > 0 Then
                ' Count - 1 is the index of the last track; the seek makes it current so later
                ' reverse steps go backwards from it.
                Me.mPlayList.Seek(Me.mPlayList.Count - 1, False)
                Dim oPlayListItem As ACCPlayListItem = Me.mPlayList.GetCurrentTrack()

                StartPlayFileReverseFromEnd(oPlayListItem.GetPlaylistItemName())
            End If

        End If
    End Sub

    Public Sub ShowMultiCamImgTools(ByVal sSelectedCamera As Integer)
        Me.VelnerioPlaybackInteropCtrl.MultiCamImageTools(sSelectedCamera)
    End Sub

    ''' <summary>
    ''' Value in ticks: DownloadAndStartPlayback subtracts it from the search window and
    ''' OnFrameDetails adds it back to frame times, so 36,000,000,000 ticks moves both by one hour.
    ''' </summary>
    Public Sub SetPlaybackNvrTimeOffSet(ByVal offsetVal As Long)
        mlNvrTimeOffset = offsetVal
    End Sub

    Private Delegate Function CreateFileInfoDelegate() As Boolean

    ''' <summary>
    ''' Reads msFileName's stream counts, and its first video stream's start and end time and frame
    ''' count, through the export verifier. False when the file can't be read as an export.
    ''' </summary>
    Private Function CreateFileInfo() As Boolean
        ' Declared outside the Try so the Finally can close it even after an early Return False.
        Dim oVerify As com.ImgVerify.ImgVerify = Nothing
        Try
            oVerify = New com.ImgVerify.ImgVerify()
            ' A file that won't open, or has no video stream, fails before any field is changed.
            If Not oVerify.Open(msFileName) OrElse oVerify.NumVideoStreams = 0 Then Return False
            mNumOfVideo = oVerify.NumVideoStreams
            mNumOfAudio = oVerify.NumAudioStreams
            mNumText = oVerify.NumTextStreams
            Dim oItem As New com.ImgVerify.IncVerifyItem()
            If Not oVerify.FillItem(oItem, ValroRix.VDBStreamTypes.eVDBVideoStream, 0) Then Return False
            mClipStartTime = oItem.StartDate
            mClipEndTime = oItem.EndDate
            ' A non-numeric frame count throws here, is logged below and makes the method return
            ' False.
            mNumFrames = Integer.Parse(oItem.Frames)
            Return True
        Catch ex As Exception
            CommonLib.logError(ModuleName, AppStartupPath, "CreateFileInfo", ex)
            Return False
        Finally
            If oVerify IsNot Nothing Then oVerify.Close()
        End Try
    End Function

    ''' <summary>
    ''' Reads the file's details first; on failure only the status text changes and the player is
    ''' left as it was.
    ''' </summary>
    Public Sub StartPlayFile(ByVal strFileName As String)
        msFileName = strFileName
        mPLAY_DIR_FWD = True

        If Not CreateFileInfo() Then
            SetStatusText("Error playing back file, please check your log file")
            Exit Sub
        End If
        mNEvtStateSeq = 0
        ' A downloaded file starts playback from the download thread, so the flag is cleared
        ' before the player starts: a pause given once it plays then stands.
        mbIsPaused = False
        PlayClipStates(0)
    End Sub


    ''' <summary>
    ''' Same check as StartPlayFile, but the file is started with a negative speed so it plays back
    ''' from its end.
    ''' </summary>
    Public Sub StartPlayFileReverseFromEnd(ByVal strFileName As String)

        msFileName = strFileName
        mPLAY_DIR_FWD = False

        If Not CreateFileInfo() Then
            SetStatusText("Error playing back file, please check your log file")
            Exit Sub
        End If
        ''Set the state machine variables appropriately
        mNEvtStateSeqPlayReverse = 0
        mbIsPaused = False
        PlayClipReverseFromEnd(0)
    End Sub

    ''' <summary>
    ''' The offset moves only mClipStartTime, which the reverse-boundary check in OnFrameDetails
    ''' compares frame times against; the player is started the same way as in StartPlayFile.
    ''' </summary>
    Public Sub StartPlayFromTime(ByVal strFileName As String, ByVal offSetSeconds As Integer)
        msFileName = strFileName
        mPLAY_DIR_FWD = True
        If Not CreateFileInfo() Then
            SetStatusText("Error playing back file, please check your log file")
            Exit Sub
        End If
        ''Set the state machine variables appropriately
        mNEvtStateSeq = 0
        mClipStartTime = mClipStartTime.AddSeconds(offSetSeconds)
        PlayClipStates(0)
        mbIsPaused = False
    End Sub


    ''' <summary>
    ''' Stops continuous playback first, then steps one frame; marking the control paused makes
    ''' OnFrameDetails show the Paused status with hundredths.
    ''' </summary>
    Public Sub ShowPreviousFrame()
        Me.VelnerioPlaybackInteropCtrl.Stop()
        Me.VelnerioPlaybackInteropCtrl.PlayPreviousFrame()
        mbIsPaused = True

    End Sub

    Public Sub ShowNextFrame()
        Me.VelnerioPlaybackInteropCtrl.Stop()
        Me.VelnerioPlaybackInteropCtrl.PlayNextFrame()
        mbIsPaused = True
    End Sub

    ''' <summary>
    ''' Exits the player and the current track's file before clearing the picture and the status
    ''' text.
    ''' </summary>
    Public Sub ClearVideoDisplay()
        ExitPlayback()
        Me.VelnerioPlaybackInteropCtrl.ClearVideoDisplay()
        SetStatusText("")
    End Sub

    ''' <summary>
    ''' SPEED = 0 also resets the direction to forward, so the next start is a forward one at
    ''' regular speed.
    ''' </summary>
    Public Sub StopAndClearPlayback()
        Try
            Me.VelnerioPlaybackInteropCtrl.Stop()
            mbIsPaused = False
            ClearVideoDisplay()
            SPEED = 0
        Catch ex As Exception
            CommonLib.logError(ModuleName, AppStartupPath, "StopAndClearPlayback", ex)
        End Try

    End Sub

    ''' <summary>
    ''' The paused flag keeps OnFileDownloadedToDisk from starting a waiting track and selects the
    ''' Paused status text.
    ''' </summary>
    Public Sub PausePlayback()
        Me.VelnerioPlaybackInteropCtrl.Stop()
        mbIsPaused = True
    End Sub

    ''' <summary>
    ''' Restarts the player and reapplies the stored speed, whose sign gives the direction.
    ''' </summary>
    Public Sub ResumePlayback()
        Me.VelnerioPlaybackInteropCtrl.Play()
        Me.VelnerioPlaybackInteropCtrl.Speed = SPEED
        mbIsPaused = False
    End Sub

    ''' <summary>
    ''' Starts the timed stop sequence; the state is reset to 0 first so the ticks run Stop, clear
    ''' and Exit in that order.
    ''' </summary>
    Public Sub StopPlayback()
        mNEvtStateSeqStopPlayback = 0
        StopPlaybackStates(0)
        mbIsPaused = False
        mbAwaitingNextTrack = False
    End Sub

    ''' <summary>
    ''' Turns the current speed into its reverse: 0 becomes -1, 3 becomes -3, and a speed already
    ''' negative is kept.
    ''' </summary>
    Public Sub PlayReverse()
        ''If speed = 0 start with 1X then 2X and so  on.**
        If SPEED = 0 Then
            SPEED = -1
        End If

        ''If +ve this should become a -ve value**
        If SPEED > 0 Then
            SPEED = -SPEED
        End If

        Me.VelnerioPlaybackInteropCtrl.Speed = SPEED
        mPLAY_DIR_FWD = False
    End Sub

    ''' <summary>
    ''' Turns a reverse speed into its forward one, so -2 becomes 2; 0 stays 0, which is Regular.
    ''' </summary>
    Public Sub PlayForward()
        ''If -ve make it a +ve value**
        If SPEED < 0 Then
            SPEED = -SPEED
        End If

        Me.VelnerioPlaybackInteropCtrl.Speed = SPEED
        mPLAY_DIR_FWD = True

    End Sub



    ''' <summary>
    ''' nSeq is not used; the file is started at the stored speed, so its sign chooses the
    ''' direction.
    ''' </summary>
    Private Sub PlayClipStates(ByVal nSeq As Integer)
        Try
            mbAwaitingNextTrack = False
            ' Clearing the waiting flag first keeps a download arriving during this start from
            ' starting a second track.
            Me.VelnerioPlaybackInteropCtrl.PlayFileAtSpeed(Me.msFileName, SPEED, 1000)
            Debug.WriteLine("PlayFileAtSpeed: " & SPEED.ToString)
            Me.VelnerioPlaybackInteropCtrl.EnableControls = 0

        Catch ex As Exception
            CommonLib.logError(ModuleName, AppStartupPath, "playclipstates", ex)
            Me.VelnerioPlaybackInteropCtrl.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' Stops the export before the playback, then clears the status text; errors are logged.
    ''' </summary>
    Public Sub StopDownloadAndPlayback()
        Try
            ACCDownloader.stopExport()
            StopPlayback()
            SetStatusText("")
        Catch ex As Exception
            CommonLib.logError(ModuleName, AppStartupPath, "StopDownloadAndPlayback", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Exits the player, then exits the file of the playlist's current track when the playlist has
    ''' any tracks.
    ''' </summary>
    Public Sub ExitPlayback()
        Try
            Me.VelnerioPlaybackInteropCtrl.Exit()
            If Not mPlayList Is Nothing AndAlso mPlayList.Count > 0 Then
                Dim oPlayListItem As ACCPlayListItem = Me.mPlayList.GetCurrentTrack()
                Me.VelnerioPlaybackInteropCtrl.ExitFile(oPlayListItem.GetPlaylistItemName())
            End If
        Catch ex As Exception
            CommonLib.logError(ModuleName, AppStartupPath, "ExitPlayback", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Errors from resuming the export are swallowed.
    ''' </summary>
    Public Sub ResumeDownload()
        Try

            Me.ACCDownloader.resumeExport()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Pausing uses the same stopExport call as a full stop.
    ''' </summary>
    Public Sub PauseDownload()
        Try
            Me.ACCDownloader.stopExport()
        Catch ex As Exception
            CommonLib.logError(ModuleName, AppStartupPath, "PauseDownload", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Prepares a download without starting it: new empty playlist, visible player, overlay setting
    ''' from the registry, stored connection details, then the downloader set up. Returns False when
    ''' a previous download was still running; that download is asked to stop and the caller must
    ''' try again.
    ''' </summary>
    Public Function DownloadInit(ByVal strServerIP As String, ByVal strCamIndex As String, ByVal strCamName As String, ByVal strVZName As String, ByVal strVZMac As String, ByVal strCamMacAddr As String, ByVal strDownloadDestFlder As String, ByVal strUsrName As String, ByVal strPassword As String, ByVal strCamCompanyName As String, ByVal srchStartDate As DateTime, ByVal srchEndDate As DateTime) As Boolean
        mPlayList = New VxPlayListLib.VxPlayList()
        Me.VelnerioPlaybackInteropCtrl.Enabled = True
        Me.VelnerioPlaybackInteropCtrl.Visible = True
        Me.VelnerioPlaybackInteropCtrl.EnableControls = ControlsEnabled.DisabledOrHidden
        mPLAY_DIR_FWD = True
        ' OpenSubKey returns Nothing when the key is missing, which leaves the overlay off.
        Me.regOptions = Open_CURegSubKey(KEYVALUE)

        If Me.regOptions Is Nothing Then
            Me.strShowOverLay = "No"
        Else
            Me.strShowOverLay = Me.regOptions.GetValue("Show_Overlay", "No").ToString
            Me.regOptions.Close()
        End If

        ' Only the exact case-sensitive text Yes turns the overlay on.
        If Me.strShowOverLay.Equals("Yes") Then
            Me.VelnerioPlaybackInteropCtrl.ShowOverlay = 1
        Else
            Me.VelnerioPlaybackInteropCtrl.ShowOverlay = 0
        End If

        msServerIP = strServerIP
        msCamIndex = strCamIndex
        mstrCamName = strCamName
        mstrVZName = strVZName
        msVZMac = strVZMac
        msCamMacAddr = strCamMacAddr
        msDownloadDestFlder = strDownloadDestFlder
        msUsrName = strUsrName
        msPassword = strPassword
        msCamCompanyName = strCamCompanyName

        ''if the component is initialized for the first time then call the resize function
        If bFirstTimeInit.Equals(False) Then
            ' Runs on every call, as nothing in this class sets bFirstTimeInit to True.
            ResizeComponents()
        End If

        bFirstTimeInit = False

        ' The stop request is sent, but this call still fails; the downloader is only set up on a
        ' later call.
        If ACCDownloader.IsDownloading Then
            ACCDownloader.stopExport()
            SetStatusText("Stopping previous download...Please try again momentarily")
            Return False
        End If

        ' Passes the server name and MAC before the camera name, an order that differs from this
        ' method's own parameters.
        ACCDownloader.recordingInit(strServerIP, strCamIndex, strVZName, strVZMac, strCamName, strCamMacAddr, strCamCompanyName, strDownloadDestFlder, strUsrName, strPassword, PelneMex.CommonLib.VideoCodec.ACC)
        Return True
    End Function

    ''' <summary>
    ''' Starts the export set up by DownloadInit; playback begins when the first file lands on disk.
    ''' </summary>
    Public Sub DownloadAndStartPlayback()

        Try
            Me.VelnerioPlaybackInteropCtrl.Enabled = True
            Me.VelnerioPlaybackInteropCtrl.Visible = True
            Me.VelnerioPlaybackInteropCtrl.EnableControls = ControlsEnabled.DisabledOrHidden
            ACCDownloader.startExport()

            SetStatusText("Buffering video...")
        Catch ex As Exception
            CommonLib.logError(ModuleName, AppStartupPath, "DownloadAndStartPlayback", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reuses the files already downloaded when the server and camera are the same and the playlist
    ''' holds tracks: the track covering srchStartDate is played from the matching offset. Otherwise
    ''' it clears the playlist and exports the requested window again.
    ''' </summary>
    Public Sub DownloadAndStartPlayback(ByVal strServerIP As String, ByVal strCamIndex As String, ByVal strCamName As String, ByVal strServerName As String, ByVal strServerMac As String, ByVal strCamMacAddr As String, ByVal strDownloadDestFlder As String, ByVal strUsrName As String, ByVal strPassword As String, ByVal strCamCompanyName As String, ByVal srchStartDate As DateTime, ByVal srchEndDate As DateTime)
        Try

            If String.Compare(Me.msServerIP, strServerIP) = 0 And _
                     String.Compare(Me.msCamIndex, strCamIndex) = 0 _
                     And Not mPlayList Is Nothing AndAlso mPlayList.Count > 0 Then

                Dim oPlayListItem As ACCPlayListItem
                Dim nTrackNum As Integer

                ' A NullReferenceException from the search is logged and oPlayListItem stays
                ' Nothing, so the code falls through to a new download.
                Try
                    ''Seek the track pos for the requested time
                    oPlayListItem = Me.mPlayList.SearchForTrackWithinTime(srchStartDate, nTrackNum)
                Catch ex As NullReferenceException
                    CommonLib.logError(ModuleName, AppStartupPath, "DownloadAndStartPlayback", ex)
                End Try

                If Not oPlayListItem Is Nothing Then  ''We found a track within the requested time range
                    Me.mPlayList.Seek(nTrackNum, False)
                    ' Offset into the file in whole seconds, as in StartPlayFromTime.
                    Dim tsOffset As TimeSpan = srchStartDate.Subtract(oPlayListItem.TrackStartTime)
                    StartPlayFromTime(oPlayListItem.GetPlaylistItemName, CInt(tsOffset.TotalSeconds))
                    Return   ''No need to redownload since this is already downloaded to disk
                End If
            End If

            ' The old tracks are dropped, so this new download starts a fresh playlist.
            mPlayList = New VxPlayListLib.VxPlayList()

            ''Initiate a new download
            msServerIP = strServerIP
            msCamIndex = strCamIndex
            mstrCamName = strCamName
            mstrVZName = strServerName
            msVZMac = strServerMac
            msCamMacAddr = strCamMacAddr
            msDownloadDestFlder = strDownloadDestFlder
            msUsrName = strUsrName
            msPassword = strPassword
            msCamCompanyName = strCamCompanyName

            SetStatusText("Buffering video...")

            Me.VelnerioPlaybackInteropCtrl.Visible = True
            Me.VelnerioPlaybackInteropCtrl.EnableControls = ControlsEnabled.DisabledOrHidden

            ' Asks a running export to stop; if it is still running at the check below, this call
            ' gives up with a message.
            If ACCDownloader.IsDownloading Then
                ACCDownloader.stopExport()
            End If

            mSearchStartDateTime = srchStartDate
            mSearchEndDateTime = srchEndDate

            ' Moves the requested window back by the NVR offset; OnFrameDetails adds the same
            ' ticks to frame times.
            If mlNvrTimeOffset <> 0 Then
                mSearchStartDateTime = mSearchStartDateTime.AddTicks(-mlNvrTimeOffset)
                mSearchEndDateTime = mSearchEndDateTime.AddTicks(-mlNvrTimeOffset)
            End If

            If ACCDownloader.IsDownloading Then
                SetStatusText("Stopping previous download...Please try again momentarily")
                Return
            End If

            ACCDownloader.recordingInit(strServerIP, strCamIndex, strServerName, strServerMac, strCamName, strCamMacAddr, strCamCompanyName, strDownloadDestFlder, strUsrName, strPassword, PelneMex.CommonLib.VideoCodec.ACC)

            ' Hour, minute and second are taken from the adjusted times as well as the full dates.
            ACCDownloader.setLocalRecordingDates(mSearchStartDateTime, mSearchEndDateTime, mSearchStartDateTime.Hour, mSearchStartDateTime.Minute, mSearchStartDateTime.Second, mSearchEndDateTime.Hour, mSearchEndDateTime.Minute, mSearchEndDateTime.Second)

            ACCDownloader.startExport()
        Catch ex As Exception
            CommonLib.logError(ModuleName, AppStartupPath, "DownloadAndStartPlayback", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Stop, clear and Exit are spread over timer ticks. The first call only enables the timer;
    ''' each tick then runs the current state: 0 stops, 1 clears the display, 2 exits.
    ''' </summary>
    Private Sub StopPlaybackStates(ByVal nSeq As Integer)
        ''for now  the state machine is executed even if we have already stopped playing.
        ''As this is done very infrequently and is also off the application's execution thread
        ''This is not considered a performance hit.
        Try
            ' When the timer is already running, the call falls through and runs state nSeq
            ' straight away, so StopPlayback during a stop runs Stop at once and again on the next
            ' tick.
            If mTmrStopPlayback.Enabled = False Then ''First time execution.
                mTmrStopPlayback.Enabled = True
                ''Set the state machine variables appropriately
                Exit Sub
            End If

            If Not Me.VelnerioPlaybackInteropCtrl Is Nothing Then
                If nSeq = 0 Then
                    Me.VelnerioPlaybackInteropCtrl.Stop()
                End If
                If nSeq = 1 Then
                    Me.VelnerioPlaybackInteropCtrl.ClearVideoDisplay()
                End If
                If nSeq = 2 Then
                    Me.VelnerioPlaybackInteropCtrl.Exit()
                End If
            End If
        Catch ex As Exception
            CommonLib.logError(ModuleName, AppStartupPath, "StopPlaybackStates", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread, as the timer has no synchronising object. It runs the state
    ''' and advances it, and stops the timer after running state 2.
    ''' </summary>
    Private Sub mTmrStopPlayback_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mTmrStopPlayback.Elapsed
        StopPlaybackStates(mNEvtStateSeqStopPlayback)
        ' With the limit at 2, the ticks run states 0, 1 and 2, and the third tick stops the
        ' timer.
        If mNEvtStateSeqStopPlayback < kMaxStopPlaybackStates Then
            mNEvtStateSeqStopPlayback += 1
        Else
            mTmrStopPlayback.Stop()
        End If
    End Sub

    ''' <summary>
    ''' Passes the player's pane selection on as OnPaneSelected.
    ''' </summary>
    Private Sub VelnerioPlaybackInteropCtrl_OnPaneSelect(ByVal sender As Object, ByVal e As AxNVRPLAYERUILib._IVelnerioPlayerUIEvents_OnPaneSelectEvent) Handles VelnerioPlaybackInteropCtrl.OnPaneSelect
        RaiseEvent OnPaneSelected(e.sCamera, e.sPane)
    End Sub

    Private Sub VelnerioPlaybackInteropCtrl_OnPlayerInitialized(ByVal sender As Object, ByVal e As System.EventArgs) Handles VelnerioPlaybackInteropCtrl.OnPlayerInitialized
        Debug.WriteLine("Initialized")
    End Sub

    ''' <summary>
    ''' Called for every displayed frame. It raises OnFinishedPlayingSecond, updates the status
    ''' text, and detects the boundary frames where the next track (forward) or previous track
    ''' (reverse) must start.
    ''' </summary>
    Private Sub VelnerioPlaybackInteropCtrl_OnFrameDetails(ByVal sender As System.Object, ByVal e As AxNVRPLAYERUILib._IVelnerioPlayerUIEvents_OnFrameDetailsEvent) Handles VelnerioPlaybackInteropCtrl.OnFrameDetails        
        ''Handles next clip playback activity when we approach end of current clip being played back
        Dim dtFrameTime As DateTime
        Dim dtFrameTimeStr As String
        Try
            ''Read this article for day light savings 
            ''http://www.devx.com/dotnet/Article/29852
            ''to see how to convert day light savings time before implementing this.** 
            dtFrameTime = (e.dtFrameTime.Add(mdtNvrPlayerUIOffset))
            If Me.mlNvrTimeOffset <> 0 Then
                dtFrameTime = dtFrameTime.AddTicks(mlNvrTimeOffset)
            End If
            dtFrameTimeStr = dtFrameTime.ToString
            ' Raised on every frame, whatever RaiseOnFinishedPlayingSecond holds.
            RaiseEvent OnFinishedPlayingSecond(dtFrameTime, Me.msFileName)

            ' Paused takes precedence over the direction when the status text is chosen.
            If mbIsPaused Then
                SetStatusText(Me.mstrCamName & " - Paused: " & dtFrameTimeStr & "-" & e.byHundredths)
            ElseIf mPLAY_DIR_FWD Then
                SetStatusText(Me.mstrCamName & " - Playing back: " & dtFrameTimeStr)
            Else
                SetStatusText(Me.mstrCamName & " - Reverse: " & dtFrameTimeStr)
            End If

            ' A frame shown means playback has moved on from a stop at the end of the last track.
            mbAwaitingNextTrack = False
            ' Forward boundary: the frame is within one speed factor of the last frame, or its
            ' time equals the clip end. With 300 frames and a speed factor of 4, frames 296 and
            ' above match. VB Or evaluates both sides.
            If (e.nFrame >= e.nNumFrames - e.nSpeedFactor Or DateTime.Compare(mClipEndTime, e.dtFrameTime) = 0) And mPLAY_DIR_FWD Then
                ' The flag keeps repeated boundary frames of the same file from starting more than
                ' one track.
                If mbRaisedEndofFileEvent.Equals(False) Then
                    SyncLock mLockObject
                        ''we are no longer going to send new frame data
                        ''So prepare the UI to start accumulating new frame data.
                        ''This control will start working again only after sending data again
                        ''Hence, We will not get a frame details event and onfinishedplaying event.
                        ''This code will not be executed again till a new frame data is received from the next file.
                        ''There should not be a potential race condition here.
                        Me.VelnerioPlaybackInteropCtrl.Stop()
                        Debug.WriteLine("Fwd Playback Stopped: " & dtFrameTime.ToString)
                        ' At 2X or faster, the thread sleeps 200 ms after stopping, before the
                        ' event is raised.
                        If SPEED >= 2 Then
                            System.Threading.Thread.Sleep(200)
                        End If
                        RaiseEvent OnClipEndReached(mClipEndTime, Me.msFileName)
                        If mPLAY_DIR_FWD Then
                            ' The next track is started only when one exists. On the last track
                            ' the player stays stopped until the next downloaded file is added.
                            If mPlayList.GetNextTrackPos <> -1 And mPlayList.GetNextTrackPos() <= mPlayList.GetNumTracks - 1 Then
                                mPlayList.PlayNextTrack()
                                mbRaisedEndofFileEvent = True
                            Else
                                ' Set after the unconditional clear above, so a boundary frame on
                                ' the last track leaves the control waiting for
                                ' OnFileDownloadedToDisk.
                                mbAwaitingNextTrack = True
                            End If
                        End If
                    End SyncLock
                End If
            ElseIf (e.nFrame <= e.nSpeedFactor Or DateTime.Compare(mClipStartTime, e.dtFrameTime) = 0) And mPLAY_DIR_FWD.Equals(False) Then
                ' Reverse boundary: the frame is within one speed factor of the first frame, or
                ' its time equals mClipStartTime, which StartPlayFromTime may have moved.
                If mbRaisedEndofFileEvent.Equals(False) Then

                    SyncLock mLockObject
                        ' Reverse handling runs only with a negative speed, and exits the player
                        ' as well as stopping it.
                        If SPEED < 0 Then ''This condition should always be true
                            ''we are no longer going to send new frame data
                            ''So prepare the UI to start accumulating new frame data.
                            ''This control will start working again only after sending data again
                            ''Hence, We will not get a frame details event and onfinishedplaying event.
                            ''This code will not be executed again till a new frame data is received from the next file.
                            ''There should not be a potential race condition here.
                            Me.VelnerioPlaybackInteropCtrl.Stop()
                            Me.VelnerioPlaybackInteropCtrl.Exit()
                            Debug.WriteLine("Rev Playback Stopped: " & dtFrameTime.ToString)
                            ' At -2X or faster, the thread sleeps 200 ms after stopping, before
                            ' the event is raised.
                            If SPEED <= -2 Then
                                System.Threading.Thread.Sleep(200)
                            End If
                            RaiseEvent OnCursorAtClipBeginning(mClipStartTime, Me.msFileName)
                            If Not mPLAY_DIR_FWD Then  ''This condition should always be made true
                                ' When there is no previous track, the player stays stopped and
                                ' the flag stays clear.
                                If mPlayList.GetPreviousTrackPos <> -1 Then
                                    ''We successfully seeked to the previous entry
                                    mPlayList.PlayPreviousTrack()
                                    Debug.WriteLine("PlayPreviousTrack: " & dtFrameTime.ToString)
                                    mbRaisedEndofFileEvent = True
                                End If
                            End If
                        End If
                    End SyncLock
                End If
            ElseIf mbRaisedEndofFileEvent Then
                ' The first frame away from a boundary rearms the boundary handling for the file
                ' now playing.
                Debug.WriteLine("OnPlayPosition: " & dtFrameTime.ToString)
                mbRaisedEndofFileEvent = False
            End If
        Catch ex As Exception
            ' Any failure here stops the player and shows a message box on the calling thread.
            Me.VelnerioPlaybackInteropCtrl.Stop()
            MessageBox.Show("Error occured while playing next video clip: " & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' nSeq is not used. A zero speed becomes -1 and a positive one is negated, so the file always
    ''' starts in reverse; a speed already negative is kept.
    ''' </summary>
    Private Sub PlayClipReverseFromEnd(ByVal nSeq As Integer)
        Try
            If SPEED = 0 Then
                SPEED = -1  ''Set the playback speed to be normal speed when non-zero is not specified.** 
            ElseIf SPEED > 0 Then
                SPEED = -SPEED
            End If
            ' Same start call as forward playback; only the sign of SPEED differs.
            Me.VelnerioPlaybackInteropCtrl.PlayFileAtSpeed(Me.msFileName, SPEED, 1000)
            Debug.WriteLine("PlayFileAtSpeed: " & SPEED.ToString)
            Me.VelnerioPlaybackInteropCtrl.EnableControls = 0
        Catch ex As Exception
            MessageBox.Show("Error occured while playing video clip: " & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    Public Sub ShowImageTools()
        Try
            VelnerioPlaybackInteropCtrl.ShowImageTools()
        Catch ex As Exception
            MessageBox.Show("Error displaying ACC tools, please try again", "Tools Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Copies another playlist's tracks into this control's playlist, wrapping each one as an
    ''' ACCPlayListItem bound to this control and giving it the start time parsed from its name.
    ''' </summary>
    Public Sub SetPlayList(ByVal oPlayList As VxPlayListLib.VxPlayList)
        Me.VelnerioPlaybackInteropCtrl.Visible = True
        ' The existing playlist is cleared and reused rather than replaced.
        If mPlayList Is Nothing Then
            mPlayList = New VxPlayListLib.VxPlayList
        Else
            mPlayList.ClearPlayList()
        End If

        Dim nTrack As Integer
        Dim oTmpPlayListItm As VxPlayListLib.VxPlayListItem
        Dim oPlayListItem As ACCPlayListItem

        ' An empty source playlist leaves this playlist empty.
        For nTrack = 0 To oPlayList.GetNumTracks - 1
            oTmpPlayListItm = oPlayList(nTrack)
            oPlayListItem = New ACCPlayListItem(oTmpPlayListItm.GetPlaylistItemName, _
                                          oTmpPlayListItm.GetPlaylistItemURL, _
                                          oTmpPlayListItm.GetPlaylistItemInfo, Me)
            ' A name that doesn't parse gives the track mSearchStartDateTime as its start time.
            oPlayListItem.TrackStartTime = getStartTimeFromFileName(oTmpPlayListItm.GetPlaylistItemName)
            ''Add the track to the Playlist.*
            mPlayList.AddTrack(oPlayListItem)
        Next
    End Sub

#Region "AMC Downloader Interface"

    ''' <summary>
    ''' Every downloader error is logged; a timeout with no tracks yet also shows that no video was
    ''' found.
    ''' </summary>
    Private Sub ACCDownloader_OnErrorOccured(ByVal ex As System.Exception, ByVal errMsg As String) Handles ACCDownloader.OnErrorOccured
        CommonLib.logError(ModuleName, AppStartupPath, "OnErrorOccured", ex)
        If errMsg.Contains("Timeout") Then
            If mPlayList.Count <= 0 Then
                SetStatusText(mstrCamName & "-No video found")
            End If
        End If
    End Sub


    Public Delegate Sub SetStatusTextDelegate(ByVal sStatusTxt As String)
    Public Sub SetStatusText(ByVal sStatusTxt As String)
        ' Downloader and timer callbacks can arrive off the UI thread, so the call is re-run on
        ' the UI thread through a synchronous Invoke before the label is set.
        If Me.InvokeRequired Then
            Dim args(0) As Object
            args(0) = sStatusTxt
            Me.Invoke(New SetStatusTextDelegate(AddressOf SetStatusText), args)
        Else
            Me.lblTime.Text = sStatusTxt
        End If
    End Sub

    ''This notification occurs every time a file if downloaded. If so, start streaming the next file through the VELNERIO player control as soon as the file is created on the disk
    Private Sub ACCDownloader_OnFileDownloadedToDisk(ByVal sender As Object, ByVal fullFilePathStr As String) Handles ACCDownloader.OnFileDownloadedToDisk
        Try
            If String.Compare(prevDownloadedFileName, fullFilePathStr) = 0 Then
                Exit Sub
            End If
            prevDownloadedFileName = fullFilePathStr
            Dim oPlayListItem As ACCPlayListItem

            ' The full path serves as the item's name, URL and info alike.
            oPlayListItem = New ACCPlayListItem(fullFilePathStr, fullFilePathStr, fullFilePathStr, Me)
            oPlayListItem.TrackStartTime = getStartTimeFromFileName(fullFilePathStr)
            mPlayList.AddTrack(oPlayListItem)
            ' The first downloaded file starts playback when no track is current; later files are
            ' queued, or started if forward playback stopped at the end of the last track.
            If mPlayList.GetCurrentTrackPos = -1 Then
                ' PlayNextTrack makes the new track current, so later downloads are only queued.
                Me.mPlayList.PlayNextTrack()
            ElseIf mbAwaitingNextTrack AndAlso mPLAY_DIR_FWD AndAlso Not mbIsPaused Then
                ' Cleared before the track starts, so a second download arriving now is only
                ' queued.
                mbAwaitingNextTrack = False
                Me.mPlayList.PlayNextTrack()
            End If
        Catch ex As Exception
            CommonLib.logError(ModuleName, AppStartupPath, "OnFileDownloadedToDisk", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Nothing is done when the download completes; playback moves on only through frame events and
    ''' new files.
    ''' </summary>
    Private Sub ACCDownloader_OnDownloadComplete(ByVal sender As Object, ByVal vzIP As String, ByVal camIndex As String) Handles ACCDownloader.OnDownloadComplete

    End Sub

#End Region


#Region "VelnerioPlaybackInteropCtrl Events"
    ''' <summary>
    ''' Passes the player's camera drop on with this control as the sender.
    ''' </summary>
    Private Sub VelnerioPlaybackInteropCtrl_OnDropCamera(ByVal sender As Object, ByVal e As AxNVRPLAYERUILib._IVelnerioPlayerUIEvents_OnDropCameraEvent) Handles VelnerioPlaybackInteropCtrl.OnDropCamera
        RaiseEvent OnVelnerioVideoPlaybackUIDragDropped(Me, e)
    End Sub

    ''' <summary>
    ''' Position events are ignored; boundary handling relies on OnFrameDetails.
    ''' </summary>
    Private Sub VelnerioPlaybackInteropCtrl_OnVDBPlayPostion(ByVal sender As Object, ByVal e As AxNVRPLAYERUILib._IVelnerioPlayerUIEvents_OnVDBPlayPostionEvent) Handles VelnerioPlaybackInteropCtrl.OnVDBPlayPostion

    End Sub

#End Region

    ''' <summary>
    ''' Fills the control with the player and gives the player this control's position and size.
    ''' </summary>
    Public Sub ResizeComponents()
        Me.VelnerioPlaybackInteropCtrl.Anchor = AnchorStyles.None
        Me.VelnerioPlaybackInteropCtrl.Dock = DockStyle.Fill
        Me.VelnerioPlaybackInteropCtrl.SetWindowPosition(Me.Left, Me.Top, Me.Width, Me.Height)
        VelnerioPlaybackInteropCtrl.Resize()
    End Sub
    ''' <summary>
    ''' Opens or creates the subkey under the current user.
    ''' </summary>
    Private Function Create_CURegSubKey(ByVal strSubKey As String) As RegistryKey
        Return Registry.CurrentUser.CreateSubKey(strSubKey)
    End Function

    ''' <summary>
    ''' Read-only open; returns Nothing when the subkey doesn't exist.
    ''' </summary>
    Private Function Open_CURegSubKey(ByVal strSubKey As String) As RegistryKey
        Return Registry.CurrentUser.OpenSubKey(strSubKey)
    End Function

    ''' <summary>
    ''' Throws when the subkey has subkeys of its own or doesn't exist.
    ''' </summary>
    Private Sub Delete_CURegSubKey(ByVal strSubKey As String)
        Registry.CurrentUser.DeleteSubKey(strSubKey)
    End Sub

    ''' <summary>
    ''' Parses a start time from a name of the form prefix-YYYY-MM-DD-HH_MM_SS, extension included;
    ''' any other shape, or a parse error, returns mSearchStartDateTime.
    ''' </summary>
    Private Function getStartTimeFromFileName(ByVal FileName As String) As DateTime
        Dim dtStartTime As DateTime = mSearchStartDateTime
        Try
            ' The four TrimEnd calls strip trailing 4, p, m and dot characters in that order,
            ' which removes an .mp4 ending before the name is split.
            Dim oFileInfo As FileInfo = New FileInfo(FileName.TrimEnd("4").TrimEnd("p").TrimEnd("m").TrimEnd("."))
            ' Exactly five dash-separated parts are needed: parts 1 to 3 give year, month and day,
            ' and part 4 holds the time.
            Dim nameArr() As String = oFileInfo.Name.Split("-")
            If Not nameArr Is Nothing Then
                If nameArr.Length.Equals(5) Then
                    Dim timeArr() As String = nameArr(4).Split("_")

                    If Not timeArr Is Nothing Then
                        If timeArr.Length.Equals(3) Then
                            ' Part 4 must split into exactly three underscore-separated fields for
                            ' hour, minute and second; an out-of-range value throws, and the
                            ' exception is logged.
                            dtStartTime = New DateTime(Integer.Parse(nameArr(1)), Integer.Parse(nameArr(2)), Integer.Parse(nameArr(3)), Integer.Parse(timeArr(0)), Integer.Parse(timeArr(1)), Integer.Parse(timeArr(2)))
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            CommonLib.logError(ModuleName, "getStartTimeFromFileName", ex)
        End Try
        Return dtStartTime

    End Function
End Class
