Namespace My.Resources
    ''' <summary>
    ''' The program's images (blank placeholders), read from Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property Logo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Logo", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Searching() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Searching", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SmallButton() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SmallButton", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PanelBackground1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PanelBackground1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PanelBackground2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PanelBackground2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PanelBackground3() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PanelBackground3", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PanelBackground4() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PanelBackground4", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UpdateStatus() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UpdateStatus", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
