Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property NP_Icon() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("NP_Icon", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property arrow_left_green() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_left_green", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property arrow_right_blue() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_right_blue", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property at() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("at", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property box_out() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("box_out", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property bullet_ball_glass_blue() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("bullet_ball_glass_blue", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property bullet_ball_glass_green() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("bullet_ball_glass_green", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property certificate_view() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("certificate_view", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property check() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("check", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cubes() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cubes", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property data_information() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("data_information", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property delete2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delete2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property document_view() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("document_view", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property export1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("export1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property folder_view() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("folder_view", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property form_blue() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("form_blue", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property import1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("import1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property information() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("information", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property key1_add() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("key1_add", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mail_forward() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mail_forward", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Synaptic11() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Synaptic11", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Synaptic21() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Synaptic21", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property view() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("view", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property warning() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("warning", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
