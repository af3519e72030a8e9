Namespace My.Resources

    ''' <summary>The plug-in's images (Resources.resx).</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("JALVERIA.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Delete32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete32"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Edit32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Edit32"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Information32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Information32"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property New32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("New32"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PcServer32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PcServer32"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Refresh32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Refresh32"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save32"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Send__Email__Forward32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Send__Email__Forward32"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
