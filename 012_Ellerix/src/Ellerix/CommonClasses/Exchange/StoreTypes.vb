Namespace Ellerix.CommonClasses.Exchange

    ''' <summary>A flag value with the name its enum gives it.</summary>
    Public Structure FlagItem
        Public Name As String
        Public Value As Integer
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Structure

    ''' <summary>The store and root-folder properties that hold the entry IDs of well-known folders.</summary>
    Public Enum EntryIDTags As Long
        PR_IPM_SUBTREE_ENTRYID = &H35E00102
        PR_IPM_OUTBOX_ENTRYID = &H35E20102
        PR_IPM_WASTEBASKET_ENTRYID = &H35E30102
        PR_IPM_SENTMAIL_ENTRYID = &H35E40102
        PR_VIEWS_ENTRYID = &H35E50102
        PR_COMMON_VIEWS_ENTRYID = &H35E60102
        PR_FINDER_ENTRYID = &H35E70102
        PR_IPM_APPOINTMENT_ENTRYID = &H36D00102
        PR_IPM_CONTACT_ENTRYID = &H36D10102
        PR_IPM_JOURNAL_ENTRYID = &H36D20102
        PR_IPM_NOTE_ENTRYID = &H36D30102
        PR_IPM_TASK_ENTRYID = &H36D40102
        PR_REM_ONLINE_ENTRYID = &H36D50102
        PR_IPM_DRAFTS_ENTRYID = &H36D70102
        PR_ADDITIONAL_REN_ENTRYIDS = &H36D81102
        PR_IPM_FAVORITES_ENTRYID = &H66300102
        PR_IPM_DAF_ENTRYID = &H36EE0102
        PR_SCHEDULE_FOLDER_ENTRYID = &H661E0102
        PR_MAILBOX_OWNER_ENTRYID = &H661B0102
    End Enum

    ''' <summary>One data element of a PR_ADDITIONAL_REN_ENTRYIDS_EX block (an entry ID element).</summary>
    Public Class AdditionalRenIDsElement
        Public ElementID As UShort = 1
        Public EntryID As MAPI33.ENTRYID
    End Class

    ''' <summary>One block of PR_ADDITIONAL_REN_ENTRYIDS_EX: the folder it names and its elements.</summary>
    Public Class AdditionalRenID
        Public FolderID As UShort
        Public ReadOnly Elements As New List(Of AdditionalRenIDsElement)
    End Class

    ''' <summary>
    ''' The PR_ADDITIONAL_REN_ENTRYIDS_EX value: blocks of (folder ID, size, elements of (element ID,
    ''' size, entry ID)), closed by a zero folder ID.
    ''' </summary>
    Public Class AdditionalrenIDsEx
        Inherits List(Of AdditionalRenID)

        Public Shared Function FromStream(ByVal stream As IO.Stream) As AdditionalrenIDsEx
            Dim result As New AdditionalrenIDsEx
            Dim reader As New IO.BinaryReader(stream)
            While stream.Position + 4 <= stream.Length
                Dim id = reader.ReadUInt16
                Dim size = reader.ReadUInt16
                If id = 0 Then Exit While
                Dim block As New AdditionalRenID With {.FolderID = id}
                Dim endAt = stream.Position + size
                While stream.Position + 4 <= endAt
                    Dim elementID = reader.ReadUInt16
                    Dim elementSize = reader.ReadUInt16
                    Dim data = reader.ReadBytes(elementSize)
                    If elementID = 0 Then Exit While
                    block.Elements.Add(New AdditionalRenIDsElement With {.ElementID = elementID, .EntryID = MAPI33.ENTRYID.Create(data)})
                End While
                stream.Position = endAt
                result.Add(block)
            End While
            Return result
        End Function

        Public Function ToBytes() As Byte()
            Dim ms As New IO.MemoryStream
            Dim w As New IO.BinaryWriter(ms)
            For Each block In Me
                Dim size = block.Elements.Sum(Function(e) 4 + e.EntryID.Length) + 4
                w.Write(block.FolderID)
                w.Write(CUShort(size))
                For Each e In block.Elements
                    w.Write(e.ElementID)
                    w.Write(CUShort(e.EntryID.Length))
                    w.Write(e.EntryID.ab)
                Next
                w.Write(0US) : w.Write(0US)
            Next
            w.Write(0US) : w.Write(0US)
            Return ms.ToArray
        End Function
    End Class

    ''' <summary>
    ''' A wrapped Exchange mailbox store entry ID: after the emsmdb.dll name come the wrapped flags,
    ''' the wrapped provider, the wrapped type, the server short name and the mailbox DN.
    ''' </summary>
    Public Class MailboxEntryID
        Inherits MapiEntryID
        Protected Const WrappedTypeOffset As Integer = 56

        Public Sub New(ByVal bytes As Byte())
            MyBase.New(bytes)
        End Sub

        Public ReadOnly Property WrappedType As Integer
            Get
                Return BitConverter.ToInt32(Bytes, WrappedTypeOffset)
            End Get
        End Property

        Protected Overridable ReadOnly Property ServerNameOffset As Integer
            Get
                Return WrappedTypeOffset + 4
            End Get
        End Property

        Private Function AnsiAt(ByVal offset As Integer) As String
            Dim b = Bytes, e = offset
            While e < b.Length AndAlso b(e) <> 0 : e += 1 : End While
            Return System.Text.Encoding.ASCII.GetString(b, offset, e - offset)
        End Function

        Public ReadOnly Property ServerShortName As String
            Get
                Return AnsiAt(ServerNameOffset)
            End Get
        End Property

        Public ReadOnly Property MailboxDN As String
            Get
                Return AnsiAt(ServerNameOffset + ServerShortName.Length + 1)
            End Get
        End Property

        Public Shared Widening Operator CType(ByVal value As String) As MailboxEntryID
            Return New MailboxEntryID(MAPI33.ENTRYID.Create(value).ab)
        End Operator
    End Class

    ''' <summary>The version 3 form, marked by its magic number, with the SMTP address after the DN.</summary>
    Public Class MailboxEntryIDv3
        Inherits MailboxEntryID
        Public Const V3MagicToken As Integer = &HF43246E9

        Public Sub New(ByVal bytes As Byte())
            MyBase.New(bytes)
        End Sub
    End Class

    ''' <summary>Filters the messages of a MessagesClass by a string property.</summary>
    Public Class CollectionFilter
        Public Enum StringCompareTypes
            EqualTo
            Contains
            StartsWith
        End Enum
        <Flags()> Public Enum StringCompareModifiers
            None = 0
            IgnoreCase = &H10000
            Loose = &H40000
        End Enum

        Private _restriction As MAPI33.MapiRestrictions.Restriction

        ''' <summary>The restriction the contents table is read with (Nothing: no filter).</summary>
        Public Property Restriction As MAPI33.MapiRestrictions.Restriction
            Get
                Return _restriction
            End Get
            Set(ByVal value As MAPI33.MapiRestrictions.Restriction)
                _restriction = value
            End Set
        End Property

        Public Sub StringPropertyIs(ByVal Prop As MAPI33.Tags, ByVal CompareType As StringCompareTypes, ByVal Modifiers As StringCompareModifiers, ByVal Value As String)
            Dim fuzzy = CType(CompareType, MAPI33.MapiRestrictions.Content.TYPES) Or CType(Modifiers, MAPI33.MapiRestrictions.Content.TYPES)
            _restriction = New MAPI33.MapiRestrictions.Content(fuzzy, Prop, MAPI33.MapiTypes.Value.Create(Prop, Value))
        End Sub
    End Class

    ''' <summary>The members of a distribution list, as address entries.</summary>
    Public Class MembersClass
        Inherits List(Of AddressEntryClass)
        Public Sub New(ByVal Members As MAPI33.ENTRYID(), ByVal MapiSession As Session)
            If Members Is Nothing Then Return
            For Each eid In Members
                Add(MapiSession.GetAddressEntry(eid, False))
            Next
        End Sub
    End Class

End Namespace
