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
                    resourceMan = New Global.System.Resources.ResourceManager("ZALNOVIA.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property konec02() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("konec02"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Ok_20px01() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Ok_20px01"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cancel_big() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cancel_big"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property info042() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("info042"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
