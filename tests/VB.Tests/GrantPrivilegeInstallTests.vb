Imports System.Configuration.Install
Imports Xunit

Public Class GrantPrivilegeInstallTests
    ''' <summary>
    ''' Builds an Installer1 whose context holds only "Args=&lt;args&gt;" and returns the
    ''' InstallException that Install must throw. The tests read its Message to see which checkpoint
    ''' stopped the install.
    ''' </summary>
    Private Shared Function InstallWith(ByVal args As String) As InstallException
        Dim inst As New GrantPrivilegeInstall.Installer1()
        inst.Context = New InstallContext(Nothing, {"Args=" & args})
        Return Assert.Throws(Of InstallException)(Sub() inst.Install(New Hashtable()))
    End Function

    ''' <summary>Mono's System.Management has no WMI: Install stops at checkpoint 3, before cacls or icacls.</summary>
    <Fact>
    Public Sub InstallReachesTheWmiVersionQueryAndRejectsAnEmptyFolder()
        ' The temp folder gets past the argument check, so the message names checkpoint 3 rather
        ' than the "No arguments" failure at checkpoint 1.
        Assert.Contains("CheckPoint:3", InstallWith(IO.Path.GetTempPath()).Message)
        Assert.StartsWith("No arguments specified; CheckPoint:1", InstallWith(".\").Message)
    End Sub
End Class
