Namespace My.Resources
    'The images that the forms read, and the two programs that the launcher installs (Resources.resx beside this file).
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("ZalreLix.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property BelriVel() As Byte()
            Get
                Return ResourceManager.GetObject("BelriVel")
            End Get
        End Property

        Friend ReadOnly Property VelnoVik() As Byte()
            Get
                Return ResourceManager.GetObject("VelnoVik")
            End Get
        End Property

        Friend ReadOnly Property bg_navLauncher() As System.Drawing.Bitmap
            Get
                Return ResourceManager.GetObject("bg_navLauncher")
            End Get
        End Property

        Friend ReadOnly Property icon_wrench() As System.Drawing.Bitmap
            Get
                Return ResourceManager.GetObject("icon_wrench")
            End Get
        End Property

        Friend ReadOnly Property Logo_Left_() As System.Drawing.Bitmap
            Get
                Return ResourceManager.GetObject("Logo(Left)")
            End Get
        End Property

        Friend ReadOnly Property WRENCH() As System.Drawing.Bitmap
            Get
                Return ResourceManager.GetObject("WRENCH")
            End Get
        End Property
    End Module
End Namespace
