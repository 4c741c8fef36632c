Imports MapiNET.Flags
Imports MapiNET.MapiGuids

Namespace MapiNET.EIDs

    ''' <summary>
    ''' The base of every entry ID: 4 flag bytes (two used) and the 16-byte provider GUID; the
    ''' subclasses read and write what follows, from EndOfBaseOffset on.
    ''' </summary>
    Public Class EntryID
        Public Const EndOfBaseOffset As Integer = 20
        Private _bytes As Byte() = New Byte(EndOfBaseOffset - 1) {}

        Public Sub New()
        End Sub

        Public Sub New(ByVal bytes As Byte())
            _bytes = bytes
        End Sub

        Public Sub New(ByVal base As EntryID)
            _bytes = base.ToArray
        End Sub

        Public Property Bytes As Byte()
            Get
                Return _bytes
            End Get
            Set(ByVal value As Byte())
                _bytes = value
            End Set
        End Property

        Public ReadOnly Property Length As Integer
            Get
                Return _bytes.Length
            End Get
        End Property

        Public Property Flags1 As EntryIDFlags1
            Get
                Return CType(_bytes(0), EntryIDFlags1)
            End Get
            Set(ByVal value As EntryIDFlags1)
                _bytes(0) = CByte(value)
            End Set
        End Property

        Public Property ProviderGUID As Guid
            Get
                Return New Guid(_bytes.Skip(4).Take(16).ToArray)
            End Get
            Set(ByVal value As Guid)
                Buffer.BlockCopy(value.ToByteArray, 0, _bytes, 4, 16)
            End Set
        End Property

        Public Function ToArray() As Byte()
            Return CType(_bytes.Clone, Byte())
        End Function

        ''' <summary>A copy of the same class with its own bytes.</summary>
        Public Function Clone() As EntryID
            Dim copy = DirectCast(MemberwiseClone(), EntryID)
            copy._bytes = ToArray()
            Return copy
        End Function

        Public Overrides Function ToString() As String
            Return BitConverter.ToString(_bytes).Replace("-", "")
        End Function

        ''' <summary>The base of an entry ID (flags and provider) followed by the given data.</summary>
        Public Shared Function Create(ByVal flags1 As EntryIDFlags1, ByVal flags2 As EntryIDFlags2, ByVal provider As Guid, ByVal data As Byte()) As List(Of Byte)
            Dim result As New List(Of Byte) From {CByte(flags1), CByte(flags2), 0, 0}
            result.AddRange(provider.ToByteArray)
            If data IsNot Nothing Then result.AddRange(data)
            Return result
        End Function

        Public Shared Function HexToBytes(ByVal hex As String) As Byte()
            hex = hex.Replace("-", "").Replace(" ", "")
            Dim result(hex.Length \ 2 - 1) As Byte
            For i = 0 To result.Length - 1
                result(i) = Convert.ToByte(hex.Substring(i * 2, 2), 16)
            Next
            Return result
        End Function

        Public Shared Function FromHexString(ByVal hex As String) As Byte()
            Return HexToBytes(hex)
        End Function

        Private Shared ReadOnly AddressBookProvider As New Guid("C840A7DC-42C0-1A10-B4B9-08002B2FE182")
        Private Shared ReadOnly OneOffProvider As New Guid("A41F2B81-A3BE-1910-9D6E-00DD010F5402")

        ''' <summary>The entry ID of these bytes, as the class its provider and form tell: error,
        ''' short-term, address book, one-off, store, Exchange folder or message, else plain.</summary>
        Public Shared Function FromBytes(ByVal bytes As Byte()) As EntryID
            Dim plain As New EntryID(bytes)
            Dim result As EntryID
            If bytes.Length < EndOfBaseOffset Then
                Return plain
            ElseIf plain.ProviderGUID = Guids.UID_EntryIDError Then
                Return New EntryIDError(plain)
            ElseIf (bytes(0) And &H80) <> 0 Then
                Return New ShortTermEntryID(plain)
            ElseIf plain.ProviderGUID = AddressBookProvider Then
                result = New AddressBookEntryID()
            ElseIf plain.ProviderGUID = OneOffProvider Then
                result = New OneOffAddressEntryID()
            ElseIf plain.ProviderGUID = Guids.UID_WrappedStoreProvider Then
                result = New MailboxStoreEntryID()
            ElseIf bytes.Length = 46 Then
                result = New ExchangeFolderEntryID()
            ElseIf bytes.Length = 70 OrElse bytes.Length = 68 Then
                result = New ExchangeMessageEntryID()
            Else
                Return plain
            End If
            result.Bytes = bytes
            Return result
        End Function

        Public Shared Widening Operator CType(ByVal hex As String) As EntryID
            Return FromBytes(HexToBytes(hex))
        End Operator

        Public Shared Widening Operator CType(ByVal bytes As Byte()) As EntryID
            Return FromBytes(bytes)
        End Operator
    End Class

End Namespace

Namespace MapiNET.MapiGuids

    ''' <summary>The provider GUIDs that tell what an entry ID names.</summary>
    Public Class Guids
        Public Shared ReadOnly UID_StorePrivate As New Guid("C0A19454-7F29-1B10-A587-08002B2A2517")
        Public Shared ReadOnly UID_StorePublic As New Guid("70FAB278-F7AF-CD11-9BC8-00AA002FC45A")
        Public Shared ReadOnly UID_StorePersonal As New Guid("4154494E-BFF9-01B8-00AA-0037D96E0000")
        Public Shared ReadOnly UID_WrappedStoreProvider As New Guid("10BBA138-E505-1A10-A1BB-08002B2A56C2")
        Public Shared ReadOnly UID_EntryIDError As New Guid("FFFFFFFF-FFFF-FFFF-FFFF-FFFFFFFFFFFF")
    End Class

End Namespace

Namespace MapiNET.Flags

    ''' <summary>How a mailbox store is opened (PR_PROFILE_OPEN_FLAGS).</summary>
    <Flags()> Public Enum PR_PROFILE_OPEN_FLAGS As Integer
        None = 0
        TakeOwnership = 1
        [Public] = 2
        NoLocalDelivery = 4
        AlternateServer = &H100
    End Enum

End Namespace

Namespace MapiNET.EIDs

    ''' <summary>A source key: the database GUID and the 6-byte global counter of an item.</summary>
    Public Class PR_SOURCE_KEY
        Public Property DatabaseGuid As Guid
        Public Property GlobalCounter As Long

        Public Sub New(ByVal bytes As Byte())
            DatabaseGuid = New Guid(bytes.Take(16).ToArray)
            For i = 16 To 21
                GlobalCounter = (GlobalCounter << 8) Or bytes(i)
            Next
        End Sub

        Public Sub New(ByVal databaseGuid As Guid, ByVal globalCounter As Long)
            Me.DatabaseGuid = databaseGuid : Me.GlobalCounter = globalCounter
        End Sub
    End Class

End Namespace
