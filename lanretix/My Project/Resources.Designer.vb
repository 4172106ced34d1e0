Namespace My.Resources

    '''<summary>
    '''  The images of My Project/Resources.resx, read through one ResourceManager.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("lanretix.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Print_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Print_16x16"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Check_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Check_16x16"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete_16x16"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
