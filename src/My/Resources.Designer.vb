Namespace My.Resources

    ''' <summary>
    ''' The images of My/Resources.resx.
    ''' </summary>
    Friend Module Resources

        Private _pmks_resourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager As Global.System.Resources.ResourceManager
            Get
                If _pmks_resourceManager Is Nothing Then
                    _pmks_resourceManager = New Global.System.Resources.ResourceManager("TelneTra.Resources", GetType(Resources).Assembly)
                End If
                Return _pmks_resourceManager
            End Get
        End Property

        Friend ReadOnly Property today_32x32 As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("today_32x32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property warning_32x32 As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("warning_32x32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
