Option Strict Off
Option Explicit On

' ePlayDir of VECommonLib (an outside library): the play direction,
' whose value is also the step of the play loops (PLAY_DIR, DIR_FWD 1 and DIR_BACK -1).
Namespace Global.VECommonLib
    Public Enum ePlayDir
        eForward = 1
        eReverse = -1
    End Enum
End Namespace
