' Opens, renames, copies, deletes and edits mail profiles that live as subkeys under a profiles
' registry key, together with the service sections inside each profile. Profile holds two open
' keys: the writable parent of all profiles and the profile's own key. Name, Rename, Copy and
' Delete work by copying or deleting whole subtrees under that parent. Non-ASCII characters in
' profile names are stored as three-character escapes, and DecodeProfileName and the Name getter
' reverse them. ProfileServices lists a profile's services by reading the GUID list in its
' manifest section, and AddPST writes a new store service and then appends its IDs to that list.
Option Compare Text

Imports Microsoft.Win32
Imports System.Text.RegularExpressions

Namespace RegProfs
    Public Class Profile
        ''' <summary>
        ''' Writable key that holds every profile of the owning Profiles; copies and renames create
        ''' sibling keys under it.
        ''' </summary>
        Private _parent As RegistryKey
        ''' <summary>
        ''' Open writable key of this profile; Name setter swaps it for the newly copied key.
        ''' </summary>
        Private _rk As RegistryKey
        ''' <summary>
        ''' Owner used for the default-profile value and as the target of same-user copies; set only
        ''' after the profile key opened.
        ''' </summary>
        Private _profiles As Profiles

        ''' <summary>
        ''' Created on first read of UpdatedProviders and then reused.
        ''' </summary>
        Private _updatedProviders As UpdatedProviderList
        Public ReadOnly Property RegistryKey As RegistryKey
            Get
                Return _rk
            End Get
        End Property

        ''' <summary>
        ''' Delegates to the current user's profile set; IsDeleted is filled in by that call.
        ''' </summary>
        Public Shared Function Exists(profileName As String, Optional ByRef IsDeleted As Boolean = False) As Boolean
            Return Profiles.CurrentUser.Exists(profileName, IsDeleted)
        End Function

        ''' <summary>Removes a profile that has already been deleted with standard UI yet continues to exist until application is restarted.</summary>
        ''' <param name="name">The name of the profile.</param>
        Public Shared Function RemoveDeletedProfile(name As String) As Boolean

            ' Stays True when the key was deleted or was already absent (ArgumentException); only
            ' other failures clear it.
            Dim removed As Boolean = True
            Try
                ' A key that is already gone is not an error, and other errors do not stop the
                ' pending-delete cleanup below.
                Profiles.CurrentUser._profilesKey.DeleteSubKeyTree(EncodeProfileName(name))
            Catch ex As ArgumentException

            Catch ex As Exception
                removed = False
            End Try
            ' When the profile is not pending delete, the result tells whether the deletion above
            ' succeeded.
            If Profiles.CurrentUser.IsPendingDelete(name) Then
                ' Refreshed before use so the delete below acts on the current pending-delete key.
                Profiles.CurrentUser.RefreshDeletedKey()
                Try
                    Profiles.CurrentUser._deletedProfileKey.DeleteSubKeyTree(EncodeProfileName(name))
                    Return True
                Catch ex As Exception
                    ' A failed delete still counts as success when the profile has since stopped
                    ' being pending delete.
                    Return Profiles.CurrentUser.IsPendingDelete(name) = False
                End Try
            Else
                Return removed
            End If
        End Function

        Public Function Delete() As Boolean
            ' Works on this instance's decoded Name; this object's open keys are not closed here.
            Return RemoveDeletedProfile(Name)
        End Function

        Public Sub New(profiles As Profiles, name As String)
            ' The parent is opened writable so Copy and the Name setter can add and remove sibling
            ' keys.
            _parent = profiles._profilesRoot.OpenSubKey(Profiles.ProfilesKeyPath, True)
            Dim _escapeCharacter As New Func(Of String, String)(Function(s As String) As String
                                                                    ' Worked example for a character whose Asc value is
                                                                    ' 200: i1 = (200-112)\16 = 5, i2 = 200-80 = 120
                                                                    ' ("x"), last char Chr(&H77+5) = "|", giving "[x|".
                                                                    ' DecodeProfileName reverses it as 120 + 16*((124
                                                                    ' And 7)+1) = 200.
                                                                    Dim i1 = (Asc(s) - 112) \ &H10
                                                                    Dim i2 = Asc(s) - (i1 * &H10)
                                                                    Return "[" & Chr(i2) & Chr(&H77 + i1)
                                                                End Function)
            ' Replace swaps every copy of the character at once, and escapes are made only of
            ' characters below 128, so later iterations never re-escape them.
            For Each c As Char In name.ToCharArray
                If Asc(c) >= 128 Then name = name.Replace(c, _escapeCharacter(c))
            Next
            ' Opens the encoded name, which is the form the registry key carries.
            _rk = profiles._profilesRoot.OpenSubKey(Profiles.ProfilesKeyPath & "\" & name, True)
            If _rk Is Nothing Then

                ' The parent handle opened above is released before the throw, since the object is
                ' never returned.
                _parent?.Close()
                Throw New KeyNotFoundException($"There is no profile with this name: {name}")
            End If
            _profiles = profiles
        End Sub
        Public Sub New(name As String)
            Me.New(Profiles.CurrentUser, name)
        End Sub
        ''' <summary>
        ''' Lets a plain string stand where a Profile is expected, opening it in the current user's
        ''' profiles; a missing name throws KeyNotFoundException.
        ''' </summary>
        Public Shared Widening Operator CType(var As String) As Profile
            Return New Profile(var)
        End Operator
        ''' <summary>Renames this profile to <paramref name="newName"/></summary>
        ''' <param name="newName">The profile's <seealso cref="Name"/></param>
        ''' <returns>True if renamed; otherwise false.</returns>
        Public Function Rename(newName As String) As Boolean
            Try
                ' Any exception from the Name setter, including a name already in use, is turned
                ' into False.
                Name = newName
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public ReadOnly Property UpdatedProviders As UpdatedProviderList
            Get
                ' Lazily built once per Profile instance.
                If _updatedProviders Is Nothing Then
                    _updatedProviders = New UpdatedProviderList(Me)
                End If
                Return _updatedProviders
            End Get
        End Property

        Private _isModernAuthProfile As Boolean?
        Public ReadOnly Property IsModernAuthProfile As Boolean
            Get
                ' The first read sets the cache to False before the checks, so every early return
                ' below leaves False cached. Later reads return the cached value at once.
                If _isModernAuthProfile Is Nothing Then
                    _isModernAuthProfile = False
                Else
                    Return _isModernAuthProfile
                End If
                ' For a program major version of 14 or lower the answer is always False.
                If AutoDiscoverUtils.OutlookExe.Version.Major <= 14 Then
                    Return _isModernAuthProfile
                End If
                ' Needs at least one service named MSEMS; that also guarantees the Exchange lookup
                ' below finds a service.
                If Not (Services.Any(Function(__) __.PR_SERVICE_NAME.Equals("MSEMS", StringComparison.OrdinalIgnoreCase))) Then
                    Return _isModernAuthProfile
                End If
                Dim oAuthSection As ProfileExchangeGlobalSection = GetDefaultExchangeGlobalProvider()
                Dim MA As ProfileExchangeGlobalSection.ModernAuthObjID = oAuthSection.ModernAuthObjectID
                ' Only the type string ADAL, compared without case, marks the profile as modern
                ' auth.
                If Not String.IsNullOrEmpty(MA.Type) AndAlso MA.Type.Equals("ADAL", StringComparison.OrdinalIgnoreCase) Then
                    _isModernAuthProfile = True

                End If
                Return _isModernAuthProfile
            End Get
        End Property

        Public Function GetDefaultExchangeService() As ProfileService
            ' Picks services by name only; ProfileServices.GetDefaultExchangeService instead
            ' prefers a resource-flag bit.
            Dim Providers As IEnumerable(Of ProfileService) = Services.Where(Function(__) __.PR_SERVICE_NAME.Equals("MSEMS", StringComparison.OrdinalIgnoreCase))
            If Not Providers.Any() Then
                Return Nothing
            End If

            If Providers.Count >= 1 Then
                Return Providers.First()
            End If
        End Function


        Public Function GetDefaultExchangeGlobalProvider() As ProfileExchangeGlobalSection
            Dim DefProvider As ProfileService = GetDefaultExchangeService()
            If DefProvider Is Nothing Then
                Return Nothing
            End If
            ' Opens the global section that belongs to the first MSEMS service.
            Return ProfileExchangeGlobalSection.Open(DefProvider)
        End Function

        Public Function Copy(newName As String, Optional overwrite As Boolean = False) As Profile
            Dim _escapeCharacter As New Func(Of String, String)(Function(s As String) As String
                                                                    Dim i1 = (Asc(s) - 112) \ &H10
                                                                    Dim i2 = Asc(s) - (i1 * &H10)
                                                                    Return "[" & Chr(i2) & Chr(&H77 + i1)
                                                                End Function)
            For Each c As Char In newName.ToCharArray
                If Asc(c) >= 128 Then newName = newName.Replace(c, _escapeCharacter(c))
            Next
            ' Existing names are compared case-insensitively against the encoded new name.
            If _parent.GetSubKeyNames.Any(Function(__) __.Equals(newName, StringComparison.OrdinalIgnoreCase)) Then
                If overwrite Then
                    Try
                        ' A failed delete is passed on to the caller, so the copy below never
                        ' runs onto the existing key.
                        _parent.DeleteSubKeyTree(newName)
                    Catch ex As Exception
                        Throw
                    End Try
                Else
                    Throw New ArgumentException($"A profile with this name already exists: {newName}", NameOf(newName))
                End If
            End If
            ' The returned copied key is closed at once; the new Profile reopens it by name.
            CopySubTree(_rk, _parent, newName).Close()

            ' Constructed through the same Profiles, so it shares this profile's parent key path.
            Dim result As New Profile(_profiles, newName)
            Return result
        End Function

        Public Function Copy(newName As String, UserKey As Security.Principal.SecurityIdentifier) As Profile
            Dim _escapeCharacter As New Func(Of String, String)(Function(s As String) As String
                                                                    Dim i1 = (Asc(s) - 112) \ &H10
                                                                    Dim i2 = Asc(s) - (i1 * &H10)
                                                                    Return "[" & Chr(i2) & Chr(&H77 + i1)
                                                                End Function)
            For Each c As Char In newName.ToCharArray
                If Asc(c) >= 128 Then newName = newName.Replace(c, _escapeCharacter(c))
            Next
            ' The target is another user's profile set picked by SID; no existing-name check or
            ' overwrite is done there.
            Dim pf As Profiles = Profiles.OtherUserProfiles(UserKey)
            ' Copied under that user's profiles key with the encoded name.
            CopySubTree(_rk, pf._profilesKey, newName).Close()
            Dim result As New Profile(pf, newName)
            Return result
        End Function

        Public Shared Function DecodeProfileName(encodedProfileName As String) As String

            Dim _encodedCharacter As New Func(Of String, String)(Function(s As String) As String
                                                                     s = s.Substring(1)
                                                                     ' Works on the two characters after "[": the low
                                                                     ' three bits of the second give the block number,
                                                                     ' e.g. "|" (124) gives (4+1)*16 = 80 added to the
                                                                     ' first.
                                                                     Dim i1 = 16 * ((Asc(s(1)) And 7) + 1)
                                                                     Return Chr(Asc(s(0)) + i1)
                                                                 End Function)
            ' Matches "[" followed by two characters in the ranges p..U+00A0 and x..U+00A0, which
            ' covers every escape the encoder produces.
            Dim match As MatchCollection = Regex.Matches(encodedProfileName, "\[[p-" & ChrW(&HA0) & "][x-" & ChrW(&HA0) & "]")
            If match.Count <> 0 Then
                For Each m As Match In match
                    Dim iNewValue As String = _encodedCharacter(m.Value)
                    ' Replace changes every copy of the escape at once; a later duplicate match
                    ' then finds nothing left to replace.
                    encodedProfileName = encodedProfileName.Replace(m.Value, iNewValue)
                Next
                Return encodedProfileName
            End If
            Return encodedProfileName
        End Function

        Public Shared Function EncodeProfileName(name As String) As String
            Dim _escapeCharacter As New Func(Of String, String)(Function(s As String) As String
                                                                    Dim i1 = (Asc(s) - 112) \ &H10
                                                                    Dim i2 = Asc(s) - (i1 * &H10)
                                                                    Return "[" & Chr(i2) & Chr(&H77 + i1)
                                                                End Function)
            For Each c As Char In name.ToCharArray
                If Asc(c) >= 128 Then name = name.Replace(c, _escapeCharacter(c))
            Next
            Return name
        End Function

        Public Property Name As String
            Get

                Dim _encodedCharacter As New Func(Of String, String)(Function(s As String) As String
                                                                         s = s.Substring(1)
                                                                         Dim i1 = 16 * ((Asc(s(1)) And 7) + 1)
                                                                         Return Chr(Asc(s(0)) + i1)
                                                                     End Function)
                ' The profile name is the last segment of the full registry path, after the final
                ' backslash.
                Dim n As String = Regex.Match(_rk.Name, "\\[^\\]+$").Value.Substring(1)

                Dim match As MatchCollection = Regex.Matches(n, "\[[p-" & ChrW(&HA0) & "][x-" & ChrW(&HA0) & "]")
                If match.Count <> 0 Then
                    For Each m As Match In match
                        Dim iNewValue As String = _encodedCharacter(m.Value)
                        n = n.Replace(m.Value, iNewValue)
                    Next

                End If
                Return n

            End Get
            Set(value As String)
                ' Decoded current name, used for the no-change check and re-encoded for the delete
                ' below.
                Dim oldname As String = Name
                ' A change that differs only in letter case is ignored, so the key is never
                ' renamed in place.
                If value.Equals(oldname, StringComparison.OrdinalIgnoreCase) Then Exit Property

                Dim _escapeCharacter As New Func(Of String, String)(Function(s As String) As String
                                                                        Dim i1 = (Asc(s) - 112) \ &H10
                                                                        Dim i2 = Asc(s) - (i1 * &H10)
                                                                        Return "[" & Chr(i2) & Chr(&H77 + i1)
                                                                    End Function)
                ' Local key shadows the field; Me._rk below means the field holding the old
                ' profile key.
                Dim _rk As RegistryKey
                For Each c As Char In value.ToCharArray
                    If Asc(c) >= 128 Then value = value.Replace(c, _escapeCharacter(c))
                Next
                ' Fails before anything is copied, so an existing profile is never overwritten.
                If _parent.GetSubKeyNames.Any(Function(__) __.Equals(value, StringComparison.OrdinalIgnoreCase)) Then
                    Throw New ArgumentException($"A profile with this name already exists: {value}", NameOf(value))
                End If

                ' The copy is made before the old tree is deleted, so a failed copy leaves the old
                ' profile intact.
                _rk = CopySubTree(Me._rk, _parent, value)
                ' Old tree removed by its encoded name, as stored under the parent.
                _parent.DeleteSubKeyTree(EncodeProfileName(oldname))
                ' The old handle is closed, and only then does this object point at the new key.
                Me._rk.Close()
                Me._rk = _rk
            End Set
        End Property


        Public Property IsDefault As Boolean
            Get
                ' A missing or empty default value means no profile is default.
                Dim defaultProfileName As String = _profiles._defaultProfileKey.GetValue(Profiles.DefaultProfileRegValueName, "")
                If String.IsNullOrEmpty(defaultProfileName) Then Return False
                ' Compared with the decoded Name, without regard to case.
                Return defaultProfileName.Equals(Name, StringComparison.OrdinalIgnoreCase)
            End Get
            Set(value As Boolean)
                ' Only True writes the value; setting False leaves the current default unchanged.
                If value = True Then _profiles._defaultProfileKey.SetValue(Profiles.DefaultProfileRegValueName, Name, RegistryValueKind.String)
            End Set
        End Property


        Default Public ReadOnly Property SectionExists(name As GUID) As Boolean
            Get
                For Each n As String In _rk.GetSubKeyNames()
                    ' Section keys are stored as 32 hex digits with no hyphens, the GUID "n"
                    ' format, e.g. 00112233445566778899aabbccddeeff.
                    If n.Equals(name.ToString("n"), StringComparison.OrdinalIgnoreCase) Then Return True
                Next
                Return False
            End Get
        End Property


        Public ReadOnly Property ManifestSection() As ProfileManifestSection
            Get
                Return ProfileManifestSection.Open(Me)
            End Get
        End Property

        Public Function GetSection(name As String) As ProfileSection

            ' 32, 36 and 38 are the lengths of the GUID text formats without hyphens, with
            ' hyphens, and with braces or parentheses; the Guid constructor then parses it.
            If name.Length <> 32 AndAlso name.Length <> 36 AndAlso name.Length <> 38 Then Throw New Exception("Invalid section name.")
            Return ProfileSection.Open(Me, New GUID(name))
        End Function

        Public Function GetSection(name As GUID, Optional ByVal UseGuidBytes As Boolean = False) As ProfileSection
            If UseGuidBytes Then
                ' Reads the GUID's bytes in array order as its text, e.g.
                ' 00112233-4455-6677-8899-aabbccddeeff has bytes 33 22 11 00 55 44 77 66 88 99
                ' ..., giving 33221100-5544-7766-8899-aabbccddeeff.
                Return ProfileSection.Open(Me, New Guid(BitConverter.ToString(name.ToByteArray).Replace("-", "")))
            End If
            Return ProfileSection.Open(Me, name)
        End Function

        Public Function CreateSection(name As GUID) As ProfileSection
            Return ProfileSection.CreateOrOpen(Me, name)
        End Function


        ''' <summary>
        ''' A new wrapper on every read; it reads the manifest each time it counts or enumerates.
        ''' </summary>
        Public ReadOnly Property Services() As ProfileServices
            Get
                Return New ProfileServices(Me)
            End Get
        End Property

        Public ReadOnly Property ProfileKey() As RegistryKey
            Get
                Return _rk
            End Get
        End Property

        Public Function AddPST(PstFile As String) As ProfileService

            Dim Exists As Boolean
            Dim isUnicode As Boolean
            Try
                ' Any error while reading the file is reported as FileNotFoundException with the
                ' cause inside.
                isUnicode = IsPSTUnicode(PstFile, Exists)
                If Not Exists Then Throw New IO.FileNotFoundException("The requested PST file was not found or not accessible", PstFile)
            Catch ex As Exception
                Throw New IO.FileNotFoundException("The requested PST file was not found or not accessible", PstFile, ex)
            End Try
            ' Created before its properties are filled in; an error after this point is rethrown
            ' as FileNotFoundException.
            Dim result As ProfileService = Services.AddNew
            result.PR_SERVICE_ENTRY_NAME = "PSTServiceEntry"
            Try
                If isUnicode Then
                    result.PR_SERVICE_NAME = "MSUPST MS"
                ElseIf Exists Then
                    result.PR_SERVICE_NAME = "MSPST MS"
                Else
                    Throw New IO.FileNotFoundException("The requested PST file was not found or not accessible", PstFile)
                End If
                result.PR_DISPLAY_NAME = "Unicode Personal Folders (" & IO.Path.GetFileNameWithoutExtension(PstFile) & ")"

                result.PR_OBJECT_TYPE = 9
                result.PR_PROFILE_NAME = Name
                result.PR_RESOURCE_FLAGS = 32
                result.PR_SERVICE_DLL_NAME = "mspst.dll"
                result.PR_SERVICE_INSTALL_ID = PR_SERVICE_INSTALL_ID
                result.PR_SERVICE_SUPPORT_FILES = New String() {"mspst.dll"}

                ' Message-store provider tied back to its service through PR_SERVICE_UID and
                ' sharing its name and install id.
                Dim p2 As ProfileProvider = result.Providers.AddNew(ProfileProvider.ProviderTypes.MessageStore)
                p2.PR_DISPLAY_NAME = result.PR_DISPLAY_NAME
                ' GUID values are written in the byte form GuidToRegBytes produces.
                p2(MAPI33.Tags.PR_MDB_PROVIDER).Value = GuidToRegBytes(PersonalStoreMDB)
                p2.PR_OBJECT_TYPE = 9
                p2.PR_PROFILE_NAME = Name
                p2.PR_PROVIDER_DISPLAY = "Outlook Data File"
                p2.PR_PROVIDER_DLL_NAME = "mspst.dll"
                ' The PST path is stored on the provider, not on the service.
                p2(PR_PST_PATH_W).Value = PstFile
                p2(MAPI33.Tags.PR_RECORD_KEY).Value = Guid.NewGuid.ToByteArray
                p2.PR_RESOURCE_FLAGS = 2048
                p2.PR_RESOURCE_TYPE = 33
                p2.PR_SERVICE_INSTALL_ID = PR_SERVICE_INSTALL_ID
                p2.PR_SERVICE_NAME = result.PR_SERVICE_NAME
                p2(MAPI33.Tags.PR_SERVICE_UID).Value = GuidToRegBytes(result.UID)

                Dim list As New Generic.List(Of Guid)
                ' Read, append and write back: the new service is listed in the manifest only
                ' after all its properties are set.
                list.AddRange(ManifestSection.PR_SERVICES)
                list.Add(result.UID)
                ManifestSection.PR_SERVICES = list.ToArray

                ' Same pattern for the store provider list, reusing the list.
                list.Clear()
                list.AddRange(ManifestSection.PR_STORE_PROVIDERS)
                list.Add(p2.UID)
                ManifestSection.PR_STORE_PROVIDERS = list.ToArray
                Return result
            Catch ex As Exception
                ' Errors from any step in the block, including the type check, surface as
                ' FileNotFoundException with the cause inside.
                Throw New IO.FileNotFoundException("The requested PST file was not found or not accessible", PstFile, ex)
            End Try
        End Function

        Private Function IsPSTUnicode(ByVal PSTFilename As String, Optional ByRef Exists As Boolean = False) As Boolean
            If Not IO.File.Exists(PSTFilename) Then
                Return False
            End If
            Exists = True

            ' Opened read-only with ReadWrite sharing so a file already open elsewhere can still
            ' be read.
            Dim FS As New IO.FileStream(PSTFilename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Dim buf(1) As Byte
            Try
                FS.Seek(10, IO.SeekOrigin.Begin)

                FS.Read(buf, 0, 2)
            Finally
                FS.Close()
            End Try

            ' The two bytes at offset 10 are read as a little-endian Int16, e.g. bytes 17 00 give
            ' 23 and mean Unicode.
            Dim fileVer As Int16 = BitConverter.ToInt16(buf, 0)
            If fileVer = 14 OrElse fileVer = 15 Then
                'Might be Unicode, but it is also possible that this is an ANSI file from
                'Exchange Server 5.
                Return False
            ElseIf fileVer >= 23 Then
                'Unless the internal PST format has drastically changed, this must be
                'Unicode
                Return True
            Else
                'This is an unknown version
                Return False
            End If
        End Function
    End Class

    ''' <summary>
    ''' Enumerable view of a profile's services, driven by the GUID list in the manifest section;
    ''' each service is opened only when reached.
    ''' </summary>
    Public Class ProfileServices
        Implements IEnumerable(Of ProfileService)

        Private _profile As Profile

        Sub New(profile As Profile)
            _profile = profile
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                ' Counts the manifest entries, not the subkeys present under the profile.
                Return _profile.ManifestSection.PR_SERVICES.Length
            End Get
        End Property

        Public Function GetFirstExchangeService() As ProfileService
            Return Me.FirstOrDefault(Function(__) __.PR_SERVICE_NAME.Equals("msems", StringComparison.OrdinalIgnoreCase))
        End Function
        Public Function GetDefaultExchangeService() As ProfileService
            ' A service with bit 2 of its resource flags comes first; with none, the first MSEMS
            ' service is used.
            Dim result As ProfileService = Me.FirstOrDefault(Function(__) (__.PR_RESOURCE_FLAGS And 2) = 2)
            If result Is Nothing Then Return GetFirstExchangeService()
            Return result
        End Function
        Public Function AddNew() As ProfileService
            Return ProfileService.CreateOrOpen(_profile, Guid.NewGuid())
        End Function
        Default Public ReadOnly Property Item(Name As GUID) As ProfileService
            Get
                ' A GUID only resolves to a service when the manifest lists it; otherwise the
                ' result is Nothing.
                Dim man As ProfileSection = ProfileSection.Open(_profile, ManifestGuid)
                If man IsNot Nothing Then
                    Dim services As Prop = man(PR_SERVICES)
                    If Not services.IsNullOrEmpty Then
                        Dim sid As Guid
                        For Each sid In services.AsRegistryGuidArray
                            If sid = Name Then
                                Return ProfileService.Open(_profile, Name)
                            End If
                        Next
                    End If

                End If
                Return Nothing
            End Get
        End Property

        Public Function ServiceExists(serviceID As Guid) As Boolean
            ' True only when both a subkey for the ID exists and the manifest lists it.
            If _profile.SectionExists(serviceID) Then
                Dim man As ProfileSection = ProfileSection.Open(_profile, ManifestGuid)
                If man IsNot Nothing Then
                    Dim services As Prop = man(PR_SERVICES)
                    If Not services.IsNullOrEmpty Then
                        Dim sid As Guid
                        For Each sid In services.AsRegistryGuidArray
                            If sid = serviceID Then
                                Return True
                            End If
                        Next
                    End If

                End If

            End If
            Return False
        End Function
        Public Function GetEnumerator() As IEnumerator(Of ProfileService) Implements IEnumerable(Of ProfileService).GetEnumerator
            Return New Enumerator(_profile)
        End Function
        Private Class Enumerator
            Implements IEnumerator(Of ProfileService)
            Private _profile As Profile
            ''' <summary>
            ''' Held as Object, so the comparisons and list index below use late binding.
            ''' </summary>
            Private _currentIndex As Object = -1
            Private _Names As List(Of GUID)

            Sub New(profile As Profile)
                _profile = profile
                Initialize()
            End Sub
            Private Sub Initialize()
                _currentIndex = -1

                ' The list of service IDs is taken once here; later manifest changes show up only
                ' after Reset.
                _Names = New List(Of GUID)

                Dim man As ProfileSection = ProfileSection.Open(_profile, ManifestGuid)
                If (man Is Nothing) = False AndAlso man.Exists Then

                    Dim services As Prop = man(PR_SERVICES)
                    If (services.Exists = True AndAlso services.IsNullOrEmpty = False) Then

                        Dim sid As Guid
                        For Each sid In services.AsRegistryGuidArray
                            _Names.Add(sid)
                        Next
                    End If

                End If

            End Sub

            Public ReadOnly Property Current As ProfileService Implements System.Collections.Generic.IEnumerator(Of ProfileService).Current
                Get
                    ' Opens the service anew on every read of Current.
                    Return ProfileService.Open(_profile, _Names.Item(_currentIndex))
                End Get
            End Property

            Private ReadOnly Property IEnumerator_Current As Object Implements System.Collections.IEnumerator.Current
                Get
                    Return Current
                End Get
            End Property

            Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
                ' Starting from -1, the first call moves to index 0; an empty manifest list makes
                ' it return False at once.
                _currentIndex += 1
                If _currentIndex >= _Names.Count Then Return False Else Return True
            End Function

            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                ' Re-reads the manifest and moves back to before the first item.
                Initialize()
            End Sub

#Region "IDisposable Support"
            Private disposedValue As Boolean ' To detect redundant calls

            ' IDisposable
            Protected Overridable Sub Dispose(disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                    End If
                End If
                ' There is nothing to release; only the flag is set.
                Me.disposedValue = True
            End Sub

            ' This code added by Visual Basic to correctly implement the disposable pattern.
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub

#End Region

        End Class

        Private Function IEnumerable_GetEnumerator() As IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
