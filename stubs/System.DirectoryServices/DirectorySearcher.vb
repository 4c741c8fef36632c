' Stand-in for Active Directory (see Directory.vb): DirectorySearcher and its results. A search
' covers the naming context of its root (LDAP://) or the whole forest (GC://), honours the scope,
' the filter, the properties to load (ranged retrieval included), the sort and the size limit.
Imports System.Collections.Specialized
Imports System.ComponentModel

Namespace System.DirectoryServices

    Public Enum SearchScope
        Base = 0
        OneLevel = 1
        Subtree = 2
    End Enum

    Public Enum SortDirection
        Ascending = 0
        Descending = 1
    End Enum

    Public Enum ReferralChasingOption
        None = 0
        Subordinate = &H20
        External = &H40
        All = &H60
    End Enum

    Public Class SortOption
        Private _propertyName As String
        Private _direction As SortDirection

        Public Sub New()
        End Sub

        Public Sub New(propertyName As String, direction As SortDirection)
            _propertyName = propertyName
            _direction = direction
        End Sub

        Public Property PropertyName As String
            Get
                Return _propertyName
            End Get
            Set(value As String)
                _propertyName = value
            End Set
        End Property

        Public Property Direction As SortDirection
            Get
                Return _direction
            End Get
            Set(value As SortDirection)
                _direction = value
            End Set
        End Property
    End Class

    Public Class DirectorySearcher
        Inherits Component

        Private _searchRoot As DirectoryEntry
        Private _filter As String = "(objectClass=*)"
        Private _scope As SearchScope = SearchScope.Subtree
        Private ReadOnly _propertiesToLoad As New StringCollection
        Private _pageSize As Integer
        Private _sizeLimit As Integer
        Private _sort As New SortOption
        Private _referralChasing As ReferralChasingOption = ReferralChasingOption.External
        Private _serverTimeLimit As New TimeSpan(-TimeSpan.TicksPerSecond)
        Private _clientTimeout As New TimeSpan(-TimeSpan.TicksPerSecond)
        Private _serverPageTimeLimit As New TimeSpan(-TimeSpan.TicksPerSecond)
        Private _cacheResults As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(searchRoot As DirectoryEntry)
            Me.New(searchRoot, Nothing, Nothing, SearchScope.Subtree)
        End Sub

        Public Sub New(searchRoot As DirectoryEntry, filter As String)
            Me.New(searchRoot, filter, Nothing, SearchScope.Subtree)
        End Sub

        Private Sub New(searchRoot As DirectoryEntry, filter As String, propertiesToLoad As String(), scope As SearchScope)
            _searchRoot = searchRoot
            Me.Filter = filter
            If propertiesToLoad IsNot Nothing Then _propertiesToLoad.AddRange(propertiesToLoad)
            _scope = scope
        End Sub

        Public Property SearchRoot As DirectoryEntry
            Get
                Return _searchRoot
            End Get
            Set(value As DirectoryEntry)
                _searchRoot = value
            End Set
        End Property

        Public Property Filter As String
            Get
                Return _filter
            End Get
            Set(value As String)
                _filter = If(String.IsNullOrEmpty(value), "(objectClass=*)", value)
            End Set
        End Property

        Public Property SearchScope As SearchScope
            Get
                Return _scope
            End Get
            Set(value As SearchScope)
                _scope = value
            End Set
        End Property

        Public ReadOnly Property PropertiesToLoad As StringCollection
            Get
                Return _propertiesToLoad
            End Get
        End Property

        Public Property PageSize As Integer
            Get
                Return _pageSize
            End Get
            Set(value As Integer)
                _pageSize = value
            End Set
        End Property

        Public Property SizeLimit As Integer
            Get
                Return _sizeLimit
            End Get
            Set(value As Integer)
                _sizeLimit = value
            End Set
        End Property

        Public Property Sort As SortOption
            Get
                Return _sort
            End Get
            Set(value As SortOption)
                _sort = value
            End Set
        End Property

        Public Property ReferralChasing As ReferralChasingOption
            Get
                Return _referralChasing
            End Get
            Set(value As ReferralChasingOption)
                _referralChasing = value
            End Set
        End Property

        Public Property ServerTimeLimit As TimeSpan
            Get
                Return _serverTimeLimit
            End Get
            Set(value As TimeSpan)
                _serverTimeLimit = value
            End Set
        End Property

        Public Property ClientTimeout As TimeSpan
            Get
                Return _clientTimeout
            End Get
            Set(value As TimeSpan)
                _clientTimeout = value
            End Set
        End Property

        Public Property ServerPageTimeLimit As TimeSpan
            Get
                Return _serverPageTimeLimit
            End Get
            Set(value As TimeSpan)
                _serverPageTimeLimit = value
            End Set
        End Property

        Public Property CacheResults As Boolean
            Get
                Return _cacheResults
            End Get
            Set(value As Boolean)
                _cacheResults = value
            End Set
        End Property

        Public Function FindOne() As SearchResult
            Dim all = Search(1)
            If all.Count = 0 Then Return Nothing
            Return all(0)
        End Function

        Public Function FindAll() As SearchResultCollection
            Return New SearchResultCollection(Search(_sizeLimit))
        End Function

        Private Function Search(limit As Integer) As List(Of SearchResult)
            Dim root = If(_searchRoot, New DirectoryEntry("LDAP://"))
            If root.IsNew Then Throw New InvalidOperationException("The search root has not been created yet; call CommitChanges first.")
            Dim names = If(_propertiesToLoad.Count = 0, Nothing, _propertiesToLoad.Cast(Of String).ToArray())
            Dim matcher = LdapFilter.Parse(_filter)
            Dim found = DirectoryStore.Current().Read(
                Function(forests)
                    Dim t = root.Resolve(forests)
                    If t.IsRootDse Then Throw DirectoryErrors.NoSuchObject("RootDSE")
                    If Not t.IsGcRoot AndAlso t.Forest.Find(t.Dn) Is Nothing Then Throw DirectoryErrors.NoSuchObject(t.Dn)
                    Dim f = t.Forest
                    Dim baseKey = t.Key
                    Dim nc = If(t.Path.IsGC, "", f.NamingContextOf(t.Dn))
                    Dim hits = f.Objects.Where(
                        Function(o)
                            Select Case _scope
                                Case SearchScope.Base : Return o.Key = baseKey
                                Case SearchScope.OneLevel : Return DnText.Normalize(DnText.Parent(o.Dn)) = baseKey
                                Case Else : Return DnText.IsUnder(o.Key, baseKey) AndAlso (nc = "" OrElse f.NamingContextOf(o.Dn) = nc)
                            End Select
                        End Function).Where(Function(o) matcher.Matches(f, o)).ToList()
                    If _sort IsNot Nothing AndAlso Not String.IsNullOrEmpty(_sort.PropertyName) Then
                        Dim keyOf = Function(o As DirObject) o.Text(_sort.PropertyName)
                        Dim ordered = hits.OrderBy(Function(o) keyOf(o) = "")
                        ordered = If(_sort.Direction = SortDirection.Ascending, ordered.ThenBy(keyOf, StringComparer.OrdinalIgnoreCase), ordered.ThenByDescending(keyOf, StringComparer.OrdinalIgnoreCase))
                        hits = ordered.ToList()
                    End If
                    If limit > 0 Then hits = hits.Take(limit).ToList()
                    Return hits.Select(
                        Function(o)
                            Dim path = t.Path.WithDn(o.Dn)
                            Dim props = DirectoryStore.Attributes(f, o, names)
                            props("adspath") = New List(Of Object) From {path}
                            Return New SearchResult(path, New ResultPropertyCollection(props), root)
                        End Function).ToList()
                End Function)
            Return found
        End Function
    End Class

    Public Class SearchResult
        Private ReadOnly _path As String
        Private ReadOnly _properties As ResultPropertyCollection
        Private ReadOnly _root As DirectoryEntry

        Friend Sub New(path As String, properties As ResultPropertyCollection, root As DirectoryEntry)
            _path = path
            _properties = properties
            _root = root
        End Sub

        Public ReadOnly Property Path As String
            Get
                Return _path
            End Get
        End Property

        Public ReadOnly Property Properties As ResultPropertyCollection
            Get
                Return _properties
            End Get
        End Property

        ''' <summary>An entry for the result, with the credentials of the search root.</summary>
        Public Function GetDirectoryEntry() As DirectoryEntry
            Return _root.Derived(_path)
        End Function
    End Class

    Public Class SearchResultCollection
        Inherits MarshalByRefObject
        Implements IEnumerable, IDisposable

        Private ReadOnly _results As List(Of SearchResult)

        Friend Sub New(results As List(Of SearchResult))
            _results = results
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _results.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As SearchResult
            Get
                Return _results(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _results.GetEnumerator()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The properties of a result, by lower-case name; a missing name gives an empty collection.</summary>
    Public Class ResultPropertyCollection
        Private ReadOnly _values As New Dictionary(Of String, ResultPropertyValueCollection)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(values As Dictionary(Of String, List(Of Object)))
            For Each kv In values
                _values(kv.Key.ToLowerInvariant()) = New ResultPropertyValueCollection(kv.Value)
            Next
        End Sub

        Default Public ReadOnly Property Item(name As String) As ResultPropertyValueCollection
            Get
                Dim v As ResultPropertyValueCollection = Nothing
                If _values.TryGetValue(name, v) Then Return v
                Return New ResultPropertyValueCollection(New List(Of Object))
            End Get
        End Property

        Public Function Contains(propertyName As String) As Boolean
            Return _values.ContainsKey(propertyName)
        End Function

        Public ReadOnly Property PropertyNames As ICollection
            Get
                Return _values.Keys.ToList()
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _values.Count
            End Get
        End Property
    End Class

    Public Class ResultPropertyValueCollection
        Inherits ReadOnlyCollectionBase

        Friend Sub New(values As IEnumerable(Of Object))
            For Each v In values
                InnerList.Add(v)
            Next
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Object
            Get
                Return InnerList(index)
            End Get
        End Property

        Public Function Contains(value As Object) As Boolean
            Return InnerList.Contains(value)
        End Function

        Public Function IndexOf(value As Object) As Integer
            Return InnerList.IndexOf(value)
        End Function

        Public Sub CopyTo(values As Object(), index As Integer)
            InnerList.CopyTo(values, index)
        End Sub
    End Class

End Namespace
