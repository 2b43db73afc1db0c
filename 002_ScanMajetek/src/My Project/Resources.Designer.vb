Option Strict On
Option Explicit On

Namespace My.Resources

    ' The project's images, read from My Project\Resources.resx.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ScanMajetek.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property all_file_20px() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("all_file_20px"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property konec02() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("konec02"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property logo_draralio_30x60pix() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("logo_draralio_30x60pix"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property kolo04() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("kolo04"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
