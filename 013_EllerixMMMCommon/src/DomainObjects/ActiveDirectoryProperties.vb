' Holds plain, serializable option values for Active Directory accounts with no logic of their
' own. ActiveDirectoryProperties owns one account options object and one user profile options
' object, both created when it is constructed, so a new instance has objects to read from until a
' caller assigns Nothing.
Namespace DomainObjects

    ''' <summary>
    ''' Serializable covers every field, so any object a field refers to must be serializable too.
    ''' </summary>
    <Serializable()> _
    Public Class ActiveDirectoryAccountOptions
        ''' <summary>
        ''' False unless set; the flag is only stored here.
        ''' </summary>
        Private _migrateDisplayAttributes As Boolean

        Public Sub New()
        End Sub

        Public Property MigrateDisplayAttributes() As Boolean
            Get
                Return _migrateDisplayAttributes
            End Get
            Set(ByVal value As Boolean)
                _migrateDisplayAttributes = value
            End Set
        End Property
    End Class

    <Serializable()> _
      Public Class ActiveDirectoryProperties

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Created up front so callers can set options without building this object first; the
        ''' setter accepts Nothing without checking.
        ''' </summary>
        Private _accountOptions As ActiveDirectoryAccountOptions = New ActiveDirectoryAccountOptions
        Public Property AccountOptions() As ActiveDirectoryAccountOptions
            Get
                Return _accountOptions
            End Get
            Set(ByVal value As ActiveDirectoryAccountOptions)
                _accountOptions = value
            End Set
        End Property

        Private _userADProfileOptions As ActiveDirectoryUserADProfileOptions = New ActiveDirectoryUserADProfileOptions
        Public Property UserADProfileOptions() As ActiveDirectoryUserADProfileOptions
            Get
                Return _userADProfileOptions
            End Get
            Set(ByVal value As ActiveDirectoryUserADProfileOptions)
                _userADProfileOptions = value
            End Set
        End Property

    End Class

    <Serializable()> _
    Public Class ActiveDirectoryUserADProfileOptions
        ''' <summary>
        ''' Both paths start as Nothing, not as empty strings.
        ''' </summary>
        Private _logonScript As String
        Private _profilePath As String

        Public Sub New()
        End Sub

        Public Property LogOnScript() As String
            Get
                Return _logonScript
            End Get
            Set(ByVal value As String)
                _logonScript = value
            End Set
        End Property

        Public Property ProfilePath() As String
            Get
                Return _profilePath
            End Get
            Set(ByVal value As String)
                _profilePath = value
            End Set
        End Property
    End Class
End Namespace
