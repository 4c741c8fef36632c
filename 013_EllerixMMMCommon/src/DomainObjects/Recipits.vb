' Holds the per-user state of a mailbox migration: where the recipient lives in the target
' directory, where it came from in the source, and how far its migration has run. Callers attach
' live DirectoryEntry handles, and some target getters fall back to reading attributes from those
' entries, caching what they find in the backing fields. Everything else is plain stored values
' that the calling code fills in and keeps consistent. Directory handles, store objects and the
' contact flags are marked NonSerialized, so after a runtime serialization round trip they come
' back empty and must be attached again before the lookups can work.
Imports Ellerix.CommonClasses
Imports Ellerix.CommonClasses.LDAP.Common
Imports System.Xml.XPath
Imports System.DirectoryServices
Namespace DomainObjects

''' <summary>
''' Describes the migration target side of one recipient; most properties are pass-through storage,
''' and only the display name, legacyExchangeDN, server FQDN and source-contact members derive their
''' values.
''' </summary>
<Serializable()> _
Public Class TargetRecipient

    Private _targetDisplayName As String = String.Empty
    Private _targetSamAccount As String = String.Empty
    Private _TargetUserNativeADGuid As String = String.Empty

    Private _targetMailEnabled As Boolean
    Private _targetDN As String = String.Empty
    Private _targetContainer As String = String.Empty
    Private _targetUpn As String = String.Empty

    Private _targetMailStore As String = String.Empty
    ''' <summary>
    ''' Raw server address strings. TargetServerFQDN parses this array to find the host name.
    ''' </summary>
    Private _TargetMailStoreFQDN As String() = Nothing
    Private _targetServerName As String = String.Empty
    Private _targetMailStoreDN As String = String.Empty
    Private _targetStorageGroup As String = String.Empty
    Private _targetLegacyExchangeDN As String = String.Empty
    Private _targetExchangeServerDN As String = String.Empty
    Private _targetReprovisionMailStore As String = String.Empty
    Private _targetReprovisionMailStoreDN As String = String.Empty
    Private _targetReprovisionServerName As String = String.Empty
    Private _targetReprovisionStorageGroup As String = String.Empty
    Private _PreservedLegacyExchangeDN As String = String.Empty
    Private _Is2010Target As Boolean = False
    Private _2010CasServer As EllerixADHelperClass.EllerixADHelper.EX2010Server = Nothing
    Private _proxyAddresses As String()
    ''' <summary>
    ''' Created on first read of AdditionalProperties, not in the constructor; it is not marked
    ''' NonSerialized, so any values callers store are serialized with the recipient.
    ''' </summary>
    Private _additionalProperties As Dictionary(Of String, Object)
    Private _IsOffice365Bases As Boolean = False
    ''' <summary>
    ''' This field and the other NonSerialized ones are not carried through runtime serialization;
    ''' after deserialization they hold their type defaults (Nothing or False), because field
    ''' initializers do not run during that process.
    ''' </summary>
    <NonSerialized()> _
    Private _CurrentDirectoryObject As DirectoryEntry = Nothing
    <NonSerialized()> _
    Private _CurrentContactObject As DirectoryEntry = Nothing

    <NonSerialized()> _
    Private _HasSourceContact As Boolean = False
    <NonSerialized()> _
Private _ContactDN As String = String.Empty

    <NonSerialized()> _
    Private _TargetMailboxStore As Object = Nothing
    ''' <summary>
    ''' Public field with no property wrapper and no default; it stays Nothing until a caller
    ''' assigns it.
    ''' </summary>
    Public MailboxGuid As String
    Private _useROHForExchange As Boolean
    Private _rOHSettings As String

    Private _ex2013ServerID As String
    Private _targetMailboxAlias As String
    Private _targetExtensionAttributes As String()

    Public Property IsOffice365Based As Boolean
        Get
            Return _IsOffice365Bases
        End Get
        Set(value As Boolean)
            _IsOffice365Bases = value
        End Set
    End Property


    ''' <summary>
    ''' Case-insensitive bag for extra values: keys "Quota" and "quota" address the same entry. The
    ''' dictionary is created lazily, so this getter never returns Nothing.
    ''' </summary>
    Public ReadOnly Property AdditionalProperties As Dictionary(Of String, Object)
        Get
            If _additionalProperties Is Nothing Then
                _additionalProperties = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            End If
            Return _additionalProperties
        End Get
    End Property

    Public Property UseROHForExchange As Boolean
        Get
            Return _useROHForExchange
        End Get
        Set(value As Boolean)
            _useROHForExchange = value
        End Set
    End Property

    Public Property ROHSettings As String
        Get
            Return _rOHSettings
        End Get
        Set(value As String)
            _rOHSettings = value
        End Set
    End Property


    Public Property TargetUserNativeADGuid() As String
        Get
            Return _TargetUserNativeADGuid
        End Get
        Set(ByVal value As String)
            _TargetUserNativeADGuid = value
        End Set
    End Property
    Public Property Is2010OrHigherTarget() As Boolean
        Get
            Return _Is2010Target
        End Get
        Set(ByVal value As Boolean)
            _Is2010Target = value
        End Set
    End Property
    Public Property Ex2013ServerID() As String
        Get
            Return _ex2013ServerID
        End Get
        Set(ByVal value As String)
            _ex2013ServerID = value
        End Set
    End Property
    Public Property CASServer() As EllerixADHelperClass.EllerixADHelper.EX2010Server
        Get
            Return _2010CasServer
        End Get
        Set(ByVal value As EllerixADHelperClass.EllerixADHelper.EX2010Server)
            _2010CasServer = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the host part of the first address that begins with "ncacn_ip_tcp", or String.Empty
    ''' when the array is Nothing, empty or has no such entry. The prefix test is case-sensitive,
    ''' and later matching entries are ignored.
    ''' </summary>
    Public ReadOnly Property TargetServerFQDN() As String
        Get

            If Not _TargetMailStoreFQDN Is Nothing Then
                If _TargetMailStoreFQDN.Length > 0 Then
                    For Each s As String In _TargetMailStoreFQDN
                        ' Split takes the text between the first and second colon, e.g.
                        ' "ncacn_ip_tcp:srv1.example.test" yields "srv1.example.test".
                        If s.StartsWith("ncacn_ip_tcp") Then
                            Return s.Split(":"c)(1)
                        End If
                    Next
                    Return String.Empty
                Else
                    Return String.Empty
                End If
            Else
                Return String.Empty
            End If
        End Get

    End Property


    ''' <summary>
    ''' Same array that TargetServerFQDN scans; the array is stored and returned as given.
    ''' </summary>
    Public Property TargetServeraddresses() As String()
        Get
            Return _TargetMailStoreFQDN
        End Get
        Set(ByVal value As String())
            _TargetMailStoreFQDN = value
        End Set

    End Property

    Public Property TargetProxyAddresses() As String()
        Get
            Return _proxyAddresses
        End Get
        Set(ByVal value As String())
            _proxyAddresses = value
        End Set
    End Property
    Public Property TargetMailboxAlias() As String
        Get
            Return _targetMailboxAlias
        End Get
        Set(ByVal value As String)
            _targetMailboxAlias = value
        End Set
    End Property
    Public Property TargetExtensionAttributes() As String()
        Get
            Return _targetExtensionAttributes
        End Get
        Set(ByVal value As String())
            _targetExtensionAttributes = value
        End Set
    End Property
    Public Property Ellerix_TargetMailboxStore() As Object
        Get
            Return _TargetMailboxStore
        End Get
        Set(ByVal value As Object)
            _TargetMailboxStore = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the cached contact DN only while a contact object is attached; otherwise it returns
    ''' String.Empty, even if an earlier DN is still held in _ContactDN.
    ''' </summary>
    Public ReadOnly Property SourceContactDN() As String
        Get
            If _HasSourceContact = False Then
                Return String.Empty
            Else
                Return _ContactDN
            End If
        End Get

    End Property
    Public ReadOnly Property HasSourceContact() As Boolean
        Get
            Return _HasSourceContact
        End Get

    End Property
    ''' <summary>
    ''' Assigning a non-null entry marks the recipient as having a source contact and captures that
    ''' entry's distinguishedName once, at assignment time; later changes to the entry do not update
    ''' SourceContactDN.
    ''' </summary>
    Public Property CurrentCoexistanceObject() As DirectoryEntry
        Get
            Return _CurrentContactObject
        End Get
        Set(ByVal value As DirectoryEntry)
            If Not value Is Nothing Then
                _CurrentContactObject = value
                _HasSourceContact = True
                Try
                    ' A failed read leaves HasSourceContact True with an empty DN, so callers
                    ' cannot rely on a non-empty SourceContactDN whenever HasSourceContact is
                    ' True.
                    _ContactDN = (EllerixADHelperClass.GetStringProp(_CurrentContactObject, "distinguishedName", vbCr))
                Catch ex As Exception
                    _ContactDN = String.Empty
                End Try
            Else
                ' Clearing resets the flag but leaves _ContactDN in place; SourceContactDN hides
                ' it through the flag check.
                _CurrentContactObject = Nothing
                _HasSourceContact = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Target user's directory entry. TargetLegacyExchangeDN and TargetDisplayName read from it
    ''' when their cached values are empty, so set it before reading those properties if the lookup
    ''' fallback is wanted.
    ''' </summary>
    Public Property CurrentDirectoryObject() As DirectoryEntry
        Get
            Return _CurrentDirectoryObject
        End Get
        Set(ByVal value As DirectoryEntry)
            If Not value Is Nothing Then
                _CurrentDirectoryObject = value
            Else
                _CurrentDirectoryObject = Nothing
            End If
        End Set
    End Property
    Public Property TargetServerName() As String
        Get
            Return _targetServerName
        End Get
        Set(ByVal value As String)
            _targetServerName = value
        End Set
    End Property
    Public Property TargetMailStoreDN() As String
        Get
            Return _targetMailStoreDN
        End Get
        Set(ByVal value As String)
            _targetMailStoreDN = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the stored value when one is set; otherwise reads legacyExchangeDN from the attached
    ''' directory entry and caches it only when non-empty. An empty or failed read is not cached, so
    ''' the next get tries the directory again.
    ''' </summary>
    Public Property TargetLegacyExchangeDN() As String
        Get
            ' In Visual Basic, comparing Nothing with String.Empty using = gives True, so a value
            ' of Nothing also takes the directory lookup path.
            If Not _targetLegacyExchangeDN = String.Empty Then
                Return _targetLegacyExchangeDN
            Else
                If Not _CurrentDirectoryObject Is Nothing Then
                    Try
                        ' Reloads the entry's attributes from the directory first, so a
                        ' legacyExchangeDN written after the entry was loaded is seen here.
                        _CurrentDirectoryObject.RefreshCache()
                        If EllerixADHelperClass.GetStringProp(_CurrentDirectoryObject, "legacyExchangeDN", vbCr) <> "" Then
                            _targetLegacyExchangeDN = EllerixADHelperClass.GetStringProp(_CurrentDirectoryObject, "legacyExchangeDN", vbCr)
                            Return _targetLegacyExchangeDN
                        Else
                            Return String.Empty
                        End If
                    Catch ex As Exception
                        Return String.Empty
                    End Try
                Else
                    Return String.Empty
                End If
            End If
        End Get
        Set(ByVal value As String)
            ' Setting String.Empty or Nothing clears the cache and makes the next get query the
            ' directory again.
            _targetLegacyExchangeDN = value
        End Set
    End Property
    Public Property TargetExchangeServerDN() As String
        Get
            Return _targetExchangeServerDN
        End Get
        Set(ByVal value As String)
            _targetExchangeServerDN = value
        End Set
    End Property
    Public Property TargetStorageGroup() As String
        Get
            Return _targetStorageGroup
        End Get
        Set(ByVal value As String)
            _targetStorageGroup = value
        End Set
    End Property
    ''' <summary>
    ''' The setter ignores Nothing, so the field is never Nothing. The getter fills an empty name
    ''' from the entry's displayname attribute without refreshing its cache, and it has no exception
    ''' handling of its own, unlike TargetLegacyExchangeDN.
    ''' </summary>
    Public Property TargetDisplayName() As String
        Set(ByVal value As String)
            If Not value Is Nothing Then
                _targetDisplayName = value
            End If
        End Set
        Get
            ' If the attribute is also empty, nothing is cached, and each later get queries the
            ' entry again.
            If String.IsNullOrEmpty(_targetDisplayName) = True Then
                If Not CurrentDirectoryObject Is Nothing Then
                    _targetDisplayName = Ellerix.CommonClasses.LDAP.Common.GetStringProp(CurrentDirectoryObject, "displayname", vbCr)
                End If
            End If
            Return _targetDisplayName
        End Get
    End Property
    ''' <summary>
    ''' This setter and those of TargetDN, TargetContainer, TargetUpn and TargetMailStore ignore
    ''' Nothing, so these properties keep String.Empty instead of becoming Nothing; the other string
    ''' properties accept Nothing.
    ''' </summary>
    Public Property TargetSamAccount() As String
        Set(ByVal value As String)
            If Not value Is Nothing Then
                _targetSamAccount = value
            End If
        End Set
        Get
            Return _targetSamAccount
        End Get
    End Property
    Public Property TargetMailEnabled() As Boolean
        Set(ByVal value As Boolean)
            _targetMailEnabled = value
        End Set
        Get
            Return _targetMailEnabled
        End Get
    End Property
    Public Property TargetDN() As String
        Set(ByVal value As String)
            If Not value Is Nothing Then
                _targetDN = value
            End If

        End Set
        Get
            Return _targetDN
        End Get
    End Property
    Public Property TargetContainer() As String
        Set(ByVal value As String)
            If Not value Is Nothing Then
                _targetContainer = value
            End If
        End Set
        Get
            Return _targetContainer
        End Get
    End Property
    Public Property TargetUpn() As String
        Set(ByVal value As String)
            If Not value Is Nothing Then
                _targetUpn = value
            End If
        End Set
        Get
            Return _targetUpn
        End Get
    End Property
    Public Property TargetMailStore() As String
        Set(ByVal value As String)
            If Not value Is Nothing Then
                _targetMailStore = value
            End If
        End Set
        Get
            Return _targetMailStore
        End Get
    End Property
    ''' <summary>
    ''' The four reprovision properties are independent stored values; nothing in this class copies
    ''' them into, or compares them with, the current target store, server or storage group.
    ''' </summary>
    Public Property TargetReprovisionMailStore() As String
        Get
            Return _targetReprovisionMailStore
        End Get
        Set(ByVal value As String)
            _targetReprovisionMailStore = value
        End Set
    End Property
    Public Property TargetReprovisionMailStoreDN() As String
        Get
            Return _targetReprovisionMailStoreDN
        End Get
        Set(ByVal value As String)
            _targetReprovisionMailStoreDN = value
        End Set
    End Property
    Public Property TargetReprovisionServerName() As String
        Get
            Return _targetReprovisionServerName
        End Get
        Set(ByVal value As String)
            _targetReprovisionServerName = value
        End Set
    End Property
    Public Property TargetReprovisionStorageGroup() As String
        Get
            Return _targetReprovisionStorageGroup
        End Get
        Set(ByVal value As String)
            _targetReprovisionStorageGroup = value
        End Set
    End Property
    Public Sub New()

    End Sub

