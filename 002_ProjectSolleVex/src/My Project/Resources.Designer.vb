Namespace My.Resources

    'The images the designers use; each is a blank placeholder.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ProjectSolleVex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property GST16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GST16"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GST17() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GST17"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property gst7() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("gst7"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
