''' <summary>
''' Schedules the daily batch run through the task scheduler command, schtasks.exe. The task runs
''' the batch program that stands beside this program's executable.
''' </summary>
Public Class SASAMSInterfaceTaskProcessor
    Const taskName As String = "SASAMSInterfaceBatch"

    Private Function batchProgram() As String
        Return ChrW(34) & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SASAMSInterfaceBatchPrj.exe") & ChrW(34)
    End Function
    ''' <summary>
    ''' Changes the existing task. Returns "" on success, or else the command's message.
    ''' </summary>
    Public Function updateTask() As String
        Return Me.runSchtasks("/Change /TN " & taskName & " /TR " & Me.batchProgram())
    End Function
    Public Function scheduleTask() As String
        Return Me.runSchtasks("/Create /TN " & taskName & " /TR " & Me.batchProgram() & " /SC DAILY /ST 01:00 /F")
    End Function
    Private Function runSchtasks(arguments As String) As String
        Dim startInfo As New ProcessStartInfo("schtasks.exe", arguments)
        startInfo.UseShellExecute = False
        startInfo.CreateNoWindow = True
        startInfo.RedirectStandardOutput = True
        startInfo.RedirectStandardError = True
        Using schtasks As Process = Process.Start(startInfo)
            Dim output As String = schtasks.StandardOutput.ReadToEnd() & schtasks.StandardError.ReadToEnd()
            schtasks.WaitForExit()
            If schtasks.ExitCode = 0 Then
                Return ""
            End If
            Return output.Trim
        End Using
    End Function

End Class
