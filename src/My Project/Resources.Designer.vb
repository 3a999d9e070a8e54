Namespace My.Resources

    ''' <summary>
    ''' The project's resources (My Project\Resources.resx): the pictures PrintForm shows.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("WindowsApplication1.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Cattura() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cattura"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Smile1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Smile1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
