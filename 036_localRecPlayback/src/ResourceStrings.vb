Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Module ResourceStrings
    '*** Towards localization of VideoXpert client components, some
    '*** strings need to be externalized. In this amodule we have
	' strings providing text for

    'loopup OFFSET constants
    Friend CURR_OFFSET As Short '0, 100, 200 etc depending on current language

    ''' <summary>
    ''' Offsets step by 100, giving each language a block of 100 text IDs. The IDs below start at
    ''' 101 and must stay under 200 to fit one block, e.g. LBL_STARTDATE 101 with GERMAN_OFFSET 100
    ''' gives 201.
    ''' </summary>
    Public Const ENGLISH_OFFSET As Short = 0
    Public Const GERMAN_OFFSET As Short = 100
    Public Const SPANISH_OFFSET As Short = 200
    Public Const ITALIAN_OFFSET As Short = 300
    Public Const FRENCH_OFFSET As Short = 400

	' NOTE: language strings returned by iteration through locale 
	' IDs are localized in the language of the OS. (Language/Country
	' names returned for German, for example, are in German on a German
	' language installation of the OS.) So the most useful way to 
	' programmatically determine language is by locale ID, not string
	' names.
    Public Const ENGLISH_LANG_STR As String = "English"
    ''' <summary>
    ''' These names are fixed English text, so they match only English-language locale names, not
    ''' the OS-localized names the note above describes.
    ''' </summary>
    Public Const GERMAN_LANG_STR As String = "German"
    Public Const SPANISH_LANG_STR As String = "Spanish"
    Public Const ITALIAN_LANG_STR As String = "Italian"
    Public Const FRENCH_LANG_STR As String = "French"
	' UI text for timer toolbox and labels
 	' For VideoXpert Client
    Public Const LBL_STARTDATE As Short = 100 + 1
    Public Const LBL_ENDDATE As Short = 100 + 2
    Public Const LBL_STARTTIME As Short = 100 + 3
    Public Const LBL_ENDTIME As Short = 100 + 4

    Public Const BTN_PLAY As Short = 100 + 5
    Public Const BTN_STOP As Short = 100 + 6
    Public Const BTN_PAUSE As Short = 100 + 7
    Public Const BTN_REV As Short = 100 + 8
    Public Const BTN_FWD As Short = 100 + 9
    Public Const LBL_SPEED As Short = 100 + 10
    Public Const TTIP_CLEAR_VIDEO_PANEL As Short = 100 + 11
    Public Const TTIP_PRINT_PIC_CONTENTS As Short = 100 + 12
    Public Const TTIP_CREATE_VIDEO_SNAPSHOT As Short = 100 + 13
    Public Const TTIP_SEARCH_FOR_VIDEO As Short = 100 + 14
    Public Const TTIP_STOP_SEARCH As Short = 100 + 15

	' other strings for VideoXpert
    Public Const CONST_CAM As Short = 100 + 16
    Public Const CONST_VZR_CTR As Short = 100 + 17

	' error messages and other general text
	Public Const ERROR_MSG As Short = 100 + 18

	' For Event Search UI
	' error statements for event search routines
    Public Const ERRMSG_START_DATE As Short = 100 + 19
    Public Const ERRMSG_START_TIME As Short = 100 + 20
    Public Const ERRMSG_DATES_INCOMPATIBLE As Short = 100 + 21
    Public Const ERRMSG_SPECIFY_SEARCH_DIR As Short = 100 + 22
    Public Const ERRMSG_NO_SEARCH_DIR As Short = 100 + 23
    Public Const ERRMSG_SELECT_CAMERA As Short = 100 + 24
    Public Const ERRMSG_NO_CAM_SELECTED As Short = 100 + 25
	Public Const ERRMSG_FOLDER_FORMAT_INCORRECT As Short = 100 + 26

	Public Const STATUS_MSG_PLEASE_WAIT As Short = 100 + 27
    Public Const STATUS_MSG_RECORDINGS_FOUND As Short = 100 + 28
    Public Const STATUS_MSG_CHECK_FILE_FORMAT As Short = 100 + 29

	Public Const STATUS_MSG_GATHERING_SEARCH_DATA As Short = 100 + 30
	Public Const STATUS_MSG_DATE As Short = 100 + 31
	Public Const STATUS_MSG_TIME As Short = 100 + 32
    Public Const CONST_VZR_REC As Short = 100 + 33

    Public Const ERRMSG_NO_RECORDINGS_FOUND As Short = 100 + 34
    Public Const ERRMSG_FOLDER_NOT_FOUND As Short = 100 + 35
	
    Public Const MSG_CHECK_FILE_FORMAT As Short = 100 + 36
End Module
