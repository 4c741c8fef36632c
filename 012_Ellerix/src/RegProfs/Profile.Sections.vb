' Typed accessors over three kinds of profile section: the Exchange global section, the manifest
' section and a service section. Each is a ProfileSection subclass whose properties read and write
' entries through the inherited Prop(tag) lookup. Lists of GUIDs are kept as one binary entry,
' built by concatenating Utility.GuidToRegBytes for each GUID and read back with
' AsRegistryGuidArray. Instances come only from shared factories, since every constructor is
' private: each Open passes create as False and CreateOrOpen passes True. A service reaches its
' Exchange global section through ExchangeGlobalSection, which calls
' ProfileExchangeGlobalSection.Open, and Open finds the section id from the service and checks
' that the profile holds that section.
Imports System.Runtime.InteropServices
Imports MAPI33
Imports System.Security.Cryptography
Imports PROP_TAG = MAPI33.Tags

Namespace RegProfs

''' <summary>
''' Wraps one Exchange global section of a profile. Open is the only way to get an instance, and
''' when the section is absent Open returns Nothing rather than an empty wrapper.
''' </summary>
Public Class ProfileExchangeGlobalSection : Inherits ProfileSection

    ''' <summary>
    ''' Passes create through to the base constructor. Open always passes False, so this class never
    ''' asks for a section to be made.
    ''' </summary>
    Private Sub New(service As ProfileService, uid As Guid, create As Boolean)
        MyBase.New(CType(service, Profile), uid, create)
    End Sub

