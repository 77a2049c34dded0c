Imports System.IO

Public Class Form1
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' The install runs here rather than in Load so the form is already on screen, and each
    ''' declined prompt or failed download calls End, which stops the process before any later step
    ''' runs.
    ''' </summary>
    Private Sub Form1_Shown(ByVal sender As System.Object, ByVal e As EventArgs) Handles Me.Shown
        Dim strMsg As String = ""

        ' Repaints the form first, because the modal prompt below would otherwise block its
        ' painting.
        Me.Refresh()

        strMsg = "This application requires a high resolution monitor that will be able to display an area of 13 1/8"" width and 7"" height. In addition, Chrome must be installed.  Do you still want to install the Team Portal?"
        ' Any answer other than Yes, including closing the box, ends the program before anything
        ' is written to disk.
        If MsgBox(strMsg, MsgBoxStyle.YesNo, "Skywarn Arkansas Team Install") <> MsgBoxResult.Yes Then
            End
        End If

        ' Created before the download because every file is saved into this folder.
        If Not Directory.Exists("C:\Skywarn") Then
            Directory.CreateDirectory("C:\Skywarn")
        End If

        Dim objFtp As New FTP()
        Dim path As String = "C:\Skywarn"
        Label2.Text = "Downloading files"
        Label2.Update()
        Dim strUser As String = "team-installer"
        Dim strPwd As String = "YOUR_FTP_PASSWORD"

        ' If the connection fails, the Else branch ends the program.
        If objFtp.ConnectToServer("ftp.Smarterasp.net", 21, FTP.ConnectionModes.Passive, strUser, strPwd) Then
            objFtp.SetWorkingDir("/site2/Skywarn/Install")
            Label2.Text = "Downloading Team Portal App"
            Label2.Update()
            Try
                ' One Try wraps all the downloads, so a failure on any file ends the install, even
                ' after earlier files were saved.
                objFtp.GetFile(path, "SkywarnArkansasTeam.exe")
                objFtp.GetFile(path, "SkywarnArkansasTeam.pdb")
                objFtp.GetFile(path, "SkywarnArkansasTeam.vshost.exe")

                objFtp.GetFile(path, "SkywarnArkansasTeam.xml")

                objFtp.GetFile(path, "ping.wav")
                Label2.Text = "Downloading Desktop"
                Label2.Update()
                objFtp.GetFile(path, "SkywarnTeam.lnk")
            Catch ex As Exception
                MsgBox("Unable to download the Team Portal from the server.  Check your internet connection and run the install again.")
                End
            End Try

        Else
            MsgBox("Unable to connect to the server to download the Team Portal.  Check your internet connection and run the install again.")
            End
        End If

        ' Reached only after every download succeeded.
        objFtp.CloseConnection()

        objFtp = Nothing

        Dim desktopPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

        desktopPath = IO.Path.Combine(desktopPath, "SkywarnTeam.lnk")

        Try
            ' True overwrites a shortcut left by an earlier install; a failure here is only
            ' reported, and the app still starts.
            IO.File.Copy(IO.Path.Combine(path, "SkywarnTeam.lnk"), desktopPath, True)
            MsgBox("Installation completed and the application will begin when you click OK. The application has been installed in your C:\Skywarn folder.")
        Catch ex As Exception
            MsgBox("There was a problem installing the desktop icon.  Go to your c:\Skywarn folder and right click on the SkywarnArkansasTeam Application then select Send to Desktop.")
        End Try


        ' Sets the working directory so the relative name given to Shell resolves inside the
        ' install folder.
        Directory.SetCurrentDirectory(path)
        Shell("SkywarnArkansasTeam.exe", AppWinStyle.NormalFocus)
        Me.Close()
    End Sub
End Class
