' Stand-in for Active Directory (see Directory.vb): the called members of
' System.DirectoryServices.ActiveDirectory. Forests, domains, domain controllers, global catalogs
' and the schema are read from the directory objects themselves (crossRef, server and NTDS
' Settings objects in the configuration partition, classSchema and attributeSchema objects).
Imports System.Security.Authentication

Namespace System.DirectoryServices.ActiveDirectory

    Public Enum DirectoryContextType
        Domain = 0
        Forest = 1
        DirectoryServer = 2
        ConfigurationSet = 3
        ApplicationPartition = 4
    End Enum

    Public Enum ForestMode
        Unknown = -1
        Windows2000Forest = 0
        Windows2003InterimForest = 1
        Windows2003Forest = 2
        Windows2008Forest = 3
        Windows2008R2Forest = 4
        Windows8Forest = 5
        Windows2012R2Forest = 6
    End Enum

    Public Enum DomainMode
        Unknown = -1
        Windows2000MixedDomain = 0
        Windows2000NativeDomain = 1
        Windows2003InterimDomain = 2
        Windows2003Domain = 3
        Windows2008Domain = 4
        Windows2008R2Domain = 5
        Windows8Domain = 6
        Windows2012R2Domain = 7
    End Enum

    Public Enum ActiveDirectorySyntax
        CaseExactString = 0
        CaseIgnoreString = 1
        NumericString = 2
        DirectoryString = 3
        OctetString = 4
        SecurityDescriptor = 5
        Int = 6
        Int64 = 7
        Bool = 8
        Oid = 9
        GeneralizedTime = 10
        UtcTime = 11
        DN = 12
        DNWithBinary = 13
        DNWithString = 14
        Enumeration = 15
        IA5String = 16
        PrintableString = 17
        Sid = 18
        AccessPointDN = 19
        ORName = 20
        PresentationAddress = 21
        ReplicaLink = 22
    End Enum

    <Serializable>
    Public Class ActiveDirectoryObjectNotFoundException
        Inherits Exception

        Public Sub New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    <Serializable>
    Public Class ActiveDirectoryOperationException
        Inherits Exception

        Public Sub New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class DirectoryContext
        Private ReadOnly _type As DirectoryContextType
        Private ReadOnly _name As String
        Private ReadOnly _userName As String
        Private ReadOnly _password As String

        Public Sub New(contextType As DirectoryContextType)
            Me.New(contextType, Nothing, Nothing, Nothing)
        End Sub

        Public Sub New(contextType As DirectoryContextType, name As String)
            Me.New(contextType, name, Nothing, Nothing)
        End Sub

        Public Sub New(contextType As DirectoryContextType, name As String, username As String, password As String)
            _type = contextType
            _name = name
            _userName = username
            _password = password
        End Sub

        Public ReadOnly Property ContextType As DirectoryContextType
            Get
                Return _type
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property UserName As String
            Get
                Return _userName
            End Get
        End Property

        Friend ReadOnly Property Password As String
            Get
                Return _password
            End Get
        End Property

        ''' <summary>The forest (and server, for a directory server context) the context names, with the
        ''' credentials checked as a bind checks them.</summary>
        Friend Function Locate(forests As List(Of DirForest), ByRef server As DirServer) As DirForest
            Dim forest As DirForest = Nothing
            If String.IsNullOrEmpty(_name) Then
                forest = forests.FirstOrDefault(Function(f) f.IsDefault)
            ElseIf _type = DirectoryContextType.DirectoryServer Then
                Dim host = _name
                Dim port = 0
                If host.Contains(":") Then
                    Integer.TryParse(host.Substring(host.LastIndexOf(":"c) + 1), port)
                    host = host.Substring(0, host.LastIndexOf(":"c))
                End If
                DirectoryStore.FindServer(forests, host, port, forest, server)
            Else
                forest = forests.FirstOrDefault(Function(f) f.Domains.Any(Function(d) d.DnsName.Equals(_name, StringComparison.OrdinalIgnoreCase) OrElse d.NetBiosName.Equals(_name, StringComparison.OrdinalIgnoreCase)))
            End If
            If forest Is Nothing Then Throw New ActiveDirectoryObjectNotFoundException("The specified " & If(_type = DirectoryContextType.DirectoryServer, "directory server", "forest") & " """ & _name & """ does not exist or could not be contacted.")
            If Not DirectoryStore.CheckCredentials(forest, _userName, _password) Then Throw New AuthenticationException("The user name or password is incorrect.")
            If server Is Nothing Then server = forest.Servers.FirstOrDefault()
            Return forest
        End Function

        Friend Function Derived(name As String) As DirectoryContext
            Return New DirectoryContext(DirectoryContextType.DirectoryServer, name, _userName, _password)
        End Function
    End Class

    Public Class Forest
        Implements IDisposable

        Private ReadOnly _context As DirectoryContext
        Private ReadOnly _name As String
        Private ReadOnly _schemaDn As String
        Private ReadOnly _mode As Integer
        Private ReadOnly _namingRoleOwner As String
        Private ReadOnly _globalCatalogs As List(Of String)

        Private Sub New(context As DirectoryContext, f As DirForest)
            _context = context
            _name = f.Name
            _schemaDn = f.SchemaDn
            Dim partitions = f.Find("CN=Partitions," & f.ConfigDn)
            _mode = If(partitions IsNot Nothing AndAlso partitions.Text("msDS-Behavior-Version") <> "", CInt(partitions.Text("msDS-Behavior-Version")), -1)
            _namingRoleOwner = f.Servers.Select(Function(s) s.Name).FirstOrDefault()
            _globalCatalogs = f.Servers.Where(Function(s) s.IsGlobalCatalog).Select(Function(s) s.Name).ToList()
        End Sub

        Public Shared Function GetForest(context As DirectoryContext) As Forest
            If context Is Nothing Then Throw New ArgumentNullException("context")
            Return DirectoryStore.Current().Read(
                Function(forests)
                    Dim server As DirServer = Nothing
                    Return New Forest(context, context.Locate(forests, server))
                End Function)
        End Function

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Schema As ActiveDirectorySchema
            Get
                Return New ActiveDirectorySchema(_context, _schemaDn)
            End Get
        End Property

        Public ReadOnly Property ForestMode As ForestMode
            Get
                Return CType(_mode, ForestMode)
            End Get
        End Property

        Public ReadOnly Property NamingRoleOwner As DomainController
            Get
                Return DomainController.GetDomainController(_context.Derived(_namingRoleOwner))
            End Get
        End Property

        Public ReadOnly Property GlobalCatalogs As GlobalCatalogCollection
            Get
                Return New GlobalCatalogCollection(_globalCatalogs.Select(Function(n) New GlobalCatalog(_context.Derived(n), n)))
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Class

    Public Class Domain
        Private ReadOnly _context As DirectoryContext
        Private ReadOnly _name As String
        Private ReadOnly _mode As Integer
        Private ReadOnly _controllers As List(Of String)

        Friend Sub New(context As DirectoryContext, f As DirForest, domainDn As String)
            _context = context
            Dim d = f.Domains.FirstOrDefault(Function(x) x.Dn = domainDn)
            _name = If(d IsNot Nothing, d.DnsName, DnText.ToDnsName(domainDn))
            Dim head = f.Find(domainDn)
            _mode = If(head IsNot Nothing AndAlso head.Text("msDS-Behavior-Version") <> "", CInt(head.Text("msDS-Behavior-Version")), -1)
            _controllers = f.Servers.Where(Function(s) s.DomainDn = domainDn).Select(Function(s) s.Name).ToList()
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property DomainMode As DomainMode
            Get
                Return CType(_mode, DomainMode)
            End Get
        End Property

        Public ReadOnly Property DomainControllers As DomainControllerCollection
            Get
                Return New DomainControllerCollection(_controllers.Select(Function(n) DomainController.GetDomainController(_context.Derived(n))))
            End Get
        End Property

        ''' <summary>The first domain controller of the domain holds the operations master roles.</summary>
        Public ReadOnly Property PdcRoleOwner As DomainController
            Get
                Return DomainController.GetDomainController(_context.Derived(_controllers.First()))
            End Get
        End Property

        Public ReadOnly Property RidRoleOwner As DomainController
            Get
                Return PdcRoleOwner
            End Get
        End Property

        Public ReadOnly Property InfrastructureRoleOwner As DomainController
            Get
                Return PdcRoleOwner
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Class

    Public Class DomainController
        Implements IDisposable

        Protected ReadOnly Context As DirectoryContext
        Private ReadOnly _name As String

        Friend Sub New(context As DirectoryContext, name As String)
            Me.Context = context
            _name = name
        End Sub

        Public Shared Function GetDomainController(context As DirectoryContext) As DomainController
            If context Is Nothing Then Throw New ArgumentNullException("context")
            If context.ContextType <> DirectoryContextType.DirectoryServer Then Throw New ArgumentException("The context must name a directory server.", "context")
            Return DirectoryStore.Current().Read(
                Function(forests)
                    Dim server As DirServer = Nothing
                    context.Locate(forests, server)
                    If server Is Nothing Then Throw New ActiveDirectoryObjectNotFoundException("The domain controller """ & context.Name & """ does not exist or could not be contacted.")
                    Return New DomainController(context, server.Name)
                End Function)
        End Function

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Domain As Domain
            Get
                Return DirectoryStore.Current().Read(
                    Function(forests)
                        Dim server As DirServer = Nothing
                        Dim f = Context.Locate(forests, server)
                        Return New Domain(Context, f, server.DomainDn)
                    End Function)
            End Get
        End Property

        Public ReadOnly Property Forest As Forest
            Get
                Return Forest.GetForest(Context)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Class

    Public Class GlobalCatalog
        Inherits DomainController

        Friend Sub New(context As DirectoryContext, name As String)
            MyBase.New(context, name)
        End Sub

        ''' <summary>A searcher over the whole forest, rooted at GC://server with the context's credentials.</summary>
        Public Function GetDirectorySearcher() As DirectorySearcher
            Return New DirectorySearcher(New DirectoryEntry("GC://" & Name, Context.UserName, Context.Password))
        End Function
    End Class

    Public Class GlobalCatalogCollection
        Inherits ReadOnlyCollectionBase

        Friend Sub New(items As IEnumerable(Of GlobalCatalog))
            InnerList.AddRange(items.ToList())
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As GlobalCatalog
            Get
                Return CType(InnerList(index), GlobalCatalog)
            End Get
        End Property
    End Class

    Public Class DomainControllerCollection
        Inherits ReadOnlyCollectionBase

        Friend Sub New(items As IEnumerable(Of DomainController))
            InnerList.AddRange(items.ToList())
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As DomainController
            Get
                Return CType(InnerList(index), DomainController)
            End Get
        End Property
    End Class

    Public Class ActiveDirectorySchema
        Implements IDisposable

        Private ReadOnly _context As DirectoryContext
        Private ReadOnly _name As String

        Friend Sub New(context As DirectoryContext, name As String)
            _context = context
            _name = name
        End Sub

        ''' <summary>The distinguished name of the schema naming context.</summary>
        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public Function FindClass(ldapDisplayName As String) As ActiveDirectorySchemaClass
            Return DirectoryStore.Current().Read(
                Function(forests)
                    Dim server As DirServer = Nothing
                    Dim f = _context.Locate(forests, server)
                    If f.ClassSchema(ldapDisplayName) Is Nothing Then Throw New ActiveDirectoryObjectNotFoundException("The schema class """ & ldapDisplayName & """ does not exist.")
                    Return New ActiveDirectorySchemaClass(f, ldapDisplayName)
                End Function)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ActiveDirectorySchemaClass
        Implements IDisposable

        Private ReadOnly _optional As New ActiveDirectorySchemaPropertyCollection

        ''' <summary>Reads mayContain and systemMayContain of the class, its superclasses and its auxiliary classes.</summary>
        Friend Sub New(f As DirForest, ldapDisplayName As String)
            Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim names As New List(Of String)
            Dim pending As New Queue(Of String)
            pending.Enqueue(ldapDisplayName)
            While pending.Count > 0
                Dim c = f.ClassSchema(pending.Dequeue())
                If c Is Nothing OrElse Not seen.Add(c.Text("lDAPDisplayName")) Then Continue While
                For Each attr In {"mayContain", "systemMayContain"}
                    If c.Attrs.ContainsKey(attr) Then names.AddRange(c.Attrs(attr).Select(Function(v) v.ToString()))
                Next
                For Each link In {"subClassOf", "auxiliaryClass", "systemAuxiliaryClass"}
                    If c.Attrs.ContainsKey(link) Then
                        For Each v In c.Attrs(link)
                            pending.Enqueue(v.ToString())
                        Next
                    End If
                Next
            End While
            For Each n In names.Distinct(StringComparer.OrdinalIgnoreCase)
                Dim a = f.AttributeSchema(n)
                If a IsNot Nothing Then _optional.Add(New ActiveDirectorySchemaProperty(a))
            Next
        End Sub

        Public ReadOnly Property OptionalProperties As ActiveDirectorySchemaPropertyCollection
            Get
                Return _optional
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ActiveDirectorySchemaPropertyCollection
        Inherits CollectionBase

        Public Function Add(schemaProperty As ActiveDirectorySchemaProperty) As Integer
            Return InnerList.Add(schemaProperty)
        End Function

        Default Public Property Item(index As Integer) As ActiveDirectorySchemaProperty
            Get
                Return CType(InnerList(index), ActiveDirectorySchemaProperty)
            End Get
            Set(value As ActiveDirectorySchemaProperty)
                InnerList(index) = value
            End Set
        End Property
    End Class

    ''' <summary>An attribute of the schema, from its attributeSchema object.</summary>
    Public Class ActiveDirectorySchemaProperty
        Private ReadOnly _name As String
        Private ReadOnly _syntax As ActiveDirectorySyntax
        Private ReadOnly _singleValued, _indexed, _inGc, _defunct, _onTombstone As Boolean
        Private ReadOnly _upper, _lower As Integer?

        Friend Sub New(a As DirObject)
            _name = a.Text("lDAPDisplayName")
            Dim searchFlags As Integer
            Integer.TryParse(a.Text("searchFlags"), searchFlags)
            _singleValued = a.Text("isSingleValued").Equals("TRUE", StringComparison.OrdinalIgnoreCase)
            _indexed = (searchFlags And 1) = 1
            _onTombstone = (searchFlags And 8) = 8
            _inGc = a.Text("isMemberOfPartialAttributeSet").Equals("TRUE", StringComparison.OrdinalIgnoreCase)
            _defunct = a.Text("isDefunct").Equals("TRUE", StringComparison.OrdinalIgnoreCase)
            If a.Text("rangeUpper") <> "" Then _upper = CInt(a.Text("rangeUpper"))
            If a.Text("rangeLower") <> "" Then _lower = CInt(a.Text("rangeLower"))
            Dim om = a.Text("oMSyntax")
            Select Case a.Text("attributeSyntax")
                Case "2.5.5.1" : _syntax = ActiveDirectorySyntax.DN
                Case "2.5.5.2" : _syntax = ActiveDirectorySyntax.Oid
                Case "2.5.5.3" : _syntax = ActiveDirectorySyntax.CaseExactString
                Case "2.5.5.4" : _syntax = ActiveDirectorySyntax.CaseIgnoreString
                Case "2.5.5.5" : _syntax = If(om = "19", ActiveDirectorySyntax.PrintableString, ActiveDirectorySyntax.IA5String)
                Case "2.5.5.6" : _syntax = ActiveDirectorySyntax.NumericString
                Case "2.5.5.7" : _syntax = ActiveDirectorySyntax.DNWithBinary
                Case "2.5.5.8" : _syntax = ActiveDirectorySyntax.Bool
                Case "2.5.5.9" : _syntax = If(om = "10", ActiveDirectorySyntax.Enumeration, ActiveDirectorySyntax.Int)
                Case "2.5.5.10" : _syntax = If(om = "127", ActiveDirectorySyntax.ReplicaLink, ActiveDirectorySyntax.OctetString)
                Case "2.5.5.11" : _syntax = If(om = "23", ActiveDirectorySyntax.UtcTime, ActiveDirectorySyntax.GeneralizedTime)
                Case "2.5.5.13" : _syntax = ActiveDirectorySyntax.PresentationAddress
                Case "2.5.5.14" : _syntax = If(om = "127", ActiveDirectorySyntax.DNWithString, ActiveDirectorySyntax.AccessPointDN)
                Case "2.5.5.15" : _syntax = ActiveDirectorySyntax.SecurityDescriptor
                Case "2.5.5.16" : _syntax = ActiveDirectorySyntax.Int64
                Case "2.5.5.17" : _syntax = ActiveDirectorySyntax.Sid
                Case Else : _syntax = ActiveDirectorySyntax.DirectoryString
            End Select
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Syntax As ActiveDirectorySyntax
            Get
                Return _syntax
            End Get
        End Property

        Public ReadOnly Property IsSingleValued As Boolean
            Get
                Return _singleValued
            End Get
        End Property

        Public ReadOnly Property IsIndexed As Boolean
            Get
                Return _indexed
            End Get
        End Property

        Public ReadOnly Property IsInGlobalCatalog As Boolean
            Get
                Return _inGc
            End Get
        End Property

        Public ReadOnly Property IsDefunct As Boolean
            Get
                Return _defunct
            End Get
        End Property

        Public ReadOnly Property IsOnTombstonedObject As Boolean
            Get
                Return _onTombstone
            End Get
        End Property

        Public ReadOnly Property RangeUpper As Integer?
            Get
                Return _upper
            End Get
        End Property

        Public ReadOnly Property RangeLower As Integer?
            Get
                Return _lower
            End Get
        End Property
    End Class

End Namespace
