Option Strict On
Option Explicit On

Namespace My.Resources

    ' The images of Resources.resx (blank placeholders).
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Ellerix.Components.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property add2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("add2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property address_book2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("address_book2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property check2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("check2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property delete2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delete2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property document() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("document", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property edit() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edit", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property key1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("key1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property network() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("network", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property node_add() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("node_add", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pageloading() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("pageloading", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property redo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("redo", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property server_mail() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("server_mail", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property window_add() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("window_add", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
