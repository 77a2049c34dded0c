Imports System.Diagnostics
Imports System.IO
Imports SkywarnArkansasTeamInstall
Imports Xunit

' Runs the built installer as a user does, one run after another on one display and one FTP server.
Public Class InstallerTests
    Private Shared ReadOnly strBin As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' This is the folder the FTP stub serves. Downloads are compared byte for byte against it.
    ''' </summary>
    Private Shared ReadOnly strServed As String = Path.GetFullPath(Path.Combine(strBin, "../../../../stubs/ftp/site2/Skywarn/Install"))
    ''' <summary>
    ''' xUnit makes a new instance per test, so each test gets its own random temporary root, which
    ''' is also the installer's working directory.
    ''' </summary>
    Private ReadOnly strDrive As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly strHome As String = strDrive & "-home"
    ''' <summary>
    ''' On Linux "C:\Skywarn" is not rooted, so this is a subfolder with that literal name inside
    ''' strDrive, where the tests expect the installed files.
    ''' </summary>
    Private ReadOnly strInstall As String = Path.Combine(strDrive, "C:\Skywarn")

    Private Shared Sub Run(ByVal strCommand As String)
        ' Each helper is limited to 20 seconds. If the limit is hit, timeout exits non-zero, so
        ' the assertion fails instead of the test hanging.
        Dim objProcess As Process = Process.Start("timeout", "20 " & strCommand)
        objProcess.WaitForExit()
        Assert.Equal(0, objProcess.ExitCode)
    End Sub

    Private Function RunInstaller(ByVal strAnswer As String, ByVal blnDesktop As Boolean, Optional ByVal blnOffline As Boolean = False) As String
        Directory.CreateDirectory(strDrive)
        Directory.CreateDirectory(strHome)
        If blnDesktop Then Directory.CreateDirectory(Path.Combine(strHome, "Desktop"))
        Dim strInstaller As String = "mono """ & Path.Combine(strBin, "SkywarnArkansasTeamInstall.exe") & """"
        ' Offline: a network of its own with only the loopback that Mono's X11 driver needs, so no FTP server answers.
        Dim objInfo As New ProcessStartInfo("unshare", If(blnOffline, "-n sh -c 'ip link set lo up && exec " & strInstaller & "'", strInstaller))
        objInfo.UseShellExecute = False
        objInfo.RedirectStandardOutput = True
        objInfo.WorkingDirectory = strDrive
        objInfo.EnvironmentVariables("HOME") = strHome
        Dim objInstaller As Process = Process.Start(objInfo)
        ' Output is read asynchronously from the start, so a full pipe cannot stall the installer
        ' while the test drives its windows.
        Dim objOutput = objInstaller.StandardOutput.ReadToEndAsync()
        Try
            ' The search waits for a window named exactly the answer, then clicks 5 pixels into
            ' it.
            Run("xdotool search --sync --name ^" & strAnswer & "$ mousemove --window %1 5 5 click 1")
            If strAnswer = "Yes" Then
                Run("xdotool search --sync --name ^OK$")
                ' Downloaded files lack the execute bit. It must be set before OK is clicked, so
                ' the portal start that follows can run.
                Run("chmod +x """ & Path.Combine(strInstall, "SkywarnArkansasTeam.exe") & """")
                Run("xdotool search --sync --name ^OK$ mousemove --window %1 5 5 click 1")
            End If
            Assert.True(objInstaller.WaitForExit(20000))
        Finally
            ' The installer is killed even when an assertion fails, so the next run on the same
            ' display does not find its windows.
            If Not objInstaller.HasExited Then objInstaller.Kill()
        End Try
        Return objOutput.Result
    End Function

    <Fact>
    Public Sub NoLeavesNothingInstalled()
        RunInstaller("No", True)
        Assert.False(Directory.Exists(strInstall))
    End Sub

    <Fact>
    Public Sub YesInstallsFilesAndShortcutThenStartsTeamPortal()
        Dim strOutput As String = RunInstaller("Yes", True)
        Dim strFiles() As String = Directory.GetFiles(strServed)
        ' The served folder must hold exactly six files.
        Assert.Equal(6, strFiles.Length)
        For Each strFile As String In strFiles
            Assert.Equal(File.ReadAllBytes(strFile), File.ReadAllBytes(Path.Combine(strInstall, Path.GetFileName(strFile))))
        Next
        Assert.Equal(File.ReadAllBytes(Path.Combine(strServed, "SkywarnTeam.lnk")), File.ReadAllBytes(Path.Combine(strHome, "Desktop", "SkywarnTeam.lnk")))
        Assert.Contains("started in " & strInstall, strOutput)
    End Sub

    <Fact>
    Public Sub YesWithoutDesktopWritesNoShortcutButStartsTeamPortal()
        Dim strOutput As String = RunInstaller("Yes", False)
        ' Without a Desktop folder, no shortcut may appear anywhere under the home folder.
        Assert.Empty(Directory.GetFiles(strHome, "*.lnk", SearchOption.AllDirectories))
        Assert.Contains("started in " & strInstall, strOutput)
    End Sub

    ' Offline, the login fails; online, the server has lost ping.wav and refuses it partway through the downloads.
    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub YesWhenServerFailsStartsNoStaleTeamPortal(ByVal blnOffline As Boolean)
        ' A complete earlier install is placed first, so a portal started despite the failure
        ' would show up in the output.
        Directory.CreateDirectory(strInstall)
        For Each strFile As String In Directory.GetFiles(strServed)
            File.Copy(strFile, Path.Combine(strInstall, Path.GetFileName(strFile)))
        Next
        Dim strLost As String = Path.Combine(strServed, "ping.wav")
        ' The file is moved to a per-test name and restored in Finally, so other tests still see
        ' all six served files.
        If Not blnOffline Then File.Move(strLost, strDrive & ".wav")
        Try
            Assert.DoesNotContain("started in", RunInstaller("Yes", True, blnOffline))
        Finally
            If Not blnOffline Then File.Move(strDrive & ".wav", strLost)
        End Try
    End Sub

    <Fact>
    Public Sub ConnectToServerRefusesWrongPassword()
        ' This contacts a live public FTP host, so it needs network access. A wrong password must
        ' give False, not an exception.
        Assert.False(New FTP().ConnectToServer("ftp.Smarterasp.net", 21, FTP.ConnectionModes.Passive, "team-installer", "wrong"))
    End Sub
End Class
