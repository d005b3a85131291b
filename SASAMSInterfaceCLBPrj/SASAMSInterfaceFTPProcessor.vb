Imports System.Net

''' <summary>
''' Posts files to the LURITS FTP server. host is the LURITS host URL, whose host name is the
''' FTP server, and root is the server directory that receives the files.
''' </summary>
Public Class SASAMSInterfaceFTPProcessor
    Dim serverUrl As String
    Dim credentials As NetworkCredential

    Public Sub New(host As String, root As String, username As String, password As String, port As Integer)
        Me.serverUrl = "ftp://" & New Uri(host).Host & ":" & port & "/" & root.Trim("/"c)
        Me.credentials = New NetworkCredential(username, password)
    End Sub
    ''' <summary>
    ''' False when the server refuses the login; any other failure throws.
    ''' </summary>
    Public Function Login() As Boolean
        Try
            Me.request(Me.serverUrl & "/", WebRequestMethods.Ftp.ListDirectory).GetResponse().Close()
            Return True
        Catch ex As WebException When TypeOf ex.Response Is FtpWebResponse AndAlso CType(ex.Response, FtpWebResponse).StatusCode = FtpStatusCode.NotLoggedIn
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Stores the file in root under its own file name.
    ''' </summary>
    Public Sub UploadFile(localPath As String)
        Dim contents As Byte() = IO.File.ReadAllBytes(localPath)
        Dim upload As FtpWebRequest = Me.request(Me.serverUrl & "/" & localPath.Substring(localPath.LastIndexOfAny({"\"c, "/"c}) + 1), WebRequestMethods.Ftp.UploadFile)
        Using stream As IO.Stream = upload.GetRequestStream()
            stream.Write(contents, 0, contents.Length)
        End Using
        upload.GetResponse().Close()
    End Sub
    Private Function request(url As String, method As String) As FtpWebRequest
        Dim ftpRequest As FtpWebRequest = CType(WebRequest.Create(url), FtpWebRequest)
        ftpRequest.Method = method
        ftpRequest.Credentials = Me.credentials
        ftpRequest.UseBinary = True
        Return ftpRequest
    End Function

End Class
