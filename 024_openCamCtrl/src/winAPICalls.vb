Module winAPICalls

#Region "Public Constants"
	Public Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
	Public Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
	Public Declare Function DefWindowProc Lib "user32" Alias "DefWindowProcA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
	Public Declare Function CallWindowProc Lib "user32" Alias "CallWindowProcA" (ByVal lpPrevWndFunc As Integer, ByVal hwnd As Integer, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
	Public Declare Function GetProp Lib "user32" Alias "GetPropA" (ByVal hwnd As Integer, ByVal lpString As String) As Integer
	Public Declare Function SetProp Lib "user32" Alias "SetPropA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal hData As Integer) As Integer
	Public Declare Function RemoveProp Lib "user32" Alias "RemovePropA" (ByVal hwnd As Integer, ByVal lpString As String) As Integer

	Public Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer
	''' <summary>
	''' A negative result (high bit set) means the key is down.
	''' </summary>
	Public Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Short

	Public Declare Sub mouse_event Lib "user32" (ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal cButtons As Integer, ByVal dwExtraInfo As Integer)
	Public Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Short

	Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

	'GetLocaleInfo API declaration
	Public Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale As Integer, ByVal LCType As Integer, ByVal lpLCData As String, ByVal cchData As Integer) As Integer

	'GetSystemDefaultLangID API declaration
	Public Declare Function GetSystemDefaultLangID Lib "kernel32" () As Short

	Public Declare Function VerLanguageName Lib "kernel32" _
	   Alias "VerLanguageNameA" ( _
	   ByVal wLang As Integer, _
	   ByVal szLang As String, _
	   ByVal nSize As Integer) As Integer

	Private Const LOCALE_USER_DEFAULT As Integer = 1024
	Public Const LOCALE_SENGCOUNTRY As Integer = &H1002
	Public Const LOCALE_SENGLANGUAGE As Integer = &H1001
	Public Const LOCALE_SLANGUAGE As Integer = &H2
	Public Const LOCALE_SNATIVECTRYNAME As Short = &H8S
	Public Const LOCALE_SNATIVELANGNAME As Short = &H4S


	Public Const MOUSEEVENTF_LEFTDOWN As Short = &H2S 'left button down
	Public Const MOUSEEVENTF_LEFTUP As Short = &H4S 'left button up
	Public Const MOUSEEVENTF_MIDDLEDOWN As Short = &H20S 'middle button down
	Public Const MOUSEEVENTF_MIDDLEUP As Short = &H40S 'middle button up
	Public Const MOUSEEVENTF_MOVE As Short = &H1S 'mouse move
	Public Const MOUSEEVENTF_ABSOLUTE As Integer = &H8000 'absolute move
	Public Const MOUSEEVENTF_RIGHTDOWN As Short = &H8S 'right button down
	Public Const MOUSEEVENTF_RIGHTUP As Short = &H10S 'right button up
	Public Const VK_LBUTTON As Short = &H1S

	Public Const VK_RBUTTON As Short = &H2S

#End Region

	''' <summary>
	''' Gets the string specified from the current culture
	''' info
	''' </summary>
	''' <param name="lLocaleNum">Of type long specifying the locale
	''' message required. One of the constant values </param>
	''' <returns>The locale value required as a string</returns>
	''' <remarks></remarks>
	Public Function GetLocaleString(ByVal lLocaleNum As Integer) As String

		Dim lBuffLen As Integer
		Dim lRtnCode As Integer
		Dim sLocaleBuff As String

		lBuffLen = 256

		' The buffer is prefilled with lBuffLen nulls so the API has that many characters to write
		' into.
		sLocaleBuff = New String(vbNullChar, lBuffLen)
		lRtnCode = GetLocaleInfo(LOCALE_USER_DEFAULT, _
								 lLocaleNum, _
								 sLocaleBuff, _
								 lBuffLen)

		If lRtnCode > 0 Then
			' The returned count includes the terminating null, so one is dropped; zero means the
			' call failed and gives an empty string.
			GetLocaleString = Left(sLocaleBuff, lRtnCode - 1)
		Else
			GetLocaleString = ""
		End If

	End Function

	'Code from win baseTypes.h
	'#define HIWORD(l)           ((WORD)(((DWORD)(l) >> 16) & 0xFFFF))
	'#define LOWORD(l)           ((WORD)(l))

	Public Function HiWord(ByRef dw As Integer) As Short
		Dim wHiWord As Short 'defined as WORD so it is unsigned 16 bits

		If (dw And &H80000000) <> 0 Then
			wHiWord = dw >> 16
		Else
			wHiWord = dw >> 16
		End If

		' The Integer shift is arithmetic and keeps the sign, so the result always fits in a
		' Short; &HFFFE0000 gives -2.
		Return wHiWord

	End Function

	'Lowword, we typically know it is positive and do DWORD = LoWord (..) case.
	'Rare cases might be with Integer result.
	Public Function LoWord(ByRef dw As Integer) As Short
		Dim wLoWord As Short 'defined as WORD so it is unsigned 16 bits

		If (dw And &H8000) <> 0 Then
			' Bit 15 is set, so the Short is built from &H8000S and the low 15 bits rather than
			' converting a value above 32767; &H1234ABCD gives -21555, the signed form of &HABCD.
			wLoWord = &H8000S Or (dw And &H7FFFS)
		Else
			' Bit 15 is clear here, so the masked value is at most &H7FFF and always fits in a
			' Short.
			wLoWord = dw And &HFFFF
		End If

		Return wLoWord
	End Function

	Public Const WM_MOUSEWHEEL As Short = &H20AS
	''' <summary>
	''' The wheel delta in the high word of wParam comes in multiples of this; -240 is two detents
	''' toward the user.
	''' </summary>
	Public Const WHEEL_DELTA As Short = 120 '/* Value for rolling one detent */
	Public Const SM_MOUSEWHEELPRESENT As Short = 75

	''' <summary>
	''' SetWindowLong with this index swaps the window procedure; keep the returned value to pass to
	''' CallWindowProc.
	''' </summary>
	Public Const GWL_WNDPROC As Short = -4

	'virtual keys
	Public Const VK_SHIFT As Short = &H10S 'SHIFT key
	Public Const VK_CONTROL As Short = &H11S 'CONTROL key

End Module
