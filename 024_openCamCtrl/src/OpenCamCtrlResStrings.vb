''' <summary>
''' Holds the program's shared text-lookup numbers. It has fifteen string indices, from 101 to 115,
''' which all fit inside a 100-wide block. It has five language offsets spaced 100 apart, and their
''' order is not alphabetical: German is 100 and English 200. It has the display names of the five
''' languages. CURR_OFFSET is the only mutable member, a public field that any code can read or set.
''' </summary>
Module OpenCamCtrlResStrings

    Public CURR_OFFSET As Int16

    Public Const INDEX_REC As Int16 = 101
    Public Const INDEX_ERR As Int16 = 102
    Public Const INDEX_DESC As Int16 = 103
    Public Const INDEX_SRC As Int16 = 104
    Public Const INDEX_OFF As Int16 = 105
    Public Const INDEX_ON As Int16 = 106
    Public Const INDEX_MD As Int16 = 107
    Public Const INDEX_L As Int16 = 108
    Public Const INDEX_Z As Int16 = 109
    Public Const INDEX_ON_VZ As Int16 = 110
    Public Const INDEX_ALERT_TOOLTIP As Int16 = 111
    Public Const UNABLE_TO_START_WEB_BROWSER As Int16 = 112
    Public Const ALERT_TIME_TOOLTIP As Int16 = 113
    Public Const SEARCH_PLAYBACK_RESULTS As Int16 = 114
    Public Const INDEX_ENHANCED_MD As Int16 = 115

    Public Const ENGLISH_OFFSET As Int16 = 200
    Public Const GERMAN_OFFSET As Int16 = 100
    Public Const ITALIAN_OFFSET As Int16 = 300
    Public Const FRENCH_OFFSET As Int16 = 400
    Public Const SPANISH_OFFSET As Int16 = 500

    Public Const ENGLISH_LANG_STR As String = "English"
    Public Const GERMAN_LANG_STR As String = "German"
    Public Const SPANISH_LANG_STR As String = "Spanish"
    Public Const ITALIAN_LANG_STR As String = "Italian"
    Public Const FRENCH_LANG_STR As String = "French"

End Module
