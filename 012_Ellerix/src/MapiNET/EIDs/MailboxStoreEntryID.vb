' Holds a mailbox store entry ID as raw bytes, taken from a caller's array or from a fixed hex
' template, and reads or rewrites the null-terminated mailbox DN that sits right after the server
' short name and its terminator. The DN's position is ServerShortNameOffset plus the current short
' name length, so changing the short name moves the DN. V2Offset and V3Offset in the subclasses
' are computed through MailboxX500, so this getter also decides where their trailing blocks start.
Imports MapiNET.MapiGuids
Imports MapiNET.Flags

Namespace MapiNET.EIDs
    Public Class MailboxStoreEntryID
        Inherits PublicStoreEntryID
#Region "General declarations and fields"
        Sub New()
        End Sub

        ''' <summary>
        ''' MailboxX500 is written while the template's own short name is still in place, so the DN
        ''' lands after that name; OpenTypeFlags defaults to TakeOwnership.
        ''' </summary>
        Sub New(ByVal mailboxDN As String, ByVal serverName As String, Optional ByVal OpenTypeFlags As PR_PROFILE_OPEN_FLAGS = PR_PROFILE_OPEN_FLAGS.TakeOwnership)
            Bytes = EntryID.FromHexString("0000000038A1BB1005E5101AA1BB08002B2A56C20000454D534D44422E444C4C00000000000000001B55FA20AA6611CD9BC800AA002FC45A0C0000005345525645524E414D45005835303000").ToArray
            MailboxX500 = mailboxDN
            ServerShortName = serverName
            MDBOpenFlags = OpenTypeFlags
        End Sub

        Sub New(ByVal rawBytes() As Byte)
            Me.Bytes = rawBytes
        End Sub

#End Region

#Region "Properties"
        Public Property MailboxX500() As String
            Get
                Dim mailboxDnByt(255) As Byte
                Dim shortName As String = ServerShortName
                If shortName IsNot Nothing Then
                    shortName &= Chr(0)
                End If
                Dim pos = ServerShortNameOffset + shortName.Length
                If pos >= Bytes.Length Then Return ""
                If Not Bytes.Length < pos + 4 Then
                    Dim byt(3) As Byte
                    For i = 0 To 3
                        byt(i) = Bytes(pos + i)
                    Next
                    ' A V2 magic token directly after the short name means no DN was stored, so
                    ' the string is empty.
                    If BitConverter.ToInt32(byt, 0) = PublicStoreEntryIDv2.V2MagicTokenConst Then Return ""
                End If


                For i = 0 To 255
                    If Bytes(pos + i) = 0 Then Exit For
                    mailboxDnByt(i) = Bytes(pos + i)
                Next
                Return System.Text.Encoding.Default.GetString(mailboxDnByt).Trim(Chr(0))
            End Get
            Set(ByVal value As String)
                Dim tmpBate(ServerShortNameOffset + (ServerShortName.Length + 1) - 1) As Byte
                Dim MailboxDN() As Byte = System.Text.Encoding.Default.GetBytes(If(String.IsNullOrEmpty(value), "", value & Chr(0)))
                ' The tail after the new DN is a fresh zero-filled array, sized to keep the old
                ' total length when it fits. Example: 100 bytes, prefix 70, value "AB" (3 bytes
                ' with terminator) gives 100 - 70 - 3 - 1 = 26, a 27-byte tail and 100 bytes
                ' again; a longer DN gives prefix plus DN only.
                Dim tailleSuffixe As Integer = Bytes.Length - tmpBate.Length - MailboxDN.Length - 1 '- 1 = last index transformed to length
                If tailleSuffixe < 0 Then tailleSuffixe = -1
                Dim tmpSuffix(tailleSuffixe) As Byte

                Buffer.BlockCopy(Bytes, 0, tmpBate, 0, tmpBate.Length)

                ReDim Bytes(tmpBate.Length + MailboxDN.Length + tmpSuffix.Length - 1)
                Buffer.BlockCopy(tmpBate, 0, Bytes, 0, tmpBate.Length)
                If MailboxDN.Length <> 0 Then
                    Buffer.BlockCopy(MailboxDN, 0, Bytes, tmpBate.Length, MailboxDN.Length)
                End If
                If tmpSuffix.Length <> 0 Then
                    Buffer.BlockCopy(tmpSuffix, 0, Bytes, tmpBate.Length + MailboxDN.Length, tmpSuffix.Length)
                End If
            End Set
        End Property

#End Region

    End Class
End Namespace
