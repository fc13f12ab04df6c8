' Removes the ZView settings that Visual Basic saves when the assembly is uninstalled.
Imports System
Imports System.Configuration
Imports System.Configuration.Install
Imports Microsoft.Win32

''' <summary>
''' Marks the class so installer tools run it during install and uninstall.
''' </summary>
<System.ComponentModel.RunInstallerAttribute(True)> _
  Public Class CustomInstaller
    Inherits System.Configuration.Install.Installer

    Sub New()
      MyBase.New()
    End Sub

    Public Overrides Sub Uninstall(ByVal savedState As IDictionary)
      Try
        ' Throws ArgumentException if no ZView settings exist; the catch ignores this so uninstall
        ' still completes.
        DeleteSetting("ZView")
      Catch exc As ArgumentException
      Finally
      End Try
    End Sub
  End Class
