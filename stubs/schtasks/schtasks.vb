' Stand-in for Windows' Task Scheduler command, schtasks.exe: it does only what
' SASAMSInterfaceTaskProcessor asks, /Create and /Change of a task named by /TN, with the real
' command's exit codes (0 on success, 1 on an error). It keeps its tasks, one line each (name, /TR,
' /SC, /ST, tab-separated), in the file named by SCHTASKS_STORE, or else in tasks.txt beside it.
Module schtasks
    Function Main(args As String()) As Integer
        Dim store As String = If(Environment.GetEnvironmentVariable("SCHTASKS_STORE"), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tasks.txt"))
        Dim options As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For i As Integer = 0 To args.Length - 1
            ' A value follows these switches, and may itself begin with "/".
            If {"/TN", "/TR", "/SC", "/ST"}.Contains(args(i).ToUpper) AndAlso i + 1 < args.Length Then
                options(args(i)) = args(i + 1)
                i += 1
            Else
                options(args(i)) = ""
            End If
        Next
        Dim tasks As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
        If IO.File.Exists(store) Then
            For Each line As String In IO.File.ReadAllLines(store)
                tasks(line.Split(ControlChars.Tab)(0)) = line.Split(ControlChars.Tab)
            Next
        End If
        Dim name As String = If(options.ContainsKey("/TN"), options("/TN"), "")
        If name = "" Then
            Console.Error.WriteLine("ERROR: Invalid syntax. Mandatory option '/TN' is missing.")
            Return 1
        ElseIf options.ContainsKey("/Create") Then
            If tasks.ContainsKey(name) AndAlso Not options.ContainsKey("/F") Then
                Console.Error.WriteLine("ERROR: Cannot create a file when that file already exists.")
                Return 1
            End If
            tasks(name) = {name, optionValue(options, "/TR"), optionValue(options, "/SC"), optionValue(options, "/ST")}
            Console.WriteLine("SUCCESS: The scheduled task """ & name & """ has successfully been created.")
        ElseIf options.ContainsKey("/Change") Then
            If Not tasks.ContainsKey(name) Then
                Console.Error.WriteLine("ERROR: The system cannot find the file specified.")
                Return 1
            End If
            If options.ContainsKey("/TR") Then
                tasks(name)(1) = options("/TR")
            End If
            Console.WriteLine("SUCCESS: The parameters of scheduled task """ & name & """ have been changed.")
        Else
            Console.Error.WriteLine("ERROR: Invalid syntax.")
            Return 1
        End If
        IO.File.WriteAllLines(store, tasks.Values.Select(Function(task) String.Join(ControlChars.Tab, task)))
        Return 0
    End Function
    Private Function optionValue(options As Dictionary(Of String, String), name As String) As String
        Return If(options.ContainsKey(name), options(name), "")
    End Function
End Module
