Imports System.Configuration.Install
Imports Xunit

Public Class NGenCustInstallerTests
    ''' <summary>Install needs /Args; with it, it reaches GetCORSystemDirectory in mscoree.dll, which Mono lacks.</summary>
    <Fact>
    Public Sub InstallNeedsArgsAndThenReachesMscoree()
        Dim inst As New NGenCustInstaller.Installer1()
        inst.Context = New InstallContext(Nothing, New String() {})
        Assert.Equal("No arguments specified", Assert.Throws(Of InstallException)(Sub() inst.Install(New Hashtable())).Message)
        inst.Context = New InstallContext(Nothing, {"Args=" & GetType(NGenCustInstaller.Placeholder).Assembly.Location})
        Assert.Throws(Of DllNotFoundException)(Sub() inst.Install(New Hashtable()))
    End Sub
End Class
