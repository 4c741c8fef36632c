' Parses and edits store entry IDs laid out as a version byte, a flag byte, a zero-terminated
' provider DLL name, a 16-byte store type GUID, four bytes of open flags and then a store resource
' name. StoreEntryID works out every later position from the DLL name currently in the buffer, so
' DLLFileName has to be written before the GUID or flags. PersonalStoreEntryID reads and replaces
' the file path that follows, as UTF-16 or with the default encoding depending on a flag set while
' the path offset is computed.
Imports MapiNET.MapiGuids
Imports MapiNET.Flags

Namespace MapiNET.EIDs
    '[MS-OXCDATA] 2.2.4.3 PR_STORE_ENTRYID
    Public Class StoreEntryID
        Inherits EntryID
#Region "General declarations and fields"
        Protected ReadOnly VersionOffset As Integer = EndOfBaseOffset
        Protected ReadOnly FlagOffset As Integer = VersionOffset + 1
        Protected ReadOnly DLLFileNameOffset As Integer = FlagOffset + 1
        ''' <summary>
        ''' Set only by StoreResourceNameOffset and never cleared, so it is meaningful only after
        ''' that offset has been computed.
        ''' </summary>
        Protected PSTUnicodeFilePath As Boolean

        Sub New()
            'set the minimum size required for this type
            ReDim Bytes(45)
        End Sub
#End Region

#Region "Public properties"
        Public Property version() As Byte
            Get
                Return Bytes(EndOfBaseOffset)
            End Get
            Set(ByVal value As Byte)
                Bytes(EndOfBaseOffset) = value
            End Set
        End Property

        Public Property Flag() As Byte
            Get
                Return Bytes(EndOfBaseOffset + 1)
            End Get
            Set(ByVal value As Byte)
                Bytes(EndOfBaseOffset + 1) = value
            End Set
        End Property

        Public Property DLLFileName() As String
            Get
                'this may occur when creating a new EntryID... EndPosition > bytes.length
                'usually when we haven't set the bytes => we are creating a new one
                If (Bytes Is Nothing OrElse Bytes.Length = 0) Then Return ""
                Dim sb As New System.Text.StringBuilder
                Dim len As Integer = 0
                Dim x As Integer = DLLFileNameOffset
                ' Stops at the first zero byte or after 18 characters, each byte mapped to one
                ' character.
                While Bytes(x) <> 0 AndAlso len < 18
                    sb.Append(Chr(Bytes(x)))
                    x += 1 : len += 1
                End While

                Return sb.ToString
            End Get
            Set(ByVal value As String)
                ' A zero terminator is written after the name, unless the name fills all 18
                ' bytes.
                Dim val() As Byte = System.Text.Encoding.Default.GetBytes(value)
                Dim str(17) As Byte
                ' The encoded name must be at most 18 bytes to fit the scratch buffer; bytes of an
                ' older, longer name past the new terminator stay in place. Example: "EMSMDB.DLL"
                ' writes 10 name bytes plus one zero.
                Buffer.BlockCopy(val, 0, str, 0, val.Length)
                Buffer.BlockCopy(str, 0, Bytes, DLLFileNameOffset, Math.Min(val.Length + 1, str.Length))
            End Set
        End Property

        Protected ReadOnly Property MdbTypeGuidOffset() As Integer
            Get
                ' The DLL name field is 14 bytes for mspst.dll (case ignored) and 18 bytes for any
                ' other name; each call re-reads DLLFileName from the buffer.
                If DLLFileName.Equals("mspst.dll", StringComparison.OrdinalIgnoreCase) Then
                    Return DLLFileNameOffset + 14
                Else
                    Return DLLFileNameOffset + 18
                End If
            End Get
        End Property

        Protected ReadOnly Property StoreResourceNameOffset() As Integer
            Get
                If DLLFileName.Equals("mspst.dll", StringComparison.OrdinalIgnoreCase) Then
                    Dim ofs As Integer = DLLFileNameOffset + 14 + 16
                    ' With mspst.dll the first two bytes after the GUID are tested: a zero sum
                    ' means a UTF-16 path starting two bytes later, otherwise a path in the
                    ' default encoding one byte later. Other DLLs skip 18 name, 16 GUID and 4 flag
                    ' bytes.
                    If CByte(Bytes(ofs) + Bytes(ofs + 1)) = 0 Then
                        PSTUnicodeFilePath = True
                        Return ofs + 2
                    Else
                        Return ofs + 1
                    End If
                Else
                    Return DLLFileNameOffset + 18 + 20
                End If
            End Get
        End Property

        Public Property MDBTypeGuid() As Guid
            Get
                Dim byt(15) As Byte
                ' A GUID that would end at or past the buffer's end reads as Guid.Empty.
                If MdbTypeGuidOffset() + 16 >= Bytes.Length Then Return Guid.Empty
                Buffer.BlockCopy(Bytes, MdbTypeGuidOffset(), byt, 0, 16)
                Return New Guid(byt)
            End Get
            Set(ByVal value As Guid)
                ' Grows the buffer to MdbTypeGuidOffset + 17 bytes when needed, keeping existing
                ' content.
                If MdbTypeGuidOffset() + 16 >= Bytes.Length Then
                    'we need to increase the size
                    Dim tmpBuff(MdbTypeGuidOffset() + 16) As Byte
                    Buffer.BlockCopy(Bytes, 0, tmpBuff, 0, Bytes.Length)
                    Bytes = tmpBuff
                End If
                Buffer.BlockCopy(value.ToByteArray, 0, Bytes, MdbTypeGuidOffset(), 16)
            End Set
        End Property

        Public Property MDBOpenFlags() As PR_PROFILE_OPEN_FLAGS
            Get
                Dim flagBytes(3) As Byte
                ' The four bytes right after the GUID are read as an unsigned integer in
                ' BitConverter's machine byte order.
                Buffer.BlockCopy(Me.Bytes, MdbTypeGuidOffset() + (16), flagBytes, 0, 4)
                Return CType(BitConverter.ToUInt32(flagBytes, 0), PR_PROFILE_OPEN_FLAGS)
            End Get
            Set(ByVal value As PR_PROFILE_OPEN_FLAGS)
                If MdbTypeGuidOffset() + (16) + 4 > Bytes.Length Then
                    'we need to increase the size
                    Dim tmpBuff(MdbTypeGuidOffset() + (16) + 4) As Byte
                    Buffer.BlockCopy(Me.Bytes, 0, tmpBuff, 0, Bytes.Length)
                    Me.Bytes = tmpBuff
                End If
                Buffer.BlockCopy(BitConverter.GetBytes(CUInt(value)), 0, Bytes, (MdbTypeGuidOffset() + 16), 4)
            End Set
        End Property

        Public ReadOnly Property MDBType() As EntryIDStoreType
            Get
                Select Case MDBTypeGuid
                    Case Guids.UID_StorePersonal
                        Return EntryIDStoreType.Secondary 'je pense que celui-là est plus adéquat... wrapped stores?
                    Case Guids.UID_StorePrivate
                        Return EntryIDStoreType.PrivateStore
                    Case Guids.UID_StorePublic
                        Return EntryIDStoreType.PublicFolderStore
                    Case Else
                        Return EntryIDStoreType.Unknown
                End Select
            End Get
        End Property
