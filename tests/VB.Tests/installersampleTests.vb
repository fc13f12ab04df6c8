Imports System.Configuration.Install
Imports Xunit

Public Class installersampleTests
    <Fact>
    Public Sub UninstallRemovesTheZViewSettingsAndToleratesTheirAbsence()
        ' A saved ZView value gives Uninstall something to remove. Reading it back with the
        ' default "gone" shows it was deleted, and the second Uninstall must not throw when the
        ' value is already absent.
        SaveSetting("ZView", "Settings", "NvrIP", "127.0.0.1")
        Dim inst As New installersample.CustomInstaller()
        inst.Context = New InstallContext(Nothing, New String() {})
        inst.Uninstall(Nothing)
        Assert.Equal("gone", GetSetting("ZView", "Settings", "NvrIP", "gone"))
        inst.Uninstall(Nothing)  ' the settings are already absent
    End Sub
End Class
