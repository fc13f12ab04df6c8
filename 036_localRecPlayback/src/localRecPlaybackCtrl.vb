' Declares a playback user control's designer-created child controls, its public events, and the
' instance fields for search and playback state, such as the date and time range, frame counters,
' play direction, result collections, playlist and player mode. The constructor builds the
' designer controls before UserControl_Initialize runs. Dispose raises the stop-search flag before
' it releases any components. Option Strict Off permits late binding and implicit conversions.
Option Strict Off
Option Explicit On

Imports Mivibex.VxPlayListLib
Imports System.IO

<System.Runtime.InteropServices.ProgId("localRecPlaybackCtrl_NET.localRecPlaybackCtrl")> _
Partial Public Class localRecPlaybackCtrl

    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets any Handles clause on a method attach to this field's events, and assigning
    ''' a new object to the field moves those handlers to it.
    ''' </summary>
    Friend WithEvents jpegVideo_Picture1 As System.Windows.Forms.PictureBox
    Friend WithEvents framesPerSec_Timer As System.Windows.Forms.Timer
    Friend WithEvents startDate_Lbl As System.Windows.Forms.Label
    Friend WithEvents startTime_Lbl As System.Windows.Forms.Label
    Friend WithEvents frameRate_Lbl As System.Windows.Forms.Label
    Friend WithEvents playbackSpeed_FPS_Lbl As System.Windows.Forms.Label
    Friend WithEvents timeStamp_Txt As System.Windows.Forms.Label
    Friend WithEvents image_print As System.Drawing.Printing.PrintDocument
    Friend WithEvents startDate_DT As System.Windows.Forms.DateTimePicker
    Friend WithEvents startTime_DT As System.Windows.Forms.DateTimePicker
    Friend WithEvents endDate_DT As System.Windows.Forms.DateTimePicker
    Friend WithEvents endTime_DT As System.Windows.Forms.DateTimePicker
    Friend WithEvents frameRate_Slider As System.Windows.Forms.TrackBar
    Friend WithEvents frames_Slider As System.Windows.Forms.TrackBar
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelFill As System.Windows.Forms.Panel
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents endDate_Lbl As System.Windows.Forms.Label
    Friend WithEvents endTime_Lbl As System.Windows.Forms.Label
    Friend WithEvents zbtnSearch As ZButton.ZButton
    Friend WithEvents zbtnStopSearch As ZButton.ZButton
    Friend WithEvents zbtnPlay As ZButton.ZButton
    Friend WithEvents zbtnPause As ZButton.ZButton
    Friend WithEvents zbtnRewind As ZButton.ZButton
    Friend WithEvents zbtnForward As ZButton.ZButton
    Friend WithEvents zbtnClearPicture As ZButton.ZButton
    Friend WithEvents zbtnPrint As ZButton.ZButton
    Friend WithEvents zbtnSnapshot As ZButton.ZButton
    Friend WithEvents PanelRight As System.Windows.Forms.Panel
    Friend WithEvents comboZoom As System.Windows.Forms.ComboBox
    Friend WithEvents lblImgPosition As System.Windows.Forms.Label

    ''' <summary>
    ''' Each event uses its own named delegate type, so a handler's signature must match that
    ''' delegate.
    ''' </summary>
    Public Event CAMERA_INDEXChange As CAMERA_INDEXChangeEventHandler
    Public Event BackColorChange As BackColorChangeEventHandler
    Public Event VZ_NAMEChange As VZ_NAMEChangeEventHandler
    Public Event VZ_MAC_ADDRESSChange As VZ_MAC_ADDRESSChangeEventHandler
    Public Event INITIAL_FRAMES_PER_SECChange As INITIAL_FRAMES_PER_SECChangeEventHandler
    Public Event ImageInClipboard As ImageInClipboardEventHandler
    Public Event cpToClipBtnClick As cpToClipBtnClickEventHandler
    Public Event VIDEO_PATHChange As VIDEO_PATHChangeEventHandler
    Public Event LocalRecPlayback_DragDropped As LocalRecPlayback_DragDroppedEventHandler

    ''' <summary>
    ''' This is a field initializer, so a COM Scripting FileSystemObject is created for every
    ''' instance before the constructor body runs.
    ''' </summary>
    Dim fs As Scripting.FileSystemObject = New Scripting.FileSystemObjectClass

    Dim STARTTIME_SECS As String

    Dim ENDTIME_SECS As String

    ''' <summary>
    ''' This has no As clause, so with Option Strict Off it is typed Object.
    ''' </summary>
    Dim STARTDATE_YEAR
    Dim STARTDATE_DAY As String

    Dim ENDDATE_YEAR
    Dim ENDDATE_DAY As String

    'Multiply FRAME_RATE by this factor to allow for 
    'a SLOW DOWN in playback
    Const kSleepFactor As Integer = 250
    Const kMultiplyFactor As Integer = 7

    ''' <summary>
    ''' These are wildcard patterns. The MPEG and ACC patterns are the same string, so they match
    ''' the same files.
    ''' </summary>
    Const ksMJPEGFileExt As String = "*.jpg"
    Const ksMPEGFileExt As String = "*.mp4"
    Const ksACCFileExt As String = "*.mp4"

    Const kImgSizeBytesIndex As Integer = 16

    'Used to re-size each cell in the grid
    Public Xtwips As Short
    Public Ytwips As Short
    Public Xpixels As Short
    Public Ypixels As Short
    Dim RePosCtrl As Boolean

    Dim DoResize As Boolean

    ''' <summary>
    ''' Like SEARCH_START_TIME, this has no As clause and is therefore Object, while its end
    ''' counterparts are typed Date.
    ''' </summary>
    Dim SEARCH_START_DATE
    Dim SEARCH_END_DATE As Date
    Dim SEARCH_START_TIME
    Dim SEARCH_END_TIME As Date
    Dim VIDEO_RECORDING_PATH As String
    Dim CAM_INDEX As String
    Dim VZ_MAC_ADDR As String
    Dim VZ_NAME_STR As String
    ''' <summary>
    ''' This has no As clause, so it is Object, and it compares against the Short folder-type
    ''' constants only through implicit conversion.
    ''' </summary>
    Dim CURRENT_FOLDER_TYPE

    Const CONTAINER_FOLDER_TYPE As Short = 0
    Const VZREC_FOLDER_TYPE As Short = 1
    Const BLANK_IMAGE As String = "blank.jpg"
    Const HYPHEN_CHAR As String = "-"
    Const BACKSLASH_CHAR As String = "\"
    Const UNDERSCORE_CHAR As String = "_"

    Dim CAM_TXT As String

    Dim VZR_CONTAINER_FOLDER As String
    Dim VZR_REC_STR As String

    Dim IS_ISO_MODE As Boolean

    'TRUE if we're searching a path/folder for video 
    'to playback
    Dim mSearchInProgress As Boolean

    'TRUE if we're currently playing back video in 
    'at least ONE cell in the Grid.
    Dim mPlayVideoInProgress As Boolean

    Dim buildVidThread As System.Threading.Thread

    ''' <summary>
    ''' These give names to the two Boolean values.
    ''' </summary>
    Const IS_SEARCHING As Boolean = True
    Const IS_NOT_SEARCHING As Boolean = False

    ''' <summary>
    ''' These are ordered codes from 1 for seconds up to 5 for months.
    ''' </summary>
    Const DATE_DIFF_SECS As Short = 1
    Const DATE_DIFF_MINS As Short = 2
    Const DATE_DIFF_HOURS As Short = 3
    Const DATE_DIFF_DAYS As Short = 4
    Const DATE_DIFF_MONTHS As Short = 5

    Const INIT_FPS As Short = 1
    ''' <summary>
    ''' The two direction values differ only in sign, +1 and -1, and PLAY_DIR holds one of them.
    ''' </summary>
    Const DIR_FWD As Short = 1
    Const DIR_BACK As Short = -1

    Dim STOPSEARCH_PRESSED As Boolean
    Dim SEARCH_COMPLETE As Boolean
    Dim PRE_SEARCH_COMPLETE As Boolean
    Dim RECORDINGS_FOUND As Boolean

    ''' <summary>
    ''' This starts at 0 as a Short, which is separate from the INIT_FPS constant of 1.
    ''' </summary>
    Dim FRAMES_PER_SEC As Short
    Dim PAUSE_PRESSED As Boolean

    Dim PLAY_DIR As Short
    Dim START_FRAME As Integer
    Dim STOP_FRAME As Integer

    Private mIsContainerModeSet As Boolean

    Dim SEARCH_RESULTS_COLLECTION As Collection
    Dim PRE_SEARCH_COLLECTION As Collection

    Dim FRAME_COUNT As Integer
    Dim SECONDS_COUNT As Integer

    ''' <summary>
    ''' These are consecutive indices 0 to 2, named for center, stretch and zoom display.
    ''' </summary>
    Const mkCenterIndex As Integer = 0
    Const mkStretchIndex As Integer = 1
    Const mkZoomIndex As Integer = 2

    ''' <summary>
    ''' This is Nothing until something assigns it.
    ''' </summary>
    Dim mPlayList As Mivibex.VxPlayListLib.VxPlayList
    ''' <summary>
    ''' The player mode defaults to MJPEG_Player until it is changed.
    ''' </summary>
    Private mCurrPlayerMode As ePlayerMode = ePlayerMode.MJPEG_Player

    Private mPlaybackViewerTypeSet As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' This runs after InitializeComponent so that all designer child controls already exist.
        UserControl_Initialize()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' The flag is set on every dispose path, whether Disposing is True or False, and before
        ' anything is released.
        STOPSEARCH_PRESSED = True

        ' Components are released only on an explicit dispose. When Disposing is False, they are
        ' left untouched.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base dispose runs in both cases.
        MyBase.Dispose(Disposing)
    End Sub

End Class
