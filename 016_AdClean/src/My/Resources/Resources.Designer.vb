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

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("AdClean.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Private Function GetBitmap(ByVal name As String) As System.Drawing.Bitmap
            Return CType(ResourceManager.GetObject(name, resourceCulture), System.Drawing.Bitmap)
        End Function

        Friend ReadOnly Property computer() As System.Drawing.Bitmap
            Get
                Return GetBitmap("computer")
            End Get
        End Property

        Friend ReadOnly Property cont() As System.Drawing.Bitmap
            Get
                Return GetBitmap("cont")
            End Get
        End Property

        Friend ReadOnly Property contact() As System.Drawing.Bitmap
            Get
                Return GetBitmap("contact")
            End Get
        End Property

        Friend ReadOnly Property domain() As System.Drawing.Bitmap
            Get
                Return GetBitmap("domain")
            End Get
        End Property

        Friend ReadOnly Property FOREIGNSECURITY() As System.Drawing.Bitmap
            Get
                Return GetBitmap("FOREIGNSECURITY")
            End Get
        End Property

        Friend ReadOnly Property group() As System.Drawing.Bitmap
            Get
                Return GetBitmap("group")
            End Get
        End Property

        Friend ReadOnly Property imagesCAG04QFR() As System.Drawing.Bitmap
            Get
                Return GetBitmap("imagesCAG04QFR")
            End Get
        End Property

        Friend ReadOnly Property OU() As System.Drawing.Bitmap
            Get
                Return GetBitmap("OU")
            End Get
        End Property

        Friend ReadOnly Property untitled() As System.Drawing.Bitmap
            Get
                Return GetBitmap("untitled")
            End Get
        End Property

        Friend ReadOnly Property user() As System.Drawing.Bitmap
            Get
                Return GetBitmap("user")
            End Get
        End Property
    End Module
End Namespace
