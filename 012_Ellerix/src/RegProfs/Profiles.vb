Imports Microsoft.Win32

Namespace RegProfs

    ''' <summary>
    ''' The Outlook profiles of one user in the registry: the Profiles key (one subkey per profile,
    ''' its name escaped as EncodeProfileName does), the value that names the default profile, and
    ''' the key where profiles wait whose deletion is pending.
    ''' </summary>
    Public Class Profiles
        Public Const DefaultProfileRegValueName As String = "DefaultProfile"

        Friend ReadOnly _profilesRoot As RegistryKey
        Friend ReadOnly _profilesKey As RegistryKey
        Friend ReadOnly _defaultProfileKey As RegistryKey
        Friend _deletedProfileKey As RegistryKey

        ''' <summary>Outlook 2013 and later keep profiles under their Office version; older ones
        ''' under the Windows Messaging Subsystem.</summary>
        Public Shared ReadOnly Property ProfilesKeyPath As String
            Get
                Dim major = AutoDiscoverUtils.OutlookExe.Version.Major
                If major >= 15 Then Return "Software\Microsoft\Office\" & major & ".0\Outlook\Profiles"
                Return "Software\Microsoft\Windows NT\CurrentVersion\Windows Messaging Subsystem\Profiles"
            End Get
        End Property

        Private Shared ReadOnly Property DeletedProfilesKeyPath As String
            Get
                Return ProfilesKeyPath & "PendingDelete"
            End Get
        End Property

        Private Sub New(ByVal root As RegistryKey)
            _profilesRoot = root
            _profilesKey = root.CreateSubKey(ProfilesKeyPath, RegistryKeyPermissionCheck.ReadWriteSubTree)
            If AutoDiscoverUtils.OutlookExe.Version.Major >= 15 Then
                _defaultProfileKey = root.CreateSubKey(ProfilesKeyPath.Substring(0, ProfilesKeyPath.LastIndexOf("\"c)), RegistryKeyPermissionCheck.ReadWriteSubTree)
            Else
                _defaultProfileKey = _profilesKey
            End If
            RefreshDeletedKey()
        End Sub

        Private Shared _currentUser As Profiles

        Public Shared ReadOnly Property CurrentUser As Profiles
            Get
                If _currentUser Is Nothing Then _currentUser = New Profiles(Registry.CurrentUser)
                Return _currentUser
            End Get
        End Property

        ''' <summary>The profiles of another user, in that user's hive under HKEY_USERS.</summary>
        Public Shared Function OtherUserProfiles(ByVal UserKey As Security.Principal.SecurityIdentifier) As Profiles
            Dim hive = Registry.Users.OpenSubKey(UserKey.Value, True)
            If hive Is Nothing Then Throw New KeyNotFoundException("The registry hive of '" & UserKey.Value & "' is not loaded.")
            Return New Profiles(hive)
        End Function

        Public Function Exists(ByVal profileName As String, Optional ByRef IsDeleted As Boolean = False) As Boolean
            IsDeleted = IsPendingDelete(profileName)
            Dim key = Profile.EncodeProfileName(profileName)
            Return _profilesKey.GetSubKeyNames.Any(Function(n) n.Equals(key, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function IsPendingDelete(ByVal profileName As String) As Boolean
            Dim key = Profile.EncodeProfileName(profileName)
            Return _deletedProfileKey IsNot Nothing AndAlso _deletedProfileKey.GetSubKeyNames.Any(Function(n) n.Equals(key, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Sub RefreshDeletedKey()
            If _deletedProfileKey IsNot Nothing Then _deletedProfileKey.Close()
            _deletedProfileKey = _profilesRoot.OpenSubKey(DeletedProfilesKeyPath, True)
        End Sub
    End Class

    ''' <summary>The providers of a profile that were changed through it (added or removed).</summary>
    Public Class UpdatedProviderList
        Inherits List(Of Guid)
        Private ReadOnly _profile As Profile
        Public Sub New(ByVal profile As Profile)
            _profile = profile
        End Sub
    End Class

    ''' <summary>
    ''' A property tag as a profile section names its registry value: 4 hex digits of the type
    ''' followed by 4 of the ID ("001f3001" is PR_DISPLAY_NAME_W).
    ''' </summary>
    Public Structure PropID
        Public Enum PropType As UShort
            PT_UNSPECIFIED = &H0
            PT_NULL = &H1
            PT_I2 = &H2
            PT_LONG = &H3
            PT_BOOLEAN = &HB
            PT_OBJECT = &HD
            PT_I8 = &H14
            PT_STRING8 = &H1E
            PT_UNICODE = &H1F
            PT_SYSTIME = &H40
            PT_CLSID = &H48
            PT_BINARY = &H102
            PT_MV_STRING8 = &H101E
            PT_MV_UNICODE = &H101F
            PT_MV_BINARY = &H1102
        End Enum

        Public ReadOnly Tag As UInteger

        Public Sub New(ByVal tag As UInteger)
            Me.Tag = tag
        End Sub

        Public ReadOnly Property ID As UShort
            Get
                Return CUShort(Tag >> 16)
            End Get
        End Property

        Public ReadOnly Property Type As PropType
            Get
                Return CType(Tag And &HFFFFUI, PropType)
            End Get
        End Property

        ''' <summary>The registry value name.</summary>
        Public Overrides Function ToString() As String
            Return (Tag And &HFFFFUI).ToString("x4") & (Tag >> 16).ToString("x4")
        End Function

        Public Shared Widening Operator CType(ByVal name As String) As PropID
            Return New PropID((Convert.ToUInt32(name.Substring(4, 4), 16) << 16) Or Convert.ToUInt32(name.Substring(0, 4), 16))
        End Operator

        Public Shared Widening Operator CType(ByVal tag As UInteger) As PropID
            Return New PropID(tag)
        End Operator

        Public Shared Widening Operator CType(ByVal tag As Integer) As PropID
            Return New PropID(CUInt(tag And &HFFFFFFFFL))
        End Operator

        Public Shared Widening Operator CType(ByVal tag As Long) As PropID
            Return New PropID(CUInt(tag And &HFFFFFFFFL))
        End Operator

        Public Shared Widening Operator CType(ByVal tag As MAPI33.Tags) As PropID
            Return New PropID(CUInt(tag))
        End Operator
    End Structure

    ''' <summary>
    ''' One property of a profile section: a registry value holding the property's bytes (strings as
    ''' UTF-16 or ANSI with a terminating zero, numbers little-endian), read and written by type.
    ''' </summary>
    Public Class Prop
        Private ReadOnly _rk As RegistryKey
        Private ReadOnly _id As PropID

        Public Sub New(ByVal key As RegistryKey, ByVal id As PropID)
            _rk = key
            _id = id
        End Sub

        Public ReadOnly Property ID As PropID
            Get
                Return _id
            End Get
        End Property

        ''' <summary>
        ''' The stored value. As MAPI does for profile sections, a string property is also found
        ''' under its other width (PT_STRING8 / PT_UNICODE); storedAs tells which one was read.
        ''' </summary>
        Private Function RawValue(ByRef storedAs As PropID) As Object
            If _rk Is Nothing Then Return Nothing
            Dim raw = _rk.GetValue(_id.ToString)
            If raw Is Nothing AndAlso (_id.Type = PropID.PropType.PT_STRING8 OrElse _id.Type = PropID.PropType.PT_UNICODE) Then
                Dim other As New PropID((_id.Tag And &HFFFF0000UI) Or If(_id.Type = PropID.PropType.PT_STRING8, &H1FUI, &H1EUI))
                raw = _rk.GetValue(other.ToString)
                If raw IsNot Nothing Then storedAs = other
            End If
            Return raw
        End Function

        Public ReadOnly Property Exists As Boolean
            Get
                Dim storedAs As PropID = _id
                Return RawValue(storedAs) IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property IsNullOrEmpty As Boolean
            Get
                Dim raw = If(_rk Is Nothing, Nothing, TryCast(_rk.GetValue(_id.ToString), Byte()))
                Return raw Is Nothing OrElse raw.Length = 0
            End Get
        End Property

        Public Function Delete() As Boolean
            Dim storedAs As PropID = _id
            If RawValue(storedAs) Is Nothing Then Return False
            _rk.DeleteValue(storedAs.ToString, False)
            Return True
        End Function

        Public Property Value As Object
            Get
                Dim storedAs As PropID = _id
                Dim raw = RawValue(storedAs)
                Dim b = TryCast(raw, Byte())
                If b Is Nothing Then Return raw
                Select Case storedAs.Type
                    Case PropID.PropType.PT_UNICODE : Return System.Text.Encoding.Unicode.GetString(b).TrimEnd(ChrW(0))
                    Case PropID.PropType.PT_STRING8 : Return System.Text.Encoding.Default.GetString(b).TrimEnd(ChrW(0))
                    Case PropID.PropType.PT_LONG : Return If(b.Length >= 4, BitConverter.ToInt32(b, 0), 0)
                    Case PropID.PropType.PT_I2 : Return If(b.Length >= 2, BitConverter.ToInt16(b, 0), 0S)
                    Case PropID.PropType.PT_BOOLEAN : Return b.Length > 0 AndAlso b(0) <> 0
                    Case PropID.PropType.PT_I8 : Return If(b.Length >= 8, BitConverter.ToInt64(b, 0), 0L)
                    Case PropID.PropType.PT_SYSTIME : Return If(b.Length >= 8, Date.FromFileTimeUtc(BitConverter.ToInt64(b, 0)), Date.MinValue)
                    Case Else : Return b
                End Select
            End Get
            Set(ByVal value As Object)
                Dim b As Byte()
                If TypeOf value Is String() Then
                    ' Multi-valued strings are kept as a list of strings.
                    _rk.SetValue(_id.ToString, value, RegistryValueKind.MultiString)
                    Return
                ElseIf TypeOf value Is Byte() Then
                    b = DirectCast(value, Byte())
                ElseIf TypeOf value Is String Then
                    Dim s = DirectCast(value, String) & ChrW(0)
                    b = If(_id.Type = PropID.PropType.PT_STRING8, System.Text.Encoding.Default.GetBytes(s), System.Text.Encoding.Unicode.GetBytes(s))
                ElseIf TypeOf value Is Guid Then
                    b = DirectCast(value, Guid).ToByteArray
                ElseIf TypeOf value Is Boolean Then
                    b = New Byte() {If(CBool(value), CByte(1), CByte(0)), 0}
                ElseIf TypeOf value Is Date Then
                    b = BitConverter.GetBytes(CDate(value).ToFileTimeUtc)
                ElseIf TypeOf value Is Long OrElse _id.Type = PropID.PropType.PT_I8 Then
                    b = BitConverter.GetBytes(CLng(value))
                ElseIf TypeOf value Is Short Then
                    b = BitConverter.GetBytes(CShort(value))
                Else
                    b = BitConverter.GetBytes(CInt(value))
                End If
                _rk.SetValue(_id.ToString, b, RegistryValueKind.Binary)
            End Set
        End Property

        ''' <summary>The value read as a list of 16-byte GUIDs in registry byte order.</summary>
        Public ReadOnly Property AsRegistryGuidArray As Guid()
            Get
                Dim b = TryCast(If(_rk Is Nothing, Nothing, _rk.GetValue(_id.ToString)), Byte())
                If b Is Nothing Then Return New Guid() {}
                Dim result As New List(Of Guid)
                For i = 0 To b.Length - 16 Step 16
                    result.Add(Utility.RegBytesToGuid(b, i))
                Next
                Return result.ToArray
            End Get
        End Property

        Public Shared Widening Operator CType(ByVal p As Prop) As String
            Dim v = p.Value
            If v Is Nothing Then Return Nothing
            If TypeOf v Is Byte() Then Return BitConverter.ToString(DirectCast(v, Byte())).Replace("-", "")
            Return v.ToString
        End Operator

        ''' <summary>A 16-byte value as a GUID: its bytes as they are, or in registry order; Nothing
        ''' when the value is missing or not 16 bytes.</summary>
        Default Public ReadOnly Property AsGuid(ByVal RegistryFormat As Boolean) As Guid?
            Get
                Dim b = TryCast(If(_rk Is Nothing, Nothing, _rk.GetValue(_id.ToString)), Byte())
                If b Is Nothing OrElse b.Length <> 16 Then Return Nothing
                Return If(RegistryFormat, Utility.RegBytesToGuid(b, 0), New Guid(b))
            End Get
        End Property

        Public Shared Widening Operator CType(ByVal p As Prop) As Byte()
            Return TryCast(If(p._rk Is Nothing, Nothing, p._rk.GetValue(p._id.ToString)), Byte())
        End Operator

        Public Shared Widening Operator CType(ByVal p As Prop) As Integer
            Return CInt(If(p.Value, 0))
        End Operator
    End Class

    ''' <summary>Helpers of the registry profiles: GUIDs in registry byte order, well-known section
    ''' and provider IDs, and copying a key with all below it.</summary>
    Public Module Utility
        ''' <summary>The profile section that lists the profile's services and providers.</summary>
        Public ReadOnly ManifestGuid As New Guid("9207f3e0-a3b1-1019-908b-08002b2a56c2")
        ''' <summary>The global section of the profile (where older Outlook keeps Exchange settings).</summary>
        Public ReadOnly LegacyGlobalSectionGuid As New Guid("13dbb0c8-aa05-101a-9bb0-00aa002fc45a")
        ''' <summary>The store provider of personal folders (.pst) files.</summary>
        Public ReadOnly PersonalStoreMDB As New Guid("4e495441-f9bf-b801-00aa-0037d96e0000")
        Public Const PR_SERVICES As UInteger = &H3D0E0102UI
        Public Const PR_PST_PATH_W As UInteger = &H6700001FUI
        Public Const PR_SERVICE_INSTALL_ID As String = "{6485D268-C2AC-11D1-AD3E-10A0C911C9C0}"

        ''' <summary>A GUID as the registry keeps it: the bytes of its 32 hex digits, in order, as
        ''' section key names are written.</summary>
        Public Function GuidToRegBytes(ByVal value As Guid) As Byte()
            Dim hex = value.ToString("N")
            Dim b(15) As Byte
            For i = 0 To 15
                b(i) = Convert.ToByte(hex.Substring(i * 2, 2), 16)
            Next
            Return b
        End Function

        Public Function RegBytesToGuid(ByVal bytes As Byte(), ByVal offset As Integer) As Guid
            Return New Guid(BitConverter.ToString(bytes, offset, 16).Replace("-", ""))
        End Function

        ''' <summary>Copies a key, its values (with their kinds) and all its subkeys under a new
        ''' parent and name; returns the new key, open for writing.</summary>
        Public Function CopySubTree(ByVal source As RegistryKey, ByVal parent As RegistryKey, ByVal name As String) As RegistryKey
            Dim target = parent.CreateSubKey(name, RegistryKeyPermissionCheck.ReadWriteSubTree)
            For Each valueName In source.GetValueNames
                target.SetValue(valueName, source.GetValue(valueName, Nothing, RegistryValueOptions.DoNotExpandEnvironmentNames), source.GetValueKind(valueName))
            Next
            For Each subName In source.GetSubKeyNames
                Using subSource = source.OpenSubKey(subName)
                    CopySubTree(subSource, target, subName).Close()
                End Using
            Next
            Return target
        End Function
    End Module

End Namespace
