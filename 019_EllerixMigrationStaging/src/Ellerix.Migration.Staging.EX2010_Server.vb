''' <summary>
''' Holds the description of one Exchange server as a serializable set of flags and strings, with no
''' behaviour of its own. Each property reads or writes one private field, and nothing here derives
''' one value from another or checks them. Callers fill an instance through the setters and read it
''' back later. Because the class is marked Serializable, formatters that copy fields store the
''' private field names, so renaming a field changes the stored shape.
''' </summary>
<Serializable()> _
Public Class EX2010Server

    Private _IsCASServer As Boolean
    Private _IsMailBoxServer As Boolean
    Private _IsE14OrLater As Boolean
    Private _IsUMServer As Boolean
    Private _IsHUBTransport As Boolean
    Private _ServerName As String
    Private _FQDN As String
    Private _MemberofADDomain As String
    Private _MemberofADSite As String
    Private _LegDN As String
    Private _DN As String
    Private _IsValid As Boolean
    Private _ServerEdition As String
    Private _AdminDisplayVersion As String
  

    ''' <summary>
    ''' Starts every string as an empty string rather than Nothing, so a property that was never
    ''' assigned can be read and compared without a null check; the Boolean assignments only restate
    ''' their default of False.
    ''' </summary>
    Public Sub New()
        _IsCASServer = False
        _IsMailBoxServer = False
        _IsE14OrLater = False
        _IsUMServer = False
        _IsHUBTransport = False
        _ServerName = ""
        _FQDN = ""
        _MemberofADDomain = ""
        _MemberofADSite = ""
        _LegDN = ""
        _DN = ""
        _IsValid = False
        _ServerEdition = ""
        _AdminDisplayVersion = ""
    End Sub

    Public Property IsCASServer() As Boolean
        Get
            Return _IsCASServer
        End Get
        Set(ByVal value As Boolean)
            _IsCASServer = value
        End Set
    End Property

    Public Property IsMailboxServer() As Boolean
        Get
            Return _IsMailBoxServer
        End Get
        Set(ByVal value As Boolean)
            _IsMailBoxServer = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed under this name but backed by _IsE14OrLater; nothing in the class keeps it in step
    ''' with AdminDisplayVersion, so the two can disagree.
    ''' </summary>
    Public Property IsE14iorLaterServer() As Boolean
        Get
            Return _IsE14OrLater
        End Get
        Set(ByVal value As Boolean)
            _IsE14OrLater = value
        End Set
    End Property

    Public Property IsUMServer() As Boolean
        Get
            Return _IsUMServer
        End Get
        Set(ByVal value As Boolean)
            _IsUMServer = value
        End Set
    End Property

    Public Property IsHUBTransport() As Boolean
        Get
            Return _IsHUBTransport
        End Get
        Set(ByVal value As Boolean)
            _IsHUBTransport = value
        End Set
    End Property

    ''' <summary>
    ''' Setters store whatever they receive, including Nothing, so the empty-string default from the
    ''' constructor holds only until a caller assigns Nothing.
    ''' </summary>
    Public Property ServerName() As String
        Get
            Return _ServerName
        End Get
        Set(ByVal value As String)
            _ServerName = value
        End Set
    End Property

    Public Property FQDN() As String
        Get
            Return _FQDN
        End Get
        Set(ByVal value As String)
            _FQDN = value
        End Set
    End Property

    Public Property MemberofADDomain() As String
        Get
            Return _MemberofADDomain
        End Get
        Set(ByVal value As String)
            _MemberofADDomain = value
        End Set
    End Property


    Public Property MemberofADSite() As String
        Get
            Return _MemberofADSite
        End Get
        Set(ByVal value As String)
            _MemberofADSite = value
        End Set
    End Property

    Public Property LegDN() As String
        Get
            Return _LegDN
        End Get
        Set(ByVal value As String)
            _LegDN = value
        End Set
    End Property
    Public Property DN() As String
        Get
            Return _DN
        End Get
        Set(ByVal value As String)
            _DN = value
        End Set
    End Property
   
    ''' <summary>
    ''' Only a stored flag: nothing in this class sets it from the other fields, so its meaning is
    ''' whatever the assigning code decides.
    ''' </summary>
    Public Property IsValid() As Boolean
        Get
            Return _IsValid
        End Get
        Set(ByVal value As Boolean)
            _IsValid = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by _ServerEdition; callers must use the property name exactly as spelled here.
    ''' </summary>
    Public Property ServerEdititon() As String
        Get
            Return _ServerEdition
        End Get
        Set(ByVal value As String)
            _ServerEdition = value
        End Set
    End Property

    Public Property AdminDisplayVersion() As String
        Get
            Return _AdminDisplayVersion
        End Get
        Set(ByVal value As String)
            _AdminDisplayVersion = value
        End Set
    End Property



End Class
