' Builds and parses a version-2 store entry ID for public folders, which appends a block after the
' mailbox DN: magic token, size, version, ServerDN offset and ServerFQDN offset, four bytes each,
' then ServerDN in the default encoding and ServerFQDN in UTF-16. All positions hang off V2Offset,
' which is recomputed on each access from ServerShortName and MailboxX500. Each string setter
' rebuilds the whole tail from the 20-byte header, re-encodes the other string read from the old
' buffer, then rewrites V2Size and both offsets.
Imports MapiNET.MapiGuids
Imports MapiNET.Flags


Namespace MapiNET.EIDs
    Public Class PublicStoreEntryIDv2
        Inherits MailboxStoreEntryID
        Friend Shared V2MagicTokenConst As Integer = &HF32135D8
        Friend Shared V2MagicTokenString$ = "D83521F3"
#Region "General declarations and fields"

        Sub New()
            ReDim Bytes(46)
        End Sub


        Sub New(ByVal rawBytes() As Byte)
            MyBase.New()
            Me.Bytes = rawBytes
            ' Raw bytes are accepted only when they carry the Public open flag or the public store
            ' GUID; anything else raises FormatException.
            If Not (((MDBOpenFlags() And PR_PROFILE_OPEN_FLAGS.Public) <> 0 OrElse
                    (MDBTypeGuid() = Guids.UID_StorePublic)
                    )) Then Throw New FormatException("The EntryID bytes provided do not represent a public folder EntryID")
        End Sub

        Sub New(
            ByVal ServerDN As String,
            ByVal ExchangeServerName As String,
            ByVal ServerFQDN As String,
            ByVal StoreFlags As PR_PROFILE_OPEN_FLAGS)
            'initialize the minimum required size
            ReDim Bytes(46)
            ' The template supplies the starting fields; the steps below overwrite store type,
            ' flags, short name, both server strings and finally the token.
            bytes = EntryID.HexToBytes("0000000038A1BB1005E5101AA1BB08002B2A56C20000454D534D44422E444C4C00000000000000001002831C66AACD119BC800AA002FC45A0600000053455256455253484F52544E414D4500D83521F3160000000100000060000000630000002F2F002F002F0000000000")

            'ex: "/o=ExampleOrgName/ou=Root First Administrative Group/cn=Mailbox Store (Server-Name)" 
            MDBTypeGuid() = Guids.UID_StorePublic
            If (StoreFlags And PR_PROFILE_OPEN_FLAGS.Public) = 0 Then _
                StoreFlags = StoreFlags Or PR_PROFILE_OPEN_FLAGS.Public

            MDBOpenFlags = StoreFlags

            ' No mailbox DN is written here; MailboxX500 reads empty when the V2 token directly
            ' follows the short name, so V2Offset then points just past the short name's
            ' terminator.
            ServerShortName = ExchangeServerName

            Me.ServerDN = ServerDN
            Me.ServerFQDN = ServerFQDN

            V2MagicToken = V2MagicTokenConst
        End Sub

#End Region