End Class
''' <summary>
''' Source side of a recipient, adding migration counters and a source directory handle to the
''' members inherited from Recipient.
''' </summary>
<Serializable()> _
Public Class SourceRecipient
    Inherits Recipient
    Public Sub New()

    End Sub
    Private _ADLDSObjectPath As String = String.Empty
    ''' <summary>
    ''' Separate from TargetRecipient's handle; it is not serialized and is the only input to
    ''' GetHomeMDB_DE.
    ''' </summary>
    <NonSerialized()> _
    Private _CurrentDirectoryObject As DirectoryEntry = Nothing
    ''' <summary>
    ''' The progress counters below are plain stored values with no validation; callers are
    ''' responsible for keeping them consistent, for example ItemsMigrated plus ItemsSkipped against
    ''' TotalItemsInMailbox.
    ''' </summary>
    Private _itemsSkipped As Integer
    Private _SourceUserNativeADGuid As String
    Private _bytesMigrated As Long
    Private _itemsMigrated As Integer
    Private _totalMailboxSize As Long
    Private _totalItemsInMailbox As Integer
    Private _ISVIPUser As Boolean = False

    <NonSerialized()> _
    Private _SourceMailboxStore As Object = Nothing

    Public Property ISVIPUser() As Boolean
        Get
            Return _ISVIPUser
        End Get
        Set(ByVal value As Boolean)
            _ISVIPUser = value
        End Set
    End Property
    Public Property UserADLDSObjectDNPath() As String
        Get
            Return _ADLDSObjectPath
        End Get
        Set(ByVal value As String)
            _ADLDSObjectPath = value
        End Set
    End Property
    Public Property SourceUserNativeADGuid() As String
        Get
            Return _SourceUserNativeADGuid
        End Get
        Set(ByVal value As String)
            _SourceUserNativeADGuid = value
        End Set
    End Property
    Public Property Ellerix_SourceMailboxStore() As Object
        Get
            Return _SourceMailboxStore
        End Get
        Set(ByVal value As Object)
            _SourceMailboxStore = value
        End Set
    End Property
    Public Property TotalItemsInMailbox() As Integer
        Get
            Return _totalItemsInMailbox
        End Get
        Set(ByVal value As Integer)
            _totalItemsInMailbox = value
        End Set
    End Property
    Public Property TotalMailboxSize() As Long
        Get
            Return _totalMailboxSize
        End Get
        Set(ByVal value As Long)
            _totalMailboxSize = value
        End Set
    End Property
    Public Property ItemsSkipped() As Integer
        Get
            Return _itemsSkipped
        End Get
        Set(ByVal value As Integer)
            _itemsSkipped = value
        End Set
    End Property
    Public Property ItemsMigrated() As Integer
        Get
            Return _itemsMigrated
        End Get
        Set(ByVal value As Integer)
            _itemsMigrated = value
        End Set
    End Property
    Public Property BytesMigrated() As Long
        Get
            Return _bytesMigrated
        End Get
        Set(ByVal value As Long)
            _bytesMigrated = value
        End Set
    End Property
    ''' <summary>
    ''' Reads the homeMDB attribute from the source user's entry and passes it, with the user's
    ''' entry and an empty string, to CloneDirEntry, returning that result. When no directory object
    ''' is attached, the function returns Nothing.
    ''' </summary>
    Public Function GetHomeMDB_DE() As DirectoryEntry
        If Not (_CurrentDirectoryObject Is Nothing) Then
            Return Ellerix.CommonClasses.LDAP.Common.CloneDirEntry(_CurrentDirectoryObject, Ellerix.CommonClasses.LDAP.Common.GetStringProp(_CurrentDirectoryObject, "homeMDB", vbCr), "")
        Else
        End If

    End Function
    Public Property CurrentDirectoryObject() As DirectoryEntry
        Get
            Return _CurrentDirectoryObject
        End Get
        Set(ByVal value As DirectoryEntry)
            If Not value Is Nothing Then
                _CurrentDirectoryObject = value
            Else
                _CurrentDirectoryObject = Nothing
            End If
        End Set
    End Property
