Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Text
''' <summary>
''' The attribute lets installer tools find this class and call Install during setup.
''' </summary>
<System.ComponentModel.RunInstallerAttribute(True)> Public Class Installer1
    Inherits System.Configuration.Install.Installer

#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Installer overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

    ''' <summary>
    ''' The runtime's directory is expected to end in a separator, because "ngen.exe" is appended to
    ''' it directly.
    ''' </summary>
    Private Declare Function GetCORSystemDirectory Lib "mscoree.dll" Alias "GetCORSystemDirectory" ( _
            <MarshalAs(UnmanagedType.LPWStr)> ByVal Buffer As System.Text.StringBuilder, _
            ByVal BufferLength As Integer, _
            ByRef Length As Integer) _
            As Integer

    Public Overrides Sub Install(ByVal savedState As System.Collections.IDictionary)
        MyBase.Install(savedState)
        Dim params As String = Context.Parameters("Args")
        ' A missing "Args" parameter yields Nothing, which equals "" in Visual Basic, so both
        ' absent and empty arguments stop installation.
        If params = "" Then
            Throw New System.Configuration.Install.InstallException("No arguments specified")
        End If
        Dim buffer As System.Text.StringBuilder = New StringBuilder(1024)
        Dim length As Integer
        GetCORSystemDirectory(buffer, buffer.Capacity, length)
        Dim path As String = buffer.ToString
        Dim log As New IO.StreamWriter("C:\log.log")
        log.WriteLine("path=" & path)
        Dim program As String
        ' The quotes make ngen receive the whole string as one argument.
        program = """" & params & """"
        log.WriteLine("args=" & params)

        Dim gi As New System.Diagnostics.ProcessStartInfo(path + "ngen.exe", program)
        gi.WindowStyle = ProcessWindowStyle.Hidden
        Try
            Dim p As Process

            p = Process.Start(gi)
            log.WriteLine(p.StartInfo.WorkingDirectory)
            log.Close()
            p.WaitForExit()

        Catch e As Exception
            ' Wrapping the error as an InstallException makes setup report it as an installation
            ' failure.
            log.Close()
            Throw New System.Configuration.Install.InstallException(e.Message)
        End Try
    End Sub
End Class
