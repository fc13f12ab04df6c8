Imports System.Configuration.Install
Imports System.IO
Imports Xunit

Public Class NGenCustInstallerTests
    ''' <summary>Install needs /Args; with it, it finds the runtime's folder (the stand-in mscoree), logs to
    ''' C:\log.log (C:/log.log under the current folder here) and runs the ngen.exe there on the assembly.</summary>
    <Fact>
    Public Sub InstallNeedsArgsThenLogsAndPrecompilesTheAssembly()
        Dim inst As New NGenCustInstaller.Installer1()
        inst.Context = New InstallContext(Nothing, New String() {})
        Assert.Equal("No arguments specified", Assert.Throws(Of InstallException)(Sub() inst.Install(New Hashtable())).Message)

        Dim installer As String = GetType(NGenCustInstaller.Placeholder).Assembly.Location
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim assembly As String = Path.Combine(folder, "NGenCustInstaller.dll")
        Dim current As String = Directory.GetCurrentDirectory()
        Directory.CreateDirectory(Path.Combine(folder, "C:"))
        File.Copy(installer, assembly)
        Try
            Directory.SetCurrentDirectory(folder)
            ' As Windows' InstallContext has it (Mono's lowercases the values too).
            inst.Context.Parameters("Args") = assembly
            inst.Install(New Hashtable())
            Dim log As String() = File.ReadAllLines(Path.Combine(folder, "C:", "log.log"))
            Assert.Equal("path=" & Path.GetDirectoryName(installer) & "/", log(0))
            Assert.Equal("args=" & assembly, log(1))
            Assert.True(File.Exists(assembly & ".so"))
        Finally
            Directory.SetCurrentDirectory(current)
            Directory.Delete(folder, True)
        End Try
    End Sub
End Class
