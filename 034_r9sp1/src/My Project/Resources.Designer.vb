Namespace My.Resources

    ''' <summary>The installer's images (Resources.resx): the tick and cross of the upgrade screen.</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("r9sp1.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _1374516788_accept() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1374516788_accept"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1374516796_cross() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1374516796_cross"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