End Class
''' <summary>
''' Migration progress and history for one recipient; its collections are always non-null when read
''' through their properties.
''' </summary>
<Serializable()> _
Public Class MigratedState
    Private _Migrated As Boolean = False
    ''' <summary>
    ''' DateTime fields start at DateTime.MinValue until assigned, which is how an unset time can be
    ''' told apart from a real one.
    ''' </summary>
    Private _DateFirstMigrated As DateTime
    Private _DateLastMigrated As DateTime
    Private _LastMigrationStartTime As DateTime
    Private _LastMigrationEndTime As DateTime
    ''' <summary>
    ''' A new state reports NotMigrated until a caller changes it.
    ''' </summary>
    Private _CurrentState As EnumAndConstant.MigrationState = EnumAndConstant.MigrationState.NotMigrated
    Private _MigrationLogs As List(Of String)
    Private _MigErrors As ArrayList = Nothing
    Private _TotalMessages As Double
    Private _TotalMigratedMessages As Double
    Private _TotalMailboxSize As Long
    Private _MapiStart As DateTime
    Private _MapiStop As DateTime

    Public Property MapiStart() As DateTime
        Get
            Return _MapiStart
        End Get
        Set(ByVal value As DateTime)
            _MapiStart = value
        End Set
    End Property
    Public Property MapiStop() As DateTime
        Get
            Return _MapiStop
        End Get
        Set(ByVal value As DateTime)
            _MapiStop = value
        End Set
    End Property

    Public Property TotalMailboxSize() As Long
        Get
            Return _TotalMailboxSize
        End Get
        Set(ByVal value As Long)
            _TotalMailboxSize = value
        End Set
    End Property
    Public Property TotalMigratedMessages() As Double
        Get
            Return _TotalMigratedMessages
        End Get
        Set(ByVal value As Double)
            _TotalMigratedMessages = value
        End Set
    End Property
    Public Property TotalMessages() As Double
        Get
            Return _TotalMessages
        End Get
        Set(ByVal value As Double)
            _TotalMessages = value
        End Set
    End Property

    ''' <summary>
    ''' Recreated as an empty list on read if a caller has assigned Nothing, so callers can always
    ''' add to it directly.
    ''' </summary>
    Public Property MigrationLogs() As List(Of String)
        Get
            If _MigrationLogs Is Nothing Then
                _MigrationLogs = New List(Of String)
            End If
            Return _MigrationLogs
        End Get
        Set(ByVal value As List(Of String))
            _MigrationLogs = value
        End Set
    End Property
    Public Property LastMigrationEndTime() As DateTime
        Get
            Return _LastMigrationEndTime
        End Get
        Set(ByVal value As DateTime)
            _LastMigrationEndTime = value
        End Set
    End Property
    Public Property LastMigrationStartTime() As DateTime
        Get
            Return _LastMigrationStartTime
        End Get
        Set(ByVal value As DateTime)
            _LastMigrationStartTime = value
        End Set
    End Property
    ''' <summary>
    ''' Untyped list: entries of any type can be added, so readers must check their types; like
    ''' MigrationLogs, it is recreated on read after Nothing is assigned.
    ''' </summary>
    Public Property MigErrors() As ArrayList
        Get
            If _MigErrors Is Nothing Then
                _MigErrors = New ArrayList
            End If
            Return _MigErrors
        End Get
        Set(ByVal value As ArrayList)
            _MigErrors = value
        End Set
    End Property

    Public Property DateLastMigrated() As DateTime
        Get
            Return _DateLastMigrated
        End Get
        Set(ByVal value As DateTime)
            _DateLastMigrated = value
        End Set
    End Property
    Public Property DateFirstMigrated() As DateTime
        Get
            Return _DateFirstMigrated
        End Get
        Set(ByVal value As DateTime)
            _DateFirstMigrated = value
        End Set
    End Property
    Public Property CurrentState() As EnumAndConstant.MigrationState
        Get
            Return _CurrentState
        End Get
        Set(ByVal value As EnumAndConstant.MigrationState)
            _CurrentState = value
        End Set
    End Property
    ''' <summary>
    ''' Kept separately from CurrentState; nothing here keeps the two in step, so callers must
    ''' update both.
    ''' </summary>
    Public Property Migrated() As Boolean
        Get
            Return _Migrated
        End Get
        Set(ByVal value As Boolean)
            _Migrated = value
        End Set
    End Property
    ''' <summary>
    ''' Both collections are created up front, so a fresh instance can be serialized with empty
    ''' lists rather than null references.
    ''' </summary>
    Public Sub New()
        _MigErrors = New ArrayList
        _MigrationLogs = New List(Of String)
    End Sub
End Class

End Namespace
