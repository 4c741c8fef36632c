' Builds a version-2 mailbox store entry ID from server and mailbox names by writing fields in a
' fixed order onto a 47-byte buffer. V2Offset is derived from ServerShortName and MailboxX500, so
' both are set before the token, version and the two server strings, and ServerDN and ServerFQDN
' then rebuild the bytes after that block.
Imports MapiNET.MapiGuids
Imports MapiNET.Flags

Namespace MapiNET.EIDs

    Public Class MailboxStoreEntryIDv2
        Inherits PublicStoreEntryIDv2
#Region "General declarations and fields"
        Friend Sub New()
        End Sub

        Sub New(
           ByVal ServerDN As String,
           ByVal ExchangeServerName As String,
           ByVal ServerFQDN As String,
           ByVal MailboxDN As String,
           ByVal StoreFlags As PR_PROFILE_OPEN_FLAGS,
           Optional ByVal PublicFolders As Boolean = False)

            ReDim Bytes(46)
            ProviderGUID() = Guids.UID_WrappedStoreProvider
            ' The DLL name goes in before the store type GUID because the GUID's offset is
            ' computed from the name currently in the buffer.
            DLLFileName = "EMSMDB.DLL"
            If PublicFolders Then
                MDBTypeGuid() = Guids.UID_StorePublic
                ' A public-folder store always carries the Public open flag, whatever the caller
                ' passed.
                If (StoreFlags And PR_PROFILE_OPEN_FLAGS.Public) = 0 Then _
                    StoreFlags = StoreFlags Or PR_PROFILE_OPEN_FLAGS.Public
            Else
                MDBTypeGuid = Guids.UID_StorePrivate
            End If

            'ex: "/o=ExampleOrgName/ou=Root First Administrative Group/cn=Mailbox Store (Server-Name)" 
            If MailboxDN.EndsWith("Microsoft Private MDB") Then
                ' A DN ending in either MDB suffix loses its last path segment, so
                ' ".../cn=SRV/cn=<suffix>" becomes ".../cn=SRV".
                MailboxDN = MailboxDN.Substring(0, MailboxDN.LastIndexOf("/"))
            End If
            If MailboxDN.EndsWith("Microsoft Public MDB") Then
                MailboxDN = MailboxDN.Substring(0, MailboxDN.LastIndexOf("/"))
            End If

            MDBOpenFlags = StoreFlags

            ServerShortName = ExchangeServerName

            MailboxX500 = MailboxDN
            V2MagicToken = PublicStoreEntryIDv2.V2MagicTokenConst
            V2Version = 1

            Me.ServerDN = ServerDN
            Me.ServerFQDN = ServerFQDN
        End Sub
#End Region

    End Class
End Namespace
