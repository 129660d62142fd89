Namespace My.Resources
    '''<summary>The program's images (My Project/Resources.resx).</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("zaldeTro.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property audiodev_1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("audiodev_1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EXCEL_0() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EXCEL_0"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property accessibilitycpl_2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("accessibilitycpl_2"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
