' Stand-in for the LURITS server, which can't be had: a small HTTP server on 127.0.0.1 that speaks
' the plain protocol of SASamsInterfaceHTTPProcessor. It accepts only the username and password
' it was started with (HTTP basic authentication). UpdateFileSystemAction stores the posted file
' in the received folder; DownloadFileSystemAction for LURITSFeedbackFile_<x>.xml answers with
' the feedback on the received SASAMSInterface_<x>.xml, or 404 when it never received that file.
' Usage: LuritsServer.exe port username password receivedFolder
Imports System.Net
Imports System.Xml.Linq

Module LuritsServer
    Sub Main(args As String())
        Dim credentials As String = "Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(args(1) & ":" & args(2)))
        Dim receivedFolder As String = args(3)
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("LURITS stand-in on http://127.0.0.1:" & args(0) & "/, receiving into " & receivedFolder)
        While True
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                handle(context, credentials, receivedFolder)
            Catch ex As Exception
                respond(context, 500, Text.Encoding.UTF8.GetBytes(ex.Message))
            End Try
        End While
    End Sub
    Private Sub handle(context As HttpListenerContext, credentials As String, receivedFolder As String)
        Dim request As HttpListenerRequest = context.Request
        Dim fileName As String = IO.Path.GetFileName(If(request.QueryString("fileName"), ""))
        If request.Headers("Authorization") <> credentials Then
            respond(context, 401, Text.Encoding.UTF8.GetBytes("LURITS refused the username or password"))
        ElseIf request.Url.AbsolutePath.EndsWith("/UpdateFileSystemAction") AndAlso fileName <> "" Then
            Using file As IO.FileStream = IO.File.Create(IO.Path.Combine(receivedFolder, fileName))
                request.InputStream.CopyTo(file)
            End Using
            respond(context, 200, Text.Encoding.UTF8.GetBytes("Received " & fileName))
        ElseIf request.Url.AbsolutePath.EndsWith("/DownloadFileSystemAction") AndAlso fileName.StartsWith("LURITSFeedbackFile_") Then
            Dim receivedFile As String = IO.Path.Combine(receivedFolder, fileName.Replace("LURITSFeedbackFile_", "SASAMSInterface_"))
            If IO.File.Exists(receivedFile) Then
                respond(context, 200, Text.Encoding.UTF8.GetBytes(feedback(XDocument.Load(receivedFile)).ToString()))
            Else
                respond(context, 404, Text.Encoding.UTF8.GetBytes("No such file: " & fileName))
            End If
        Else
            respond(context, 404, Text.Encoding.UTF8.GetBytes("Unknown request"))
        End If
    End Sub
    ''' <summary>
    ''' Each learner record of the interface file, with an Error element naming the required
    ''' fields that are empty.
    ''' </summary>
    Private Function feedback(interfaceFile As XDocument) As XDocument
        Dim result As New XElement("LURITSFeedback")
        For Each learner As XElement In interfaceFile.Root.Elements("Learner")
            Dim record As New XElement(learner)
            Dim emptyFields As String() = Array.FindAll({"Surname", "FirstName", "BirthDate"}, Function(field) String.IsNullOrWhiteSpace(CStr(learner.Element(field))))
            If emptyFields.Length > 0 Then
                record.Add(New XElement("Error", "Empty: " & String.Join(", ", emptyFields)))
            End If
            result.Add(record)
        Next
        Return New XDocument(result)
    End Function
    Private Sub respond(context As HttpListenerContext, status As Integer, body As Byte())
        context.Response.StatusCode = status
        context.Response.OutputStream.Write(body, 0, body.Length)
        context.Response.Close()
    End Sub
End Module
