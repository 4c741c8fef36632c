' Stand-in for Active Directory (see Directory.vb): DirectoryEntry and its property cache, the
' called members of System.DirectoryServices with the framework's signatures, over the directory
' data file. Binding checks the credentials and the object, properties load on first use,
' changes wait in the cache until CommitChanges (unless UsePropertyCache is off).
Imports System.ComponentModel
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization

Namespace System.DirectoryServices

    <Flags>
    Public Enum AuthenticationTypes
        None = 0
        Secure = 1
        Encryption = 2
        SecureSocketsLayer = 2
        ReadonlyServer = 4
        Anonymous = 16
        FastBind = 32
        Signing = 64
        Sealing = 128
        Delegation = 256
        ServerBind = 512
    End Enum

    Public Enum ActiveDirectorySecurityInheritance
        None = 0
        All = 1
        Descendents = 2
        SelfAndChildren = 3
        Children = 4
    End Enum

    ''' <summary>An error of the directory, with the extended error the server gave.</summary>
    <Serializable>
    Public Class DirectoryServicesCOMException
        Inherits COMException

        Private ReadOnly _extendedError As Integer
        Private ReadOnly _extendedErrorMessage As String = ""

        Public Sub New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        Friend Sub New(message As String, hresult As Integer, extendedError As Integer, extendedErrorMessage As String)
            MyBase.New(message, hresult)
            _extendedError = extendedError
            _extendedErrorMessage = extendedErrorMessage
        End Sub

        Public ReadOnly Property ExtendedError As Integer
            Get
                Return _extendedError
            End Get
        End Property

        Public ReadOnly Property ExtendedErrorMessage As String
            Get
                Return _extendedErrorMessage
            End Get
        End Property
    End Class

    ''' <summary>A change waiting in the property cache, sent on CommitChanges as ADSI sends it.</summary>
    Friend NotInheritable Class PropertyOp
        Public Kind As String
        Public Values As List(Of Object)
    End Class

    Public Class DirectoryEntry
        Inherits Component

        ' The credentials the entry binds with; other code copies them by reflection under this name.
        Private credentials As NetworkCredential
        Private _path As String = ""
        Private _authenticationType As AuthenticationTypes = AuthenticationTypes.Secure
        Private _usePropertyCache As Boolean = True
        Private _properties As PropertyCollection
        Private _bound As Boolean
        Private _isNew As Boolean
        Private _newClassName As String

        Public Sub New()
        End Sub

        Public Sub New(path As String)
            _path = path
        End Sub

        Public Sub New(path As String, username As String, password As String)
            Me.New(path, username, password, AuthenticationTypes.Secure)
        End Sub

        Public Sub New(path As String, username As String, password As String, authenticationType As AuthenticationTypes)
            _path = path
            credentials = New NetworkCredential(username, password)
            _authenticationType = authenticationType
        End Sub

        Friend Shared Function NewChild(parent As DirectoryEntry, path As String, className As String) As DirectoryEntry
            Dim e = parent.Derived(path)
            e._isNew = True
            e._newClassName = className
            Return e
        End Function

        ''' <summary>An entry for another path with this entry's credentials and options.</summary>
        Friend Function Derived(path As String) As DirectoryEntry
            Dim e As New DirectoryEntry(path)
            If credentials IsNot Nothing Then e.credentials = New NetworkCredential(credentials.UserName, credentials.Password)
            e._authenticationType = _authenticationType
            e._usePropertyCache = _usePropertyCache
            Return e
        End Function

        Public Property Path As String
            Get
                Return _path
            End Get
            Set(value As String)
                _path = If(value, "")
                Unbind()
            End Set
        End Property

        Public Property Username As String
            Get
                If credentials Is Nothing Then Return Nothing
                Return credentials.UserName
            End Get
            Set(value As String)
                If credentials Is Nothing Then credentials = New NetworkCredential()
                credentials.UserName = value
                Unbind()
            End Set
        End Property

        Public WriteOnly Property Password As String
            Set(value As String)
                If credentials Is Nothing Then credentials = New NetworkCredential()
                credentials.Password = value
                Unbind()
            End Set
        End Property

        ' The password has no public getter; other code reads it through this method by reflection.
        Private Function GetPassword() As String
            If credentials Is Nothing Then Return Nothing
            Return credentials.Password
        End Function

        Public Property AuthenticationType As AuthenticationTypes
            Get
                Return _authenticationType
            End Get
            Set(value As AuthenticationTypes)
                _authenticationType = value
            End Set
        End Property

        Public Property UsePropertyCache As Boolean
            Get
                Return _usePropertyCache
            End Get
            Set(value As Boolean)
                _usePropertyCache = value
            End Set
        End Property

        Friend ReadOnly Property IsNew As Boolean
            Get
                Return _isNew
            End Get
        End Property

        Friend Function Resolve(forests As List(Of DirForest)) As Target
            Return DirectoryStore.Resolve(forests, _path, Username, GetPassword())
        End Function

        Private Shared ReadOnly Property Store As DirectoryStore
            Get
                Return DirectoryStore.Current()
            End Get
        End Property

        Private Sub Unbind()
            _bound = False
            _properties = Nothing
        End Sub

        ''' <summary>Connects as ADSI does on first use: the server, the credentials and the object must be right.</summary>
        Friend Sub Bind()
            If _bound OrElse _isNew Then Return
            Store.Read(Function(forests) Existing(forests))
            _bound = True
        End Sub

        Private Function Existing(forests As List(Of DirForest)) As Target
            Dim t = Resolve(forests)
            If Not t.IsRootDse AndAlso Not t.IsGcRoot AndAlso t.Forest.Find(t.Dn) Is Nothing Then Throw DirectoryErrors.NoSuchObject(t.Dn)
            Return t
        End Function

        Private Function Snapshot(names As String()) As Dictionary(Of String, List(Of Object))
            Dim data = Store.Read(
                Function(forests)
                    Dim t = Existing(forests)
                    If t.IsRootDse Then
                        Dim r = DirectoryStore.RootDse(t.Forest, t.Server)
                        If names Is Nothing Then Return r
                        Return r.Where(Function(kv) names.Contains(kv.Key, StringComparer.OrdinalIgnoreCase)).ToDictionary(Function(kv) kv.Key, Function(kv) kv.Value, StringComparer.OrdinalIgnoreCase)
                    End If
                    If t.IsGcRoot Then Return New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)
                    Return DirectoryStore.Attributes(t.Forest, t.Forest.Find(t.Dn), names)
                End Function)
            _bound = True
            Return data
        End Function

        Friend Function Read(Of T)(work As Func(Of DirForest, DirObject, T)) As T
            If _isNew Then Throw New InvalidOperationException("The directory object has not been created yet; call CommitChanges first.")
            Return Store.Read(
                Function(forests)
                    Dim target = Existing(forests)
                    Return work(target.Forest, If(target.IsRootDse OrElse target.IsGcRoot, Nothing, target.Forest.Find(target.Dn)))
                End Function)
        End Function

        Public ReadOnly Property Properties As PropertyCollection
            Get
                If _properties Is Nothing Then _properties = New PropertyCollection(Me)
                Return _properties
            End Get
        End Property

        ''' <summary>The implicit load of ADSI: every stored attribute, keeping changes not yet committed.</summary>
        Friend Sub LoadAll(cache As PropertyCollection)
            If _isNew Then Return
            cache.Fill(Snapshot(Nothing), True, False)
        End Sub

        Public Sub RefreshCache()
            If _isNew Then Throw New InvalidOperationException("The directory object has not been created yet; call CommitChanges first.")
            Dim data = Snapshot(Nothing)
            _properties = New PropertyCollection(Me)
            _properties.Fill(data, True, True)
        End Sub

        Public Sub RefreshCache(propertyNames As String())
            If _isNew Then Throw New InvalidOperationException("The directory object has not been created yet; call CommitChanges first.")
            If propertyNames Is Nothing Then Throw New ArgumentNullException("propertyNames")
            Dim data = Snapshot(propertyNames)
            For Each requested In propertyNames
                ' As in ADSI, a ranged slice ("member;range=0-999") is cached under the attribute's own name.
                Dim semi = requested.IndexOf(";"c)
                If semi > 0 Then data(requested.Substring(0, semi)) = data.Where(Function(kv) kv.Key.StartsWith(requested.Substring(0, semi) & ";range=", StringComparison.OrdinalIgnoreCase)).SelectMany(Function(kv) kv.Value).ToList()
                If Not data.ContainsKey(requested) Then data(requested) = New List(Of Object)
            Next
            Properties.Fill(data, False, True)
        End Sub

        Public ReadOnly Property Children As DirectoryEntries
            Get
                Return New DirectoryEntries(Me)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                If _isNew Then Return DnText.Rdn(AdsPath.Parse(_path).Dn)
                Return Read(Function(f, o) If(o Is Nothing, "", DnText.Rdn(o.Dn)))
            End Get
        End Property

        Public ReadOnly Property SchemaClassName As String
            Get
                If _isNew Then Return _newClassName
                Return Read(Function(f, o) If(o Is Nothing, "", o.MostSpecificClass))
            End Get
        End Property

        Public ReadOnly Property Guid As Guid
            Get
                Return Read(Function(f, o) If(o Is Nothing, Guid.Empty, New Guid(CType(o.First("objectGUID"), Byte()))))
            End Get
        End Property

        Public ReadOnly Property NativeGuid As String
            Get
                Return String.Concat(Guid.ToByteArray().Select(Function(b) b.ToString("x2")))
            End Get
        End Property

        Public ReadOnly Property Parent As DirectoryEntry
            Get
                Bind()
                Dim p = AdsPath.Parse(_path)
                Dim dn = Read(Function(f, o) If(o Is Nothing, "", o.Dn))
                Return Derived(p.WithDn(DnText.Parent(dn)))
            End Get
        End Property

        Public Shared Function Exists(path As String) As Boolean
            Return Store.Read(
                Function(forests)
                    Dim t = DirectoryStore.Resolve(forests, path, Nothing, Nothing)
                    Return t.IsRootDse OrElse t.IsGcRoot OrElse t.Forest.Find(t.Dn) IsNot Nothing
                End Function)
        End Function

        ''' <summary>Sends the changes in the property cache, or creates the object made by Children.Add.</summary>
        Public Sub CommitChanges()
            If _isNew Then
                Dim values As New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)
                If _properties IsNot Nothing Then
                    For Each pvc In _properties.All
                        If pvc.Count > 0 Then values(pvc.PropertyName) = pvc.Cast(Of Object).ToList()
                    Next
                End If
                Store.Write(
                    Function(forests)
                        Dim t = Resolve(forests)
                        Dim parentDn = DnText.Parent(t.Dn)
                        If t.Forest.Find(parentDn) Is Nothing Then Throw DirectoryErrors.NoSuchObject(parentDn)
                        If t.Forest.Find(t.Dn) IsNot Nothing Then Throw DirectoryErrors.AlreadyExists()
                        Dim o As New DirObject With {.Dn = DnText.Canonical(t.Dn)}
                        For Each kv In values
                            o.Attrs(kv.Key) = Checked(t.Forest, kv.Key, kv.Value)
                        Next
                        DirectoryStore.Provision(t.Forest, o, _newClassName)
                        t.Forest.Add(o)
                        Return True
                    End Function)
                _isNew = False
                _bound = True
                If _properties IsNot Nothing Then _properties.Committed()
                Return
            End If
            If _properties Is Nothing Then Return
            Dim changes = _properties.All.Where(Function(p) p.Ops.Count > 0).ToDictionary(Function(p) p.PropertyName, Function(p) p.Ops.ToList(), StringComparer.OrdinalIgnoreCase)
            If changes.Count = 0 Then Return
            Store.Write(
                Function(forests)
                    Dim t = Existing(forests)
                    Dim o = t.Forest.Find(t.Dn)
                    If o Is Nothing Then Throw New InvalidOperationException("The RootDSE cannot be changed.")
                    For Each kv In changes
                        Dim current As New List(Of Object)
                        If o.Attrs.ContainsKey(kv.Key) Then current.AddRange(o.Attrs(kv.Key))
                        For Each op In kv.Value
                            Dim vals = Checked(t.Forest, kv.Key, op.Values)
                            Select Case op.Kind
                                Case "replace"
                                    current = vals
                                Case "clear"
                                    current.Clear()
                                Case "append"
                                    For Each v In vals
                                        If current.Any(Function(c) SameValue(c, v)) Then Throw DirectoryErrors.AlreadyExists()
                                        current.Add(v)
                                    Next
                                Case "delete"
                                    For Each v In vals
                                        Dim at = current.FindIndex(Function(c) SameValue(c, v))
                                        If at < 0 Then Throw DirectoryErrors.NoValue()
                                        current.RemoveAt(at)
                                    Next
                            End Select
                        Next
                        If current.Count = 0 Then o.Attrs.Remove(kv.Key) Else o.Attrs(kv.Key) = current
                    Next
                    Touch(t.Forest, o)
                    Return True
                End Function)
            _properties.Committed()
        End Sub

        ''' <summary>Values typed as the schema says; DN values of linked and DN attributes must name objects.</summary>
        Private Shared Function Checked(f As DirForest, name As String, values As IEnumerable(Of Object)) As List(Of Object)
            Dim result As New List(Of Object)
            For Each v In values
                Dim stored = DirectoryStore.ToStoreValue(f, name, v)
                If stored Is Nothing OrElse (TypeOf stored Is String AndAlso CStr(stored) = "") Then Continue For
                If f.IsDnAttribute(name) AndAlso TypeOf stored Is String Then
                    Dim target = f.Find(CStr(stored))
                    If target Is Nothing Then Throw DirectoryErrors.NoSuchObject(CStr(stored))
                    stored = target.Dn
                End If
                result.Add(stored)
            Next
            Return result
        End Function

        Friend Shared Function SameValue(a As Object, b As Object) As Boolean
            If TypeOf a Is Byte() AndAlso TypeOf b Is Byte() Then Return CType(a, Byte()).SequenceEqual(CType(b, Byte()))
            If TypeOf a Is String AndAlso TypeOf b Is String Then Return String.Equals(DnText.Normalize(CStr(a)), DnText.Normalize(CStr(b)), StringComparison.Ordinal) OrElse String.Equals(CStr(a), CStr(b), StringComparison.OrdinalIgnoreCase)
            Return Object.Equals(a, b)
        End Function

        Friend Shared Sub Touch(f As DirForest, o As DirObject)
            Dim now = DateTime.UtcNow
            o.Attrs("whenChanged") = New List(Of Object) From {New DateTime(now.Year, now.Month, now.Day, now.Hour, now.Minute, now.Second, DateTimeKind.Utc)}
            o.Attrs("uSNChanged") = New List(Of Object) From {f.NextUsn()}
            f.Changed()
        End Sub

        ''' <summary>ADSI methods called through Invoke: only setPassword.</summary>
        Public Function Invoke(methodName As String, ParamArray args As Object()) As Object
            If Not String.Equals(methodName, "setPassword", StringComparison.OrdinalIgnoreCase) Then Throw New COMException("Unknown name. (Exception from HRESULT: 0x80020006 (DISP_E_UNKNOWNNAME))", &H80020006)
            Dim newPassword = CStr(args(0))
            Store.Write(
                Function(forests)
                    Dim t = Existing(forests)
                    Dim o = t.Forest.Find(t.Dn)
                    o.Attrs("unicodePwd") = New List(Of Object) From {newPassword}
                    Touch(t.Forest, o)
                    Return True
                End Function)
            Return Nothing
        End Function

        Public Sub Rename(newName As String)
            MoveTo(Parent, newName)
        End Sub

        Public Sub MoveTo(newParent As DirectoryEntry, newName As String)
            Dim newDn = Store.Write(
                Function(forests)
                    Dim t = Existing(forests)
                    Dim o = t.Forest.Find(t.Dn)
                    Dim target = newParent.Existing(forests)
                    Dim rdn = DnText.Rdn(o.Dn)
                    If Not String.IsNullOrEmpty(newName) Then rdn = If(newName.Contains("="), newName, DnText.RdnType(rdn) & "=" & DnText.Escape(newName))
                    Dim destination = DnText.Canonical(rdn & "," & target.Dn)
                    If t.Forest.Find(destination) IsNot Nothing Then Throw DirectoryErrors.AlreadyExists()
                    Move(t.Forest, o.Dn, destination)
                    Return destination
                End Function)
            _path = AdsPath.Parse(newParent.Path).WithDn(newDn)
            Unbind()
        End Sub

        ''' <summary>Renames a subtree and every DN value that pointed into it.</summary>
        Private Shared Sub Move(f As DirForest, oldDn As String, newDn As String)
            Dim oldKey = DnText.Normalize(oldDn)
            Dim depth = DnText.Split(oldDn).Count
            For Each x In f.Subtree(oldDn)
                f.Index.Remove(x.Key)
                Dim parts = DnText.Split(x.Dn)
                x.Dn = DnText.Canonical(String.Join(",", parts.Take(parts.Count - depth).Concat(New String() {newDn})))
                x.Attrs("distinguishedName") = New List(Of Object) From {x.Dn}
                f.Index(x.Key) = x
                If parts.Count = depth Then
                    Dim rdn = DnText.Rdn(x.Dn)
                    x.Attrs(DnText.RdnType(rdn).ToLowerInvariant()) = New List(Of Object) From {DnText.RdnValue(rdn)}
                    x.Attrs("name") = New List(Of Object) From {DnText.RdnValue(rdn)}
                    Touch(f, x)
                End If
            Next
            For Each y In f.Objects
                For Each attr In y.Attrs.Keys.ToList()
                    If Not f.IsDnAttribute(attr) Then Continue For
                    y.Attrs(attr) = y.Attrs(attr).Select(
                        Function(v)
                            Dim k = DnText.Normalize(v.ToString())
                            If k = oldKey Then Return CObj(newDn)
                            If k.EndsWith("," & oldKey, StringComparison.Ordinal) Then Return CObj(DnText.Canonical(String.Join(",", DnText.Split(v.ToString()).Take(DnText.Split(v.ToString()).Count - depth).Concat(New String() {newDn}))))
                            Return v
                        End Function).ToList()
                Next
            Next
            f.Changed()
        End Sub

        Public Sub DeleteTree()
            Store.Write(
                Function(forests)
                    Dim t = Existing(forests)
                    Delete(t.Forest, t.Dn, True)
                    Return True
                End Function)
            Unbind()
        End Sub

        ''' <summary>Deletes an object (a leaf, unless the whole tree goes) and the links that named it.</summary>
        Friend Shared Sub Delete(f As DirForest, dn As String, tree As Boolean)
            Dim gone = f.Subtree(dn)
            If Not tree AndAlso gone.Count > 1 Then Throw DirectoryErrors.NotLeaf()
            Dim keys As New HashSet(Of String)(gone.Select(Function(x) x.Key))
            For Each x In gone
                f.Remove(x)
            Next
            For Each y In f.Objects
                For Each attr In y.Attrs.Keys.ToList()
                    If Not f.IsLink(attr) Then Continue For
                    y.Attrs(attr).RemoveAll(Function(v) keys.Contains(DnText.Normalize(v.ToString())))
                    If y.Attrs(attr).Count = 0 Then y.Attrs.Remove(attr)
                Next
            Next
            f.Changed()
        End Sub

        Friend Function ChildDns(filter As IEnumerable(Of String)) As List(Of String)
            Return Read(
                Function(f, o)
                    If o Is Nothing Then Return New List(Of String)
                    Return f.Objects.Where(Function(x) DnText.Normalize(DnText.Parent(x.Dn)) = o.Key AndAlso (Not filter.Any() OrElse filter.Any(Function(c) x.HasClass(c)))).Select(Function(x) x.Dn).ToList()
                End Function)
        End Function

        Friend Function ChildExists(dn As String, className As String) As Boolean
            Return Read(
                Function(f, o)
                    Dim c = f.Find(dn)
                    Return c IsNot Nothing AndAlso (String.IsNullOrEmpty(className) OrElse c.HasClass(className))
                End Function)
        End Function

        Friend Sub RemoveChild(child As DirectoryEntry)
            Store.Write(
                Function(forests)
                    Dim t = child.Existing(forests)
                    Delete(t.Forest, t.Dn, False)
                    Return True
                End Function)
            child.Unbind()
        End Sub

        Public Sub Close()
            Unbind()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>The children of an entry, one level down.</summary>
    Public Class DirectoryEntries
        Implements IEnumerable

        Private ReadOnly _container As DirectoryEntry
        Private ReadOnly _schemaFilter As New SchemaNameCollection

        Friend Sub New(container As DirectoryEntry)
            _container = container
        End Sub

        Public ReadOnly Property SchemaFilter As SchemaNameCollection
            Get
                Return _schemaFilter
            End Get
        End Property

        Private Function ChildDn(name As String) As String
            Dim parentDn = _container.Read(Function(f, o) If(o Is Nothing, "", o.Dn))
            Return name & "," & parentDn
        End Function

        Private Function ChildPath(dn As String) As String
            Return AdsPath.Parse(_container.Path).WithDn(dn)
        End Function

        Public Function Add(name As String, schemaClassName As String) As DirectoryEntry
            Return DirectoryEntry.NewChild(_container, ChildPath(ChildDn(name)), schemaClassName)
        End Function

        Public Function Find(name As String) As DirectoryEntry
            Return Find(name, Nothing)
        End Function

        Public Function Find(name As String, schemaClassName As String) As DirectoryEntry
            Dim dn = ChildDn(name)
            If Not _container.ChildExists(dn, schemaClassName) Then Throw DirectoryErrors.NoSuchObject(dn)
            Return _container.Derived(ChildPath(dn))
        End Function

        Public Sub Remove(entry As DirectoryEntry)
            _container.RemoveChild(entry)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _container.ChildDns(_schemaFilter.Names).Select(Function(dn) _container.Derived(ChildPath(dn))).ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>The object classes that DirectoryEntries lists.</summary>
    Public Class SchemaNameCollection
        Friend ReadOnly Names As New List(Of String)

        Public Function Add(value As String) As Integer
            Names.Add(value)
            Return Names.Count - 1
        End Function
    End Class

    ''' <summary>The property cache of an entry.</summary>
    Public Class PropertyCollection
        Private ReadOnly _entry As DirectoryEntry
        Private ReadOnly _values As New Dictionary(Of String, PropertyValueCollection)(StringComparer.OrdinalIgnoreCase)
        Private _loadedAll As Boolean

        Friend Sub New(entry As DirectoryEntry)
            _entry = entry
        End Sub

        Friend ReadOnly Property All As IEnumerable(Of PropertyValueCollection)
            Get
                Return _values.Values
            End Get
        End Property

        ''' <summary>Puts loaded values into the cache; changes not yet committed stay unless discarded.</summary>
        Friend Sub Fill(data As Dictionary(Of String, List(Of Object)), isAll As Boolean, discardChanges As Boolean)
            For Each kv In data
                Dim existing As PropertyValueCollection = Nothing
                If _values.TryGetValue(kv.Key, existing) AndAlso existing.Ops.Count > 0 AndAlso Not discardChanges Then Continue For
                _values(kv.Key) = New PropertyValueCollection(_entry, kv.Key, kv.Value)
            Next
            If isAll Then _loadedAll = True
        End Sub

        Friend Sub Committed()
            For Each p In _values.Values
                p.Ops.Clear()
            Next
        End Sub

        Private Sub Load(name As String)
            If _loadedAll OrElse _entry.IsNew Then Return
            Dim existing As PropertyValueCollection = Nothing
            If name IsNot Nothing AndAlso _values.TryGetValue(name, existing) AndAlso existing.Count > 0 Then Return
            _entry.LoadAll(Me)
        End Sub

        Default Public ReadOnly Property Item(propertyName As String) As PropertyValueCollection
            Get
                Load(propertyName)
                Dim p As PropertyValueCollection = Nothing
                If Not _values.TryGetValue(propertyName, p) Then
                    p = New PropertyValueCollection(_entry, propertyName, New List(Of Object))
                    _values(propertyName) = p
                End If
                Return p
            End Get
        End Property

        Public Function Contains(propertyName As String) As Boolean
            Load(propertyName)
            Dim p As PropertyValueCollection = Nothing
            Return _values.TryGetValue(propertyName, p) AndAlso p.Count > 0
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Load(Nothing)
                Return _values.Values.Where(Function(p) p.Count > 0).Count()
            End Get
        End Property

        Public ReadOnly Property PropertyNames As ICollection
            Get
                Load(Nothing)
                Return _values.Values.Where(Function(p) p.Count > 0).Select(Function(p) p.PropertyName).ToList()
            End Get
        End Property
    End Class

    ''' <summary>The values of one property in the cache; each change is recorded for CommitChanges.</summary>
    Public Class PropertyValueCollection
        Inherits CollectionBase

        Private ReadOnly _entry As DirectoryEntry
        Private ReadOnly _name As String
        Friend ReadOnly Ops As New List(Of PropertyOp)

        Friend Sub New(entry As DirectoryEntry, name As String, values As IEnumerable(Of Object))
            _entry = entry
            _name = name
            For Each v In values
                InnerList.Add(v)
            Next
        End Sub

        Public ReadOnly Property PropertyName As String
            Get
                Return _name
            End Get
        End Property

        Private Sub Record(kind As String, values As IEnumerable(Of Object))
            Ops.Add(New PropertyOp With {.Kind = kind, .Values = values.ToList()})
            If Not _entry.UsePropertyCache AndAlso Not _entry.IsNew Then _entry.CommitChanges()
        End Sub

        Public Property Value As Object
            Get
                If Count = 0 Then Return Nothing
                If Count = 1 Then Return InnerList(0)
                Dim values(Count - 1) As Object
                InnerList.CopyTo(values, 0)
                Return values
            End Get
            Set(value As Object)
                InnerList.Clear()
                If value Is Nothing Then
                    Record("clear", New Object() {})
                    Return
                End If
                If TypeOf value Is Array AndAlso Not TypeOf value Is Byte() Then
                    For Each v In CType(value, Array)
                        InnerList.Add(v)
                    Next
                Else
                    InnerList.Add(value)
                End If
                Record("replace", InnerList.Cast(Of Object))
            End Set
        End Property

        Default Public Property Item(index As Integer) As Object
            Get
                Return InnerList(index)
            End Get
            Set(value As Object)
                InnerList(index) = value
                Record("replace", InnerList.Cast(Of Object))
            End Set
        End Property

        Public Function Add(value As Object) As Integer
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Dim at = InnerList.Add(value)
            Record("append", New Object() {value})
            Return at
        End Function

        Public Sub AddRange(value As Object())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            For Each v In value
                Add(v)
            Next
        End Sub

        Public Sub AddRange(value As PropertyValueCollection)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            For Each v In value.InnerList.ToArray()
                Add(v)
            Next
        End Sub

        Public Function Contains(value As Object) As Boolean
            Return InnerList.Contains(value)
        End Function

        Public Sub Remove(value As Object)
            Dim at = InnerList.IndexOf(value)
            If at < 0 Then
                For i = 0 To InnerList.Count - 1
                    If DirectoryEntry.SameValue(InnerList(i), value) Then at = i : Exit For
                Next
            End If
            If at < 0 Then Throw New ArgumentException("Cannot remove the specified item because it was not found in the specified Collection.")
            Dim removed = InnerList(at)
            InnerList.RemoveAt(at)
            Record("delete", New Object() {removed})
        End Sub

        Public Sub CopyTo(array As Object(), index As Integer)
            InnerList.CopyTo(array, index)
        End Sub

        Protected Overrides Sub OnClearComplete()
            Record("clear", New Object() {})
        End Sub

        Protected Overrides Sub OnRemoveComplete(index As Integer, value As Object)
            Record("delete", New Object() {value})
        End Sub
    End Class

End Namespace
