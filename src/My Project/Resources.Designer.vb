Namespace My.Resources

    ''' <summary>
    ''' Strongly typed access to the images and icon in My Project\Resources.resx.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("VelriVan.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property logo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("logo"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mysql_logo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mysql_logo"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property valvivex() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("valvivex"), Global.System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
