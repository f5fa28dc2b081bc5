Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("SelviBex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property blueflag() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("blueflag"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property checkered() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("checkered"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property dblyellowflag() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("dblyellowflag"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property greenflag() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("greenflag"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property purpleflag() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("purpleflag"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property redflag() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("redflag"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property whiteflag() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("whiteflag"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property yellowflag() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("yellowflag"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
