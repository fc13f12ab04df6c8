Option Strict Off
Option Explicit On
Module sysFunctions
	Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
	Public Declare Function GetLocaleInfo Lib "kernel32"  Alias "GetLocaleInfoA"(ByVal Locale As Integer, ByVal LCType As Integer, ByVal lpLCData As String, ByVal cchData As Integer) As Integer
	Public Declare Function GetSystemDefaultLangID Lib "kernel32" () As Short
	Public Declare Function VerLanguageName Lib "kernel32"  Alias "VerLanguageNameA"(ByVal wLang As Integer, ByVal szLang As String, ByVal nSize As Integer) As Integer

	' General 'system' related helper routines and constants
	'------------------------------------------------------------------
	' Win32 Locale constants

	Private Const LOCALE_USER_DEFAULT As Integer = &H400
	Public Const LOCALE_SLANGUAGE As Integer = 2

	Public Const LOCALE_SENGLANGUAGE As Integer = &H1001 ' english name of language  
	Public Const LOCALE_SNATIVELANGNAME As Short = 4 ' native name of language  
	Public Const LOCALE_SENGCOUNTRY As Integer = &H1002 ' english name of country  
	Public Const LOCALE_SNATIVECTRYNAME As Short = 8 ' native name of country 

	''' <summary>
	''' lLocaleNum is an LCTYPE such as LOCALE_SENGLANGUAGE, not a locale ID, and the locale queried
	''' is always the user default. Returns Nothing when the call fails.
	''' </summary>
	Public Function GetLocaleString(ByVal lLocaleNum As Integer) As String
		' general helper function to return a string given the
		' locale ID
		Dim lBufLen As String, lRetVal As Integer, sBuf As String
		
        lBufLen = 256
        sBuf = New String(Chr(0), CShort(lBufLen))
        lRetVal = GetLocaleInfo(LOCALE_USER_DEFAULT, lLocaleNum, sBuf, CInt(lBufLen))
        ' The returned count includes the terminating null, hence minus one, e.g. "German" returns
        ' 7 and yields 6 characters.
        If lRetVal > 0 Then GetLocaleString = Left$(sBuf, lRetVal - 1)
    End Function
End Module
