' Wraps the NT security descriptor held in a MAPI object's PR_NT_SECURITY_DESCRIPTOR binary
' property so that its DACL can be read and edited. The constructor splits the property value into
' a length-prefixed header and a RawSecurityDescriptor. All edits act on that descriptor in
' memory, and UpdateSecurityDescriptor or SaveChanges joins the header back on and writes the
' property. The AddPermission overloads turn role masks into allow/deny ACE pairs for items and
' folders, and OrderAces rebuilds the list into a fixed order, resolving SIDs through the native
' LookupAccountSid. Shared helpers map the rights enums to FileSystemRights.
Option Compare Text
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports System.IO
Imports MAPI33

Namespace Ellerix.CommonClasses.Exchange
''' <summary>
''' Its only constructor is Friend, so instances are created inside this assembly from a
''' PropertiesClass that already holds the descriptor property.
''' </summary>
Public NotInheritable Class NTSecurityDescriptor


    
    ''' <summary>
    ''' Receives the account kind that the native lookup writes through its last ByRef argument.
    ''' OrderAces acts only on User (1) and Group (2); every other value, and any lookup that fails,
    ''' sends the ACE to the unsorted tail of the rebuilt list.
    ''' </summary>
    Public Enum AccountType
        None = 0
        User = 1
        Group = 2
        Domain = 3
        [Alias] = 4
        BUILTIN = 5
        Administrators = 6
        WellknownGroup = 7
        DeletedAccount = 8
        Invalid = 9
        Unknown = 10
        Computer = 11
    End Enum
        ''' <summary>
        ''' Holds the bytes that come before the raw descriptor in the stored property value. Its
        ''' length is read from the first two bytes, and it is prepended unchanged every time the
        ''' descriptor is written back.
        ''' </summary>
        Private MapiSDHeader() As Byte
        ''' <summary>
        ''' Holds the working copy that every property and edit method acts on. Nothing reaches the
        ''' property object until UpdateSecurityDescriptor or SaveChanges runs.
        ''' </summary>
        Private _securityDescriptor As RawSecurityDescriptor
        Private isReadOnly As Boolean = False
        ''' <summary>
        ''' Holds a base64 form of a complete property value, header included, which Clear decodes
        ''' and writes straight to the property object.
        ''' </summary>
        Private BlankSD As String = "CAADAAAAAAABAASIEAEAACABAAAAAAAAFAAAAAIA/AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAECAAAAAAAFIAAAACACAAABBQAAAAAABRUAAAC8Ltq8vMRBrZYP4Z4BAgAA"
        ''' <summary>
        ''' Only the AddPermission and AddAceToDACL overloads set this flag. The DiscretionaryAcl,
        ''' Owner, Group and SystemAcl setters leave it alone, and so does saving.
        ''' </summary>
        Private _hasBeenModified As Boolean
        Private _dacl As RawAcl
        Private _flags As ControlFlags
        Private _group As SecurityIdentifier
        Private _owner As SecurityIdentifier
        Private _rmControl As Byte
        Private _sacl As RawAcl
        ''' <summary>
        ''' Points to the object the descriptor was read from; it is also the default write target
        ''' for UpdateSecurityDescriptor and Clear.
        ''' </summary>
        Private _thatPropObject As PropertiesClass

        ''' <summary>
        ''' Declares a Unicode P/Invoke with ByRef character counts for the name and domain buffers.
        ''' OrderAces calls it twice per SID: the first call learns the buffer sizes and the second
        ''' fills the buffers.
        ''' </summary>
        <DllImport("advapi32.dll", EntryPoint:="LookupAccountSidW", CharSet:=CharSet.Unicode, SetLastError:=True)> _
        Public Shared Function LookupAccountSid(ByVal systemName As String, ByVal sid As Byte(), ByVal name As StringBuilder, ByRef cbName As Integer, ByVal referencedDomainName As StringBuilder, ByRef cbRefDomName As Integer, ByRef sidNameUse As AccountType) As Boolean
        End Function

        ''' <summary>
        ''' Defines role masks for folder ACEs. Several roles share one value: None equals Reviewer;
        ''' Contributor, NonEditingAuthor, Author and Editor are equal; PublishingAuthor equals
        ''' PublishingEditor. A value therefore cannot be mapped back to a single role name.
        ''' </summary>
        <Flags()> _
        Enum FolderAccessRoles_E2K
            Zero = 0
            None = NTSecurityDescriptor.Ex2KRights.ListContents Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize
            Contributor = NTSecurityDescriptor.Ex2KRights.ListContents Or NTSecurityDescriptor.Ex2KRights.CreateItem Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize
            Reviewer = NTSecurityDescriptor.Ex2KRights.ListContents Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize
            NonEditingAuthor = NTSecurityDescriptor.Ex2KRights.ListContents Or NTSecurityDescriptor.Ex2KRights.CreateItem Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize
            Author = NTSecurityDescriptor.Ex2KRights.ListContents Or NTSecurityDescriptor.Ex2KRights.CreateItem Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize
            PublishingAuthor = NTSecurityDescriptor.Ex2KRights.ListContents Or NTSecurityDescriptor.Ex2KRights.CreateItem Or NTSecurityDescriptor.Ex2KRights.CreateContainer Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize
            Editor = NTSecurityDescriptor.Ex2KRights.ListContents Or NTSecurityDescriptor.Ex2KRights.CreateItem Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize
            PublishingEditor = NTSecurityDescriptor.Ex2KRights.ListContents Or NTSecurityDescriptor.Ex2KRights.CreateItem Or NTSecurityDescriptor.Ex2KRights.CreateContainer Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize
            Owner = NTSecurityDescriptor.Ex2KRights.ListContents Or NTSecurityDescriptor.Ex2KRights.CreateItem Or NTSecurityDescriptor.Ex2KRights.CreateContainer Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.WriteProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.WriteAttributes Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.Owner Or NTSecurityDescriptor.Ex2KRights.Contact Or NTSecurityDescriptor.Ex2KRights.Delete Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.WriteSD Or NTSecurityDescriptor.Ex2KRights.WriteOwner Or NTSecurityDescriptor.Ex2KRights.Synchronize
        End Enum

        ''' <summary>
        ''' Defines role masks for item ACEs. Zero, None and Contributor are all 0, Reviewer equals
        ''' Author, and Editor, PublishingEditor and Owner are identical. NonEditingAuthor adds
        ''' DeleteOwnItem to the Reviewer set, and PublishingAuthor adds WriteOwnProperty as well.
        ''' </summary>
        <Flags()> _
        Enum MessageAccessRoles_E2K
            Zero = 0
            None = 0
            Contributor = 0
            Reviewer = NTSecurityDescriptor.Ex2KRights.ReadBody Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize
            NonEditingAuthor = NTSecurityDescriptor.Ex2KRights.ReadBody Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.DeleteOwnItem Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize
            Author = NTSecurityDescriptor.Ex2KRights.ReadBody Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize
            PublishingAuthor = NTSecurityDescriptor.Ex2KRights.ReadBody Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.WriteOwnProperty Or NTSecurityDescriptor.Ex2KRights.DeleteOwnItem Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize
            Editor = NTSecurityDescriptor.Ex2KRights.ReadBody Or NTSecurityDescriptor.Ex2KRights.WriteBody Or NTSecurityDescriptor.Ex2KRights.AppendMsg Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.WriteProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.WriteAttributes Or NTSecurityDescriptor.Ex2KRights.WriteOwnProperty Or NTSecurityDescriptor.Ex2KRights.DeleteOwnItem Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.Delete Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.WriteSD Or NTSecurityDescriptor.Ex2KRights.WriteOwner Or NTSecurityDescriptor.Ex2KRights.Synchronize
            PublishingEditor = NTSecurityDescriptor.Ex2KRights.ReadBody Or NTSecurityDescriptor.Ex2KRights.WriteBody Or NTSecurityDescriptor.Ex2KRights.AppendMsg Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.WriteProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.WriteAttributes Or NTSecurityDescriptor.Ex2KRights.WriteOwnProperty Or NTSecurityDescriptor.Ex2KRights.DeleteOwnItem Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.Delete Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.WriteSD Or NTSecurityDescriptor.Ex2KRights.WriteOwner Or NTSecurityDescriptor.Ex2KRights.Synchronize
            Owner = NTSecurityDescriptor.Ex2KRights.ReadBody Or NTSecurityDescriptor.Ex2KRights.WriteBody Or NTSecurityDescriptor.Ex2KRights.AppendMsg Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.WriteProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.WriteAttributes Or NTSecurityDescriptor.Ex2KRights.WriteOwnProperty Or NTSecurityDescriptor.Ex2KRights.DeleteOwnItem Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.Delete Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.WriteSD Or NTSecurityDescriptor.Ex2KRights.WriteOwner Or NTSecurityDescriptor.Ex2KRights.Synchronize
        End Enum

        ''' <summary>
        ''' The low bits carry two names each: 1 is ReadBody and ListContents, 2 is WriteBody and
        ''' CreateItem, 4 is AppendMsg and CreateContainer. The meaning depends on whether the ACE
        ''' applies to items or to the folder. Delete, ReadControl, WriteSD, WriteOwner and
        ''' Synchronize sit at the standard Windows access-right bit positions.
        ''' </summary>
        <Flags()> _
        Public Enum Ex2KRights
            ReadBody = 1
            WriteBody = 2
            AppendMsg = 4
            Execute = 32
            WriteOwnProperty = 512
            DeleteOwnItem = 1024
            ListContents = 1
            CreateItem = 2
            CreateContainer = 4
            Reserved1 = 64
            Owner = 16384
            Contact = 32768
            ViewItem = 2048
            ReadProperty = 8
            WriteProperty = 16
            ReadAttributes = 128
            WriteAttributes = 256
            WriteSD = 262144
            Delete = 65536
            WriteOwner = 524288
            ReadControl = 131072
            Synchronize = 1048576
        End Enum

        ''' <summary>
        ''' Gives a composite Ex2KRights mask for each E55-style right. For example, ReadProperty is
        ''' the whole read set: 1+8+32+128+2048+131072+1048576 = 1181865.
        ''' </summary>
        <Flags()> _
        Public Enum Ex2KRightsAsE55
            CreateItem = 2
            CreateContainer = 4
            ReadProperty = NTSecurityDescriptor.Ex2KRights.ReadBody Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize
            WriteProperty = NTSecurityDescriptor.Ex2KRights.WriteBody Or NTSecurityDescriptor.Ex2KRights.AppendMsg Or NTSecurityDescriptor.Ex2KRights.Owner Or NTSecurityDescriptor.Ex2KRights.WriteProperty Or NTSecurityDescriptor.Ex2KRights.WriteAttributes Or NTSecurityDescriptor.Ex2KRights.WriteSD Or NTSecurityDescriptor.Ex2KRights.Delete Or NTSecurityDescriptor.Ex2KRights.WriteOwner Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize
            WriteOwnProperty = NTSecurityDescriptor.Ex2KRights.WriteOwnProperty
            DeleteOwnItem = NTSecurityDescriptor.Ex2KRights.DeleteOwnItem
            ViewItem = NTSecurityDescriptor.Ex2KRights.ViewItem
            Owner = NTSecurityDescriptor.Ex2KRights.Owner Or NTSecurityDescriptor.Ex2KRights.WriteProperty Or NTSecurityDescriptor.Ex2KRights.WriteSD Or NTSecurityDescriptor.Ex2KRights.Delete Or NTSecurityDescriptor.Ex2KRights.WriteOwner Or NTSecurityDescriptor.Ex2KRights.WriteAttributes Or NTSecurityDescriptor.Ex2KRights.ViewItem
            Contact = NTSecurityDescriptor.Ex2KRights.Contact
            Delete = NTSecurityDescriptor.Ex2KRights.Delete
        End Enum

        ''' <summary>
        ''' Renames the Ex2KRightsAsE55 values with E55Rights member names. Here ReadAny is 1181865,
        ''' while E55Rights.ReadAny is 1, so the two enums must not be mixed.
        ''' </summary>
        <Flags()> _
        Public Enum Ex55RightsAsE2k
            ReadAny = NTSecurityDescriptor.Ex2KRightsAsE55.ReadProperty
            Create = NTSecurityDescriptor.Ex2KRightsAsE55.CreateItem
            EditOwned = NTSecurityDescriptor.Ex2KRightsAsE55.WriteOwnProperty
            DeleteOwned = NTSecurityDescriptor.Ex2KRightsAsE55.DeleteOwnItem
            EditAny = NTSecurityDescriptor.Ex2KRightsAsE55.WriteProperty
            DeleteAny = NTSecurityDescriptor.Ex2KRightsAsE55.Delete
            CreateSubfolder = NTSecurityDescriptor.Ex2KRightsAsE55.CreateContainer
            Owner = NTSecurityDescriptor.Ex2KRightsAsE55.Owner
            Contact = NTSecurityDescriptor.Ex2KRightsAsE55.Contact
            Visible = NTSecurityDescriptor.Ex2KRightsAsE55.ViewItem
        End Enum

        ''' <summary>
        ''' Each member is a single bit. These values are the input to the E55 AddPermission
        ''' overload and to both conversion functions.
        ''' </summary>
        <Flags()> _
        Public Enum E55Rights
            ReadAny = 1
            Create = 2
            EditOwned = 8
            DeleteOwned = 16
            EditAny = 32
            DeleteAny = 64
            CreateSubfolder = 128
            Owner = 256
            Contact = 512
            Visible = 1024
        End Enum

        ''' <summary>
        ''' Carries the pair of masks that AddPermission(E55Rights) needs. MessageRights feeds the
        ''' ObjectInherit|InheritOnly item ACEs, and FolderRights feeds the ContainerInherit folder
        ''' ACEs.
        ''' </summary>
        Public Structure E2KConvertedRights
            Dim MessageRights As Ex2KRights
            Dim FolderRights As Ex2KRights
        End Structure


        ''' <summary>
        ''' Reads the descriptor property once; only the parsed descriptor and the header are kept,
        ''' and later reads do not go back to the property object.
        ''' </summary>
        Friend Sub New(ByVal PropObject As PropertiesClass)
            Dim tmpbdata() As Byte
            ' Without the property there is nothing to parse, so construction fails with
            ' ArgumentNullException instead of producing an empty wrapper.
            If PropObject.PropertyExists(Tags.PR_NT_SECURITY_DESCRIPTOR) Then
                tmpbdata = PropObject(BinaryTags.PR_NT_SECURITY_DESCRIPTOR, 0)
                ' The first two bytes, read little-endian as Int16, give the header length, and
                ' the header includes those two bytes. For example, if they read 8, bytes 0 to 7
                ' become MapiSDHeader and the descriptor starts at offset 8.
                Dim sdlen As Integer = BitConverter.ToInt16(tmpbdata, 0)
                ReDim MapiSDHeader(sdlen - 1)
                Buffer.BlockCopy(tmpbdata, 0, MapiSDHeader, 0, sdlen)
            Else
                Throw New ArgumentNullException("Object does not contain a security descriptor")
            End If
            ' RawSecurityDescriptor parses from the given offset, so the header bytes are skipped.
            ' A malformed descriptor makes this constructor throw.
            _securityDescriptor = New RawSecurityDescriptor(tmpbdata, MapiSDHeader.Length)
            _thatPropObject = PropObject
        End Sub

        ReadOnly Property HasBeenModified() As Boolean
            Get
                Return _hasBeenModified
            End Get
        End Property

        ''' <summary>
        ''' Writes the decoded fixed blob directly to the property object and returns the result of
        ''' AddProperty. The in-memory descriptor, MapiSDHeader and the modified flag are not
        ''' touched, so a later SaveChanges writes the old in-memory descriptor over the blank one.
        ''' </summary>
        Public Function Clear() As Boolean
            Dim tmpbdata() As Byte = Convert.FromBase64String(BlankSD)
            Return _thatPropObject.AddProperty(tmpbdata, Tags.PR_NT_SECURITY_DESCRIPTOR)
        End Function

        ''' <summary>
        ''' Rebuilds the stored property value as header followed by descriptor. It writes to the
        ''' original object, or to OtherObjectToUpdate when one is given, and returns the result of
        ''' AddProperty. For example, an 8-byte header and a 100-byte descriptor give a 108-byte
        ''' array in which the descriptor starts at offset 8.
        ''' </summary>
        Public Function UpdateSecurityDescriptor(Optional ByVal OtherObjectToUpdate As PropertiesClass = Nothing) As Boolean
            Dim tmpbdata As Byte()
            ReDim tmpbdata(_securityDescriptor.BinaryLength + MapiSDHeader.Length - 1)
            ' The descriptor and header fill separate, non-overlapping ranges of the buffer, so
            ' the two copies can run in either order.
            _securityDescriptor.GetBinaryForm(tmpbdata, MapiSDHeader.Length)
            Buffer.BlockCopy(MapiSDHeader, 0, tmpbdata, 0, MapiSDHeader.Length)
            If OtherObjectToUpdate Is Nothing Then
                Return _thatPropObject.AddProperty(tmpbdata, Tags.PR_NT_SECURITY_DESCRIPTOR)
            Else
                Return OtherObjectToUpdate.AddProperty(tmpbdata, Tags.PR_NT_SECURITY_DESCRIPTOR)
            End If

        End Function

        ''' <summary>
        ''' Reports the control flags of the in-memory descriptor, which SetFlags can change before
        ''' saving.
        ''' </summary>
        ReadOnly Property ControlFlags() As ControlFlags
            Get
                Return _securityDescriptor.ControlFlags
            End Get
        End Property

        ''' <summary>
        ''' The getter returns the descriptor's own RawAcl. The setter never stores the caller's
        ''' list as given: it stores a reordered copy.
        ''' </summary>
        Property DiscretionaryAcl() As RawAcl
            Get
                Return _securityDescriptor.DiscretionaryAcl
            End Get
            Set(ByVal value As RawAcl)
                ' OrderAces hands back a new RawAcl through ByRef, so value is replaced by the
                ' rebuilt list, with inherited ACEs kept at the end, before it is assigned.
                OrderAces(value)
                _securityDescriptor.DiscretionaryAcl = value
            End Set
        End Property

        ''' <summary>
        ''' Replaces every ACE for the SID with up to four new ones: an allow and a deny for items,
        ''' and an allow and a deny for folders. It then reorders the DACL.
        ''' </summary>
        Public Sub AddPermission(ByVal SID As SecurityIdentifier, ByVal Rights As Ex2KRights)
            Dim i As Integer
            ' The loop runs backwards, so removing entry i never shifts an index the loop has yet
            ' to visit.
            For i = _securityDescriptor.DiscretionaryAcl.Count - 1 To 0 Step -1
                ' Every DACL entry must be a CommonAce, or DirectCast throws. The SID strings are
                ' compared with = under Option Compare Text. Entries carrying the Inherited flag
                ' are removed too, because the flags are not checked here.
                If DirectCast(_securityDescriptor.DiscretionaryAcl.Item(i), CommonAce).SecurityIdentifier.Value = SID.Value Then _securityDescriptor.DiscretionaryAcl.RemoveAce(i)
            Next
            Dim newACEs(3) As CommonAce
            ' Item ACEs (ObjectInherit, InheritOnly) take Rights without the folder-only Owner and
            ' Contact bits; folder ACEs (ContainerInherit) take Rights. Each allow is paired with a
            ' deny holding the rest of its right set, so rights not granted are denied explicitly.
            newACEs(0) = New CommonAce(AceFlags.ObjectInherit Or AceFlags.InheritOnly, AceQualifier.AccessAllowed, Rights And Not (Ex2KRights.Owner Or Ex2KRights.Contact), SID, False, Nothing)
            ' For Rights = ReadBody|ViewItem (2049), the item allow is 2049. The item deny is
            ' InvertMask(2049, False): the item set 2035647 XOR 2049 = 2033598.
            newACEs(1) = New CommonAce(AceFlags.ObjectInherit Or AceFlags.InheritOnly, AceQualifier.AccessDenied, InvertMask(Rights And Not (Ex2KRights.Owner Or Ex2KRights.Contact), False), SID, False, Nothing)
            newACEs(2) = New CommonAce(AceFlags.ContainerInherit, AceQualifier.AccessAllowed, Rights, SID, False, Nothing)
            ' For the same 2049, the folder deny is the folder set 2083263 XOR 2049 = 2081214.
            ' Owner and Contact stay in both folder masks.
            newACEs(3) = New CommonAce(AceFlags.ContainerInherit, AceQualifier.AccessDenied, InvertMask(Rights, True), SID, False, Nothing)
            For Each TempAce As CommonAce In newACEs
                ' Zero masks are skipped. For example, Rights equal to the whole folder set give a
                ' folder deny of 0, so no deny ACE is added for the folder.
                If (TempAce.AccessMask <> 0) Then _securityDescriptor.DiscretionaryAcl.InsertAce(_securityDescriptor.DiscretionaryAcl.Count, TempAce)
            Next
            ' VB passes the property ByRef with copy-back, so the rebuilt list from OrderAces is
            ' stored into the descriptor's DACL.
            OrderAces(_securityDescriptor.DiscretionaryAcl)
            _hasBeenModified = True
        End Sub

        ''' <summary>
        ''' Translates E55 rights into item and folder masks and builds four ACEs for the SID. It
        ''' replaces only those existing ACEs of the SID whose flags and qualifier match one of the
        ''' new four, then reorders the DACL.
        ''' </summary>
        Public Sub AddPermission(ByVal SID As SecurityIdentifier, ByVal Rights As E55Rights, Optional ByVal RemoveInheritedAces As Boolean = False)
            Dim newACEs(3) As CommonAce

            ' For Rights = ReadAny|Visible (1025), both MessageRights and FolderRights come out as
            ' 1181865, so this item allow is 1181865.
            newACEs(0) = New CommonAce(AceFlags.ObjectInherit Or AceFlags.InheritOnly, AceQualifier.AccessAllowed, E55RightsToE2kRights(Rights).MessageRights, SID, False, Nothing)
            ' EditAny puts Owner (16384) into MessageRights, and this line keeps it off the item
            ' allow.
            newACEs(0).AccessMask = newACEs(0).AccessMask And Not NTSecurityDescriptor.Ex2KRights.Owner
            newACEs(1) = New CommonAce(AceFlags.ObjectInherit Or AceFlags.InheritOnly, AceQualifier.AccessDenied, InvertMask(E55RightsToE2kRights(Rights).MessageRights, False), SID, False, Nothing)
            ' The item set in InvertMask lacks Owner, so XOR carries an Owner bit from
            ' MessageRights into the deny mask; this line clears it. For 1025 the item deny is
            ' 2035647 - 1181865 = 853782.
            newACEs(1).AccessMask = newACEs(1).AccessMask And Not NTSecurityDescriptor.Ex2KRights.Owner
            newACEs(2) = New CommonAce(AceFlags.ContainerInherit, AceQualifier.AccessAllowed, E55RightsToE2kRights(Rights).FolderRights, SID, False, Nothing)
            ' Every bit that E55RightsToE2kRights can put into FolderRights lies inside the folder
            ' set, so this deny is the exact complement. For 1025 it is 2083263 - 1181865 =
            ' 901398.
            newACEs(3) = New CommonAce(AceFlags.ContainerInherit, AceQualifier.AccessDenied, InvertMask(E55RightsToE2kRights(Rights).FolderRights, True), SID, False, Nothing)
            Dim i As Integer
            For i = _securityDescriptor.DiscretionaryAcl.Count - 1 To 0 Step -1
                ' Uses SecurityIdentifier.Equals rather than the string form. An inherited ACE
                ' carries the Inherited flag, so its flags never equal a new ACE's and it survives
                ' this loop.
                If (DirectCast(_securityDescriptor.DiscretionaryAcl.Item(i), CommonAce).SecurityIdentifier.Equals(SID)) Then
                    For Each TempACE As CommonAce In newACEs
                        If (DirectCast(_securityDescriptor.DiscretionaryAcl.Item(i), CommonAce).AceFlags = TempACE.AceFlags) AndAlso (DirectCast(_securityDescriptor.DiscretionaryAcl.Item(i), CommonAce).AceQualifier = TempACE.AceQualifier) Then
                            _securityDescriptor.DiscretionaryAcl.RemoveAce(i)
                            ' After a removal, index i no longer refers to the checked entry, so
                            ' the inner loop stops there.
                            Exit For
                        End If
                    Next
                End If
            Next
            For Each TempAce As CommonAce In newACEs
                ' All four are appended even when a mask is 0, unlike the Ex2KRights overload.
                _securityDescriptor.DiscretionaryAcl.InsertAce(_securityDescriptor.DiscretionaryAcl.Count, TempAce)
            Next
            ' With RemoveInheritedAces True, OrderAces leaves out every inherited ACE, for all
            ' SIDs, not only those of this SID.
            OrderAces(_securityDescriptor.DiscretionaryAcl, Not RemoveInheritedAces)
            _hasBeenModified = True
        End Sub

        ''' <summary>
        ''' Finds existing entries with the same SID, AceType and exact AceFlags; the access mask is
        ''' not part of the match. A zero mask removes the matches, a non-zero mask overwrites their
        ''' masks, and no match appends the ACE.
        ''' </summary>
        Public Sub AddAceToDACL(ByVal Ace As CommonAce)
            Dim AceAlreadyExists As Boolean = False
            Dim indexesToRemove As New List(Of Integer)
            Dim i As Integer
            For i = 0 To _securityDescriptor.DiscretionaryAcl.Count - 1
                If DirectCast(_securityDescriptor.DiscretionaryAcl(i), CommonAce).SecurityIdentifier.Equals(Ace.SecurityIdentifier) AndAlso (DirectCast(_securityDescriptor.DiscretionaryAcl(i), CommonAce).AceType = Ace.AceType) AndAlso (DirectCast(_securityDescriptor.DiscretionaryAcl(i), CommonAce).AceFlags = Ace.AceFlags) Then
                    If Ace.AccessMask = 0 Then
                        ' Inserting at the front keeps the list in descending order, so the
                        ' highest index is removed first and lower indices stay valid. For
                        ' example, matches at 2 and 5 give [5, 2].
                        indexesToRemove.Insert(0, i)
                    Else
                        ' Sets the mask on the object returned by the indexer for each match;
                        ' duplicates that share the key all take the new mask.
                        DirectCast(_securityDescriptor.DiscretionaryAcl(i), CommonAce).AccessMask = Ace.AccessMask
                    End If
                    AceAlreadyExists = True
                End If
            Next
            If indexesToRemove.Count <> 0 Then
                For Each indexToRemove As Integer In indexesToRemove
                    _securityDescriptor.DiscretionaryAcl.RemoveAce(indexToRemove)
                Next
            End If
            ' Only an append triggers reordering, with inherited ACEs kept. Updates and removals
            ' leave the order as it was. A zero-mask ACE with no match is appended as is.
            If Not AceAlreadyExists Then
                _securityDescriptor.DiscretionaryAcl.InsertAce(_securityDescriptor.DiscretionaryAcl.Count, Ace)
                OrderAces(_securityDescriptor.DiscretionaryAcl)
            End If
            _hasBeenModified = True
        End Sub


        ''' <summary>
        ''' Applies the single-ACE rules to each element in turn. Each element's scan sees the DACL
        ''' as left by the elements before it.
        ''' </summary>
        Public Sub AddAceToDACL(ByVal Aces As CommonAce())
            Dim AceAlreadyExists As Boolean = False
            For Each AceToAdd As CommonAce In Aces
                ' Set when this element matched at least one existing entry, whatever that entry's
                ' mask was.
                Dim AceWithSameAccessAndFlags As Boolean = False
                Dim indexesToRemove As New List(Of Integer)
                Dim i As Integer
                For i = 0 To _securityDescriptor.DiscretionaryAcl.Count - 1
                    If DirectCast(_securityDescriptor.DiscretionaryAcl(i), CommonAce).SecurityIdentifier.Equals(AceToAdd.SecurityIdentifier) AndAlso (DirectCast(_securityDescriptor.DiscretionaryAcl(i), CommonAce).AceType = AceToAdd.AceType) AndAlso (DirectCast(_securityDescriptor.DiscretionaryAcl(i), CommonAce).AceFlags = AceToAdd.AceFlags) Then
                        Dim tempAce As CommonAce = DirectCast(_securityDescriptor.DiscretionaryAcl(i), CommonAce)
                        AceWithSameAccessAndFlags = True
                        If AceToAdd.AccessMask = 0 Then
                            indexesToRemove.Insert(0, i)
                        Else
                            ' Only a differing mask is changed, and the changed ACE is assigned
                            ' back through the indexer.
                            If Not (tempAce.AccessMask = AceToAdd.AccessMask) Then
                                tempAce.AccessMask = AceToAdd.AccessMask
                                _securityDescriptor.DiscretionaryAcl(i) = tempAce
                                AceWithSameAccessAndFlags = True
                            End If
                        End If
                    End If
                Next
                If indexesToRemove.Count <> 0 Then
                    For Each indexToRemove As Integer In indexesToRemove
                        _securityDescriptor.DiscretionaryAcl.RemoveAce(indexToRemove)
                    Next
                End If
                ' AceAlreadyExists is set here, when an element found no match and was appended.
                If Not AceWithSameAccessAndFlags Then
                    AceAlreadyExists = True
                    _securityDescriptor.DiscretionaryAcl.InsertAce(_securityDescriptor.DiscretionaryAcl.Count, AceToAdd)

                End If
            Next
            ' Runs only if something was appended. It reorders with RestoreInheritedACEs False, so
            ' the rebuilt DACL then holds no inherited ACEs; if there were only updates or
            ' removals, the inherited entries and the order stay.
            If AceAlreadyExists Then
                OrderAces(_securityDescriptor.DiscretionaryAcl, False)

            End If
            ' Set even when nothing changed, for example for an empty array or masks that already
            ' matched.
            _hasBeenModified = True
        End Sub

        ''' <summary>
        ''' Rebuilds the list in a fixed order and hands a new RawAcl back through the ByRef
        ''' argument. Output order: user item pairs, user folder pairs, anonymous entries, group
        ''' folder allows then denies, Everyone folder entries, group item allows then denies,
        ''' Everyone item entries, other explicit entries, then inherited ACEs when RestoreInheritedACEs is True.
        ''' </summary>
        Private Sub OrderAces(ByRef ACL As RawAcl, Optional ByVal RestoreInheritedACEs As Boolean = True)
            ' Keyed by the SID string, with four slots per SID: 0 item allow, 1 item deny, 2
            ' folder allow, 3 folder deny. An ACE that lands in a filled slot replaces it, so the
            ' earlier one is dropped from the rebuilt list.
            Dim isUserMap As New Dictionary(Of String, CommonAce())
            ' Uses the same four-slot layout as isUserMap, but for SIDs that resolve as groups.
            Dim isGroupMap As New Dictionary(Of String, CommonAce())
            ' The user*Self* variables hold the anonymous SID's entries and the owner*Self*
            ' variables hold Everyone's, one ACE per slot, with later ones replacing earlier ones.
            Dim userSelfAce As CommonAce = Nothing
            Dim userSelfAceInheritOnly As CommonAce = Nothing
            Dim ownerSelfAce As CommonAce = Nothing
            Dim ownerSelfAceInheritOnly As CommonAce = Nothing
            Dim userDenySelfAce As CommonAce = Nothing
            Dim userDenySelfAceInheritOnly As CommonAce = Nothing
            Dim ownerDenySelfAce As CommonAce = Nothing
            Dim ownerDenySelfAceInheritOnly As CommonAce = Nothing

            ' Both lists keep the order in which entries were met, and that order is carried into
            ' the rebuilt list.
            Dim InheritedAces As New List(Of CommonAce)
            Dim OtherAces As New List(Of CommonAce)
            Dim newAcl As RawAcl
            ' The loop variable is typed CommonAce, so a DACL holding any other ACE type throws
            ' here.
            For Each TempAce As CommonAce In ACL
                ' The Inherited test comes first, so an inherited ACE is never put into a slot,
                ' whatever its SID or flags.
                If (TempAce.AceFlags And AceFlags.Inherited) = AceFlags.Inherited Then
                    InheritedAces.Add(TempAce)
                Else
                    If TempAce.SecurityIdentifier.IsWellKnown(WellKnownSidType.AnonymousSid) Then
                        If TempAce.AceQualifier = AceQualifier.AccessAllowed Then
                            ' The item test comes first, so an ACE carrying ObjectInherit,
                            ' InheritOnly and ContainerInherit lands in the item slot. An ACE
                            ' matching neither pattern is appended after the sorted entries.
                            If (TempAce.AceFlags And (AceFlags.ObjectInherit Or AceFlags.InheritOnly)) = (AceFlags.ObjectInherit Or AceFlags.InheritOnly) Then
                                userSelfAceInheritOnly = TempAce
                            Else
                                If (TempAce.AceFlags And AceFlags.ContainerInherit) = AceFlags.ContainerInherit Then
                                    userSelfAce = TempAce
                                Else
                                    OtherAces.Add(TempAce)
                                End If
                            End If
                        ElseIf TempAce.AceQualifier = AceQualifier.AccessDenied Then
                            If (TempAce.AceFlags And (AceFlags.ObjectInherit Or AceFlags.InheritOnly)) = (AceFlags.ObjectInherit Or AceFlags.InheritOnly) Then
                                userDenySelfAceInheritOnly = TempAce
                            Else
                                If (TempAce.AceFlags And AceFlags.ContainerInherit) = AceFlags.ContainerInherit Then
                                    userDenySelfAce = TempAce
                                Else
                                    OtherAces.Add(TempAce)
                                End If
                            End If

                        End If
                    ElseIf TempAce.SecurityIdentifier.IsWellKnown(WellKnownSidType.WorldSid) Then
                        ' Everyone's entries use the same flag tests as the anonymous branch but
                        ' fill the owner*Self* slots.
                        If TempAce.AceQualifier = AceQualifier.AccessAllowed Then
                            If (TempAce.AceFlags And (AceFlags.ObjectInherit Or AceFlags.InheritOnly)) = (AceFlags.ObjectInherit Or AceFlags.InheritOnly) Then
                                ownerSelfAceInheritOnly = TempAce
                            Else
                                If (TempAce.AceFlags And AceFlags.ContainerInherit) = AceFlags.ContainerInherit Then
                                    ownerSelfAce = TempAce
                                Else
                                    OtherAces.Add(TempAce)
                                End If
                            End If
                        ElseIf TempAce.AceQualifier = AceQualifier.AccessDenied Then
                            If (TempAce.AceFlags And (AceFlags.ObjectInherit Or AceFlags.InheritOnly)) = (AceFlags.ObjectInherit Or AceFlags.InheritOnly) Then
                                ownerDenySelfAceInheritOnly = TempAce
                            Else
                                If (TempAce.AceFlags And AceFlags.ContainerInherit) = AceFlags.ContainerInherit Then
                                    ownerDenySelfAce = TempAce
                                Else
                                    OtherAces.Add(TempAce)
                                End If
                            End If

                        End If

                    Else
                        ' The native call needs the SID in binary form; it is sized exactly by
                        ' BinaryLength.
                        Dim securityIDArray(TempAce.SecurityIdentifier.BinaryLength - 1) As Byte
                        TempAce.SecurityIdentifier.GetBinaryForm(securityIDArray, 0)
                        Dim Domain As New StringBuilder
                        Dim DLen As Integer = 0
                        Dim ReferencedDomain As New StringBuilder
                        Dim RDlen As Integer = 0
                        Dim accType As AccountType
                        Try
                            ' With zero-length buffers this call fails but writes the required
                            ' character counts into DLen and RDlen. Capacity then gets two
                            ' characters of margin above those counts.
                            LookupAccountSid("", securityIDArray, Domain, DLen, ReferencedDomain, RDlen, accType)
                            Domain.Capacity = (DLen + 2)
                            ReferencedDomain.Capacity = (RDlen + 2)
                            ' The second call does the real lookup with an empty system name. A
                            ' False result or any exception sends the ACE to OtherAces, as an
                            ' unresolvable SID does.
                            If LookupAccountSid("", securityIDArray, Domain, DLen, ReferencedDomain, RDlen, accType) Then
                                ' Only accounts resolved as User or Group are sorted into slots.
                                ' Any other account kind, and any SID this machine cannot resolve,
                                ' is kept after the sorted entries.
                                Select Case accType
                                    Case AccountType.User
                                        ' The slot array is created the first time this SID is
                                        ' seen, so a SID with only an item allow still has empty
                                        ' slots for the other three.
                                        If Not isUserMap.ContainsKey(TempAce.SecurityIdentifier.Value) Then isUserMap.Add(TempAce.SecurityIdentifier.Value, New CommonAce(3) {})
                                        If TempAce.AceQualifier = AceQualifier.AccessAllowed Then
                                            If (TempAce.AceFlags And (AceFlags.ObjectInherit Or AceFlags.InheritOnly)) = (AceFlags.ObjectInherit Or AceFlags.InheritOnly) Then
                                                isUserMap(TempAce.SecurityIdentifier.Value)(0) = TempAce
                                            Else
                                                If (TempAce.AceFlags And AceFlags.ContainerInherit) = AceFlags.ContainerInherit Then
                                                    isUserMap(TempAce.SecurityIdentifier.Value)(2) = TempAce
                                                Else
                                                    OtherAces.Add(TempAce)
                                                End If
                                            End If
                                        ElseIf TempAce.AceQualifier = AceQualifier.AccessDenied Then
                                            If (TempAce.AceFlags And (AceFlags.ObjectInherit Or AceFlags.InheritOnly)) = (AceFlags.ObjectInherit Or AceFlags.InheritOnly) Then
                                                isUserMap(TempAce.SecurityIdentifier.Value)(1) = TempAce
                                            Else
                                                If (TempAce.AceFlags And AceFlags.ContainerInherit) = AceFlags.ContainerInherit Then
                                                    isUserMap(TempAce.SecurityIdentifier.Value)(3) = TempAce
                                                Else
                                                    OtherAces.Add(TempAce)
                                                End If
                                            End If
                                        End If
                                    Case AccountType.Group
                                        If Not isGroupMap.ContainsKey(TempAce.SecurityIdentifier.Value) Then isGroupMap.Add(TempAce.SecurityIdentifier.Value, New CommonAce(3) {})
                                        If TempAce.AceQualifier = AceQualifier.AccessAllowed Then
                                            If (TempAce.AceFlags And (AceFlags.ObjectInherit Or AceFlags.InheritOnly)) = (AceFlags.ObjectInherit Or AceFlags.InheritOnly) Then
                                                isGroupMap(TempAce.SecurityIdentifier.Value)(0) = TempAce
                                            Else
                                                If (TempAce.AceFlags And AceFlags.ContainerInherit) = AceFlags.ContainerInherit Then
                                                    isGroupMap(TempAce.SecurityIdentifier.Value)(2) = TempAce
                                                Else
                                                    OtherAces.Add(TempAce)
                                                End If
                                            End If
                                        ElseIf TempAce.AceQualifier = AceQualifier.AccessDenied Then
                                            If (TempAce.AceFlags And (AceFlags.ObjectInherit Or AceFlags.InheritOnly)) = (AceFlags.ObjectInherit Or AceFlags.InheritOnly) Then
                                                isGroupMap(TempAce.SecurityIdentifier.Value)(1) = TempAce
                                            Else
                                                If (TempAce.AceFlags And AceFlags.ContainerInherit) = AceFlags.ContainerInherit Then
                                                    isGroupMap(TempAce.SecurityIdentifier.Value)(3) = TempAce
                                                Else
                                                    OtherAces.Add(TempAce)
                                                End If
                                            End If
                                        End If
                                    Case Else
                                        OtherAces.Add(TempAce)
                                End Select
                            Else
                                OtherAces.Add(TempAce)
                            End If
                        Catch ex As Exception
                            OtherAces.Add(TempAce)
                        End Try
                    End If
                End If
            Next
            ' Starts a fresh list with the old revision; the old count is only a capacity hint.
            newAcl = New RawAcl(ACL.Revision, ACL.Count)
            ' Emits the item allow and deny of every user first, then runs a second pass for
            ' folder entries. For example, users A and B give A-item, B-item, A-folder, B-folder,
            ' in the dictionary's enumeration order.
            For Each currentId As KeyValuePair(Of String, CommonAce()) In isUserMap
                If Not currentId.Value(0) Is Nothing Then newAcl.InsertAce(newAcl.Count, currentId.Value(0))
                If Not currentId.Value(1) Is Nothing Then newAcl.InsertAce(newAcl.Count, currentId.Value(1))
            Next
            For Each currentId As KeyValuePair(Of String, CommonAce()) In isUserMap
                If Not currentId.Value(2) Is Nothing Then newAcl.InsertAce(newAcl.Count, currentId.Value(2))
                If Not currentId.Value(3) Is Nothing Then newAcl.InsertAce(newAcl.Count, currentId.Value(3))
            Next
            ' The anonymous item pair comes before the anonymous folder pair, and both follow all
            ' user entries.
            If Not (userSelfAceInheritOnly Is Nothing) Then newAcl.InsertAce(newAcl.Count, userSelfAceInheritOnly)
            If Not userDenySelfAceInheritOnly Is Nothing Then newAcl.InsertAce(newAcl.Count, userDenySelfAceInheritOnly)
            If Not (userSelfAce Is Nothing) Then newAcl.InsertAce(newAcl.Count, userSelfAce)
            If Not userDenySelfAce Is Nothing Then newAcl.InsertAce(newAcl.Count, userDenySelfAce)

            ' Emits every group's folder allow before any group's folder deny.
            For Each currentId As KeyValuePair(Of String, CommonAce()) In isGroupMap
                If Not currentId.Value(2) Is Nothing Then newAcl.InsertAce(newAcl.Count, currentId.Value(2))
            Next
            For Each currentId As KeyValuePair(Of String, CommonAce()) In isGroupMap
                If Not currentId.Value(3) Is Nothing Then newAcl.InsertAce(newAcl.Count, currentId.Value(3))
            Next

            ' Everyone's folder pair sits between the group folder entries and the group item
            ' entries.
            If Not (ownerSelfAce Is Nothing) Then newAcl.InsertAce(newAcl.Count, ownerSelfAce)
            If Not ownerDenySelfAce Is Nothing Then newAcl.InsertAce(newAcl.Count, ownerDenySelfAce)

            ' Group item allows for all groups come first, then all group item denies, then
            ' Everyone's item pair.
            For Each currentId As KeyValuePair(Of String, CommonAce()) In isGroupMap
                If Not currentId.Value(0) Is Nothing Then newAcl.InsertAce(newAcl.Count, currentId.Value(0))
            Next
            For Each currentId As KeyValuePair(Of String, CommonAce()) In isGroupMap
                If Not currentId.Value(1) Is Nothing Then newAcl.InsertAce(newAcl.Count, currentId.Value(1))
            Next

            If Not (ownerSelfAceInheritOnly Is Nothing) Then newAcl.InsertAce(newAcl.Count, ownerSelfAceInheritOnly)
            If Not ownerDenySelfAceInheritOnly Is Nothing Then newAcl.InsertAce(newAcl.Count, ownerDenySelfAceInheritOnly)
            ' Unsorted explicit entries follow in the order they were met: other account kinds,
            ' unresolved SIDs and flag combinations matching neither test.
            For Each otherAce As CommonAce In OtherAces
                newAcl.InsertAce(newAcl.Count, otherAce)
            Next
            ' When this is False, inherited entries are not written, so they are gone from the
            ' DACL once the caller stores the result.
            If RestoreInheritedACEs Then
                For Each inheritedACE As CommonAce In InheritedAces
                    newAcl.InsertAce(newAcl.Count, inheritedACE)
                Next
            End If
            ' Only the caller's reference is replaced; the old RawAcl object is left as it was.
            ACL = newAcl
        End Sub


        ''' <summary>
        ''' Flips each bit of the item or folder right set with XOR. The folder set is 2083263 and
        ''' the item set is 2035647. For example, a folder mask 1181865 gives 901398, and 0 gives
        ''' the whole set. A bit outside the chosen set is not cleared; it ends up set in the
        ''' result.
        ''' </summary>
        Public Function InvertMask(ByVal MaskIn As Ex2KRights, ByVal MaskInIsFolderMask As Boolean) As Ex2KRights
            If MaskInIsFolderMask Then
                Return MaskIn Xor (NTSecurityDescriptor.Ex2KRights.ReadBody Or NTSecurityDescriptor.Ex2KRights.WriteBody Or NTSecurityDescriptor.Ex2KRights.AppendMsg Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.Owner Or NTSecurityDescriptor.Ex2KRights.Contact Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.WriteProperty Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.WriteAttributes Or NTSecurityDescriptor.Ex2KRights.WriteSD Or NTSecurityDescriptor.Ex2KRights.Delete Or NTSecurityDescriptor.Ex2KRights.WriteOwner Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize)
            Else
                ' The item set has WriteOwnProperty and DeleteOwnItem where the folder set has
                ' Owner and Contact.
                Return MaskIn Xor (NTSecurityDescriptor.Ex2KRights.ReadBody Or NTSecurityDescriptor.Ex2KRights.WriteBody Or NTSecurityDescriptor.Ex2KRights.AppendMsg Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.WriteOwnProperty Or NTSecurityDescriptor.Ex2KRights.DeleteOwnItem Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.WriteProperty Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.WriteAttributes Or NTSecurityDescriptor.Ex2KRights.WriteSD Or NTSecurityDescriptor.Ex2KRights.Delete Or NTSecurityDescriptor.Ex2KRights.WriteOwner Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize)
            End If
        End Function

        ''' <summary>
        ''' Builds the two Ex2KRights masks bit by bit from the E55 flags. EditOwned and DeleteOwned
        ''' affect only the message side, while Create, CreateSubfolder, Owner, Contact and Visible
        ''' affect only the folder side.
        ''' </summary>
        Public Shared Function E55RightsToE2kRights(ByVal Rights As E55Rights) As E2KConvertedRights
            ' A structure local starts with both masks at 0, so each test below only ORs bits in.
            Dim E2kRights As E2KConvertedRights
            If ((Rights And E55Rights.Contact) = E55Rights.Contact) Then E2kRights.FolderRights = E2kRights.FolderRights Or Ex2KRights.Contact
            ' Create sets folder bit 2, which is CreateItem, and CreateSubfolder sets bit 4, which
            ' is CreateContainer; both are written here under their message names.
            If ((Rights And E55Rights.Create) = E55Rights.Create) Then E2kRights.FolderRights = (E2kRights.FolderRights Or Ex2KRights.WriteBody)
            If ((Rights And E55Rights.CreateSubfolder) = E55Rights.CreateSubfolder) Then E2kRights.FolderRights = (E2kRights.FolderRights Or NTSecurityDescriptor.Ex2KRights.AppendMsg)
            If ((Rights And E55Rights.DeleteAny) = E55Rights.DeleteAny) Then E2kRights.FolderRights = (E2kRights.FolderRights Or Ex2KRights.Delete)

            If ((Rights And E55Rights.DeleteAny) = E55Rights.DeleteAny) Then E2kRights.MessageRights = E2kRights.MessageRights Or NTSecurityDescriptor.Ex2KRights.Delete
            If ((Rights And E55Rights.DeleteOwned) = E55Rights.DeleteOwned) Then E2kRights.MessageRights = E2kRights.MessageRights Or NTSecurityDescriptor.Ex2KRights.DeleteOwnItem
            If ((Rights And E55Rights.EditOwned) = E55Rights.EditOwned) Then E2kRights.MessageRights = E2kRights.MessageRights Or NTSecurityDescriptor.Ex2KRights.WriteOwnProperty
            ' The message side of EditAny includes Owner and WriteOwnProperty; AddPermission later
            ' strips Owner from the item ACEs.
            If ((Rights And E55Rights.EditAny) = E55Rights.EditAny) Then E2kRights.MessageRights = E2kRights.MessageRights Or (NTSecurityDescriptor.Ex2KRights.WriteBody Or NTSecurityDescriptor.Ex2KRights.AppendMsg Or NTSecurityDescriptor.Ex2KRights.Owner Or NTSecurityDescriptor.Ex2KRights.WriteProperty Or NTSecurityDescriptor.Ex2KRights.WriteAttributes Or NTSecurityDescriptor.Ex2KRights.WriteSD Or NTSecurityDescriptor.Ex2KRights.Delete Or NTSecurityDescriptor.Ex2KRights.WriteOwner Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize) Or NTSecurityDescriptor.Ex2KRights.WriteOwnProperty
            If ((Rights And E55Rights.ReadAny) = E55Rights.ReadAny) Then E2kRights.MessageRights = E2kRights.MessageRights Or (NTSecurityDescriptor.Ex2KRights.ReadBody Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize)


            ' The folder side of EditAny lacks WriteOwnProperty, so every folder bit stays inside
            ' the folder set used by InvertMask.
            If ((Rights And E55Rights.EditAny) = E55Rights.EditAny) Then E2kRights.FolderRights = E2kRights.FolderRights Or (NTSecurityDescriptor.Ex2KRights.WriteBody Or NTSecurityDescriptor.Ex2KRights.AppendMsg Or NTSecurityDescriptor.Ex2KRights.Owner Or NTSecurityDescriptor.Ex2KRights.WriteProperty Or NTSecurityDescriptor.Ex2KRights.WriteAttributes Or NTSecurityDescriptor.Ex2KRights.WriteSD Or NTSecurityDescriptor.Ex2KRights.Delete Or NTSecurityDescriptor.Ex2KRights.WriteOwner Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize)
            ' Owner adds rights for writing the descriptor and the owner, deleting and viewing,
            ' but no read rights.
            If ((Rights And E55Rights.Owner) = E55Rights.Owner) Then E2kRights.FolderRights = E2kRights.FolderRights Or NTSecurityDescriptor.Ex2KRights.Owner Or NTSecurityDescriptor.Ex2KRights.WriteProperty Or NTSecurityDescriptor.Ex2KRights.WriteSD Or NTSecurityDescriptor.Ex2KRights.Delete Or NTSecurityDescriptor.Ex2KRights.WriteOwner Or NTSecurityDescriptor.Ex2KRights.WriteAttributes Or NTSecurityDescriptor.Ex2KRights.ViewItem
            If ((Rights And E55Rights.ReadAny) = E55Rights.ReadAny) Then E2kRights.FolderRights = E2kRights.FolderRights Or (NTSecurityDescriptor.Ex2KRights.ReadBody Or NTSecurityDescriptor.Ex2KRights.Execute Or NTSecurityDescriptor.Ex2KRights.ViewItem Or NTSecurityDescriptor.Ex2KRights.ReadProperty Or NTSecurityDescriptor.Ex2KRights.ReadAttributes Or NTSecurityDescriptor.Ex2KRights.ReadControl Or NTSecurityDescriptor.Ex2KRights.Synchronize)
            ' For ReadAny|Visible (1025), ViewItem is already set by ReadAny, so FolderRights
            ' stays 1181865.
            If ((Rights And E55Rights.Visible) = E55Rights.Visible) Then E2kRights.FolderRights = E2kRights.FolderRights Or NTSecurityDescriptor.Ex2KRights.ViewItem

            ' Rights = 0 returns both masks as 0.
            Return E2kRights
        End Function

        ''' <summary>
        ''' Picks a base value from the first matching pattern in a cascade ordered from the widest
        ''' to the narrowest, then ORs in per-flag extras. Contact is never tested, so it has no
        ''' effect on the result.
        ''' </summary>
        Public Shared Function E55RightsToFileSystemRights(ByVal Rights As E55Rights) As FileSystemRights
            Dim result As FileSystemRights
            ' FullControl requires all nine flags other than Contact. Dropping only Owner falls
            ' through to the next branch.
            If ((Rights And (E55Rights.ReadAny Or E55Rights.Create Or E55Rights.EditOwned Or E55Rights.DeleteOwned Or E55Rights.EditAny Or E55Rights.DeleteAny Or E55Rights.CreateSubfolder Or E55Rights.Owner Or E55Rights.Visible)) = (E55Rights.ReadAny Or E55Rights.Create Or E55Rights.EditOwned Or E55Rights.DeleteOwned Or E55Rights.EditAny Or E55Rights.DeleteAny Or E55Rights.CreateSubfolder Or E55Rights.Owner Or E55Rights.Visible)) Then
                result = Security.AccessControl.FileSystemRights.FullControl
            ElseIf ((Rights And (E55Rights.ReadAny Or E55Rights.Create Or E55Rights.EditOwned Or E55Rights.DeleteOwned Or E55Rights.EditAny Or E55Rights.DeleteAny Or E55Rights.CreateSubfolder Or E55Rights.Visible)) = (E55Rights.ReadAny Or E55Rights.Create Or E55Rights.EditOwned Or E55Rights.DeleteOwned Or E55Rights.EditAny Or E55Rights.DeleteAny Or E55Rights.CreateSubfolder Or E55Rights.Visible)) Then
                result = Security.AccessControl.FileSystemRights.Read Or Security.AccessControl.FileSystemRights.Write Or Security.AccessControl.FileSystemRights.ReadExtendedAttributes Or Security.AccessControl.FileSystemRights.WriteExtendedAttributes Or Security.AccessControl.FileSystemRights.ExecuteFile Or Security.AccessControl.FileSystemRights.ReadAttributes Or Security.AccessControl.FileSystemRights.WriteAttributes Or Security.AccessControl.FileSystemRights.Delete Or Security.AccessControl.FileSystemRights.ReadPermissions Or Security.AccessControl.FileSystemRights.ChangePermissions
            ElseIf ((Rights And (E55Rights.ReadAny Or E55Rights.Create Or E55Rights.EditOwned Or E55Rights.DeleteOwned Or E55Rights.CreateSubfolder Or E55Rights.Visible)) = (E55Rights.ReadAny Or E55Rights.Create Or E55Rights.EditOwned Or E55Rights.DeleteOwned Or E55Rights.CreateSubfolder Or E55Rights.Visible)) Then
                ' This branch differs from the one above only by lacking EditAny and DeleteAny,
                ' and it yields Modify.
                result = Security.AccessControl.FileSystemRights.Modify
            ElseIf ((Rights And (E55Rights.ReadAny Or E55Rights.Create Or E55Rights.EditOwned Or E55Rights.DeleteOwned Or E55Rights.EditAny Or E55Rights.DeleteAny Or E55Rights.Visible)) = (E55Rights.ReadAny Or E55Rights.Create Or E55Rights.EditOwned Or E55Rights.DeleteOwned Or E55Rights.EditAny Or E55Rights.DeleteAny Or E55Rights.Visible)) Then
                ' This branch has the same value as the second one and catches the same set minus
                ' CreateSubfolder.
                result = Security.AccessControl.FileSystemRights.Read Or Security.AccessControl.FileSystemRights.Write Or Security.AccessControl.FileSystemRights.ReadExtendedAttributes Or Security.AccessControl.FileSystemRights.WriteExtendedAttributes Or Security.AccessControl.FileSystemRights.ExecuteFile Or Security.AccessControl.FileSystemRights.ReadAttributes Or Security.AccessControl.FileSystemRights.WriteAttributes Or Security.AccessControl.FileSystemRights.Delete Or Security.AccessControl.FileSystemRights.ReadPermissions Or Security.AccessControl.FileSystemRights.ChangePermissions
            ElseIf ((Rights And (E55Rights.ReadAny Or E55Rights.Create Or E55Rights.EditOwned Or E55Rights.DeleteOwned Or E55Rights.Visible)) = (E55Rights.ReadAny Or E55Rights.Create Or E55Rights.EditOwned Or E55Rights.DeleteOwned Or E55Rights.Visible)) Then
                result = Security.AccessControl.FileSystemRights.Modify
            ElseIf ((Rights And (E55Rights.ReadAny Or E55Rights.Create Or E55Rights.DeleteOwned Or E55Rights.Visible)) = (E55Rights.ReadAny Or E55Rights.Create Or E55Rights.DeleteOwned Or E55Rights.Visible)) Then
                result = Security.AccessControl.FileSystemRights.ReadData Or Security.AccessControl.FileSystemRights.WriteData Or Security.AccessControl.FileSystemRights.ReadExtendedAttributes Or Security.AccessControl.FileSystemRights.ExecuteFile Or Security.AccessControl.FileSystemRights.ReadAttributes Or Security.AccessControl.FileSystemRights.Delete Or Security.AccessControl.FileSystemRights.ReadPermissions
            ElseIf ((Rights And (E55Rights.ReadAny Or E55Rights.Visible)) = (E55Rights.ReadAny Or E55Rights.Visible)) Then
                result = Security.AccessControl.FileSystemRights.ReadAndExecute
            ElseIf ((Rights And (E55Rights.Create Or E55Rights.Visible)) = (E55Rights.Create Or E55Rights.Visible)) Then
                result = Security.AccessControl.FileSystemRights.ReadData Or Security.AccessControl.FileSystemRights.WriteData Or Security.AccessControl.FileSystemRights.ExecuteFile
            ElseIf ((Rights And E55Rights.Create) = E55Rights.Create) Then
                result = Security.AccessControl.FileSystemRights.WriteData
            ElseIf ((Rights And E55Rights.Visible) = E55Rights.Visible) Then
                result = Security.AccessControl.FileSystemRights.ReadData Or Security.AccessControl.FileSystemRights.ExecuteFile
            ElseIf ((Rights And 0) = 0) Then
                result = 0
            End If

            ' For ReadAny|Visible (1025), the cascade gives ReadAndExecute, and these lines add
            ' Read and ReadData.
            If ((Rights And E55Rights.ReadAny) = E55Rights.ReadAny) Then result = result Or Security.AccessControl.FileSystemRights.Read
            If ((Rights And E55Rights.Visible) = E55Rights.Visible) Then result = result Or Security.AccessControl.FileSystemRights.ReadData Or Security.AccessControl.FileSystemRights.Read
            If ((Rights And E55Rights.Create) = E55Rights.Create) Then result = result Or Security.AccessControl.FileSystemRights.WriteData

            If ((Rights And E55Rights.CreateSubfolder) = E55Rights.CreateSubfolder) Then result = result Or Security.AccessControl.FileSystemRights.AppendData
            If ((Rights And E55Rights.DeleteAny) = E55Rights.DeleteAny) Then result = result Or Security.AccessControl.FileSystemRights.Delete
            If ((Rights And E55Rights.DeleteOwned) = E55Rights.DeleteOwned) Then result = result Or Security.AccessControl.FileSystemRights.Delete
            If ((Rights And E55Rights.EditAny) = E55Rights.EditAny) Then result = result Or Security.AccessControl.FileSystemRights.Write
            If ((Rights And E55Rights.EditOwned) = E55Rights.EditOwned) Then result = result Or Security.AccessControl.FileSystemRights.Write
            Return result
        End Function

        ''' <summary>
        ''' ORs one FileSystemRights group per Ex2KRights bit. Bit 4 is tested twice, as
        ''' CreateContainer and as AppendMsg. Owner contributes FullControl. For example,
        ''' ReadBody|ViewItem (2049) gives ReadData|ExecuteFile.
        ''' </summary>
        Public Shared Function E2KRightsAsFileSystemRights(ByVal Rights As Ex2KRights) As FileSystemRights
            Dim result As FileSystemRights
            If ((Rights And Ex2KRights.CreateContainer) = Ex2KRights.CreateContainer) Then result = result Or Security.AccessControl.FileSystemRights.AppendData
            If ((Rights And Ex2KRights.AppendMsg) = Ex2KRights.AppendMsg) Then result = result Or Security.AccessControl.FileSystemRights.AppendData
            If ((Rights And Ex2KRights.WriteBody) = Ex2KRights.WriteBody) Then result = result Or Security.AccessControl.FileSystemRights.WriteData
            If ((Rights And Ex2KRights.Delete) = Ex2KRights.Delete) Then result = result Or Security.AccessControl.FileSystemRights.DeleteSubdirectoriesAndFiles
            If ((Rights And Ex2KRights.DeleteOwnItem) = Ex2KRights.DeleteOwnItem) Then result = result Or Security.AccessControl.FileSystemRights.DeleteSubdirectoriesAndFiles
            If ((Rights And Ex2KRights.Execute) = Ex2KRights.Execute) Then result = result Or Security.AccessControl.FileSystemRights.ExecuteFile
            If ((Rights And Ex2KRights.ReadBody) = Ex2KRights.ReadBody) Then result = result Or Security.AccessControl.FileSystemRights.ReadData
            If ((Rights And Ex2KRights.Owner) = Ex2KRights.Owner) Then result = result Or Security.AccessControl.FileSystemRights.FullControl
            If ((Rights And Ex2KRights.ReadAttributes) = Ex2KRights.ReadAttributes) Then result = result Or Security.AccessControl.FileSystemRights.ReadAttributes
            If ((Rights And Ex2KRights.ReadBody) = Ex2KRights.ReadBody) Then result = result Or Security.AccessControl.FileSystemRights.ReadData
            If ((Rights And Ex2KRights.ReadControl) = Ex2KRights.ReadControl) Then result = result Or Security.AccessControl.FileSystemRights.ReadPermissions
            If ((Rights And Ex2KRights.ReadProperty) = Ex2KRights.ReadProperty) Then result = result Or Security.AccessControl.FileSystemRights.ReadExtendedAttributes Or Security.AccessControl.FileSystemRights.ReadAttributes Or Security.AccessControl.FileSystemRights.ReadData
            If ((Rights And Ex2KRights.Synchronize) = Ex2KRights.Synchronize) Then result = result Or Security.AccessControl.FileSystemRights.Synchronize
            If ((Rights And Ex2KRights.ViewItem) = Ex2KRights.ViewItem) Then result = result Or Security.AccessControl.FileSystemRights.ReadData Or Security.AccessControl.FileSystemRights.ExecuteFile

            If ((Rights And Ex2KRights.WriteAttributes) = Ex2KRights.WriteAttributes) Then result = result Or Security.AccessControl.FileSystemRights.WriteAttributes
            If ((Rights And Ex2KRights.WriteBody) = Ex2KRights.WriteBody) Then result = result Or Security.AccessControl.FileSystemRights.WriteData
            ' WriteOwner and WriteSD both add TakeOwnership and ChangePermissions.
            If ((Rights And Ex2KRights.WriteOwner) = Ex2KRights.WriteOwner) Then result = result Or Security.AccessControl.FileSystemRights.TakeOwnership Or Security.AccessControl.FileSystemRights.ChangePermissions

            If ((Rights And Ex2KRights.WriteOwnProperty) = Ex2KRights.WriteOwnProperty) Then result = result Or Security.AccessControl.FileSystemRights.WriteAttributes Or Security.AccessControl.FileSystemRights.WriteExtendedAttributes Or Security.AccessControl.FileSystemRights.WriteData

            If ((Rights And Ex2KRights.WriteProperty) = Ex2KRights.WriteProperty) Then result = result Or Security.AccessControl.FileSystemRights.WriteAttributes Or Security.AccessControl.FileSystemRights.WriteExtendedAttributes Or Security.AccessControl.FileSystemRights.WriteData
            If ((Rights And Ex2KRights.WriteSD) = Ex2KRights.WriteSD) Then result = result Or Security.AccessControl.FileSystemRights.ChangePermissions Or Security.AccessControl.FileSystemRights.TakeOwnership
            Return result
        End Function

        ''' <summary>
        ''' Writes go straight to the in-memory descriptor and do not set the modified flag.
        ''' </summary>
        Property Group() As SecurityIdentifier
            Get
                Return _securityDescriptor.Group
            End Get
            Set(ByVal value As SecurityIdentifier)
                _securityDescriptor.Group = value
            End Set
        End Property

        ''' <summary>
        ''' Like Group, a change here is stored only by a later save.
        ''' </summary>
        Property Owner() As SecurityIdentifier
            Get
                Return _securityDescriptor.Owner
            End Get
            Set(ByVal value As SecurityIdentifier)
                _securityDescriptor.Owner = value

            End Set
        End Property

        ''' <summary>
        ''' Passes through to the descriptor's resource-manager control byte, which is saved with
        ''' it.
        ''' </summary>
        Property ResourceManagerControl() As Byte
            Get
                Return _securityDescriptor.ResourceManagerControl
            End Get
            Set(ByVal value As Byte)
                _securityDescriptor.ResourceManagerControl = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the DACL setter, this one stores the list as given, without reordering.
        ''' </summary>
        Property SystemAcl() As RawAcl
            Get
                Return _securityDescriptor.SystemAcl
            End Get
            Set(ByVal value As RawAcl)
                _securityDescriptor.SystemAcl = value
            End Set
        End Property

        ''' <summary>
        ''' Changes the control flags of the in-memory descriptor; they are stored only by a later
        ''' save.
        ''' </summary>
        Sub SetFlags(ByVal flags As ControlFlags)
            _securityDescriptor.SetFlags(flags)
        End Sub

        ''' <summary>
        ''' Returns only the raw descriptor, without MapiSDHeader, so it is shorter than the value
        ''' UpdateSecurityDescriptor writes.
        ''' </summary>
        Public ReadOnly Property BinaryForm() As Byte()
            Get
                Dim newbForm() As Byte
                ReDim newbForm(_securityDescriptor.BinaryLength - 1)
                _securityDescriptor.GetBinaryForm(newbForm, 0)
                Return newbForm
            End Get
        End Property

        ''' <summary>
        ''' Reflects in-memory edits that have not yet been saved.
        ''' </summary>
        Public Function GetSddlForm(ByVal includeSections As AccessControlSections) As String
            Return _securityDescriptor.GetSddlForm(includeSections)
        End Function

        Public Shared Function IsSddlConversionSupported() As Boolean
            Return GenericSecurityDescriptor.IsSddlConversionSupported
        End Function

        ''' <summary>
        ''' The stored property length is this value plus MapiSDHeader.Length.
        ''' </summary>
        ReadOnly Property BinaryLength() As Integer
            Get
                Return _securityDescriptor.BinaryLength
            End Get
        End Property

        ''' <summary>
        ''' Reports the generic security descriptor revision, not a value read from this instance.
        ''' </summary>
        Shared ReadOnly Property Revision() As Byte
            Get
                Return GenericSecurityDescriptor.Revision
            End Get
        End Property

        ''' <summary>
        ''' Writes the in-memory descriptor back to the original object and leaves the modified flag
        ''' unchanged.
        ''' </summary>
        Public Function SaveChanges() As Boolean
            Return UpdateSecurityDescriptor()
        End Function
End Class
End Namespace