#Region "V2 properties here"
        Protected ReadOnly Property V2Offset() As Integer
            Get
                Dim mailboxDN As String = MailboxX500
                If Not String.IsNullOrEmpty(mailboxDN) Then mailboxDN &= Chr(0)

                ' Same rule as V3Offset: end of short name, its terminator, then the DN plus
                ' terminator when present.
                Return ServerShortNameOffset + ServerShortName.Length + 1 + mailboxDN.Length
            End Get
        End Property

        Public Property V2MagicToken() As Integer
            Get
                ' No length check, so at least V2Offset + 4 bytes must exist.
                Return BitConverter.ToInt32(Bytes, V2Offset)
            End Get
            Set(ByVal value As Integer)
                ' A short buffer grows by four bytes, keeping existing content.
                If V2Offset + 4 > Bytes.Length Then
                    'we need to increase the size
                    Dim tmpBuff(Bytes.Length + 4 - 1) As Byte
                    Buffer.BlockCopy(Bytes, 0, tmpBuff, 0, Bytes.Length)
                    Bytes = tmpBuff
                End If
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0, Bytes, V2Offset, 4)
            End Set
        End Property

        Protected Property V2Size() As Integer
            Get
                ' V2Size counts from V2Offset through the end of the ServerFQDN bytes; neither
                ' this setter nor the two offset setters grow the buffer.
                Return BitConverter.ToInt32(Bytes, V2Offset + 4)
            End Get
            Set(ByVal value As Integer)
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0, Bytes, V2Offset + 4, 4)
            End Set
        End Property

        Protected Property V2Version() As Integer
            Get
                Return BitConverter.ToInt32(Bytes, V2Offset + 8)
            End Get
            Set(ByVal value As Integer)
                ' Grows by twelve bytes when the token, size and version fields do not all fit.
                If V2Offset + 4 + 4 + 4 > Bytes.Length Then
                    'we need to increase the size
                    Dim tmpBuff(Bytes.Length + 4 + 4 + 4 - 1) As Byte
                    Buffer.BlockCopy(Bytes, 0, tmpBuff, 0, Bytes.Length)
                    Bytes = tmpBuff
                End If
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0, Bytes, V2Offset + 8, 4)
            End Set
        End Property

        Protected Property ServerDNOffset() As Integer
            Get
                Return BitConverter.ToInt32(Bytes, V2Offset + 4 + 4 + 4)
            End Get
            Set(ByVal value As Integer)
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0, Bytes, V2Offset + 4 + 4 + 4, 4)
            End Set
        End Property

        Protected Property ServerFQDNOffset() As Integer
            Get
                ' Returns 0 when the 20-byte header is incomplete.
                If V2Offset + 4 + 4 + 4 + 4 + 4 > Bytes.Length Then Return 0
                Return BitConverter.ToInt32(Bytes, V2Offset + 4 + 4 + 4 + 4)
            End Get
            Set(ByVal value As Integer)
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0, Bytes, V2Offset + 4 + 4 + 4 + 4, 4)
            End Set
        End Property

        Public Property ServerDN() As String
            Get
                Dim arrByt() As Byte = Bytes.Skip(V2Offset + ServerDNOffset).Take(V2Size - ServerDNOffset).ToArray
                ' The DN's length is the gap between the two offsets; offsets 20 and 25 take five
                ' bytes, whose trailing zero is trimmed.
                Return Text.Encoding.Default.GetString(arrByt.Take(ServerFQDNOffset - ServerDNOffset).ToArray).Trim(vbNullChar.ToCharArray)
            End Get
            Set(ByVal value As String)
                'Note: the serverdn isn't unicode, only the 2nd string serverFQDN
                Dim oldArrByt() As Byte
                ReDim oldArrByt(V2Offset + 4 + 4 + 4 + 4 + 4 - 1) ' + 20
                Dim serverDNAsBytes() As Byte = Text.Encoding.Default.GetBytes(value & vbNullChar)
                ' The header copy is zero-padded when the buffer is shorter than V2Offset + 20.
                ' ServerFQDN is read from the old buffer before it is replaced; read afterwards it
                ' would see zeros.
                If oldArrByt.Length > Bytes.Length Then
                    Buffer.BlockCopy(Bytes, 0, oldArrByt, 0, Bytes.Length)
                Else
                    Buffer.BlockCopy(Bytes, 0, oldArrByt, 0, oldArrByt.Length)
                End If

                'we need to append the unicode string ServerFQDN 
                Dim serverFQDNAsUnicodeBytes() As Byte = Text.Encoding.Unicode.GetBytes(ServerFQDN & vbNullChar)
                'now build the new value for bytes :
                ReDim Bytes(oldArrByt.Length + serverDNAsBytes.Length + serverFQDNAsUnicodeBytes.Length - 1)
                Buffer.BlockCopy(oldArrByt, 0, Bytes, 0, oldArrByt.Length)
                Buffer.BlockCopy(serverDNAsBytes, 0, Bytes, oldArrByt.Length, serverDNAsBytes.Length)
                Buffer.BlockCopy(serverFQDNAsUnicodeBytes, 0, Bytes, oldArrByt.Length + serverDNAsBytes.Length, serverFQDNAsUnicodeBytes.Length)

                'fix up the offsets:
                V2Size = ((4 + 4 + 4 + 4 + 4) + serverDNAsBytes.Length + serverFQDNAsUnicodeBytes.Length)
                ' Example: "/o=X" gives 5 bytes and "h.d" re-encoded with one null gives 8, so
                ' V2Size = 20 + 5 + 8 = 33, ServerDNOffset = 20 and ServerFQDNOffset = 25.
                ServerDNOffset = 4 + 4 + 4 + 4 + 4
                ServerFQDNOffset = (4 + 4 + 4 + 4 + 4) + serverDNAsBytes.Length
            End Set
        End Property

        Public Property ServerFQDN() As String
            Get
                ' Fewer than five bytes from the string's start to the buffer end read as empty.
                If V2Offset + ServerFQDNOffset + 4 >= Bytes.Length Then Return ""
                Dim arrByt() As Byte = Bytes.Skip(V2Offset + ServerFQDNOffset).Take(V2Size - ServerFQDNOffset).ToArray
                If arrByt.Length = 0 Then Return ""
                Return Text.Encoding.Unicode.GetString(arrByt).Trim(vbNullChar.ToCharArray)
            End Get
            Set(ByVal value As String)
                'Note: the serverDN isn't unicode, only the 2nd string serverFQDN

                Dim oldArrByt() As Byte
                'WARNING: V2Offset must be first calculated
                ReDim oldArrByt(V2Offset + 4 + 4 + 4 + 4 + 4 - 1) ' + 20
                ' ServerDN is read before the buffer is replaced; unlike the ServerDN setter, this
                ' copy is not padded, so the buffer must already hold V2Offset + 20 bytes.
                Dim serverDNAsBytes() As Byte = Text.Encoding.Default.GetBytes(ServerDN & vbNullChar)
                Buffer.BlockCopy(Bytes, 0, oldArrByt, 0, oldArrByt.Length)

                'we need to append the unicode string ServerFQDN 
                Dim serverFQDNAsUnicodeBytes() As Byte = Text.Encoding.Unicode.GetBytes(value & vbNullChar & vbNullChar)
                'now build the new value for bytes :
                Bytes = New Byte(oldArrByt.Length + serverDNAsBytes.Length + serverFQDNAsUnicodeBytes.Length - 1) {}
                ' Here the FQDN ends in two null characters (four zero bytes), while the ServerDN
                ' setter re-encodes it with one (two zero bytes).
                Buffer.BlockCopy(oldArrByt, 0, Bytes, 0, oldArrByt.Length)
                Buffer.BlockCopy(serverDNAsBytes, 0, Bytes, oldArrByt.Length, serverDNAsBytes.Length)
                Buffer.BlockCopy(serverFQDNAsUnicodeBytes, 0, Bytes, oldArrByt.Length + serverDNAsBytes.Length, serverFQDNAsUnicodeBytes.Length)

                'fix up the offsets:
                V2Size = ((4 + 4 + 4 + 4 + 4) + serverDNAsBytes.Length + serverFQDNAsUnicodeBytes.Length)
                ServerDNOffset = 4 + 4 + 4 + 4 + 4
                ServerFQDNOffset = (4 + 4 + 4 + 4 + 4) + serverDNAsBytes.Length
            End Set
        End Property

#End Region

    End Class
End Namespace
