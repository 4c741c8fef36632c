' Builds and parses a version-3 mailbox store entry ID, which appends a block after the mailbox
' DN: a magic token, a size, a version and an SMTP offset, four bytes each, followed by the SMTP
' address in UTF-16. Every field position is measured from V3Offset, which is recomputed on each
' access from ServerShortName and MailboxX500, so those two must be written before any v3 field.
' The constructor writes flags, short name, DN, token and version, then SmtpAddress rebuilds the
' tail and sets V3Size and SmtpOffset.
Imports MapiNET.MapiGuids
Imports MapiNET.Flags

Namespace MapiNET.EIDs

    Public Class MailboxStoreEntryIDv3
        Inherits MailboxStoreEntryID
        Friend Shared V3MagicTokenConst As Integer = &HF43246E9
        Friend Shared V3MagicTokenString$ = "E94632F4"
#Region "General declarations and fields"

        Sub New()
        End Sub

        Sub New(ByVal rawBytes() As Byte)
            Me.Bytes = rawBytes
        End Sub

        Sub New(ByVal SmtpAddress As String, ByVal MailboxDN As String, ByVal StoreFlags As PR_PROFILE_OPEN_FLAGS, Optional ByVal PublicFolders As Boolean = False)
            ' The SMTP address also stands in for the server short name.
            Me.New(SmtpAddress, SmtpAddress, MailboxDN, StoreFlags, PublicFolders)
        End Sub

        Sub New(ByVal SmtpAddress As String, ByVal ExchangeServerName As String, ByVal MailboxDN As String, ByVal StoreFlags As PR_PROFILE_OPEN_FLAGS, Optional ByVal PublicFolders As Boolean = False)
            DLLFileName = "EMSMDB.DLL"
            ProviderGUID = New Guid("10BBA138-E505-1A10-A1BB-08002B2A56C2")
            If PublicFolders Then
                MDBTypeGuid = New Guid("1002831C-66AA-CD11-9BC8-00AA002FC45A") ' Guids.UID_StorePublic

                ' Public-folder stores always get the Public flag added.
                If (StoreFlags And PR_PROFILE_OPEN_FLAGS.Public) = 0 Then _
                    StoreFlags = StoreFlags Or PR_PROFILE_OPEN_FLAGS.Public
            Else
                MDBTypeGuid = New Guid("20FA551B-66AA-CD11-9BC8-00AA002FC45A") ' Guids.UID_StorePrivate
            End If

            'ex: "/o=ExampleOrgName/ou=Root First Administrative Group/cn=Mailbox Store (Server-Name)" 
            If MailboxDN.EndsWith("Microsoft Private MDB") Then
                ' Strips the last path segment when the DN ends in either MDB suffix, as the v2
                ' constructor does.
                MailboxDN = MailboxDN.Substring(0, MailboxDN.LastIndexOf("/"))
            End If
            If MailboxDN.EndsWith("Microsoft Public MDB") Then
                MailboxDN = MailboxDN.Substring(0, MailboxDN.LastIndexOf("/"))
            End If

            MDBOpenFlags = StoreFlags
            ServerShortName = ExchangeServerName
            MailboxX500 = MailboxDN
            V3MagicToken = V3MagicTokenConst
            V3Version = 2

            ' Set SMTP AFTER having set MailboxDN and then V3Version since the increase of size
            ' of those bytes partially overwrites the Smtp address bytes
            Me.SmtpAddress = SmtpAddress
        End Sub

#End Region

