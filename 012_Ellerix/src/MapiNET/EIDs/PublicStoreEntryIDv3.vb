' Builds and parses a version-3 store entry ID for public folders, reusing the
' MailboxStoreEntryIDv3 layout but always with the public store type and the Public open flag.
' Parsing raw bytes rejects anything that has neither the Public flag nor the public store GUID.
Imports MapiNET.MapiGuids
Imports MapiNET.Flags

Namespace MapiNET.EIDs

    Public Class PublicStoreEntryIDv3
        Inherits MailboxStoreEntryIDv3
#Region "General declarations and fields"
        Sub New()
            MyBase.New()
            ' Overwrites the open flags with Public alone.
            MDBOpenFlags = PR_PROFILE_OPEN_FLAGS.Public
        End Sub

        Sub New(ByVal rawBytes() As Byte)
            MyBase.New()
            Me.Bytes = rawBytes
            If Not (((MDBOpenFlags() And PR_PROFILE_OPEN_FLAGS.Public) <> 0 OrElse
                    (MDBTypeGuid() = Guids.UID_StorePublic)
                    )) Then Throw New FormatException("The EntryID bytes provided do not represent a public folder EntryID")
        End Sub

        Sub New(ByVal SmtpAddress$, ByVal MailboxDN As String, ByVal StoreFlags As PR_PROFILE_OPEN_FLAGS)
            ' The SMTP address doubles as the server short name.
            Me.New(SmtpAddress, SmtpAddress, MailboxDN, StoreFlags)
        End Sub

        ''' <summary>
        ''' Runs the parameterless MailboxStoreEntryIDv3 constructor first, then writes the DLL name
        ''' before the GUID because the GUID's offset depends on it.
        ''' </summary>
        Sub New(ByVal SmtpAddress As String, ByVal ExchangeServerName As String, ByVal MailboxDN As String, ByVal StoreFlags As PR_PROFILE_OPEN_FLAGS)
            DLLFileName = "EMSMDB.DLL"
            ProviderGUID = New Guid("10BBA138-E505-1A10-A1BB-08002B2A56C2")
            MDBTypeGuid = New Guid("1002831C-66AA-CD11-9BC8-00AA002FC45A") ' Guids.UID_StorePublic

            If (StoreFlags And PR_PROFILE_OPEN_FLAGS.Public) = 0 Then _
                StoreFlags = StoreFlags Or PR_PROFILE_OPEN_FLAGS.Public

            'ex: "/o=ExampleOrgName/ou=Root First Administrative Group/cn=Mailbox Store (Server-Name)" 
            If MailboxDN.EndsWith("Microsoft Private MDB") Then
                MailboxDN = MailboxDN.Substring(0, MailboxDN.LastIndexOf("/"))
            End If
            If MailboxDN.EndsWith("Microsoft Public MDB") Then
                MailboxDN = MailboxDN.Substring(0, MailboxDN.LastIndexOf("/"))
            End If

            MDBOpenFlags = StoreFlags
            ServerShortName = ExchangeServerName
            MailboxX500 = MailboxDN
            ' Same order as the mailbox v3 constructor: short name and DN fix V3Offset before the
            ' token, the version and finally the SMTP address.
            V3MagicToken = V3MagicTokenConst
            V3Version = 2

            ' Set SMTP AFTER having set MailboxDN and then V3Version since the increase of size
            ' of those bytes partially overwrites the Smtp address bytes
            Me.SmtpAddress = SmtpAddress
        End Sub
#End Region

    End Class
End Namespace
