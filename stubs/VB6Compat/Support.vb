' VB6Compat: a stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6), which is
' not to be had here, holding only the members that its callers use, written from those callers:
'   024 openCamCtrl: LoadResString, LoadResPicture with LoadResConstants, PixelsToTwipsX/Y, TwipsPerPixelX/Y,
'   Format.
' A part reads its string and bitmap table as VB6 read the program's resource file: the table is the .resx
' file VB6Resources.resx beside the part's code (embedded as <RootNamespace>.VB6Resources.resources), with a
' string of id N under the key "strN" and a bitmap of id N under the key "bmpN"; LoadResString and
' LoadResPicture read the table of the assembly that calls them.
' To add members for another part: put a file of your own in this folder holding a Module with another name
' (e.g. Module Support036) and no Namespace line (the project's RootNamespace places it in
' Microsoft.VisualBasic.Compatibility.VB6), name your part at the list above, and reference
' stubs/VB6Compat/VB6Compat.vbproj from the part's project.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Reflection
Imports System.Resources
Imports System.Runtime.CompilerServices

Public Enum LoadResConstants
    ResBitmap = 0
    ResIcon = 1
    ResCursor = 2
End Enum

Public Module Support

    Private ReadOnly mTables As New Dictionary(Of Assembly, ResourceManager)

    ''' <summary>The string of this id in the calling assembly's table.</summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function LoadResString(ByVal ID As Integer) As String
        Return CStr(ResourceOf(Assembly.GetCallingAssembly(), "str" & ID))
    End Function

    ''' <summary>The bitmap of this id in the calling assembly's table (bitmaps are the only type the callers load).</summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function LoadResPicture(ByVal ID As Integer, ByVal restype As LoadResConstants) As Image
        If restype <> LoadResConstants.ResBitmap Then Throw New ArgumentException("Only bitmaps are held in the table", "restype")
        Return CType(ResourceOf(Assembly.GetCallingAssembly(), "bmp" & ID), Image)
    End Function

    Private Function ResourceOf(ByVal caller As Assembly, ByVal key As String) As Object
        Dim table As ResourceManager = Nothing
        SyncLock mTables
            If Not mTables.TryGetValue(caller, table) Then
                For Each name As String In caller.GetManifestResourceNames()
                    If name.EndsWith(".VB6Resources.resources", StringComparison.Ordinal) Then
                        table = New ResourceManager(name.Substring(0, name.Length - ".resources".Length), caller)
                    End If
                Next
                mTables(caller) = table
            End If
        End SyncLock
        Dim value As Object = Nothing
        If table IsNot Nothing Then value = table.GetObject(key)
        If value Is Nothing Then Throw New MissingManifestResourceException("Resource with identifier '" & key.Substring(3) & "' not found")
        Return value
    End Function

    ''' <summary>Twips (1/1440 inch) per screen pixel across.</summary>
    Public Function TwipsPerPixelX() As Single
        Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            Return 1440.0F / g.DpiX
        End Using
    End Function

    ''' <summary>Twips (1/1440 inch) per screen pixel down.</summary>
    Public Function TwipsPerPixelY() As Single
        Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            Return 1440.0F / g.DpiY
        End Using
    End Function

    Public Function PixelsToTwipsX(ByVal X As Double) As Double
        Return X * TwipsPerPixelX()
    End Function

    Public Function PixelsToTwipsY(ByVal Y As Double) As Double
        Return Y * TwipsPerPixelY()
    End Function

    ''' <summary>Handed on to the Visual Basic runtime's Format.</summary>
    Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
        Return Strings.Format(Expression, Style)
    End Function

End Module
