Namespace My.Resources
    'The images that the forms read from My.Resources (Resources.resx beside this file).
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("VelnoVik.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Cancel() As System.Drawing.Bitmap
            Get
                Return ResourceManager.GetObject("Cancel")
            End Get
        End Property

        Friend ReadOnly Property Config() As System.Drawing.Bitmap
            Get
                Return ResourceManager.GetObject("Config")
            End Get
        End Property

        Friend ReadOnly Property Delete2() As System.Drawing.Bitmap
            Get
                Return ResourceManager.GetObject("Delete2")
            End Get
        End Property

        Friend ReadOnly Property Edit() As System.Drawing.Bitmap
            Get
                Return ResourceManager.GetObject("Edit")
            End Get
        End Property

        Friend ReadOnly Property OK2() As System.Drawing.Bitmap
            Get
                Return ResourceManager.GetObject("OK2")
            End Get
        End Property

        Friend ReadOnly Property ServerCnn_40x40() As System.Drawing.Bitmap
            Get
                Return ResourceManager.GetObject("ServerCnn_40x40")
            End Get
        End Property

        Friend ReadOnly Property Shortcut2() As System.Drawing.Bitmap
            Get
                Return ResourceManager.GetObject("Shortcut2")
            End Get
        End Property
    End Module
End Namespace