#Region "PropIDs"
    ''' <summary>
    ''' Raw tags for entries addressed by number. The properties below pass them to Prop unchanged,
    ''' and the getter and setter of each use the same constant, so reads and writes reach the same
    ''' entry.
    ''' </summary>
    Public Const ModernAuthUPNPropID As UInt32 = 1024851999UI
    Public Const ModernAuthOIDPropID As UInt32 = 1025310751UI
    Public Const ExchangeMailboxGuidPropID As UInt32 = 1025114370UI
    Public Const PR_PROFILE_SERVER_FULL_VERSION_PropID As UInt32 = 1715142914UI
#End Region

#Region "Properties"

    ''' <summary>
    ''' The getter decodes the stored binary with AsRegistryGuidArray. The setter concatenates
    ''' Utility.GuidToRegBytes for each GUID in array order, so three GUIDs become one value made of
    ''' three consecutive byte runs. An empty array stores a zero-length value rather than removing
    ''' the entry, and the array must not be Nothing because the setter enumerates it.
    ''' </summary>
    Public Property PR_STORE_PROVIDERS As Guid()
        Get
            Return Me.Prop(PROP_TAG.PR_STORE_PROVIDERS).AsRegistryGuidArray
        End Get
        Set(value As Guid())
            Dim bytes As New List(Of Byte)

            For Each guid As Guid In value
                bytes.AddRange(Utility.GuidToRegBytes(guid))
            Next

            Me.Prop(PROP_TAG.PR_STORE_PROVIDERS).Value = bytes.ToArray
        End Set
    End Property

    ''' <summary>
    ''' Same encoding and the same empty-array rule as PR_STORE_PROVIDERS, applied to the address
    ''' book provider list.
    ''' </summary>
    Public Property PR_AB_PROVIDERS As Guid()
        Get
            Return Me.Prop(PROP_TAG.PR_AB_PROVIDERS).AsRegistryGuidArray
        End Get
        Set(value As Guid())
            Dim bytes As New List(Of Byte)

            For Each guid As Guid In value
                bytes.AddRange(Utility.GuidToRegBytes(guid))
            Next

            Me.Prop(PROP_TAG.PR_AB_PROVIDERS).Value = bytes.ToArray
        End Set
    End Property

    ''' <summary>
    ''' Same encoding as PR_STORE_PROVIDERS, for the transport provider list.
    ''' </summary>
    Public Property PR_TRANSPORT_PROVIDERS As Guid()
        Get
            Return Me.Prop(PROP_TAG.PR_TRANSPORT_PROVIDERS).AsRegistryGuidArray
        End Get
        Set(value As Guid())
            Dim bytes As New List(Of Byte)

            For Each guid As Guid In value
                bytes.AddRange(Utility.GuidToRegBytes(guid))
            Next

            Me.Prop(PROP_TAG.PR_TRANSPORT_PROVIDERS).Value = bytes.ToArray
        End Set
    End Property

    ''' <summary>
    ''' Same encoding as PR_STORE_PROVIDERS, for the filtering hook list.
    ''' </summary>
    Public Property PR_FILTERING_HOOKS As Guid()
        Get
            Return Me.Prop(PROP_TAG.PR_FILTERING_HOOKS).AsRegistryGuidArray
        End Get
        Set(value As Guid())
            Dim bytes As New List(Of Byte)

            For Each guid As Guid In value
                bytes.AddRange(Utility.GuidToRegBytes(guid))
            Next

            Me.Prop(PROP_TAG.PR_FILTERING_HOOKS).Value = bytes.ToArray
        End Set
    End Property

    ''' <summary>
    ''' Same encoding as PR_STORE_PROVIDERS, for the extra service id list.
    ''' </summary>
    Public Property PR_SERVICE_EXTRA_UIDS As Guid()
        Get
            Return Me.Prop(PROP_TAG.PR_SERVICE_EXTRA_UIDS).AsRegistryGuidArray
        End Get
        Set(value As Guid())
            Dim bytes As New List(Of Byte)

            For Each guid As Guid In value
                bytes.AddRange(Utility.GuidToRegBytes(guid))
            Next

            Me.Prop(PROP_TAG.PR_SERVICE_EXTRA_UIDS).Value = bytes.ToArray
        End Set
    End Property

    ''' <summary>
    ''' Raw bytes, stored and returned as the entry's Value with no conversion.
    ''' </summary>
    Public Property PR_IDENTITY_ENTRYID() As Byte()
        Get
            Return Me.Prop(PROP_TAG.PR_IDENTITY_ENTRYID).Value
        End Get
        Set(value As Byte())
            Me.Prop(PROP_TAG.PR_IDENTITY_ENTRYID).Value = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the Prop result itself, converted to Int32 by the return, while the
    ''' setter assigns .Value. The scalar string and integer properties below follow this same
    ''' shape.
    ''' </summary>
    Public Property PR_PROFILE_VERSION() As Int32
        Get
            Return Me.Prop(PROP_TAG.PR_PROFILE_VERSION)
        End Get
        Set(value As Int32)
            Me.Prop(PROP_TAG.PR_PROFILE_VERSION).Value = value
        End Set
    End Property

    Public Property PR_PROFILE_CONFIG_FLAGS() As Int32
        Get
            Return Me.Prop(PROP_TAG.PR_PROFILE_CONFIG_FLAGS)
        End Get
        Set(value As Int32)
            Me.Prop(PROP_TAG.PR_PROFILE_CONFIG_FLAGS).Value = value
        End Set
    End Property

    Public Property PR_PROFILE_HOME_SERVER() As String
        Get
            Return Me.Prop(PROP_TAG.PR_PROFILE_HOME_SERVER)
        End Get
        Set(value As String)
            Me.Prop(PROP_TAG.PR_PROFILE_HOME_SERVER).Value = value
        End Set
    End Property

    ''' <summary>
    ''' Both the getter and the setter address this entry by the same numeric tag literal, so they
    ''' touch the same entry.
    ''' </summary>
    Public Property PR_PROFILE_USER_SMTP_EMAIL_ADDRESS() As String
        Get
            Return Me.Prop(1715535903UI)
        End Get
        Set(value As String)
            Me.Prop(1715535903UI).Value = value
        End Set
    End Property

    Public Property PR_PROFILE_USER() As String
        Get
            Return Me.Prop(PROP_TAG.PR_PROFILE_USER)
        End Get
        Set(value As String)
            Me.Prop(PROP_TAG.PR_PROFILE_USER).Value = value
        End Set
    End Property

    Public Property PR_PROFILE_CONNECT_FLAGS() As Int32
        Get
            Return Me.Prop(PROP_TAG.PR_PROFILE_CONNECT_FLAGS)
        End Get
        Set(value As Int32)
            Me.Prop(PROP_TAG.PR_PROFILE_CONNECT_FLAGS).Value = value
        End Set
    End Property

    Public Property PR_PROFILE_TRANSPORT_FLAGS() As Int32
        Get
            Return Me.Prop(PROP_TAG.PR_PROFILE_TRANSPORT_FLAGS)
        End Get
        Set(value As Int32)
            Me.Prop(PROP_TAG.PR_PROFILE_TRANSPORT_FLAGS).Value = value
        End Set
    End Property

    Public Property ModernAuthUPN As String
        Get
            Return Me.Prop(ModernAuthUPNPropID)
        End Get
        Set(value As String)
            Me.Prop(ModernAuthUPNPropID).Value = value
        End Set
    End Property

    ''' <summary>
    ''' The pair that ModernAuthObjectID keeps in a single string, joined by an underscore.
    ''' </summary>
    Public Structure ModernAuthObjID
        Public ID As String
        Public Type As String

        Public Sub New(ByVal iD As String, type As String)
            Me.ID = iD
            Me.Type = type
        End Sub
    End Structure

    ''' <summary>
    ''' The getter parses the stored text back into an ID and a Type. A missing or empty entry
    ''' yields a default structure whose two fields are both Nothing.
    ''' </summary>
    Public Property ModernAuthObjectID As ModernAuthObjID
        Get
            Dim oidProp = Me.Prop(ModernAuthOIDPropID)
            Dim oidText As String = oidProp
            If (String.IsNullOrEmpty(oidText)) Then
                Return New ModernAuthObjID
            Else
                ' The text is split at its first underscore: "abc_def_ghi" gives ID "abc" and Type
                ' "def_ghi". Text with no underscore becomes the ID, with an empty Type.
                If oidText.Contains("_") Then Return New ModernAuthObjID(oidText.Substring(0, oidText.IndexOf("_")), oidText.Substring(oidText.IndexOf("_") + 1))
                Return New ModernAuthObjID(oidText, "")
            End If
        End Get
        Set(value As ModernAuthObjID)
            ' The underscore is always written. ID "abc" with an empty Type is stored as "abc_"
            ' and reads back as ID "abc", Type "". A default structure is stored as "_" and reads
            ' back with both fields empty rather than Nothing. The ID must contain no underscore
            ' for a write to read back unchanged, because the getter splits at the first one.
            Me.Prop(ModernAuthOIDPropID).Value = value.ID & "_" & value.Type
        End Set
    End Property

    Public Property ExchangeMailboxGuid As Guid
        Get
            Dim storedValue = Me.Prop(ExchangeMailboxGuidPropID).Value
            ' Only a 16-byte array is taken as a GUID. Any other stored type or length, including
            ' a missing entry, falls to the Else branch, where Nothing converts to Guid.Empty.
            If TypeOf storedValue Is Byte() AndAlso DirectCast(storedValue, Byte()).Length = 16 Then
                Return New Guid(DirectCast(storedValue, Byte()))
            Else
                Return Nothing
            End If
        End Get
        Set(value As Guid)
            ' ToByteArray is the inverse of the Guid(Byte()) constructor the getter uses, so a
            ' written value reads back unchanged. This path does not go through
            ' Utility.GuidToRegBytes, which the list properties use.
            Me.Prop(ExchangeMailboxGuidPropID).Value = value.ToByteArray
        End Set
    End Property

    Public Property PR_PROFILE_UI_STATE() As Int32
        Get
            Return Me.Prop(PROP_TAG.PR_PROFILE_UI_STATE)
        End Get
        Set(value As Int32)
            Me.Prop(PROP_TAG.PR_PROFILE_UI_STATE).Value = value
        End Set
    End Property

    Public Property PR_PROFILE_UNRESOLVED_NAME() As String
        Get
            Return Me.Prop(PROP_TAG.PR_PROFILE_UNRESOLVED_NAME)
        End Get
        Set(value As String)
            Me.Prop(1711734815UI).Value = value
        End Set
    End Property

    Public Property PR_PROFILE_UNRESOLVED_SERVER() As String
        Get
            Return Me.Prop(PROP_TAG.PR_PROFILE_UNRESOLVED_SERVER)
        End Get
        Set(value As String)
            Me.Prop(1711800351UI).Value = value
        End Set
    End Property

    Public Property PR_PROFILE_OFFLINE_STORE_PATH() As String
        Get
            Return Me.Prop(PROP_TAG.PR_PROFILE_OFFLINE_STORE_PATH)
        End Get
        Set(value As String)
            Me.Prop(PROP_TAG.PR_PROFILE_OFFLINE_STORE_PATH + &H1).Value = value
        End Set
    End Property

    Public Property PR_PROFILE_OFFLINE_INFO() As Byte()
        Get
            Return Me.Prop(PROP_TAG.PR_PROFILE_OFFLINE_INFO)
        End Get
        Set(value As Byte())
            Me.Prop(PROP_TAG.PR_PROFILE_OFFLINE_INFO).Value = value
        End Set
    End Property

    Public Property PR_PROFILE_HOME_SERVER_DN() As String
        Get
            Return Me.Prop(PROP_TAG.PR_PROFILE_HOME_SERVER_DN)
        End Get
        Set(value As String)
            Me.Prop(PROP_TAG.PR_PROFILE_HOME_SERVER_DN).Value = value
        End Set
    End Property

    ''' <summary>
    ''' A string array, passed through as the entry's stored Value.
    ''' </summary>
    Public Property PR_PROFILE_HOME_SERVER_ADDRS() As String()
        Get
            Return Me.Prop(PROP_TAG.PR_PROFILE_HOME_SERVER_ADDRS).Value
        End Get
        Set(value As String())
            Me.Prop(PROP_TAG.PR_PROFILE_HOME_SERVER_ADDRS).Value = value
        End Set
    End Property

    Public Property PR_PROFILE_AUTH_PACKAGE() As Int32
        Get
            Return Me.Prop(PROP_TAG.PR_PROFILE_AUTH_PACKAGE)
        End Get
        Set(value As Int32)
            Me.Prop(PROP_TAG.PR_PROFILE_AUTH_PACKAGE).Value = value
        End Set
    End Property

    Public Property PR_ROH_PROXY_SERVER As String
        Get
            Return Me.Prop(1713504287)
        End Get
        Set(value As String)
            Me.Prop(1713504287).Value = value
        End Set
    End Property

    Public Property PR_ROH_FLAGS As Int32
        Get
            Return Me.Prop(1713569795)
        End Get
        Set(value As Int32)
            Me.Prop(1713569795).Value = value
        End Set
    End Property

    ''' <summary>
    ''' Alias for PR_ROH_FLAGS: both names read and write one entry, so changing either one changes
    ''' the other.
    ''' </summary>
    Public Property PR_PROFILE_RPC_PROXY_SERVER_FLAGS() As Int32
        Get
            Return PR_ROH_FLAGS
        End Get
        Set(value As Int32)
            PR_ROH_FLAGS = value
        End Set
    End Property

    Public Property PR_ROH_PROXY_PRINCIPAL_NAME As String
        Get
            Return Me.Prop(1713700895)
        End Get
        Set(value As String)
            Me.Prop(1713700895).Value = value
        End Set
    End Property

    ''' <summary>
    ''' Alias for PR_PROFILE_RPC_PROXY_SERVER_AUTH_PACKAGE. Both names share its single entry.
    ''' </summary>
    Public Property PR_ROH_PROXY_AUTH_SCHEME As Int32
        Get
            Return PR_PROFILE_RPC_PROXY_SERVER_AUTH_PACKAGE
        End Get
        Set(value As Int32)
            PR_PROFILE_RPC_PROXY_SERVER_AUTH_PACKAGE = value
        End Set
    End Property

    Public Property PR_PROFILE_RPC_PROXY_SERVER_AUTH_PACKAGE As Int32
        Get
            Return Me.Prop(1713831939)
        End Get
        Set(value As Int32)
            Me.Prop(1713831939).Value = value
        End Set
    End Property

    Public Property PR_PROFILE_SERVER_FULL_VERSION As Byte()
        Get
            Return Me.Prop(PR_PROFILE_SERVER_FULL_VERSION_PropID)
        End Get
        Set(value As Byte())
            Me.Prop(PR_PROFILE_SERVER_FULL_VERSION_PropID).Value = value
        End Set
    End Property

    Public Property PR_PROFILE_ADDR_INFO As Byte()
        Get
            Return Me.Prop(1720123650)
        End Get
        Set(value As Byte())
            Me.Prop(1720123650).Value = value
        End Set
    End Property

#End Region

#Region "Factory"

    ''' <summary>
    ''' Returns Nothing for any service whose PR_SERVICE_NAME is not "MSEMS" (compared ignoring
    ''' case), and Nothing whenever the chosen section does not exist; it never creates one. The
    ''' major version of the installed Outlook executable decides how the section id is found,
    ''' starting from Utility.LegacyGlobalSectionGuid.
    ''' </summary>
    Public Shared Function Open(service As ProfileService) As ProfileExchangeGlobalSection
        Dim uid As Guid = Utility.LegacyGlobalSectionGuid
        If Not service.PR_SERVICE_NAME.Equals("MSEMS", StringComparison.OrdinalIgnoreCase) Then Return Nothing

        ' Below major version 14 only the legacy id is tried.
        If AutoDiscoverUtils.OutlookExe.Version.Major < 14 Then

            If service.Profile.SectionExists(uid) Then Return New ProfileExchangeGlobalSection(service, uid, False)

        Else

            ' From version 14 on, if the service carries this entry, the section id is taken from
            ' the service itself (its bytes in the order section keys are named). Otherwise the
            ' fixed legacy global-section id is used, the same one used below version 14.
            If service.Prop(1024786690UI).Exists Then

                ' This replaces the legacy id. If the section named here is missing, the method
                ' returns Nothing without falling back to the legacy id.
                uid = service.Prop(1024786690UI)(True)

                If (service.Profile.SectionExists(uid)) Then
                    Return New ProfileExchangeGlobalSection(service, uid, False)
                End If

            Else
                If service.Profile.SectionExists(uid) Then Return New ProfileExchangeGlobalSection(service, uid, False)
            End If
        End If
        ' Reached when no candidate section exists. ProfileService.ExchangeGlobalSection hands
        ' this Nothing straight to its caller.
        Return Nothing
    End Function

#End Region

End Class

''' <summary>
''' Wraps the profile's manifest section, which always sits at Utility.ManifestGuid. Open and
''' CreateOrOpen differ only in the create flag they pass.
''' </summary>
Public Class ProfileManifestSection : Inherits ProfileSection
    Private Sub New(ByVal profile As Profile, create As Boolean)
        MyBase.New(profile, Utility.ManifestGuid, create)
    End Sub

    Public Shared Function Open(profile As Profile) As ProfileManifestSection
        Return New ProfileManifestSection(profile, False)
    End Function

    Public Shared Function CreateOrOpen(profile As Profile) As ProfileManifestSection
        Return New ProfileManifestSection(profile, True)
    End Function

#Region "Properties"
    ''' <summary>
    ''' Nothing or an empty array deletes the entry instead of storing a zero-length value.
    ''' Otherwise the GUIDs are concatenated in order, as in the global section. The getter decodes
    ''' without first checking Exists.
    ''' </summary>
    Public Property PR_AB_PROVIDERS As Guid()
        Get
            Return Me.Prop(PROP_TAG.PR_AB_PROVIDERS).AsRegistryGuidArray
        End Get
        Set(value As Guid())
            If value Is Nothing OrElse value.Length = 0 Then
                Me.Prop(PROP_TAG.PR_AB_PROVIDERS).Delete()
            Else
                Dim bytes As New List(Of Byte)

                For Each guid As Guid In value
                    bytes.AddRange(Utility.GuidToRegBytes(guid))
                Next

                Me.Prop(PROP_TAG.PR_AB_PROVIDERS).Value = bytes.ToArray
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same delete-on-empty rule and encoding as PR_AB_PROVIDERS, for the store provider list.
    ''' </summary>
    Public Property PR_STORE_PROVIDERS As Guid()
        Get
            Return Me.Prop(PROP_TAG.PR_STORE_PROVIDERS).AsRegistryGuidArray
        End Get
        Set(value As Guid())
            If value Is Nothing OrElse value.Length = 0 Then
                Me.Prop(PROP_TAG.PR_STORE_PROVIDERS).Delete()
            Else
                Dim bytes As New List(Of Byte)

                For Each guid As Guid In value
                    bytes.AddRange(Utility.GuidToRegBytes(guid))
                Next

                Me.Prop(PROP_TAG.PR_STORE_PROVIDERS).Value = bytes.ToArray
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same delete-on-empty rule and encoding as PR_AB_PROVIDERS, for the transport provider list.
    ''' </summary>
    Public Property PR_TRANSPORT_PROVIDERS As Guid()
        Get
            Return Me.Prop(PROP_TAG.PR_TRANSPORT_PROVIDERS).AsRegistryGuidArray
        End Get
        Set(value As Guid())
            If value Is Nothing OrElse value.Length = 0 Then
                Me.Prop(PROP_TAG.PR_TRANSPORT_PROVIDERS).Delete()
            Else
                Dim bytes As New List(Of Byte)

                For Each guid As Guid In value
                    bytes.AddRange(Utility.GuidToRegBytes(guid))
                Next

                Me.Prop(PROP_TAG.PR_TRANSPORT_PROVIDERS).Value = bytes.ToArray
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same delete-on-empty rule and encoding as PR_AB_PROVIDERS, for the filtering hook list.
    ''' </summary>
    Public Property PR_FILTERING_HOOKS As Guid()
        Get
            Return Me.Prop(PROP_TAG.PR_FILTERING_HOOKS).AsRegistryGuidArray
        End Get
        Set(value As Guid())
            If value Is Nothing OrElse value.Length = 0 Then
                Me.Prop(PROP_TAG.PR_FILTERING_HOOKS).Delete()
            Else
                Dim bytes As New List(Of Byte)

                For Each guid As Guid In value
                    bytes.AddRange(Utility.GuidToRegBytes(guid))
                Next

                Me.Prop(PROP_TAG.PR_FILTERING_HOOKS).Value = bytes.ToArray
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same delete-on-empty rule and encoding as PR_AB_PROVIDERS, for the extra service id list.
    ''' </summary>
    Public Property PR_SERVICE_EXTRA_UIDS As Guid()
        Get
            Return Me.Prop(PROP_TAG.PR_SERVICE_EXTRA_UIDS).AsRegistryGuidArray
        End Get
        Set(value As Guid())
            If value Is Nothing OrElse value.Length = 0 Then
                Me.Prop(PROP_TAG.PR_SERVICE_EXTRA_UIDS).Delete()
            Else
                Dim bytes As New List(Of Byte)

                For Each guid As Guid In value
                    bytes.AddRange(Utility.GuidToRegBytes(guid))
                Next

                Me.Prop(PROP_TAG.PR_SERVICE_EXTRA_UIDS).Value = bytes.ToArray
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same delete-on-empty rule and encoding, applied to the manifest's services list.
    ''' </summary>
    Public Property PR_SERVICES As Guid()
        Get
            Return Me.Prop(PROP_TAG.PR_SERVICES).AsRegistryGuidArray
        End Get
        Set(value As Guid())
            If value Is Nothing OrElse value.Length = 0 Then
                Me.Prop(PROP_TAG.PR_SERVICES).Delete()
            Else
                Dim bytes As New List(Of Byte)

                For Each guid As Guid In value
                    bytes.AddRange(Utility.GuidToRegBytes(guid))
                Next

                Me.Prop(PROP_TAG.PR_SERVICES).Value = bytes.ToArray
            End If
        End Set
    End Property
#End Region

End Class

''' <summary>
''' A profile section named by a GUID. Besides its own lists, it links to the Exchange global
''' section and to the provider collection, and both are built fresh on every access.
''' </summary>
Public Class ProfileService : Inherits ProfileSection
    Private Sub New(ByVal profile As Profile, name As Guid, create As Boolean)
        MyBase.New(profile, name, create)
    End Sub

    Public Shared Function Open(profile As Profile, name As Guid) As ProfileService
        Return New ProfileService(profile, name, False)
    End Function

    Public Shared Function CreateOrOpen(profile As Profile, name As Guid) As ProfileService
        Return New ProfileService(profile, name, True)
    End Function

#Region "Peristables"

    ''' <summary>
    ''' Calls Open on every read, so each access repeats the name check, the version check and the
    ''' existence check, and the result may be Nothing.
    ''' </summary>
    Public ReadOnly Property ExchangeGlobalSection As ProfileExchangeGlobalSection
        Get
            Return ProfileExchangeGlobalSection.Open(Me)
        End Get
    End Property

    Public Property PR_SERVICE_ENTRY_NAME As String
        Get
            Return Me.Prop(PROP_TAG.PR_SERVICE_ENTRY_NAME)
        End Get
        Set(value As String)
            Me.Prop(PROP_TAG.PR_SERVICE_ENTRY_NAME + &H1).Value = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other two classes, the getter checks Exists first and returns an empty array for
    ''' a missing entry. Together with the setter deleting on Nothing or empty, setting {} and
    ''' reading back gives {}.
    ''' </summary>
    Public Property PR_AB_PROVIDERS As Guid()
        Get
            If Me.Prop(PROP_TAG.PR_AB_PROVIDERS).Exists Then
                Return Me.Prop(PROP_TAG.PR_AB_PROVIDERS).AsRegistryGuidArray
            Else
                Return {}
            End If
        End Get
        Set(value As Guid())
            If value Is Nothing OrElse value.Length = 0 Then
                Me.Prop(PROP_TAG.PR_AB_PROVIDERS).Delete()
            Else
                Dim bytes As New List(Of Byte)

                For Each guid As Guid In value
                    bytes.AddRange(Utility.GuidToRegBytes(guid))
                Next

                Me.Prop(PROP_TAG.PR_AB_PROVIDERS).Value = bytes.ToArray
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same Exists check and delete-on-empty rule as PR_AB_PROVIDERS, for the store provider list.
    ''' </summary>
    Public Property PR_STORE_PROVIDERS As Guid()
        Get
            If Me.Prop(PROP_TAG.PR_STORE_PROVIDERS).Exists Then
                Return Me.Prop(PROP_TAG.PR_STORE_PROVIDERS).AsRegistryGuidArray
            Else
                Return {}
            End If
        End Get
        Set(value As Guid())
            If value Is Nothing OrElse value.Length = 0 Then
                Me.Prop(PROP_TAG.PR_STORE_PROVIDERS).Delete()
            Else
                Dim bytes As New List(Of Byte)

                For Each guid As Guid In value
                    bytes.AddRange(Utility.GuidToRegBytes(guid))
                Next

                Me.Prop(PROP_TAG.PR_STORE_PROVIDERS).Value = bytes.ToArray
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same Exists check and delete-on-empty rule as PR_AB_PROVIDERS, for the transport provider
    ''' list.
    ''' </summary>
    Public Property PR_TRANSPORT_PROVIDERS As Guid()
        Get
            If Me.Prop(PROP_TAG.PR_TRANSPORT_PROVIDERS).Exists Then
                Return Me.Prop(PROP_TAG.PR_TRANSPORT_PROVIDERS).AsRegistryGuidArray
            Else
                Return {}
            End If
        End Get
        Set(value As Guid())
            If value Is Nothing OrElse value.Length = 0 Then
                Me.Prop(PROP_TAG.PR_TRANSPORT_PROVIDERS).Delete()
            Else
                Dim bytes As New List(Of Byte)

                For Each guid As Guid In value
                    bytes.AddRange(Utility.GuidToRegBytes(guid))
                Next

                Me.Prop(PROP_TAG.PR_TRANSPORT_PROVIDERS).Value = bytes.ToArray
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same Exists check and delete-on-empty rule as PR_AB_PROVIDERS, for the filtering hook list.
    ''' </summary>
    Public Property PR_FILTERING_HOOKS As Guid()
        Get
            If Me.Prop(PROP_TAG.PR_FILTERING_HOOKS).Exists Then
                Return Me.Prop(PROP_TAG.PR_FILTERING_HOOKS).AsRegistryGuidArray
            Else
                Return {}
            End If
        End Get
        Set(value As Guid())
            If value Is Nothing OrElse value.Length = 0 Then
                Me.Prop(PROP_TAG.PR_FILTERING_HOOKS).Delete()
            Else
                Dim bytes As New List(Of Byte)

                For Each guid As Guid In value
                    bytes.AddRange(Utility.GuidToRegBytes(guid))
                Next

                Me.Prop(PROP_TAG.PR_FILTERING_HOOKS).Value = bytes.ToArray
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same Exists check and delete-on-empty rule as PR_AB_PROVIDERS, for the extra service id
    ''' list.
    ''' </summary>
    Public Property PR_SERVICE_EXTRA_UIDS As Guid()
        Get
            If Me.Prop(PROP_TAG.PR_SERVICE_EXTRA_UIDS).Exists Then
                Return Me.Prop(PROP_TAG.PR_SERVICE_EXTRA_UIDS).AsRegistryGuidArray
            Else
                Return {}
            End If
        End Get
        Set(value As Guid())
            If value Is Nothing OrElse value.Length = 0 Then
                Me.Prop(PROP_TAG.PR_SERVICE_EXTRA_UIDS).Delete()
            Else
                Dim bytes As New List(Of Byte)

                For Each guid As Guid In value
                    bytes.AddRange(Utility.GuidToRegBytes(guid))
                Next

                Me.Prop(PROP_TAG.PR_SERVICE_EXTRA_UIDS).Value = bytes.ToArray
            End If
        End Set
    End Property

    Public Property PR_SERVICE_DLL_NAME As String
        Get
            Return Me.Prop(PROP_TAG.PR_SERVICE_DLL_NAME)
        End Get
        Set(value As String)
            Me.Prop(PROP_TAG.PR_SERVICE_DLL_NAME + &H1).Value = value
        End Set
    End Property

    Public Property PR_SERVICE_SUPPORT_FILES As String()
        Get
            Return Me.Prop(PROP_TAG.PR_SERVICE_SUPPORT_FILES).Value
        End Get
        Set(value As String())
            Me.Prop(PROP_TAG.PR_SERVICE_SUPPORT_FILES + &H1).Value = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Builds a new ProfileProviders over this service on each read; nothing is cached here.
    ''' </summary>
    Public ReadOnly Property Providers As ProfileProviders
        Get
            Return New ProfileProviders(Me)
        End Get
    End Property

End Class


End Namespace
