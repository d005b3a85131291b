Imports System.Data.Odbc

''' <summary>
''' Reads the school and its learners from a SASAMS database (MS Access, through ODBC), writes the
''' interface file and keeps the register of the files waiting to be posted.
''' </summary>
Public Class SASamsInterfaceProcessor
    Shared ReadOnly schoolColumns As String() = {"EmisNumber", "SchoolName", "DistrictName", "SchoolStatusId"}
    Shared ReadOnly learnerColumns As String() = {"LearnerId", "EmisNumber", "Surname", "FirstName", "Grade", "BirthDate"}
    Shared ReadOnly interfaceFolders As String() = {"errors", "logs", "processed", "receiving", "sending", "sent", "updated"}
    Dim school As String()
    Dim fileNames As String() = {}
    Dim filePaths As String() = {}

    Public Function getEmisNumber() As String
        Return Me.school(0)
    End Function
    Public Function getDistrictName() As String
        Return Me.school(2)
    End Function
    Public Function getSchoolStatusId() As String
        Return Me.school(3)
    End Function
    Public Function getFileNames() As String()
        Return Me.fileNames
    End Function
    Public Function getFilePaths() As String()
        Return Me.filePaths
    End Function
    ''' <summary>
    ''' False when the database cannot be opened or read, or holds no school with an EMIS number.
    ''' </summary>
    Public Function retrieveEmisNumber(databasePath As String, username As String, password As String) As Boolean
        Return Me.retrieveSchool(databasePath, username, password) AndAlso Me.school(0).Trim <> ""
    End Function
    Public Function retrieveDistrictName(databasePath As String, username As String, password As String) As Boolean
        Return Me.retrieveSchool(databasePath, username, password) AndAlso Me.school(2).Trim <> ""
    End Function
    Private Function retrieveSchool(databasePath As String, username As String, password As String) As Boolean
        Try
            Dim schools As List(Of String()) = Me.readTable(databasePath, username, password, "School", schoolColumns)
            If schools.Count = 0 Then
                Return False
            End If
            Me.school = schools(0)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reads every row of the table, each value as text. The ODBC driver is given the full path,
    ''' since native code does not see the program's path mapping.
    ''' </summary>
    Private Function readTable(databasePath As String, username As String, password As String, table As String, columns As String()) As List(Of String())
        Dim rows As New List(Of String())
        Using connection As New OdbcConnection("Driver={Microsoft Access Driver (*.mdb)};DBQ=" & IO.Path.GetFullPath(databasePath) & ";Uid=" & username & ";Pwd=" & password & ";")
            connection.Open()
            Using command As New OdbcCommand("SELECT " & String.Join(", ", columns) & " FROM " & table, connection)
                Using reader As OdbcDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim row(columns.Length - 1) As String
                        For i As Integer = 0 To columns.Length - 1
                            row(i) = Convert.ToString(reader.GetValue(i))
                        Next
                        rows.Add(row)
                    End While
                End Using
            End Using
        End Using
        Return rows
    End Function
    ''' <summary>
    ''' Creates filesPath with its subfolders, writes the school and its learners to
    ''' sending\SASAMSInterface_&lt;EMIS&gt;_&lt;time&gt;.xml, registers the files waiting in
    ''' sending and logs the run. Returns "" on success, or else the message to show.
    ''' </summary>
    Public Function createInterfaceFiles(appDataPath As String, databasePath As String, username As String, password As String, filesPath As String, processingEnvironment As String) As String
        Dim message As String = ""
        Dim logEntry As String
        Dim learners As List(Of String()) = Nothing
        Dim interfaceFile As String
        Dim xmlProcessor As New SASamsInterfaceXMLProcessor
        For Each folder As String In interfaceFolders
            IO.Directory.CreateDirectory(filesPath & "\" & folder)
        Next
        Try
            learners = Me.readTable(databasePath, username, password, "Learner", learnerColumns)
            If Not Me.retrieveSchool(databasePath, username, password) Then
                message = "No school found in the SASAMS database"
            End If
        Catch ex As Exception
            message = "Cannot read the SASAMS database: " & ex.Message
        End Try
        If message = "" Then
            interfaceFile = filesPath & "\sending\SASAMSInterface_" & Me.school(0).Trim & "_" & DateTime.Now.ToString("yyyyMMddHHmmss") & ".xml"
            xmlProcessor.createDocument()
            Dim rootNode = xmlProcessor.addChildOfRoot("SASAMSInterface", "ProcessingEnvironment", processingEnvironment, Nothing)
            Me.addRecord(xmlProcessor, rootNode, "School", schoolColumns, Me.school)
            For Each learner As String() In learners
                If learner(1) = Me.school(0) Then
                    Me.addRecord(xmlProcessor, rootNode, "Learner", learnerColumns, learner)
                End If
            Next
            xmlProcessor.saveDocument(interfaceFile)
            Me.createPOPTransmissionRegister(filesPath)
            logEntry = Me.school(0).Trim & " " & interfaceFile
        Else
            logEntry = databasePath & " " & message
        End If
        IO.Directory.CreateDirectory(appDataPath)
        IO.File.AppendAllText(appDataPath & "\SASAMSInterface.log", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & logEntry & Environment.NewLine)
        Return message
    End Function
    Private Sub addRecord(xmlProcessor As SASamsInterfaceXMLProcessor, parent As Xml.XmlElement, name As String, columns As String(), values As String())
        Dim record As Xml.XmlElement = xmlProcessor.addChildOfChild(parent, name, Nothing, Nothing, Nothing)
        For i As Integer = 0 To columns.Length - 1
            xmlProcessor.addChildOfChild(record, columns(i), Nothing, Nothing, values(i))
        Next
    End Sub
    ''' <summary>
    ''' Registers the files in filesPath\sending, each path written as filesPath\sending\name.
    ''' </summary>
    Public Sub createPOPTransmissionRegister(filesPath As String)
        Dim files As IO.FileInfo() = New IO.DirectoryInfo(filesPath & "\sending").GetFiles()
        ReDim Me.fileNames(files.Length - 1)
        ReDim Me.filePaths(files.Length - 1)
        For i As Integer = 0 To files.Length - 1
            Me.fileNames(i) = files(i).Name
            Me.filePaths(i) = filesPath & "\sending\" & files(i).Name
        Next
    End Sub

End Class
