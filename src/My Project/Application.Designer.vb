Namespace My
    ''' <summary>
    ''' The program's start: the application framework shows SASamsInterfaceMainGUI as the main
    ''' form and ends when it closes.
    ''' </summary>
    Partial Friend Class MyApplication
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SASAMSInterfacePrj.SASamsInterfaceMainGUI
        End Sub
    End Class
End Namespace
