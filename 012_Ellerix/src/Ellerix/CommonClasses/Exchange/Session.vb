Namespace Ellerix.CommonClasses.Exchange

    ''' <summary>
    ''' A MAPI logon to a profile. Stores are opened through it (StoresClass), and it resolves names and
    ''' address entries. Every result code of a call is counted in CallResultsTracker.
    ''' </summary>
    Public Class Session
        Implements IDisposable

        ''' <summary>Counts the result codes MAPI calls return, for diagnostics.</summary>
        Public Class MapiCallResultsTracker
            Private ReadOnly _results As New Dictionary(Of MAPI33.Error, Integer)
            Public Sub AddResult(ByVal hr As MAPI33.Error)
                SyncLock _results
                    Dim n As Integer
                    _results.TryGetValue(hr, n)
                    _results(hr) = n + 1
                End SyncLock
            End Sub
        End Class

        Public Shared ReadOnly CallResultsTracker As New MapiCallResultsTracker

        Friend thisSession As MAPI33.IMAPISession
        Friend ReadOnly _openStores As New List(Of String)
        Friend ReadOnly _connectedStores As New List(Of StoresClass.StoreClass)
        Friend ReadOnly _connectedStoresLocker As New Object
        Private ReadOnly _profile As Profile
        Private _loggedOn As Boolean
        Private _disposed As Boolean
        Public WindowHandle As IntPtr = IntPtr.Zero

        ''' <summary>Logs on to the profile (without a dialog).</summary>
        Public Sub New(ByVal Profile As Profile, ByVal ShowLogonDialog As Boolean)
            _profile = Profile
            Utility.Initialize(False, False)
            Dim flags = __MAPI33__INTERNALS__.MAPISession.FLAGS.Extended Or __MAPI33__INTERNALS__.MAPISession.FLAGS.NewSession Or __MAPI33__INTERNALS__.MAPISession.FLAGS.ExplicitProfile
            If Not ShowLogonDialog Then flags = flags Or __MAPI33__INTERNALS__.MAPISession.FLAGS.NoDialog
            Utility.ThrowErrorOnFail(MAPI33.MAPI.LogonEx(WindowHandle, Profile.Name, "", flags, thisSession), "Failed to log on to the profile '" & Profile.Name & "'.", CallResultsTracker)
            _loggedOn = True
        End Sub

        Public ReadOnly Property Profile As Profile
            Get
                Return _profile
            End Get
        End Property

        Public ReadOnly Property LoggedOn As Boolean
            Get
                Return _loggedOn
            End Get
        End Property

        Public ReadOnly Property Disposed As Boolean
            Get
                Return _disposed
            End Get
        End Property

        ''' <summary>The X500 DN of the mailbox server, from the profile's Exchange global section.</summary>
        Public ReadOnly Property MailboxServerDN As String
            Get
                Try
                    _profile.BeginProfileAdministration()
                    Using msems = _profile.Services("MSEMS")
                        If msems Is Nothing Then Return ""
                        Dim providers = msems.Providers
                        For i = 0 To providers.Count - 1
                            Using prov = providers(i)
                                Dim dn As String = prov(StringTags.PR_PROFILE_HOME_SERVER_DN, "|")
                                If Not String.IsNullOrEmpty(dn) Then Return dn
                            End Using
                        Next
                    End Using
                Finally
                    _profile.EndProfileAdministration()
                End Try
                Return ""
            End Get
        End Property

        ''' <summary>The public folder DN: the mailbox server's DN (its stores hold the public folders).</summary>
        Public ReadOnly Property PublicFolderDN As String
            Get
                Return MailboxServerDN
            End Get
        End Property

        ''' <summary>The organization's ID, from the organization part of the mailbox server's DN.</summary>
        Public ReadOnly Property OrgID As Guid
            Get
                Dim dn = MailboxServerDN
                Dim org = If(dn.IndexOf("/ou=", StringComparison.OrdinalIgnoreCase) > 0, dn.Substring(0, dn.IndexOf("/ou=", StringComparison.OrdinalIgnoreCase)), dn)
                Using md5 = System.Security.Cryptography.MD5.Create
                    Return New Guid(md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(org.ToUpperInvariant)))
                End Using
            End Get
        End Property

        ''' <summary>
        ''' The recipient properties for a name. A name "=" followed by an X500 DN is resolved to that
        ''' Exchange user.
        ''' </summary>
        Public Function ResolveNameToProps(ByVal Name As String, ByVal Flags As Integer) As MapiTypes.Value()
            Dim dn = If(Name.StartsWith("="), Name.Substring(1), Name)
            Dim eid = MAPI33.EntryIds.ABUSERPERMANENTENTRYID.Create(dn)
            Using entry = GetAddressEntry(eid, False)
                Dim props As New List(Of MapiTypes.Value)
                For Each p As PropertiesClass.PropertyClass In entry
                    props.Add(p.MapiPropValue)
                Next
                props.Add(MapiTypes.Value.Create(MAPI33.Tags.PR_RECIPIENT_TYPE, 1))
                Return props.ToArray
            End Using
        End Function

        ''' <summary>Opens the address entry of an entry ID.</summary>
        Public Function GetAddressEntry(ByVal EntryID As MAPI33.ENTRYID, ByVal DisposeOnError As Boolean) As AddressEntryClass
            Dim objType As MAPI33.MAPI.TYPE
            Dim obj As MAPI33.IUnknown = Nothing
            Utility.ThrowErrorOnFail(thisSession.OpenEntry(EntryID, Nothing, __MAPI33__INTERNALS__.MAPISession.FLAGS.BestAccess, objType, obj), CallResultsTracker)
            If objType = MAPI33.MAPI.TYPE.DistList Then Return New DistListEntry(DirectCast(obj, MAPI33.IDistList), Me, DisposeOnError)
            Return New RecipientEntry(DirectCast(obj, MAPI33.IMailUser), Me, DisposeOnError)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If _disposed Then Return
            _disposed = True
            If thisSession IsNot Nothing Then
                thisSession.Logoff(WindowHandle, 0, 0)
                thisSession.Dispose()
            End If
            _loggedOn = False
            Utility.Uninitialize(False)
        End Sub
    End Class

End Namespace
