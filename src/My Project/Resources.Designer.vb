Namespace My.Resources
    ''' <summary>
    ''' The program's resources. The art is missing, so Splash_page is a blank placeholder.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("SASAMSInterfacePrj.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property
        Friend ReadOnly Property Splash_page() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Splash_page"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