#Region "Properties here"

        Protected ReadOnly Property V3Offset() As Integer
            Get
                Dim mailboxDN As String = MailboxX500
                If Not String.IsNullOrEmpty(mailboxDN) Then mailboxDN &= Chr(0)
                ' Example: short name "SRV" and DN "/o=X" give ServerShortNameOffset + 3 + 1 + 5;
                ' an empty DN adds no terminator, so the block follows the short name's terminator
                ' directly.
                Return ServerShortNameOffset + ServerShortName.Length + 1 + mailboxDN.Length
            End Get
        End Property

        Protected Property SmtpOffset() As Integer
            Get
                ' Needs the full 16-byte header; a shorter buffer reads as offset 0. The stored
                ' offset is relative to V3Offset.
                If V3Offset + 4 + 4 + 4 + 4 > Bytes.Length Then Return 0
                Return BitConverter.ToInt32(Bytes, V3Offset + 4 + 4 + 4)
            End Get
            Set(ByVal value As Integer)
                If V3Offset + 4 + 4 + 4 + 4 + 1 > Bytes.Length Then
                    'we need to increase the size
                    Dim tmpBuff(V3Offset + 4 + 4 + 4 + 4 + 1 - 1) As Byte
                    Buffer.BlockCopy(Bytes, 0, tmpBuff, 0, Bytes.Length)
                    Bytes = tmpBuff
                End If
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0, Bytes, V3Offset + 4 + 4 + 4, 4)
            End Set
        End Property

        Public Property V3MagicToken() As Integer
            Get
                ' Returns 0 rather than reading past the end when fewer than four bytes follow
                ' V3Offset.
                If V3Offset + 4 > Bytes.Length Then Return 0
                Return BitConverter.ToInt32(Bytes, V3Offset)
            End Get
            Set(ByVal value As Integer)
                If V3Offset + 4 + 1 > Bytes.Length Then
                    'we need to increase the size
                    Dim tmpBuff(V3Offset + 4) As Byte
                    Buffer.BlockCopy(Bytes, 0, tmpBuff, 0, Bytes.Length)
                    Bytes = tmpBuff
                End If
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0, Bytes, V3Offset, 4)
            End Set
        End Property
        Protected Property V3Version() As Integer
            Get
                ' Unlike the token getter, this reads with no length check, so the buffer must
                ' hold at least V3Offset + 12 bytes.
                Return BitConverter.ToInt32(Bytes, V3Offset + 8)
            End Get
            Set(ByVal value As Integer)
                If V3Offset + 8 + 4 + 1 > Bytes.Length Then
                    'we need to increase the size
                    Dim tmpBuff(V3Offset + 12) As Byte
                    Buffer.BlockCopy(Bytes, 0, tmpBuff, 0, Bytes.Length)
                    Bytes = tmpBuff
                End If
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0, Bytes, V3Offset + 8, 4)
            End Set
        End Property

        ''' <summary>
        ''' V3Size counts bytes from V3Offset through the end of the SMTP string; its setter never
        ''' grows the buffer, so SmtpAddress sizes the buffer first.
        ''' </summary>
        Protected Property V3Size() As Integer
            Get
                Return BitConverter.ToInt32(Bytes, V3Offset + 4)
            End Get
            Set(ByVal value As Integer)
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0, Bytes, V3Offset + 4, 4)
            End Set
        End Property

        Public Property SmtpAddress() As String
            Get
                Dim arrByt() As Byte = Bytes.Skip(V3Offset + SmtpOffset).Take(V3Size - SmtpOffset).ToArray
                ' Two trailing zero bytes mark a UTF-16 string and anything else is decoded with
                ' the default encoding; the test needs at least two string bytes.
                If arrByt(arrByt.Length - 1) = 0 AndAlso arrByt(arrByt.Length - 2) = 0 Then
                    Return Text.Encoding.Unicode.GetString(Bytes, V3Offset + SmtpOffset, V3Size - SmtpOffset).Trim(vbNullChar.ToCharArray)
                Else
                    Return Text.Encoding.Default.GetString(Bytes, V3Offset + SmtpOffset, V3Size - SmtpOffset).Trim(vbNullChar.ToCharArray)
                End If
            End Get
            Set(ByVal value As String)
                ' The address plus two null characters in UTF-16 ends in four zero bytes.
                Dim byt() As Byte = Text.Encoding.Unicode.GetBytes(value & Chr(0) & Chr(0))
                'Make a copy of the original byte table... to preserve all the offsets before increasing the size
                Dim byt2(V3Offset + 4 + 4 + 4 + 4 - 1) As Byte
                ' The header copy is zero-padded when the buffer is shorter than V3Offset + 16;
                ' whatever followed the header is dropped and the string always starts at offset
                ' 16.
                If (byt2.Length > Bytes.Length) Then
                    Buffer.BlockCopy(Bytes, 0, byt2, 0, Bytes.Length)
                Else
                    Buffer.BlockCopy(Bytes, 0, byt2, 0, byt2.Length)
                End If
                'Now increase the byte table
                ReDim Bytes(byt2.Length + byt.Length - 1)
                Buffer.BlockCopy(byt2, 0, Bytes, 0, byt2.Length)
                Buffer.BlockCopy(byt, 0, Bytes, byt2.Length, byt.Length)
                V3Size = 16 + ((value.Length + 2) * 2)
                SmtpOffset = 16
            End Set
        End Property
#End Region

    End Class
End Namespace
