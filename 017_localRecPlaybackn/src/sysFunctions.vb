' Declares Windows API entry points for sleeping and for reading locale and language names.
' GetLocaleString wraps GetLocaleInfo so that one locale field of the current user's default
' locale comes back as a trimmed string.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Friend Module sysFunctions
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale As Integer, ByVal LCType As Integer, ByVal lpLCData As String, ByVal cchData As Integer) As Integer
    Declare Function GetSystemDefaultLangID Lib "kernel32" () As Short
    Declare Function VerLanguageName Lib "kernel32" Alias "VerLanguageNameA" (ByVal wLang As Integer, ByVal szLang As String, ByVal nSize As Integer) As Integer

    Public Const LOCALE_SLANGUAGE As Integer = &H2
    Public Const LOCALE_SENGLANGUAGE As Integer = &H1001 'english language name
    Public Const LOCALE_SENGCOUNTRY As Integer = &H1002 'english country name
    Public Const LOCALE_SNATIVELANGNAME As Short = &H4
    Public Const LOCALE_SNATIVECTRYNAME As Short = &H8
    Private Const LOCALE_USER_DEFAULT As Integer = &H400
    'retrieves language name
    Public Function GetLocaleString(ByVal lLocaleNum As Integer) As String
        Dim sTempStr As String
        Dim iReturn As Integer
        Dim LocaleLength As String
        Dim VerName As String
        LocaleLength = CStr(256)
        ' Fills a 256-character buffer with nulls for the API to write into, and passes the same
        ' length as its capacity.
        VerName = New String(Convert.ToChar(0), CShort(LocaleLength))
        iReturn = GetLocaleInfo(LOCALE_USER_DEFAULT, lLocaleNum, VerName, CInt(LocaleLength))
        ' The count includes the terminating null, so a result of 8 keeps 7 characters; zero means
        ' failure, and the function then returns Nothing.
        If iReturn > 0 Then
            ' remove the terminating character
            GetLocaleString = Left(VerName, iReturn - 1)
        End If
    End Function
End Module
