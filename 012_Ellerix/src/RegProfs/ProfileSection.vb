Imports Microsoft.Win32
Imports MAPI33

Namespace RegProfs
''' <summary>
''' Represents a MAPI-oriented Profile Section object.
''' </summary>
''' <remarks>
''' Most MAPI objects are programmed as purely a wrapper around an objects' properties. As such, all data for Profile Section objets will be kept in the Sections' properties.
''' Check the SectionUID property in order to determine what kind of Section this ProfileSection represents, or use one of the derived classes to arrive at the Section you're looking for.
''' </remarks>
Public Class ProfileSection
    Inherits ProfilePropManager

    ''' <summary>
    ''' Creates a new instance of the <see cref="ProfileSection"/> object.
    ''' </summary>
    ''' <param name="profile">The <see cref="Profile"/> this Section belongs to.</param>
    ''' <param name="sectionName">The UID (Name) of the Section.</param>
    ''' <param name="CreateIfNotExist">If set to <see langword="True"/>,  and a section with this UID doesn't exist, it will be created.</param>
    Protected Sub New(ByVal profile As Profile, ByVal sectionName As Guid, Optional ByVal CreateIfNotExist As Boolean = False)
        ' The base constructor looks up the subkey named by the Guid in "n" format (32 hex digits,
        ' no dashes). If the subkey is missing and CreateIfNotExist is False, the section has no
        ' registry key to read from.
        MyBase.New(profile.ProfileKey, sectionName, CreateIfNotExist)
        _profile = profile
        _name = sectionName
    End Sub

    ''' <summary>
    ''' The Profile object this Section belongs to.
    ''' </summary>
    Public ReadOnly Property Profile() As Profile
        Get
            Return _profile
        End Get
    End Property

    ''' <summary>
    ''' The UID (Name) of the Section.
    ''' </summary>
    Public ReadOnly Property UID() As Guid
        Get
            Return _name
        End Get
    End Property

    ''' <summary>
    ''' The Global Unique ID for this section.
    ''' </summary>
    Public ReadOnly Property GUID() As Guid
        Get
            ' Builds a second Guid from UID's raw bytes read as one hex string. ToByteArray stores
            ' the first three fields little-endian, so those fields come out byte-swapped.
            ' Example: UID 00112233-4455-6677-8899-aabbccddeeff gives bytes
            ' "33221100554477668899AABBCCDDEEFF", which parses as
            ' 33221100-5544-7766-8899-aabbccddeeff.
            Return New Guid(System.BitConverter.ToString(_name.ToByteArray()).Replace("-", ""))
        End Get
    End Property

    ''' <summary>
    ''' The Display Name for this section. Equivalent to PR_DISPLAY_NAME.
    ''' </summary>
    Public Property PR_DISPLAY_NAME() As String
        Get
            Return Me(Tags.PR_DISPLAY_NAME_A)
        End Get
        Set(ByVal value As String)
            Me(Tags.PR_DISPLAY_NAME_W).Value = value
        End Set
    End Property
    ''' <summary>
    ''' The ObjGuid for this section, as read from the EMSMDB related properties.
    ''' </summary>
    Public Property PR_EMSMDB_SECTION_ID(Optional ByVal AlternateFormat As Boolean = False) As Guid?
        Get
            ' The low word 0x0102 is MAPI's PT_BINARY type, so the Guid is held as binary data.
            Return Me(CType(&H3D150102UI, PropID))(AlternateFormat)
        End Get
        Set(ByVal value As Guid?)
            ' Assigning Nothing throws InvalidOperationException from Nullable.Value, so this
            ' property cannot clear the value.
            Me(CType(&H3D150102UI, PropID)).Value = value.Value
        End Set
    End Property
    ''' <summary>
    ''' The MAPI object type of this Section. Equivalent to PR_OBJECT_TYPE.
    ''' </summary>
    Public Property PR_OBJECT_TYPE() As Integer
        Get
            Return Me(Tags.PR_OBJECT_TYPE)
        End Get
        Set(ByVal value As Integer)
            Me(Tags.PR_OBJECT_TYPE).Value = value
        End Set
    End Property
    ''' <summary>
    ''' The Profile Name of the profile this section belongs to. Equivalent to PR_PROFILE_NAME.
    ''' </summary>
    Public Property PR_PROFILE_NAME() As String
        Get
            Return Me(Tags.PR_PROFILE_NAME_A)
        End Get
        Set(ByVal value As String)
            Me(Tags.PR_PROFILE_NAME_A).Value = value
        End Set
    End Property

    ''' <summary>
    ''' The Resource Flags for this Section. When read for the first Exchange (MSEMS) service of the profile, flag 1 is added to the stored value, in order to keep the exchange service as the highest priority service even if the registry entry for the section doesn't contain it.
    ''' </summary>
    Public Property PR_RESOURCE_FLAGS() As Integer
        Get
            Dim isEXGS As Integer = 0
            If TypeOf Me Is ProfileService Then
                If Me.PR_SERVICE_NAME.Equals("MSEMS", StringComparison.OrdinalIgnoreCase) Then
                    ' Only the first MSEMS service found in the profile gets bit 1 added, and only
                    ' when reading. The setter stores exactly what it is given, so reading this
                    ' value and writing it back stores bit 1 in the registry.
                    If Me.UID = Me.Profile.Services.GetFirstExchangeService.UID Then isEXGS = 1
                End If
            End If
            Return CInt(Me(Tags.PR_RESOURCE_FLAGS)) Or isEXGS
        End Get
        Set(ByVal value As Integer)
            Me(Tags.PR_RESOURCE_FLAGS).Value = value
        End Set
    End Property

    Public Property PR_SERVICE_INSTALL_ID() As String
        Get
            ' The low word 0x001F is MAPI's PT_UNICODE string type.
            Return Me(CType(&H3D13001F, PropID))
        End Get
        Set(ByVal value As String)
            Me(CType(&H3D13001F, PropID)).Value = value
        End Set
    End Property

    ''' <summary>
    ''' The Name of the Source Service Provider or Registry Path for an OLE Server, Equivalent to <see cref="Tags.PR_SERVICE_NAME_A"/>.
    ''' </summary>
    Public Property PR_SERVICE_NAME() As String
        Get
            Return Me(Tags.PR_SERVICE_NAME_A)
        End Get
        Set(ByVal value As String)
            Me(Tags.PR_SERVICE_NAME_W).Value = value
        End Set
    End Property

    ''' <summary>
    ''' Determines whether the calling Profile Section is registered in the Profile or not.
    ''' </summary>
    ''' <returns>Boolean. True for registered. False for non-registered (non-existant).</returns>
    Public Function Exists() As Boolean
        For Each sName As String In _profile.ProfileKey.GetSubKeyNames
            ' Registry names are compared case-insensitively because the "n" format is lowercase
            ' and the stored key may not be.
            If sName.Equals(_name.ToString("n"), StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Creates a Profile Section of the specified name, or opens it if it already exists.
    ''' </summary>
    ''' <param name="profile">The Profile this Section belongs to.</param>
    ''' <param name="name">The UID of the Section to open or create.</param>
    ''' <returns>The newly opened or created Profile Section object</returns>
    Public Shared Function CreateOrOpen(ByVal profile As Profile, ByVal name As Guid) As ProfileSection
        Return New ProfileSection(profile, name, True)
    End Function

    ''' <summary>
    ''' Opens a Profile Section of the specified name.
    ''' </summary>
    ''' <param name="profile">The Profile this Section belongs to.</param>
    ''' <param name="name">The UID of the Section to open.</param>
    ''' <returns>The Opened Profile Section object</returns>
    Public Shared Function Open(ByVal profile As Profile, ByVal name As Guid) As ProfileSection
        ' Open does not check that the section exists. Call Exists or SectionExists first if a
        ' missing key matters.
        Return New ProfileSection(profile, name, False)
    End Function

    ''' <summary>
    ''' Deletes this Section from the Profile.
    ''' </summary>
    ''' <returns>Boolean. True for Success, False for Unknown Failure.</returns>
    Public Function Delete() As Boolean

        ' A section with no registry key returns False without touching any list.
        If Exists() Then
            If TypeOf Me Is ProfileProvider Then
                ' Any exception is swallowed and the method returns False. List edits made before
                ' the failure are not rolled back.
                Try
                    Dim ProvList As List(Of Guid) = New List(Of Guid)
                    ' AB Providers
                    ProvList.AddRange(Profile.ManifestSection.PR_AB_PROVIDERS)
                    If ProvList.Contains(_name) Then
                        ' List.Remove drops only the first occurrence, so a UID listed twice is
                        ' still listed once afterwards. The same applies to every list below.
                        ProvList.Remove(_name)
                        ' A list is written back only when it contained the UID, so lists that
                        ' never held it are not rewritten.
                        Profile.ManifestSection.PR_AB_PROVIDERS = ProvList.ToArray()
                    End If
                    ProvList.Clear()
                    ' Store Providers
                    ProvList.AddRange(Profile.ManifestSection.PR_STORE_PROVIDERS)
                    If ProvList.Contains(_name) Then
                        ProvList.Remove(_name)
                        Profile.ManifestSection.PR_STORE_PROVIDERS = ProvList.ToArray()
                    End If
                    ProvList.Clear()
                    ' Transport Providers
                    ProvList.AddRange(Profile.ManifestSection.PR_TRANSPORT_PROVIDERS)
                    If ProvList.Contains(_name) Then
                        ProvList.Remove(_name)
                        Profile.ManifestSection.PR_TRANSPORT_PROVIDERS = ProvList.ToArray()
                    End If
                    ProvList.Clear()
                    ' Filtering Hooks
                    ProvList.AddRange(Profile.ManifestSection.PR_FILTERING_HOOKS)
                    If ProvList.Contains(_name) Then
                        ProvList.Remove(_name)
                        Profile.ManifestSection.PR_FILTERING_HOOKS = ProvList.ToArray()
                    End If
                    ProvList.Clear()
                    ' Extra UIDs
                    ProvList.AddRange(Profile.ManifestSection.PR_SERVICE_EXTRA_UIDS)
                    If ProvList.Contains(_name) Then
                        ProvList.Remove(_name)
                        Profile.ManifestSection.PR_SERVICE_EXTRA_UIDS = ProvList.ToArray()
                    End If
                    ProvList.Clear()
                    ' Cleanup - Removal from Services and EXGS Sections
                    Dim oSrv As ProfileService = Nothing
                    Dim oEXGS As ProfileExchangeGlobalSection = Nothing
                    ' Only the first service whose providers include this UID is cleaned up, and
                    ' then only that service's own section and its Exchange global section. Any
                    ' later service that also lists it keeps its entry.
                    For Each eSrv As ProfileService In Profile.Services
                        If eSrv.Providers.ProviderExists(Me.UID) Then
                            oSrv = eSrv
                            oEXGS = oSrv.ExchangeGlobalSection
                            Exit For
                        End If
                    Next
                    If oSrv IsNot Nothing Then
                        'AB Providers
                        ProvList.AddRange(oSrv.PR_AB_PROVIDERS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oSrv.PR_AB_PROVIDERS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        'Store Providers
                        ProvList.AddRange(oSrv.PR_STORE_PROVIDERS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oSrv.PR_STORE_PROVIDERS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        'Transport Providers
                        ProvList.AddRange(oSrv.PR_TRANSPORT_PROVIDERS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oSrv.PR_TRANSPORT_PROVIDERS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        'Filtering Hooks
                        ProvList.AddRange(oSrv.PR_FILTERING_HOOKS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oSrv.PR_FILTERING_HOOKS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        ' Extra UIDs
                        ProvList.AddRange(oSrv.PR_SERVICE_EXTRA_UIDS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oSrv.PR_SERVICE_EXTRA_UIDS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                    End If
                    If oEXGS IsNot Nothing Then
                        'AB Providers
                        ProvList.AddRange(oEXGS.PR_AB_PROVIDERS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oEXGS.PR_AB_PROVIDERS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        'Store Providers
                        ProvList.AddRange(oEXGS.PR_STORE_PROVIDERS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oEXGS.PR_STORE_PROVIDERS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        'Transport Providers
                        ProvList.AddRange(oEXGS.PR_TRANSPORT_PROVIDERS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oEXGS.PR_TRANSPORT_PROVIDERS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        'Filtering Hooks
                        ProvList.AddRange(oEXGS.PR_FILTERING_HOOKS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oEXGS.PR_FILTERING_HOOKS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        ' Extra UIDs
                        ProvList.AddRange(oEXGS.PR_SERVICE_EXTRA_UIDS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oEXGS.PR_SERVICE_EXTRA_UIDS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                    End If
                    ' The key is deleted only after every list has been updated, so a failure
                    ' above leaves the section's key in place.
                    _profile.ProfileKey.DeleteSubKeyTree(_name.ToString("n"))
                    Return True
                Catch ex As Exception
                End Try
            ElseIf TypeOf Me Is ProfileService Then
                Try
                    Dim ProvList As List(Of Guid) = New List(Of Guid)
                    'Remove Service from Manifest Section
                    ProvList.AddRange(Profile.ManifestSection.PR_SERVICES)
                    If ProvList.Contains(_name) Then
                        ProvList.Remove(_name)
                        Profile.ManifestSection.PR_SERVICES = ProvList.ToArray()
                    End If
                    _profile.ProfileKey.DeleteSubKeyTree(_name.ToString("n"))
                    Return True
                Catch ex As Exception

                End Try
            Else
                ' This branch handles every section that is neither a provider nor a service. It
                ' scrubs the UID from the manifest's service list as well as its provider lists.
                Try
                    Dim ProvList As List(Of Guid) = New List(Of Guid)
                    'Remove Service from Manifest Section
                    ProvList.AddRange(Profile.ManifestSection.PR_SERVICES)
                    If ProvList.Contains(_name) Then
                        ProvList.Remove(_name)
                        Profile.ManifestSection.PR_SERVICES = ProvList.ToArray()
                    End If
                    ProvList.Clear()
                    'AB Providers
                    ProvList.AddRange(Profile.ManifestSection.PR_AB_PROVIDERS)
                    If ProvList.Contains(_name) Then
                        ProvList.Remove(_name)
                        Profile.ManifestSection.PR_AB_PROVIDERS = ProvList.ToArray()
                    End If
                    ProvList.Clear()
                    ' Store Providers
                    ProvList.AddRange(Profile.ManifestSection.PR_STORE_PROVIDERS)
                    If ProvList.Contains(_name) Then
                        ProvList.Remove(_name)
                        Profile.ManifestSection.PR_STORE_PROVIDERS = ProvList.ToArray()
                    End If
                    ProvList.Clear()
                    ' Transport Providers
                    ProvList.AddRange(Profile.ManifestSection.PR_TRANSPORT_PROVIDERS)
                    If ProvList.Contains(_name) Then
                        ProvList.Remove(_name)
                        Profile.ManifestSection.PR_TRANSPORT_PROVIDERS = ProvList.ToArray()
                    End If
                    ProvList.Clear()
                    'Filtering Hooks
                    ProvList.AddRange(Profile.ManifestSection.PR_FILTERING_HOOKS)
                    If ProvList.Contains(_name) Then
                        ProvList.Remove(_name)
                        Profile.ManifestSection.PR_FILTERING_HOOKS = ProvList.ToArray()
                    End If
                    ProvList.Clear()
                    ' Extra UIDs
                    ProvList.AddRange(Profile.ManifestSection.PR_SERVICE_EXTRA_UIDS)
                    If ProvList.Contains(_name) Then
                        ProvList.Remove(_name)
                        Profile.ManifestSection.PR_SERVICE_EXTRA_UIDS = ProvList.ToArray()
                    End If
                    ProvList.Clear()
                    'Remove Service (and orphaned providers) from the Services Tree
                    If Profile.Services.ServiceExists(_name) Then
                    Dim oSrv As ProfileService = Nothing
                    Dim oEXGS As ProfileExchangeGlobalSection = Nothing
                    For Each eSrv As ProfileService In Profile.Services
                        If eSrv.Providers.ProviderExists(Me.UID) Then
                            oSrv = eSrv
                            oEXGS = oSrv.ExchangeGlobalSection
                            Exit For
                        End If
                    Next
                    If oSrv IsNot Nothing Then
                        'AB Providers
                        ProvList.AddRange(oSrv.PR_AB_PROVIDERS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oSrv.PR_AB_PROVIDERS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        ' Store Providers
                        ProvList.AddRange(oSrv.PR_STORE_PROVIDERS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oSrv.PR_STORE_PROVIDERS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        'Transport Providers
                        ProvList.AddRange(oSrv.PR_TRANSPORT_PROVIDERS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oSrv.PR_TRANSPORT_PROVIDERS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        'Filtering Hooks
                        ProvList.AddRange(oSrv.PR_FILTERING_HOOKS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oSrv.PR_FILTERING_HOOKS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        ' Extra UIDs
                        ProvList.AddRange(oSrv.PR_SERVICE_EXTRA_UIDS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oSrv.PR_SERVICE_EXTRA_UIDS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                    End If
                    If oEXGS IsNot Nothing Then
                        'AB Providers
                        ProvList.AddRange(oEXGS.PR_AB_PROVIDERS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oEXGS.PR_AB_PROVIDERS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        'Store Providers
                        ProvList.AddRange(oEXGS.PR_STORE_PROVIDERS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oEXGS.PR_STORE_PROVIDERS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        'Transport Providers
                        ProvList.AddRange(oEXGS.PR_TRANSPORT_PROVIDERS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oEXGS.PR_TRANSPORT_PROVIDERS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        'Filtering Hooks
                        ProvList.AddRange(oEXGS.PR_FILTERING_HOOKS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oEXGS.PR_FILTERING_HOOKS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                        ' Extra UIDs
                        ProvList.AddRange(oEXGS.PR_SERVICE_EXTRA_UIDS)
                        If ProvList.Contains(_name) Then
                            ProvList.Remove(_name)
                            oEXGS.PR_SERVICE_EXTRA_UIDS = ProvList.ToArray()
                        End If
                        ProvList.Clear()
                    End If
                    End If
                    _profile.ProfileKey.DeleteSubKeyTree(_name.ToString("n"))
                    Return True
                Catch ex As Exception
                End Try
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Determines if a Profile Section is stored within a Profile or not.
    ''' </summary>
    ''' <param name="profile">The profile object to check</param>
    ''' <param name="sectionName">The Section UID (Name)</param>
    ''' <returns>Boolean. True if exists, False if non-existant.</returns>
    Public Shared Function SectionExists(ByVal profile As Profile, ByVal sectionName As Guid) As Boolean
        ' Same check as Exists, but usable without first creating a section object.
        For Each sName As String In profile.ProfileKey.GetSubKeyNames
            If sName.Equals(sectionName.ToString("n"), StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    Private _profile As Profile
    Private _name As Guid

    ''' <summary>
    ''' Casts back to a Profile Object without having to instantiate the parent profile for seperate operations.
    ''' </summary>
    Public Shared Narrowing Operator CType(ByVal v As ProfileSection) As Profile
        ' The operator is narrowing, so it needs an explicit CType. A Nothing argument throws
        ' NullReferenceException.
        Return v._profile
    End Operator
    ''' <summary>
    ''' Casts back to the UID (Guid) used to open this Section.
    ''' </summary>
    Public Shared Narrowing Operator CType(ByVal v As ProfileSection) As Guid
        Return v._name
    End Operator
End Class
End Namespace
