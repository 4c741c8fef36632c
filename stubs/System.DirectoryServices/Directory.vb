' Stand-in for Active Directory, the host behind System.DirectoryServices: the directory data
' file, shared by every process of this machine. The file holds one <forest> element per forest,
' each with its objects (domain, configuration and schema naming contexts, accounts and the rest)
' and the host names that reach its domain controllers. The path is the environment variable
' ELLERIX_DIRECTORY, or directory.xml beside the program. Every read or write takes a lock on
' "<file>.lock" and re-reads the file when another process has changed it.
Imports System.Globalization
Imports System.IO
Imports System.Security.Principal
Imports System.Text
Imports System.Threading
Imports System.Xml

Namespace System.DirectoryServices

    ''' <summary>One directory object: its distinguished name and attribute values.</summary>
    Friend NotInheritable Class DirObject
        Public Dn As String
        Public ReadOnly Attrs As New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)

        Public ReadOnly Property Key As String
            Get
                Return DnText.Normalize(Dn)
            End Get
        End Property

        Public Function First(name As String) As Object
            Dim vals As List(Of Object) = Nothing
            If Attrs.TryGetValue(name, vals) AndAlso vals.Count > 0 Then Return vals(0)
            Return Nothing
        End Function

        Public Function Text(name As String) As String
            Dim v = First(name)
            If v Is Nothing Then Return ""
            Return v.ToString()
        End Function

        Public Function HasClass(className As String) As Boolean
            Dim vals As List(Of Object) = Nothing
            If Not Attrs.TryGetValue("objectClass", vals) Then Return False
            For Each v In vals
                If String.Equals(v.ToString(), className, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Public ReadOnly Property MostSpecificClass As String
            Get
                Dim vals As List(Of Object) = Nothing
                If Attrs.TryGetValue("objectClass", vals) AndAlso vals.Count > 0 Then Return vals(vals.Count - 1).ToString()
                Return ""
            End Get
        End Property
    End Class

    ''' <summary>A value of the file with no type given, typed by the schema once the forest is read.</summary>
    Friend NotInheritable Class RawText
        Public Text As String

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>A domain controller, as its server object in the configuration partition describes it.</summary>
    Friend NotInheritable Class DirServer
        Public Name As String
        Public DomainDn As String
        Public ServerDn As String
        Public IsGlobalCatalog As Boolean
    End Class

    ''' <summary>A domain naming context of a forest.</summary>
    Friend NotInheritable Class DirDomain
        Public Dn As String
        Public DnsName As String
        Public NetBiosName As String
    End Class

    ''' <summary>A host name and port that reach one domain controller of a forest.</summary>
    Friend NotInheritable Class DirEndpoint
        Public Host As String
        Public Port As Integer
        Public Server As String
    End Class

    ''' <summary>One forest: its objects in creation order, its update sequence number and what is derived from them.</summary>
    Friend NotInheritable Class DirForest
        Public IsDefault As Boolean
        Public Usn As Long
        Public ReadOnly Objects As New List(Of DirObject)
        Public ReadOnly Index As New Dictionary(Of String, DirObject)(StringComparer.Ordinal)
        Public ReadOnly Endpoints As New List(Of DirEndpoint)

        Private _derived As Boolean
        Private _configDn, _schemaDn, _rootDn As String
        Private _domains As List(Of DirDomain)
        Private _servers As List(Of DirServer)
        Private _attributes As Dictionary(Of String, DirObject)
        Private _classes As Dictionary(Of String, DirObject)
        Private _backLinks As Dictionary(Of String, Dictionary(Of String, List(Of Object)))

        ''' <summary>Forward links and the back links the directory keeps for them.</summary>
        Public Shared ReadOnly LinkPairs As String(,) = {{"member", "memberOf"}, {"altRecipient", "altRecipientBL"}, {"homeMDB", "homeMDBBL"}}

        Public Sub Changed()
            _derived = False
            _backLinks = Nothing
        End Sub

        Private Sub Derive()
            If _derived Then Return
            _configDn = "" : _schemaDn = "" : _rootDn = ""
            _domains = New List(Of DirDomain)
            _servers = New List(Of DirServer)
            _attributes = New Dictionary(Of String, DirObject)(StringComparer.OrdinalIgnoreCase)
            _classes = New Dictionary(Of String, DirObject)(StringComparer.OrdinalIgnoreCase)
            For Each o In Objects
                If o.HasClass("configuration") Then _configDn = o.Dn
                If o.HasClass("dMD") Then _schemaDn = o.Dn
                If o.HasClass("attributeSchema") Then _attributes(o.Text("lDAPDisplayName")) = o
                If o.HasClass("classSchema") Then _classes(o.Text("lDAPDisplayName")) = o
            Next
            For Each o In Objects
                If o.HasClass("domainDNS") Then
                    Dim d As New DirDomain With {.Dn = o.Dn, .DnsName = DnText.ToDnsName(o.Dn), .NetBiosName = ""}
                    For Each x In Objects
                        If x.HasClass("crossRef") AndAlso DnText.Normalize(x.Text("nCName")) = o.Key Then
                            If x.Text("dnsRoot") <> "" Then d.DnsName = x.Text("dnsRoot")
                            d.NetBiosName = x.Text("nETBIOSName")
                        End If
                    Next
                    If d.NetBiosName = "" Then d.NetBiosName = d.DnsName.Split("."c)(0).ToUpperInvariant()
                    _domains.Add(d)
                    If _configDn.EndsWith("," & o.Dn, StringComparison.OrdinalIgnoreCase) Then _rootDn = o.Dn
                End If
            Next
            If _rootDn = "" AndAlso _domains.Count > 0 Then _rootDn = _domains(0).Dn
            _derived = True
            For Each o In Objects
                If o.HasClass("server") AndAlso o.Text("dnsHostName") <> "" Then
                    Dim s As New DirServer With {.Name = o.Text("dnsHostName"), .ServerDn = o.Dn, .DomainDn = _rootDn}
                    Dim ref = o.Text("serverReference")
                    Dim at = ref.IndexOf("DC=", StringComparison.OrdinalIgnoreCase)
                    If at >= 0 Then s.DomainDn = DomainOf(ref.Substring(at))
                    Dim ntds As DirObject = Nothing
                    If Index.TryGetValue(DnText.Normalize("CN=NTDS Settings," & o.Dn), ntds) Then
                        Dim options As Long
                        Long.TryParse(ntds.Text("options"), options)
                        s.IsGlobalCatalog = (options And 1) = 1
                    End If
                    _servers.Add(s)
                End If
            Next
        End Sub

        Public ReadOnly Property ConfigDn As String
            Get
                Derive()
                Return _configDn
            End Get
        End Property

        Public ReadOnly Property SchemaDn As String
            Get
                Derive()
                Return _schemaDn
            End Get
        End Property

        Public ReadOnly Property RootDomainDn As String
            Get
                Derive()
                Return _rootDn
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return DnText.ToDnsName(RootDomainDn)
            End Get
        End Property

        Public ReadOnly Property Domains As List(Of DirDomain)
            Get
                Derive()
                Return _domains
            End Get
        End Property

        Public ReadOnly Property Servers As List(Of DirServer)
            Get
                Derive()
                Return _servers
            End Get
        End Property

        Public Function AttributeSchema(ldapName As String) As DirObject
            Derive()
            Dim o As DirObject = Nothing
            If ldapName IsNot Nothing AndAlso _attributes.TryGetValue(ldapName, o) Then Return o
            Return Nothing
        End Function

        Public Function ClassSchema(ldapName As String) As DirObject
            Derive()
            Dim o As DirObject = Nothing
            If ldapName IsNot Nothing AndAlso _classes.TryGetValue(ldapName, o) Then Return o
            Return Nothing
        End Function

        ''' <summary>The attributeSyntax OID of an attribute, or "" when the schema does not hold it.</summary>
        Public Function Syntax(ldapName As String) As String
            Dim a = AttributeSchema(ldapName)
            If a Is Nothing Then Return ""
            Return a.Text("attributeSyntax")
        End Function

        Public Function IsDnAttribute(ldapName As String) As Boolean
            If Syntax(ldapName) = "2.5.5.1" Then Return True
            For i = 0 To LinkPairs.GetUpperBound(0)
                If String.Equals(LinkPairs(i, 0), ldapName, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Public Function IsLink(ldapName As String) As Boolean
            For i = 0 To LinkPairs.GetUpperBound(0)
                If String.Equals(LinkPairs(i, 0), ldapName, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        ''' <summary>The back-link values of an object (memberOf and the like), computed from the forward links.</summary>
        Public Function BackLinks(key As String) As Dictionary(Of String, List(Of Object))
            If _backLinks Is Nothing Then
                _backLinks = New Dictionary(Of String, Dictionary(Of String, List(Of Object)))(StringComparer.Ordinal)
                For Each o In Objects
                    For i = 0 To LinkPairs.GetUpperBound(0)
                        Dim vals As List(Of Object) = Nothing
                        If Not o.Attrs.TryGetValue(LinkPairs(i, 0), vals) Then Continue For
                        For Each v In vals
                            Dim target = DnText.Normalize(CStr(v))
                            If Not _backLinks.ContainsKey(target) Then _backLinks(target) = New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)
                            If Not _backLinks(target).ContainsKey(LinkPairs(i, 1)) Then _backLinks(target)(LinkPairs(i, 1)) = New List(Of Object)
                            _backLinks(target)(LinkPairs(i, 1)).Add(o.Dn)
                        Next
                    Next
                Next
            End If
            Dim result As Dictionary(Of String, List(Of Object)) = Nothing
            If _backLinks.TryGetValue(key, result) Then Return result
            Return New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)
        End Function

        ''' <summary>The naming context (domain, configuration or schema) that holds a DN.</summary>
        Public Function NamingContextOf(dn As String) As String
            Dim key = DnText.Normalize(dn)
            Dim best = ""
            For Each nc In New String() {ConfigDn, SchemaDn}.Concat(Domains.Select(Function(d) d.Dn))
                Dim k = DnText.Normalize(nc)
                If k <> "" AndAlso (key = k OrElse key.EndsWith("," & k, StringComparison.Ordinal)) AndAlso k.Length > best.Length Then best = k
            Next
            Return best
        End Function

        Public Function DomainOf(dn As String) As String
            Dim key = DnText.Normalize(dn)
            Dim best As DirDomain = Nothing
            For Each d In Domains
                Dim k = DnText.Normalize(d.Dn)
                If (key = k OrElse key.EndsWith("," & k, StringComparison.Ordinal)) AndAlso (best Is Nothing OrElse k.Length > best.Dn.Length) Then best = d
            Next
            If best Is Nothing Then Return RootDomainDn
            Return best.Dn
        End Function

        Public Function Find(dn As String) As DirObject
            Dim o As DirObject = Nothing
            If dn IsNot Nothing AndAlso Index.TryGetValue(DnText.Normalize(dn), o) Then Return o
            Return Nothing
        End Function

        Public Sub Add(o As DirObject)
            Objects.Add(o)
            Index(o.Key) = o
            Changed()
        End Sub

        Public Sub Remove(o As DirObject)
            Objects.Remove(o)
            Index.Remove(o.Key)
            Changed()
        End Sub

        ''' <summary>Every object at or below a DN, parents first.</summary>
        Public Function Subtree(dn As String) As List(Of DirObject)
            Dim key = DnText.Normalize(dn)
            Return Objects.Where(Function(o) o.Key = key OrElse o.Key.EndsWith("," & key, StringComparison.Ordinal)).OrderBy(Function(o) o.Key.Length).ToList()
        End Function

        Public Function NextUsn() As Long
            Usn += 1
            Return Usn
        End Function
    End Class

    ''' <summary>Distinguished names: splitting, escaping and the case-free form used as a key.</summary>
    Friend NotInheritable Class DnText
        Private Sub New()
        End Sub

        ''' <summary>Splits a DN into its RDNs as written ("CN=Smith\, John", "OU=Users", ...).</summary>
        Public Shared Function Split(dn As String) As List(Of String)
            Dim parts As New List(Of String)
            If String.IsNullOrEmpty(dn) Then Return parts
            Dim sb As New StringBuilder
            Dim i = 0
            While i < dn.Length
                Dim c = dn(i)
                If c = "\"c AndAlso i + 1 < dn.Length Then
                    sb.Append(c).Append(dn(i + 1))
                    i += 2
                    Continue While
                End If
                If c = ","c OrElse c = ";"c Then
                    parts.Add(sb.ToString().Trim())
                    sb.Clear()
                Else
                    sb.Append(c)
                End If
                i += 1
            End While
            If sb.ToString().Trim() <> "" Then parts.Add(sb.ToString().Trim())
            Return parts
        End Function

        Public Shared Function RdnType(rdn As String) As String
            Dim at = rdn.IndexOf("="c)
            If at < 0 Then Return ""
            Return rdn.Substring(0, at).Trim()
        End Function

        Public Shared Function RdnValue(rdn As String) As String
            Dim at = rdn.IndexOf("="c)
            Return Unescape(rdn.Substring(at + 1))
        End Function

        ''' <summary>Removes DN escapes: "\," and the two-digit hex form "\2C" (UTF-8 bytes).</summary>
        Public Shared Function Unescape(value As String) As String
            Dim bytes As New List(Of Byte)
            Dim sb As New StringBuilder
            Dim flush = Sub()
                            If bytes.Count > 0 Then sb.Append(Encoding.UTF8.GetString(bytes.ToArray())) : bytes.Clear()
                        End Sub
            Dim v = value.Trim()
            Dim i = 0
            While i < v.Length
                If v(i) = "\"c AndAlso i + 1 < v.Length Then
                    Dim hex As Integer
                    If i + 2 < v.Length AndAlso Integer.TryParse(v.Substring(i + 1, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, hex) Then
                        bytes.Add(CByte(hex))
                        i += 3
                    Else
                        flush()
                        sb.Append(v(i + 1))
                        i += 2
                    End If
                Else
                    flush()
                    sb.Append(v(i))
                    i += 1
                End If
            End While
            flush()
            Return sb.ToString()
        End Function

        Public Shared Function Escape(value As String) As String
            Dim sb As New StringBuilder
            For i = 0 To value.Length - 1
                Dim c = value(i)
                If ",+""\<>;".IndexOf(c) >= 0 OrElse (i = 0 AndAlso (c = "#"c OrElse c = " "c)) OrElse (i = value.Length - 1 AndAlso c = " "c) Then
                    sb.Append("\"c).Append(c)
                ElseIf c = vbLf OrElse c = vbCr Then
                    sb.Append("\").Append(AscW(c).ToString("X2"))
                Else
                    sb.Append(c)
                End If
            Next
            Return sb.ToString()
        End Function

        ''' <summary>The DN as the directory writes it: upper-case attribute types, values escaped one way.</summary>
        Public Shared Function Canonical(dn As String) As String
            Return String.Join(",", Split(dn).Select(Function(r) RdnType(r).ToUpperInvariant() & "=" & Escape(RdnValue(r))))
        End Function

        ''' <summary>The case-free form of a DN, used to compare and index names.</summary>
        Public Shared Function Normalize(dn As String) As String
            If String.IsNullOrEmpty(dn) Then Return ""
            Return Canonical(dn).ToLowerInvariant()
        End Function

        Public Shared Function Parent(dn As String) As String
            Dim parts = Split(dn)
            If parts.Count <= 1 Then Return ""
            Return String.Join(",", parts.Skip(1))
        End Function

        Public Shared Function Rdn(dn As String) As String
            Dim parts = Split(dn)
            If parts.Count = 0 Then Return ""
            Return parts(0)
        End Function

        ''' <summary>"DC=source,DC=example" gives "source.example".</summary>
        Public Shared Function ToDnsName(dn As String) As String
            Return String.Join(".", Split(dn).Where(Function(r) RdnType(r).Equals("DC", StringComparison.OrdinalIgnoreCase)).Select(Function(r) RdnValue(r)))
        End Function

        Public Shared Function IsUnder(key As String, baseKey As String) As Boolean
            Return baseKey = "" OrElse key = baseKey OrElse key.EndsWith("," & baseKey, StringComparison.Ordinal)
        End Function
    End Class

    ''' <summary>An ADsPath: LDAP://server:port/DN, GC://server/DN, LDAP://DN or LDAP://server/RootDSE.</summary>
    Friend NotInheritable Class AdsPath
        Public Provider As String = "LDAP"
        Public Host As String = ""
        Public Port As Integer
        Public Dn As String = ""
        Public IsRootDse As Boolean

        Public ReadOnly Property IsGC As Boolean
            Get
                Return Provider.Equals("GC", StringComparison.OrdinalIgnoreCase) OrElse Port = 3268 OrElse Port = 3269
            End Get
        End Property

        Public Shared Function Parse(path As String) As AdsPath
            If String.IsNullOrEmpty(path) Then Throw DirectoryErrors.BadPath(path)
            Dim sep = path.IndexOf("://", StringComparison.Ordinal)
            If sep <= 0 Then Throw DirectoryErrors.BadPath(path)
            Dim p As New AdsPath With {.Provider = path.Substring(0, sep)}
            If Not p.Provider.Equals("LDAP", StringComparison.OrdinalIgnoreCase) AndAlso Not p.Provider.Equals("GC", StringComparison.OrdinalIgnoreCase) Then Throw DirectoryErrors.BadPath(path)
            Dim rest = path.Substring(sep + 3)
            Dim slash = -1
            For i = 0 To rest.Length - 1
                If rest(i) = "\"c Then
                    i += 1
                ElseIf rest(i) = "/"c Then
                    slash = i
                    Exit For
                End If
            Next
            Dim first = If(slash >= 0, rest.Substring(0, slash), rest)
            If first.Contains("=") Then
                p.Dn = rest
            ElseIf slash >= 0 Then
                p.Host = first
                p.Dn = rest.Substring(slash + 1)
            ElseIf first.Equals("RootDSE", StringComparison.OrdinalIgnoreCase) Then
                p.Dn = first
            Else
                p.Host = first
            End If
            Dim colon = p.Host.LastIndexOf(":"c)
            If colon > 0 Then
                Integer.TryParse(p.Host.Substring(colon + 1), p.Port)
                p.Host = p.Host.Substring(0, colon)
            End If
            p.Dn = p.Dn.Replace("\/", "/")
            If p.Dn.Equals("RootDSE", StringComparison.OrdinalIgnoreCase) Then
                p.IsRootDse = True
                p.Dn = ""
            End If
            Return p
        End Function

        ''' <summary>"LDAP://server:port/" or "LDAP://" for a serverless path.</summary>
        Public ReadOnly Property Prefix As String
            Get
                Dim s = Provider & "://"
                If Host <> "" Then s &= Host & If(Port <> 0, ":" & Port.ToString(CultureInfo.InvariantCulture), "") & "/"
                Return s
            End Get
        End Property

        Public Function WithDn(dn As String) As String
            If String.IsNullOrEmpty(dn) Then Return Prefix.TrimEnd("/"c)
            Return Prefix & dn.Replace("/", "\/")
        End Function
    End Class

    ''' <summary>Where a path lands: the forest, the domain controller and the object's DN.</summary>
    Friend NotInheritable Class Target
        Public Forest As DirForest
        Public Server As DirServer
        Public Path As AdsPath
        Public Dn As String
        Public IsRootDse As Boolean
        Public IsGcRoot As Boolean

        Public ReadOnly Property Key As String
            Get
                Return DnText.Normalize(Dn)
            End Get
        End Property
    End Class

    ''' <summary>The errors Active Directory and ADSI give, with their HRESULTs.</summary>
    Friend NotInheritable Class DirectoryErrors
        Private Sub New()
        End Sub

        Public Shared Function NoSuchObject(dn As String) As DirectoryServicesCOMException
            Return New DirectoryServicesCOMException("There is no such object on the server." & vbCrLf, &H80072030, &H208D, "0000208D: NameErr: DSID-03100241, problem 2001 (NO_OBJECT), data 0, best match of:" & vbLf & vbTab & "'" & DnText.Parent(dn) & "'" & vbLf)
        End Function

        Public Shared Function BadCredentials() As DirectoryServicesCOMException
            Return New DirectoryServicesCOMException("The user name or password is incorrect." & vbCrLf, &H8007052E, &H8009030C, "8009030C: LdapErr: DSID-0C0906B5, comment: AcceptSecurityContext error, data 52e, v4563")
        End Function

        Public Shared Function AlreadyExists() As DirectoryServicesCOMException
            Return New DirectoryServicesCOMException("The object already exists." & vbCrLf, &H80071392, &H2071, "00002071: UpdErr: DSID-030503F9, problem 6005 (ENTRY_EXISTS), data 0")
        End Function

        Public Shared Function NotLeaf() As DirectoryServicesCOMException
            Return New DirectoryServicesCOMException("The directory service can perform the requested operation only on a leaf object." & vbCrLf, &H80072015, &H2015, "00002015: UpdErr: DSID-030A0B8E, problem 6003 (CANT_ON_NON_LEAF), data 0")
        End Function

        Public Shared Function NoValue() As DirectoryServicesCOMException
            Return New DirectoryServicesCOMException("The specified directory service attribute or value does not exist." & vbCrLf, &H8007200A, &H2010, "00002010: AtrErr: DSID-03151B3A, #1:" & vbLf & vbTab & "0: 00000000: DSID-03151B3A, problem 1001 (NO_ATTRIBUTE_OR_VAL), data 0")
        End Function

        Public Shared Function ServerDown() As Runtime.InteropServices.COMException
            Return New Runtime.InteropServices.COMException("The server is not operational." & vbCrLf, &H8007203A)
        End Function

        Public Shared Function BadPath(path As String) As Runtime.InteropServices.COMException
            Return New Runtime.InteropServices.COMException("Unknown error (0x80005000)", &H80005000)
        End Function
    End Class

    ''' <summary>The directory data file and the lock that several processes share.</summary>
    Friend NotInheritable Class DirectoryStore
        Private Shared ReadOnly _gate As New Object
        Private Shared ReadOnly _stores As New Dictionary(Of String, DirectoryStore)(StringComparer.Ordinal)

        Public ReadOnly FilePath As String
        Private _forests As List(Of DirForest)
        Private _schemaTemplate As XmlElement
        Private _generation As String = Nothing

        Private Sub New(path As String)
            FilePath = path
        End Sub

        ''' <summary>The store of the file named by ELLERIX_DIRECTORY, or of directory.xml beside the program.</summary>
        Public Shared Function Current() As DirectoryStore
            Dim path = Environment.GetEnvironmentVariable("ELLERIX_DIRECTORY")
            If String.IsNullOrEmpty(path) Then path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "directory.xml")
            path = IO.Path.GetFullPath(path)
            SyncLock _gate
                Dim s As DirectoryStore = Nothing
                If Not _stores.TryGetValue(path, s) Then
                    s = New DirectoryStore(path)
                    _stores(path) = s
                End If
                Return s
            End SyncLock
        End Function

        Public Function Read(Of T)(work As Func(Of List(Of DirForest), T)) As T
            Return Locked(False, work)
        End Function

        Public Function Write(Of T)(work As Func(Of List(Of DirForest), T)) As T
            Return Locked(True, work)
        End Function

        Private Function Locked(Of T)(write As Boolean, work As Func(Of List(Of DirForest), T)) As T
            SyncLock _gate
                If Not File.Exists(FilePath) Then Throw DirectoryErrors.ServerDown()
                Using lockFile As New FileStream(FilePath & ".lock", FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite Or FileShare.Delete)
                    Dim waited = Stopwatch.StartNew()
                    Do
                        Try
                            lockFile.Lock(0, 1)
                            Exit Do
                        Catch ex As IOException
                            If waited.Elapsed.TotalSeconds > 60 Then Throw
                            Thread.Sleep(5)
                        End Try
                    Loop
                    Try
                        Dim buf(63) As Byte
                        lockFile.Position = 0
                        Dim n = lockFile.Read(buf, 0, buf.Length)
                        Dim generation = Encoding.ASCII.GetString(buf, 0, n)
                        Dim mustSave = False
                        If _forests Is Nothing OrElse generation <> _generation Then mustSave = Load()
                        Dim result As T
                        Try
                            result = work(_forests)
                        Catch
                            If write Then _forests = Nothing
                            Throw
                        End Try
                        If write OrElse mustSave Then
                            Save()
                            _generation = Guid.NewGuid().ToString("N")
                            lockFile.SetLength(0)
                            lockFile.Position = 0
                            Dim g = Encoding.ASCII.GetBytes(_generation)
                            lockFile.Write(g, 0, g.Length)
                            lockFile.Flush()
                        Else
                            _generation = generation
                        End If
                        Return result
                    Finally
                        lockFile.Unlock(0, 1)
                    End Try
                End Using
            End SyncLock
        End Function

        ''' <summary>Reads the file. Objects the file lists without their operational attributes get them, as at
        ''' creation; returns True when that happened, so the file is written back at once.</summary>
        Private Function Load() As Boolean
            Dim doc As New XmlDocument
            doc.Load(FilePath)
            _forests = New List(Of DirForest)
            _schemaTemplate = TryCast(doc.DocumentElement.SelectSingleNode("schema"), XmlElement)
            Dim filled = False
            For Each fe As XmlElement In doc.DocumentElement.SelectNodes("forest")
                Dim f As New DirForest With {.IsDefault = fe.GetAttribute("default") = "true"}
                Long.TryParse(fe.GetAttribute("usn"), f.Usn)
                For Each ee As XmlElement In fe.SelectNodes("endpoint")
                    f.Endpoints.Add(New DirEndpoint With {.Host = ee.GetAttribute("host"), .Port = If(ee.GetAttribute("port") = "", 0, CInt(ee.GetAttribute("port"))), .Server = ee.GetAttribute("server")})
                Next
                Dim pending As New List(Of Tuple(Of DirObject, String))
                For Each oe As XmlElement In fe.SelectNodes("object")
                    pending.Add(Tuple.Create(ReadObject(oe, ""), oe.GetAttribute("class")))
                Next
                Dim schemaHead = pending.FirstOrDefault(Function(p) p.Item2 = "dMD" OrElse p.Item1.Attrs.ContainsKey("objectClass") AndAlso p.Item1.Attrs("objectClass").Contains("dMD"))
                If _schemaTemplate IsNot Nothing AndAlso schemaHead IsNot Nothing Then
                    For Each oe As XmlElement In _schemaTemplate.SelectNodes("object")
                        Dim o = ReadObject(oe, schemaHead.Item1.Dn)
                        If Not pending.Any(Function(p) p.Item1.Key = o.Key) Then pending.Add(Tuple.Create(o, oe.GetAttribute("class")))
                    Next
                End If
                For Each p In pending
                    f.Add(p.Item1)
                Next
                For Each o In f.Objects
                    For Each name In o.Attrs.Keys.ToList()
                        o.Attrs(name) = o.Attrs(name).Select(Function(v) If(TypeOf v Is RawText, ToStoreValue(f, name, CType(v, RawText).Text), v)).ToList()
                    Next
                Next
                f.Changed()
                For Each p In pending
                    If Not p.Item1.Attrs.ContainsKey("objectGUID") Then
                        Provision(f, p.Item1, p.Item2)
                        filled = True
                    End If
                Next
                f.Changed()
                _forests.Add(f)
            Next
            If _forests.Count > 0 AndAlso Not _forests.Any(Function(x) x.IsDefault) Then _forests(0).IsDefault = True
            Return filled
        End Function


        Private Shared Function ReadObject(oe As XmlElement, schemaDn As String) As DirObject
            Dim expand = Function(s As String) If(schemaDn = "", s, s.Replace("{schema}", schemaDn))
            Dim o As New DirObject
            o.Dn = expand(oe.GetAttribute("dn"))
            If schemaDn <> "" Then o.Dn &= "," & schemaDn
            o.Dn = DnText.Canonical(o.Dn)
            If oe.GetAttribute("class") <> "" Then AddValue(o, "objectClass", oe.GetAttribute("class"))
            For Each at As XmlAttribute In oe.Attributes
                If at.Name <> "dn" AndAlso at.Name <> "class" Then AddValue(o, at.Name, New RawText With {.Text = expand(at.Value)})
            Next
            For Each ae As XmlElement In oe.SelectNodes("a")
                Dim name = ae.GetAttribute("n")
                Dim text = expand(ae.InnerText)
                Dim value As Object
                Select Case ae.GetAttribute("t")
                    Case "int" : value = Integer.Parse(text, CultureInfo.InvariantCulture)
                    Case "long" : value = Long.Parse(text, CultureInfo.InvariantCulture)
                    Case "bool" : value = text.Equals("TRUE", StringComparison.OrdinalIgnoreCase)
                    Case "bin" : value = Convert.FromBase64String(text)
                    Case "guid" : value = New Guid(text).ToByteArray()
                    Case "sid" : value = SidBytes(text)
                    Case "time" : value = ParseTime(text)
                    Case "str" : value = text
                    Case Else : value = New RawText With {.Text = text}
                End Select
                AddValue(o, name, value)
            Next
            Return o
        End Function

        Private Shared Sub AddValue(o As DirObject, name As String, value As Object)
            If Not o.Attrs.ContainsKey(name) Then o.Attrs(name) = New List(Of Object)
            o.Attrs(name).Add(value)
        End Sub

        Private Sub Save()
            Dim settings As New XmlWriterSettings With {.Indent = True, .Encoding = New UTF8Encoding(False)}
            Dim temp = FilePath & ".new"
            Using w = XmlWriter.Create(temp, settings)
                w.WriteStartElement("directory")
                If _schemaTemplate IsNot Nothing Then _schemaTemplate.WriteTo(w)
                For Each f In _forests
                    w.WriteStartElement("forest")
                    If f.IsDefault Then w.WriteAttributeString("default", "true")
                    w.WriteAttributeString("usn", f.Usn.ToString(CultureInfo.InvariantCulture))
                    For Each e In f.Endpoints
                        w.WriteStartElement("endpoint")
                        w.WriteAttributeString("host", e.Host)
                        If e.Port <> 0 Then w.WriteAttributeString("port", e.Port.ToString(CultureInfo.InvariantCulture))
                        w.WriteAttributeString("server", e.Server)
                        w.WriteEndElement()
                    Next
                    For Each o In f.Objects
                        w.WriteStartElement("object")
                        w.WriteAttributeString("dn", o.Dn)
                        For Each kv In o.Attrs
                            For Each v In kv.Value
                                w.WriteStartElement("a")
                                w.WriteAttributeString("n", kv.Key)
                                Dim text As String
                                If TypeOf v Is Integer Then
                                    w.WriteAttributeString("t", "int") : text = CInt(v).ToString(CultureInfo.InvariantCulture)
                                ElseIf TypeOf v Is Long Then
                                    w.WriteAttributeString("t", "long") : text = CLng(v).ToString(CultureInfo.InvariantCulture)
                                ElseIf TypeOf v Is Boolean Then
                                    w.WriteAttributeString("t", "bool") : text = If(CBool(v), "TRUE", "FALSE")
                                ElseIf TypeOf v Is DateTime Then
                                    w.WriteAttributeString("t", "time") : text = FormatTime(CDate(v))
                                ElseIf TypeOf v Is Byte() AndAlso kv.Key.Equals("objectGUID", StringComparison.OrdinalIgnoreCase) Then
                                    w.WriteAttributeString("t", "guid") : text = New Guid(CType(v, Byte())).ToString()
                                ElseIf TypeOf v Is Byte() AndAlso kv.Key.Equals("objectSid", StringComparison.OrdinalIgnoreCase) Then
                                    w.WriteAttributeString("t", "sid") : text = New SecurityIdentifier(CType(v, Byte()), 0).Value
                                ElseIf TypeOf v Is Byte() Then
                                    w.WriteAttributeString("t", "bin") : text = Convert.ToBase64String(CType(v, Byte()))
                                Else
                                    w.WriteAttributeString("t", "str") : text = CStr(v)
                                End If
                                w.WriteString(text)
                                w.WriteEndElement()
                            Next
                        Next
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
            End Using
            File.Copy(temp, FilePath, True)
            File.Delete(temp)
        End Sub

        ''' <summary>Gives a new object what the directory sets when it creates one: class chain, category, GUID,
        ''' SID for security principals, times, update sequence numbers and the naming attribute.</summary>
        Public Shared Sub Provision(f As DirForest, o As DirObject, className As String)
            Dim rdn = DnText.Rdn(o.Dn)
            If Not o.Attrs.ContainsKey("objectClass") Then
                o.Attrs("objectClass") = ClassChain(f, className).Cast(Of Object).ToList()
            ElseIf o.Attrs("objectClass").Count = 1 Then
                o.Attrs("objectClass") = ClassChain(f, ValueText(o.Attrs("objectClass")(0))).Cast(Of Object).ToList()
            End If
            Dim cls = o.MostSpecificClass
            o.Attrs(DnText.RdnType(rdn).ToLowerInvariant()) = New List(Of Object) From {DnText.RdnValue(rdn)}
            o.Attrs("name") = New List(Of Object) From {DnText.RdnValue(rdn)}
            o.Attrs("distinguishedName") = New List(Of Object) From {o.Dn}
            If Not o.Attrs.ContainsKey("objectCategory") Then
                Dim schemaClass = f.ClassSchema(cls)
                ' A class's default category is the class itself unless the schema names another.
                Dim category = "CN=" & cls & "," & f.SchemaDn
                If schemaClass IsNot Nothing Then category = If(schemaClass.Text("defaultObjectCategory") <> "", schemaClass.Text("defaultObjectCategory"), schemaClass.Dn)
                o.Attrs("objectCategory") = New List(Of Object) From {category}
            End If
            Dim now = DateTime.UtcNow
            now = New DateTime(now.Year, now.Month, now.Day, now.Hour, now.Minute, now.Second, DateTimeKind.Utc)
            If Not o.Attrs.ContainsKey("objectGUID") Then o.Attrs("objectGUID") = New List(Of Object) From {Guid.NewGuid().ToByteArray()}
            If Not o.Attrs.ContainsKey("whenCreated") Then o.Attrs("whenCreated") = New List(Of Object) From {now}
            If Not o.Attrs.ContainsKey("whenChanged") Then o.Attrs("whenChanged") = New List(Of Object) From {now}
            Dim usn = f.NextUsn()
            If Not o.Attrs.ContainsKey("uSNCreated") Then o.Attrs("uSNCreated") = New List(Of Object) From {usn}
            o.Attrs("uSNChanged") = New List(Of Object) From {usn}
            If o.HasClass("domainDNS") AndAlso Not o.Attrs.ContainsKey("objectSid") Then
                Dim r As New Random()
                o.Attrs("objectSid") = New List(Of Object) From {SidBytes(String.Format(CultureInfo.InvariantCulture, "S-1-5-21-{0}-{1}-{2}", r.Next(), r.Next(), r.Next()))}
            End If
            If (o.HasClass("user") OrElse o.HasClass("group")) AndAlso Not o.Attrs.ContainsKey("objectSid") Then
                o.Attrs("objectSid") = New List(Of Object) From {NextSid(f, o.Dn)}
            End If
            If (o.HasClass("user") OrElse o.HasClass("group")) AndAlso Not o.Attrs.ContainsKey("sAMAccountName") Then
                o.Attrs("sAMAccountName") = New List(Of Object) From {"$" & Guid.NewGuid().ToString("N").Substring(0, 6).ToUpperInvariant() & "-" & Guid.NewGuid().ToString("N").Substring(0, 12).ToUpperInvariant()}
            End If
            If o.HasClass("user") AndAlso Not o.Attrs.ContainsKey("userAccountControl") Then o.Attrs("userAccountControl") = New List(Of Object) From {546}
            If o.HasClass("group") AndAlso Not o.Attrs.ContainsKey("groupType") Then o.Attrs("groupType") = New List(Of Object) From {-2147483646}
            If o.HasClass("nTDSDSA") AndAlso Not o.Attrs.ContainsKey("invocationId") Then o.Attrs("invocationId") = New List(Of Object) From {Guid.NewGuid().ToByteArray()}
        End Sub

        Private Shared Function ValueText(v As Object) As String
            Return v.ToString()
        End Function

        ''' <summary>"user" gives top, person, organizationalPerson, user, following subClassOf in the schema.</summary>
        Public Shared Function ClassChain(f As DirForest, className As String) As List(Of String)
            Dim chain As New List(Of String)
            Dim current = className
            While Not String.IsNullOrEmpty(current) AndAlso Not chain.Contains(current, StringComparer.OrdinalIgnoreCase)
                Dim c = f.ClassSchema(current)
                chain.Insert(0, If(c IsNot Nothing, c.Text("lDAPDisplayName"), current))
                If c Is Nothing OrElse current.Equals("top", StringComparison.OrdinalIgnoreCase) Then Exit While
                Dim parent = c.First("subClassOf")
                current = If(parent Is Nothing, "", ValueText(parent))
            End While
            If Not chain.Contains("top", StringComparer.OrdinalIgnoreCase) Then chain.Insert(0, "top")
            Return chain
        End Function

        ''' <summary>The domain SID followed by the next relative identifier free in that domain.</summary>
        Private Shared Function NextSid(f As DirForest, dn As String) As Byte()
            Dim domain = f.Find(f.DomainOf(dn))
            Dim domainSid = If(domain Is Nothing, Nothing, TryCast(domain.First("objectSid"), Byte()))
            If domainSid Is Nothing Then Return Nothing
            Dim prefix = New SecurityIdentifier(domainSid, 0).Value
            Dim rid = 1103
            For Each o In f.Objects
                Dim sid = TryCast(o.First("objectSid"), Byte())
                If sid Is Nothing Then Continue For
                Dim text = New SecurityIdentifier(sid, 0).Value
                If text.StartsWith(prefix & "-", StringComparison.Ordinal) Then rid = Math.Max(rid, CInt(text.Substring(prefix.Length + 1)))
            Next
            Return SidBytes(prefix & "-" & (rid + 1).ToString(CultureInfo.InvariantCulture))
        End Function

        Public Shared Function SidBytes(text As String) As Byte()
            Dim sid As New SecurityIdentifier(text)
            Dim b(sid.BinaryLength - 1) As Byte
            sid.GetBinaryForm(b, 0)
            Return b
        End Function

        Public Shared Function ParseTime(text As String) As DateTime
            Dim t = text.Trim().TrimEnd("Z"c, "z"c)
            Dim dot = t.IndexOf("."c)
            If dot >= 0 Then t = t.Substring(0, dot)
            Return DateTime.SpecifyKind(DateTime.ParseExact(t, "yyyyMMddHHmmss", CultureInfo.InvariantCulture), DateTimeKind.Utc)
        End Function

        Public Shared Function FormatTime(value As DateTime) As String
            Return value.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture) & ".0Z"
        End Function

        ''' <summary>A value as the directory keeps it: the .NET type that the attribute's syntax gives.</summary>
        Public Shared Function ToStoreValue(f As DirForest, name As String, value As Object) As Object
            If value Is Nothing Then Return Nothing
            If value.GetType().IsEnum Then value = Convert.ToInt64(value, CultureInfo.InvariantCulture)
            Dim text = If(TypeOf value Is String, CStr(value), Nothing)
            Select Case f.Syntax(name)
                Case "2.5.5.9"
                    If TypeOf value Is Boolean Then Return If(CBool(value), 1, 0)
                    Return CInt(Convert.ToInt64(value, CultureInfo.InvariantCulture))
                Case "2.5.5.16"
                    Return Convert.ToInt64(value, CultureInfo.InvariantCulture)
                Case "2.5.5.8"
                    If text IsNot Nothing Then Return text.Trim().Equals("TRUE", StringComparison.OrdinalIgnoreCase)
                    Return Convert.ToBoolean(value, CultureInfo.InvariantCulture)
                Case "2.5.5.11"
                    If text IsNot Nothing Then Return ParseTime(text)
                    Return CDate(value)
                Case "2.5.5.10", "2.5.5.17", "2.5.5.15"
                    If TypeOf value Is Guid Then Return CType(value, Guid).ToByteArray()
                    If text IsNot Nothing AndAlso text.StartsWith("S-", StringComparison.OrdinalIgnoreCase) Then Return SidBytes(text)
                    If text IsNot Nothing Then Return Convert.FromBase64String(text)
                    Return value
                Case ""
                    If TypeOf value Is String OrElse TypeOf value Is Integer OrElse TypeOf value Is Long OrElse TypeOf value Is Boolean OrElse TypeOf value Is Byte() OrElse TypeOf value Is DateTime Then Return value
                    If TypeOf value Is Guid Then Return CType(value, Guid).ToByteArray()
                    If TypeOf value Is Short OrElse TypeOf value Is Byte OrElse TypeOf value Is UShort Then Return Convert.ToInt32(value, CultureInfo.InvariantCulture)
                    If TypeOf value Is UInteger OrElse TypeOf value Is ULong Then Return Convert.ToInt64(value, CultureInfo.InvariantCulture)
                    Return value.ToString()
                Case Else
                    If TypeOf value Is Byte() Then Return value
                    If TypeOf value Is Boolean Then Return If(CBool(value), "TRUE", "FALSE")
                    Return Convert.ToString(value, CultureInfo.InvariantCulture)
            End Select
        End Function

        ''' <summary>Finds the forest, domain controller and DN that a path names, and checks the credentials
        ''' as a bind does. A server is known by its host name, its short name, its domain's DNS or NetBIOS
        ''' name, or an endpoint of the file.</summary>
        Public Shared Function Resolve(forests As List(Of DirForest), path As String, userName As String, password As String) As Target
            Dim p = AdsPath.Parse(path)
            Dim t As New Target With {.Path = p, .IsRootDse = p.IsRootDse}
            If p.Host = "" Then
                t.Forest = forests.FirstOrDefault(Function(x) x.IsDefault)
                If t.Forest Is Nothing Then Throw DirectoryErrors.ServerDown()
                t.Server = If(t.Forest.Servers.FirstOrDefault(Function(s) s.DomainDn = t.Forest.DomainOf(p.Dn)), t.Forest.Servers.FirstOrDefault())
            Else
                FindServer(forests, p.Host, p.Port, t.Forest, t.Server)
                If t.Forest Is Nothing Then Throw DirectoryErrors.ServerDown()
            End If
            If Not CheckCredentials(t.Forest, userName, password) Then Throw DirectoryErrors.BadCredentials()
            If p.IsRootDse Then Return t
            If p.Dn = "" Then
                If p.IsGC Then
                    t.IsGcRoot = True
                    t.Dn = ""
                Else
                    t.Dn = If(t.Server IsNot Nothing, t.Server.DomainDn, t.Forest.RootDomainDn)
                End If
            Else
                t.Dn = p.Dn
            End If
            Return t
        End Function

        Public Shared Sub FindServer(forests As List(Of DirForest), host As String, port As Integer, ByRef forest As DirForest, ByRef server As DirServer)
            For Each f In forests
                For Each s In f.Servers
                    If s.Name.Equals(host, StringComparison.OrdinalIgnoreCase) OrElse s.Name.Split("."c)(0).Equals(host, StringComparison.OrdinalIgnoreCase) Then
                        forest = f : server = s : Return
                    End If
                Next
            Next
            For Each f In forests
                For Each e In f.Endpoints
                    If e.Host.Equals(host, StringComparison.OrdinalIgnoreCase) AndAlso (e.Port = 0 OrElse e.Port = port OrElse (port = 0 AndAlso e.Port = 389)) Then
                        forest = f
                        server = f.Servers.FirstOrDefault(Function(s) s.Name.Equals(e.Server, StringComparison.OrdinalIgnoreCase))
                        Return
                    End If
                Next
            Next
            For Each f In forests
                For Each d In f.Domains
                    If d.DnsName.Equals(host, StringComparison.OrdinalIgnoreCase) OrElse d.NetBiosName.Equals(host, StringComparison.OrdinalIgnoreCase) Then
                        forest = f
                        server = f.Servers.FirstOrDefault(Function(s) s.DomainDn = d.Dn)
                        Return
                    End If
                Next
            Next
        End Sub

        ''' <summary>A bind with no user name uses the process's own logon and is accepted. Otherwise the name
        ''' (DOMAIN\user, user@domain, a user principal name, a DN or a plain sAMAccountName) must name a user
        ''' of the forest whose password is the one given.</summary>
        Public Shared Function CheckCredentials(f As DirForest, userName As String, password As String) As Boolean
            If String.IsNullOrEmpty(userName) Then Return True
            Dim domain = ""
            Dim account = userName
            If userName.Contains("\") Then
                domain = userName.Substring(0, userName.IndexOf("\"c))
                account = userName.Substring(userName.IndexOf("\"c) + 1)
            ElseIf userName.Contains("@") Then
                domain = userName.Substring(userName.IndexOf("@"c) + 1)
                account = userName.Substring(0, userName.IndexOf("@"c))
            End If
            For Each o In f.Objects
                If Not o.HasClass("user") Then Continue For
                Dim matches = False
                If userName.Contains("=") Then
                    matches = o.Key = DnText.Normalize(userName)
                ElseIf o.Text("userPrincipalName").Equals(userName, StringComparison.OrdinalIgnoreCase) Then
                    matches = True
                ElseIf o.Text("sAMAccountName").Equals(account, StringComparison.OrdinalIgnoreCase) Then
                    Dim d = f.Domains.FirstOrDefault(Function(x) x.Dn = f.DomainOf(o.Dn))
                    matches = domain = "" OrElse (d IsNot Nothing AndAlso (d.NetBiosName.Equals(domain, StringComparison.OrdinalIgnoreCase) OrElse d.DnsName.Equals(domain, StringComparison.OrdinalIgnoreCase)))
                End If
                If matches AndAlso o.Text("unicodePwd") = If(password, "") AndAlso o.Attrs.ContainsKey("unicodePwd") Then Return True
            Next
            Return False
        End Function

        ''' <summary>The RootDSE of a domain controller; its values are text, as ADSI gives them.</summary>
        Public Shared Function RootDse(f As DirForest, s As DirServer) As Dictionary(Of String, List(Of Object))
            Dim r As New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)
            Dim domainDn = If(s IsNot Nothing, s.DomainDn, f.RootDomainDn)
            r("defaultNamingContext") = New List(Of Object) From {domainDn}
            r("configurationNamingContext") = New List(Of Object) From {f.ConfigDn}
            r("schemaNamingContext") = New List(Of Object) From {f.SchemaDn}
            r("rootDomainNamingContext") = New List(Of Object) From {f.RootDomainDn}
            r("namingContexts") = New List(Of Object) From {domainDn, f.ConfigDn, f.SchemaDn}
            r("highestCommittedUSN") = New List(Of Object) From {f.Usn.ToString(CultureInfo.InvariantCulture)}
            If s IsNot Nothing Then
                r("dnsHostName") = New List(Of Object) From {s.Name}
                r("serverName") = New List(Of Object) From {s.ServerDn}
                r("dsServiceName") = New List(Of Object) From {"CN=NTDS Settings," & s.ServerDn}
            End If
            Return r
        End Function

        ''' <summary>The attributes an object shows: stored ones (never unicodePwd) and its back links. With
        ''' names given, only those, ranged retrieval ("member;range=0-999") included.</summary>
        Public Shared Function Attributes(f As DirForest, o As DirObject, names As IEnumerable(Of String)) As Dictionary(Of String, List(Of Object))
            Dim all As New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)
            For Each kv In o.Attrs
                If Not kv.Key.Equals("unicodePwd", StringComparison.OrdinalIgnoreCase) Then all(kv.Key) = New List(Of Object)(kv.Value.Select(Function(v) If(TypeOf v Is Byte(), CType(v, Byte()).Clone(), v)))
            Next
            For Each kv In f.BackLinks(o.Key)
                all(kv.Key) = New List(Of Object)(kv.Value)
            Next
            If names Is Nothing Then Return all
            Dim picked As New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)
            For Each requested In names
                If String.IsNullOrEmpty(requested) Then Continue For
                Dim semi = requested.IndexOf(";"c)
                If semi > 0 AndAlso requested.Substring(semi + 1).StartsWith("range=", StringComparison.OrdinalIgnoreCase) Then
                    Dim baseName = requested.Substring(0, semi)
                    Dim bounds = requested.Substring(semi + 7).Split("-"c)
                    Dim vals As List(Of Object) = Nothing
                    If Not all.TryGetValue(baseName, vals) Then Continue For
                    Dim low = CInt(bounds(0))
                    Dim high = If(bounds(1) = "*", Integer.MaxValue, CInt(bounds(1)))
                    If low >= vals.Count AndAlso low > 0 Then Continue For
                    Dim last = Math.Min(high, vals.Count - 1)
                    Dim label = baseName & ";range=" & low.ToString(CultureInfo.InvariantCulture) & "-" & If(last >= vals.Count - 1, "*", last.ToString(CultureInfo.InvariantCulture))
                    picked(label) = vals.Skip(low).Take(Math.Max(0, last - low + 1)).ToList()
                Else
                    Dim vals As List(Of Object) = Nothing
                    If all.TryGetValue(requested, vals) Then picked(requested) = vals
                End If
            Next
            Return picked
        End Function
    End Class

End Namespace
