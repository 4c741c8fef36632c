' Models a server's store hierarchy from directory entries: a server holds storage groups, and
' each storage group holds information stores. Building usually starts from a store entry passed
' to ExchangeServer.AddStore or its constructor. That call files the store under its parent
' storage group and, on first use, climbs two more parents to fill the server's own fields. Option
' Strict Off lets the code assign the Object values of directory properties straight to String
' fields and call length late-bound on the raw mailbox value.
Option Strict Off
Imports System.DirectoryServices

Public Class ExchangeServer
    Private _name As String = ""
    Private _x500 As String = ""
    Private _dN As String = ""
    Private _fQDN As String = ""
    Private _gUID As Guid = Guid.Empty
    Private _netBiosName As String = ""
    ''' <summary>
    ''' Keyed by the storage group's Guid string, so several stores under one group share a single
    ''' StorageGroup instead of creating duplicates.
    ''' </summary>
    Private _storageGroups As New Dictionary(Of String, StorageGroup)

    Public Sub New()

    End Sub

    ''' <remarks>Supports addstore overload for convenience.</remarks>
    Public Sub New(ByVal ExServerOrStore As DirectoryEntry)
        Me.New()
        ' The class name is lowercased before matching; any other schema class leaves an empty
        ' instance with _gUID still Guid.Empty.
        Select Case ExServerOrStore.SchemaClassName.ToLower
            Case "msexchprivatemdb", "msexchpublicmdb"
                Me.AddStore(ExServerOrStore)
            Case "msexchexchangeserver"
                Me.InitializeClass(ExServerOrStore)
        End Select
    End Sub


    ''' <summary>
    ''' Accepts only public or private store entries, and it may be called repeatedly to merge
    ''' stores from many groups into one server.
    ''' </summary>
    Public Sub AddStore(ByVal Store As DirectoryEntry)
        If Not Store.SchemaClassName.Equals("msExchPublicMDB", System.StringComparison.OrdinalIgnoreCase) AndAlso Not Store.SchemaClassName.Equals("msExchPrivateMDB", System.StringComparison.OrdinalIgnoreCase) Then
            Throw New NotSupportedException("ObjectClass of (DirectoryEntry)Store is not of type msExchPrivateMDB nor msExchPublicMDB")
        End If
        ' The store's parent is treated as its storage group; Using disposes that parent entry
        ' once the store has been filed.
        Using SG As DirectoryEntry = Store.Parent
            If Not _storageGroups.ContainsKey(SG.Guid.ToString) Then _storageGroups.Add(SG.Guid.ToString, New StorageGroup(SG))
            _storageGroups(SG.Guid.ToString).AddStore(Store)
            ' An empty _gUID marks a server not yet filled in, so only the first added store
            ' triggers the parent walk, and later stores skip it.
            If _gUID = Guid.Empty Then
                'if not initialized
                Using ExSystemListDir As DirectoryEntry = SG.Parent
                    Using ExServer As DirectoryEntry = ExSystemListDir.Parent
                        Me.InitializeClass(ExServer)
                    End Using
                End Using
            End If

        End Using
    End Sub


    ''' <summary>
    ''' Copies the server's identity from the directory entry, and it throws if the entry is not an
    ''' msExchExchangeServer object.
    ''' </summary>
    Private Sub InitializeClass(ByVal ExServer As DirectoryEntry)
        If Not ExServer.SchemaClassName.Equals("msExchExchangeServer") Then
            Throw New NotSupportedException("ObjectClass of (DirectoryEntry)D is not of type 'msExchExchangeServer'")
        End If
        _gUID = ExServer.Guid
        _name = ExServer.Properties("cn").Value
        _x500 = ExServer.Properties("legacyexchangeDN").Value
        _dN = ExServer.Properties("distinguishedName").Value
        ' networkAddress is multi-valued, and each prefix is kept only from its first match
        ' because the field must still be empty.
        For Each addr As String In ExServer.Properties("networkAddress")
            ' Split with a limit of 2 keeps everything after the first colon, so "netbios:a:b"
            ' yields "a:b".
            If _netBiosName = "" AndAlso addr.StartsWith("netbios:", System.StringComparison.OrdinalIgnoreCase) Then _netBiosName = addr.Split(":".ToCharArray, 2)(1)
            If _fQDN = "" AndAlso addr.StartsWith("ncacn_ip_tcp:", System.StringComparison.OrdinalIgnoreCase) Then _fQDN = addr.Split(":".ToCharArray, 2)(1)
        Next
    End Sub

    ''' <summary>
    ''' Builds a server from known values without touching the directory; its storage group list
    ''' starts empty.
    ''' </summary>
    Sub New(ByVal Server As String, ByVal X500 As String, ByVal DN As String, ByVal FQDN As String, ByVal NetBiosName As String, ByVal Guid As Guid)
        Me.New()
        _netBiosName = NetBiosName
        _gUID = Guid
        _name = Server
        _x500 = X500
        _dN = DN
        _fQDN = FQDN
    End Sub

    Public Property GUID() As Guid
        Get
            Return _gUID
        End Get
        Set(ByVal Value As Guid)
            _gUID = Value
        End Set
    End Property
    Public Property NetBiosName() As String
        Get
            Return _netBiosName
        End Get
        Set(ByVal Value As String)
            _netBiosName = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property
    Public Property X500() As String
        Get
            Return _x500
        End Get
        Set(ByVal Value As String)
            _x500 = Value
        End Set
    End Property
    Public Property DN() As String
        Get
            Return _dN
        End Get
        Set(ByVal Value As String)
            _dN = Value
        End Set
    End Property
    Public Property FQDN() As String
        Get
            Return _fQDN
        End Get
        Set(ByVal Value As String)
            _fQDN = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns a fresh array on each call, so changing the array does not change the server's
    ''' groups.
    ''' </summary>
    Public ReadOnly Property StorageGroups() As StorageGroup()
        Get
            ' With no groups the upper bound is -1, which gives an empty array rather than
            ' Nothing.
            Dim _arr(_storageGroups.Count - 1) As StorageGroup
            _storageGroups.Values.CopyTo(_arr, 0)
            Return _arr
        End Get
    End Property


End Class

''' <summary>
''' One storage group, which holds its information stores keyed by store Guid string.
''' </summary>
Public Class StorageGroup
    Private _name As String = ""
    Private _dN As String = ""
    Private _displayName As String = ""
    Private _infoStores As New Dictionary(Of String, InformationStore)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>Initializes a new instance of the <see cref="StorageGroup"/> class.</summary>
    ''' <param name="SG">The Storage Group directory entry.</param>
    Public Sub New(ByVal SG As DirectoryEntry)
        Me.New()
        If Not SG.SchemaClassName.Equals("msExchStorageGroup", System.StringComparison.OrdinalIgnoreCase) Then
            Throw New NotSupportedException("ObjectClass of (DirectoryEntry)SG is not of type 'msExchStorageGroup'")
        End If
        ' DirectoryEntry.Name is the relative name, whereas _displayName comes from the entry's
        ' "name" attribute.
        _name = SG.Name
        _displayName = SG.Properties("name").Value
        _dN = SG.Properties("distinguishedName").Value
    End Sub

    ''' <summary>
    ''' Applies the same schema check as InformationStore; a store whose Guid is already present is
    ''' ignored without error.
    ''' </summary>
    Public Sub AddStore(ByVal Store As DirectoryEntry)
        If Not Store.SchemaClassName.Equals("msExchPublicMDB", System.StringComparison.OrdinalIgnoreCase) AndAlso Not Store.SchemaClassName.Equals("msExchPrivateMDB", System.StringComparison.OrdinalIgnoreCase) Then
            Throw New NotSupportedException("ObjectClass of (DirectoryEntry)Store is not of type msExchPrivateMDB nor msExchPublicMDB")
        End If
        If Not _infoStores.ContainsKey(Store.Guid.ToString) Then _infoStores.Add(Store.Guid.ToString, New InformationStore(Store))
    End Sub

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property
    Public Property DN() As String
        Get
            Return _dN
        End Get
        Set(ByVal Value As String)
            _dN = Value
        End Set
    End Property
    Public Property DisplayName() As String
        Get
            Return _displayName
        End Get
        Set(ByVal Value As String)
            _displayName = Value
        End Set
    End Property
    Public ReadOnly Property InformationStores() As InformationStore()
        Get
            Dim _arr(_infoStores.Count - 1) As InformationStore
            _infoStores.Values.CopyTo(_arr, 0)
            Return _arr
        End Get
    End Property
End Class
''' <summary>
''' A mailbox or public folder store, read once from its directory entry when constructed.
''' </summary>
Public Class InformationStore

    Private _dN As String
    Private _name As String
    Private _displayName As String
    Private _x500 As String
    Private _mailboxCount As Integer
    ''' <summary>
    ''' Holds the raw homeMDBBL value, which is read unconverted so that Mailboxes can copy it
    ''' later.
    ''' </summary>
    Private _mailboxes As Object
    Private _Type As StoreTypes

    Public Enum StoreTypes
        Unknown = 0
        MailboxStore = 1
        PublicFolderStore = 2
    End Enum

    Public Sub New(ByVal Store As DirectoryEntry)
        If Not Store.SchemaClassName.Equals("msExchPublicMDB", System.StringComparison.OrdinalIgnoreCase) AndAlso Not Store.SchemaClassName.Equals("msExchPrivateMDB", System.StringComparison.OrdinalIgnoreCase) Then
            Throw New NotSupportedException("ObjectClass of (DirectoryEntry)Store is not of type msExchPrivateMDB nor msExchPublicMDB")
        End If
        _dN = Store.Properties("distinguishedName").Value
        _name = Store.Name
        _displayName = Store.Properties("displayname").Value
        ' When displayname is empty or missing, adminDisplayName is used as the fallback.
        If String.IsNullOrEmpty(_displayName) Then _displayName = Store.Properties("adminDisplayName").Value
        _x500 = Store.Properties("legacyexchangeDN").Value
        _mailboxes = Store.Properties("homeMDBBL").Value
        ' The count comes from the property collection, so it reflects every back-linked value;
        ' with no value it stays 0.
        If _mailboxes IsNot Nothing Then _mailboxCount = Store.Properties("homeMDBBL").Count
        ' The earlier check guarantees one of these two branches runs, so Unknown arises only
        ' through the Type setter.
        If Store.SchemaClassName.Equals("msexchpublicmdb", System.StringComparison.OrdinalIgnoreCase) Then
            _Type = StoreTypes.PublicFolderStore
        ElseIf Store.SchemaClassName.Equals("msexchprivatemdb", System.StringComparison.OrdinalIgnoreCase) Then
            _Type = StoreTypes.MailboxStore
        End If
    End Sub

    Public Property [Type]() As StoreTypes
        Get
            Return _Type
        End Get
        Set(ByVal Value As StoreTypes)
            _Type = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns a new String array copied from the raw value only when that value is an
    ''' Array; otherwise it returns Nothing.
    ''' </summary>
    Public Property Mailboxes() As String()
        Get
            If TypeOf _mailboxes Is Array Then
                ' Array.CreateInstance returns Array, which is narrowed to String() implicitly
                ' under Option Strict Off.
                Dim _arr As String() = Array.CreateInstance(GetType(String), _mailboxes.length)
                Array.Copy(CType(_mailboxes, Array), _arr, _mailboxes.length)
                Return _arr
            End If
            Return Nothing
        End Get
        Set(ByVal Value As String())
            ' Setting mailboxes does not change MailboxCount, so that property has to be set
            ' separately.
            _mailboxes = Value
        End Set
    End Property


    Public Property MailboxCount() As Integer
        Get
            Return _mailboxCount
        End Get
        Set(ByVal Value As Integer)
            _mailboxCount = Value
        End Set
    End Property


    Public Property DN() As String
        Get
            Return _dN
        End Get
        Set(ByVal Value As String)
            _dN = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return _displayName
        End Get
        Set(ByVal Value As String)
            _displayName = Value
        End Set
    End Property

    Public Property X500() As String
        Get
            Return _x500
        End Get
        Set(ByVal Value As String)
            _x500 = Value
        End Set
    End Property

End Class
