Imports System.IO
Imports System.Net

Public Class FTP
    Public Enum ConnectionModes
        Active
        Passive
    End Enum

    Private strServerUri As String = ""
    Private strWorkingDir As String = ""
    Private objMode As ConnectionModes
    Private objCredentials As NetworkCredential

    Public Function ConnectToServer(ByVal strServer As String, ByVal intPort As Integer, ByVal objConnectionMode As ConnectionModes, ByVal strUser As String, ByVal strPassword As String) As Boolean
        strServerUri = "ftp://" & strServer & ":" & intPort
        objMode = objConnectionMode
        objCredentials = New NetworkCredential(strUser, strPassword)
        Try
            ' Login is tested by asking for the working directory at the root. Any exception, such
            ' as refused credentials or an unreachable host, clears the stored settings and
            ' returns False instead of throwing.
            NewRequest("/", WebRequestMethods.Ftp.PrintWorkingDirectory).GetResponse().Close()
            Return True
        Catch ex As Exception
            CloseConnection()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The directory is stored as given. GetFile joins it as directory &amp; "/" &amp; name, so
    ''' "/Skywarn/Install" with "ping.wav" gives "/Skywarn/Install/ping.wav".
    ''' </summary>
    Public Sub SetWorkingDir(ByVal strDir As String)
        strWorkingDir = strDir
    End Sub

    Public Sub GetFile(ByVal strPath As String, ByVal strFileName As String)
        ' The local file is created only after the server accepts the download. A refused file
        ' therefore leaves any existing local copy untouched, and the exception reaches the
        ' caller.
        Using objResponse As WebResponse = NewRequest(strWorkingDir & "/" & strFileName, WebRequestMethods.Ftp.DownloadFile).GetResponse()
            Using objFile As FileStream = File.Create(Path.Combine(strPath, strFileName))
                objResponse.GetResponseStream().CopyTo(objFile)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' NewRequest builds every request from these fields, so further calls need ConnectToServer
    ''' again.
    ''' </summary>
    Public Sub CloseConnection()
        strServerUri = ""
        objCredentials = Nothing
    End Sub

    Private Function NewRequest(ByVal strFile As String, ByVal strMethod As String) As FtpWebRequest
        Dim objRequest As FtpWebRequest = WebRequest.Create(strServerUri & strFile)
        objRequest.Method = strMethod
        objRequest.Credentials = objCredentials
        ' With KeepAlive off, each request uses its own control connection. Binary mode keeps the
        ' downloaded bytes identical to the server's.
        objRequest.UsePassive = (objMode = ConnectionModes.Passive)
        objRequest.UseBinary = True
        objRequest.KeepAlive = False
        Return objRequest
    End Function
End Class