#End Region
    End Class

    Public Class PersonalStoreEntryID
        Inherits StoreEntryID
#Region "General declarations and fields"
        Sub New()
        End Sub
#End Region

#Region "Public properties"
        Protected ReadOnly Property PSTFileOffset() As Integer
            Get
                Return StoreResourceNameOffset()
            End Get
        End Property

        Public ReadOnly Property PSTFileInfo() As System.IO.FileInfo
            Get
                ' FileInfo's constructor throws on an empty path, which PSTFile returns when its
                ' offset lies outside the buffer.
                Return New IO.FileInfo(PSTFile)
            End Get
        End Property

        Public Property PSTFile() As String
            Get
                Dim sb As New System.Text.StringBuilder
                ' Computing the offset first also sets PSTUnicodeFilePath, which the branch below
                ' depends on.
                Dim i As Integer = Me.PSTFileOffset
                ' to take into account the 0x0 at the end, even with Ansi, we "skip" one char at the end
                If i < 0 OrElse i >= Me.Bytes.Length Then Return ""
                Dim endPos As Integer = i
                If PSTUnicodeFilePath Then
                    ' The UTF-16 scan advances two bytes at a time until a zero pair or the end;
                    ' the other scan stops at the first zero byte or the end.
                    While endPos + 1 < Me.Bytes.Length AndAlso (Me.Bytes(endPos) <> 0 OrElse Me.Bytes(endPos + 1) <> 0)
                        endPos += 2
                    End While
                    Return System.Text.Encoding.Unicode.GetString(Me.Bytes, i, endPos - i)
                Else
                    While endPos < Me.Bytes.Length AndAlso Me.Bytes(endPos) <> 0
                        endPos += 1
                    End While
                    Return System.Text.Encoding.Default.GetString(Me.Bytes, i, endPos - i)
                End If
            End Get
            Set(ByVal value As String)
                ' The new buffer keeps everything before the path, then the path, then a zero
                ' terminator of one byte, or two for UTF-16. Example: "C:\a.pst" (8 bytes) gives
                ' PSTFileOffset + 9 bytes; anything after the old path is dropped.
                Dim newBytes(PSTFileOffset + If(PSTUnicodeFilePath, value.Length * 2, System.Text.Encoding.Default.GetByteCount(value)) + If(PSTUnicodeFilePath, 1, 0)) As Byte
                Buffer.BlockCopy(Me.Bytes, 0, newBytes, 0, Me.PSTFileOffset)
                If PSTUnicodeFilePath Then
                    Buffer.BlockCopy(System.Text.Encoding.Unicode.GetBytes(value), 0, newBytes, Me.PSTFileOffset, (value.Length * 2))
                Else
                    Buffer.BlockCopy(System.Text.Encoding.Default.GetBytes(value), 0, newBytes, Me.PSTFileOffset, System.Text.Encoding.Default.GetByteCount(value))
                End If
                Me.Bytes = newBytes
            End Set
        End Property
#End Region
    End Class
End Namespace
