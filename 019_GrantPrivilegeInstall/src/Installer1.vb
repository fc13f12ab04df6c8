Imports System.Management
Imports System.ComponentModel.Design

<System.ComponentModel.RunInstaller(True)> Public Class Installer1
    Inherits System.Configuration.Install.Installer

    'Installer overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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

    Public Sub New()
        MyBase.New()

    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand)> _
    Public Overrides Sub Install(ByVal savedState As System.Collections.IDictionary)
        ' Checkpoint reported on failure to show how far Install got.
        Dim vCP As Integer = 1
        Try
            MyBase.Install(savedState)
            Dim sArgs As String

            sArgs = Context.Parameters("Args")
            Dim strwkChars() As Char = {"."c, "\"c}
            ' A trailing backslash would sit before the closing quote added below, where
            ' command-line parsing can read backslash-quote as a literal quote. For example,
            ' C:\App\ becomes "C:\App".
            sArgs = sArgs.TrimEnd(strwkChars) 'take off trailing period and backslash
            sArgs = sArgs.Replace("""", "") 'a path never holds quotes
            sArgs = sArgs.Insert(0, """") 'wrap in quotes
            sArgs = sArgs.Insert(sArgs.Length, """")
            ' An empty Args value, or one holding only periods and backslashes, is left as just
            ' the two added quotes.
            If sArgs = """""" Then
                Throw New System.Configuration.Install.InstallException("No arguments specified")
            End If
            vCP = 2
            vCP = 3
            ' cacls: /t recurses into subfolders, /e edits the existing list instead of replacing
            ' it, /g grants; C is change access.
            Dim nargs As String = sArgs & " /t /e /g "
            nargs &= "Users:C"
            ' icacls /grant:r replaces any explicit grants Users already has rather than adding to
            ' them.
            Dim nargs2 As String = sArgs & " /t /grant:r "
            nargs2 &= "Users:(OI)(CI)C"
            Dim sWinVer As String = getWinVersion()
            Dim nVer As Object = Integer.Parse(sWinVer.Split("."c)(0))
            vCP = 4
            ' Uses the major part of the WMI version string, so "6.1.7601" gives 6; below 6 runs
            ' cacls, otherwise icacls.
            If nVer < 6 Then
                Dim pSi As New ProcessStartInfo("cacls.exe", nargs)
                RunProcess(pSi)
            Else
                Dim pSi As New ProcessStartInfo("icacls.exe", nargs2)
                RunProcess(pSi)
            End If

            vCP = 5
        Catch Ex As Exception

            ' Logged, then rethrown as InstallException so the install fails.
            EventLog.WriteEntry("Grant Privilege", Ex.Message & "; CheckPoint:" & vCP & "; Install; source=" & Ex.Source)
            Throw New System.Configuration.Install.InstallException(Ex.Message & "; CheckPoint:" & vCP & "; Install; source=" & Ex.Source)
        End Try
    End Sub

    Private Function RunProcess(ByRef pSi As ProcessStartInfo)
        Try
            Dim nProcess As System.Diagnostics.Process
            pSi.WindowStyle = ProcessWindowStyle.Hidden
            nProcess = System.Diagnostics.Process.Start(pSi)
            ' Waits for the tool to finish, however long a large folder tree takes, so the grant
            ' is in place when the install reports success.
            nProcess.WaitForExit()
            Dim nExit As Integer = nProcess.ExitCode
            nProcess.Close()
            If nExit <> 0 Then
                Throw New System.Configuration.Install.InstallException("Process exited with code " & nExit)
            End If
        Catch Ex As Exception
            EventLog.WriteEntry("Grant Privilege", "; run process; source=" & Ex.Source)
            Throw New System.Configuration.Install.InstallException(Ex.Message & "; run process; source=" & Ex.Source)

        End Try
    End Function

    Public Function getWinVersion() As String

        Dim oMs As ManagementObjectSearcher = _
            New ManagementObjectSearcher("SELECT * FROM Win32_OperatingSystem")
        Dim oReturnCollection As ManagementObjectCollection = Nothing
        Try
            oReturnCollection = oMs.Get()

            Dim oReturn As ManagementObject
            For Each oReturn In oReturnCollection
                If Not oReturn("Version") Is Nothing Then
                    ' Only one object is returned from the query this will be fired once
                    getWinVersion = oReturn("Version")

                End If
                oReturn.Dispose()
            Next oReturn

        Catch oException As ManagementException
            EventLog.WriteEntry("Grant Privilege", "; getWinVersion; source=" & oException.Source)
            Throw New System.Configuration.Install.InstallException(oException.Message & "; getWinVersion; source=" & oException.Source)

        Finally
            If oReturnCollection IsNot Nothing Then oReturnCollection.Dispose()
            oMs.Dispose()
        End Try
    End Function
End Class
