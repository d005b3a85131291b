Imports System.Net

''' <summary>
''' Talks to the LURITS server: each request goes to hostUrl/action, with the username and
''' password as HTTP basic authentication and the EMIS number, file name and folder in the query.
''' </summary>
Public Class SASamsInterfaceHTTPProcessor
    Dim actionUrl As String

    Public Sub New(hostUrl As String, action As String)
        Me.actionUrl = hostUrl.TrimEnd("/"c) & "/" & action
    End Sub
    Private Function client(username As String, password As String) As WebClient
        Dim webClient As New WebClient
        webClient.Headers(HttpRequestHeader.Authorization) = "Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(username & ":" & password))
        Return webClient
    End Function
    ''' <summary>
    ''' Posts the file's bytes. A refused or failed post throws.
    ''' </summary>
    Public Sub sendFile(username As String, password As String, fileName As String, filePath As String, emisNumber As String)
        Using webClient As WebClient = Me.client(username, password)
            webClient.UploadData(Me.actionUrl & "?emisNumber=" & Uri.EscapeDataString(emisNumber) & "&fileName=" & Uri.EscapeDataString(fileName), "POST", IO.File.ReadAllBytes(filePath))
        End Using
    End Sub
    ''' <summary>
    ''' Asks for fileName (its name part) in serverFolder and saves it in targetDirectory. False
    ''' when the server has no such file; any other failure throws.
    ''' </summary>
    Public Function receiveFile(username As String, password As String, fileName As String, targetDirectory As String, serverFolder As String, emisNumber As String) As Boolean
        Dim name As String = fileName.Substring(fileName.LastIndexOfAny({"\"c, "/"c}) + 1)
        Using webClient As WebClient = Me.client(username, password)
            Try
                Dim contents As Byte() = webClient.DownloadData(Me.actionUrl & "?emisNumber=" & Uri.EscapeDataString(emisNumber) & "&folder=" & Uri.EscapeDataString(serverFolder) & "&fileName=" & Uri.EscapeDataString(name))
                IO.File.WriteAllBytes(targetDirectory & "\" & name, contents)
                Return True
            Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse AndAlso CType(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.NotFound
                Return False
            End Try
        End Using
    End Function

End Class
