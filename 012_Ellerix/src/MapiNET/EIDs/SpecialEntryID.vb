Option Compare Text
Imports MapiNET.MapiGuids
Imports MapiNET.Flags

Namespace MapiNET.EIDs
    Public Class EntryIDError
        Inherits EntryID
        ''' <summary>
        ''' Convert a byte array into an EntryIDError
        ''' </summary>
        Public Sub New(ByVal bytes As Byte())
            ' Bytes must be set before the check, because ProviderGUID is read from them. An id
            ' with any other provider GUID throws.
            MyBase.Bytes = bytes
            If ProviderGUID <> Guids.UID_EntryIDError Then
                Throw New Exception("The data provide is not an EntryIDError value")
            End If
        End Sub
        ''' <summary>
        ''' This sub is here so we can cast from byte() to EntryIDError
        ''' </summary>
        Friend Sub New(ByVal base As EntryID)
            ' This constructor takes the bytes as given and does not check the provider GUID.
            Bytes = base.ToArray
        End Sub
        ''' <summary>
        ''' Create a new EntryIDError object for a new entryid
        ''' </summary>
        Public Sub New(ByVal ErrorMessage As String)
            Bytes = EntryID.Create(EntryIDFlags1.NONE, EntryIDFlags2.NONE, _
                                   New Guid(New Byte() {&HFF, &HFF, &HFF, &HFF, &HFF, &HFF, _
                                                        &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, _
                                                        &HFF, &HFF, &HFF, &HFF}), _
                                  System.Text.Encoding.UTF8.GetBytes(ErrorMessage)).ToArray
        End Sub
        ''' <summary>
        ''' Gets error message from the end of the entryid. 
        ''' </summary>
        Public ReadOnly Property ErrorMessage() As String
            Get
                ' Everything after the base part is decoded as UTF-8 with no terminator, so an
                ' empty tail gives "".
                Return System.Text.Encoding.UTF8.GetString(Bytes.Skip(EndOfBaseOffset).ToArray)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Base class for ShortTermEntryID, see concrete implementaitons for more info.
    ''' </summary>
    Public Class ShortTermEntryID
        Inherits EntryID

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Used to cast
        ''' </summary>
        Public Sub New(ByVal base As EntryID)
            ' The bytes are copied from base as they are, with no check of their layout.
            Bytes = base.ToArray
        End Sub
    End Class
    ''' <summary>
    ''' ShortTermEntryID object for Exchange messages and folders. It's sole purpose is to persist messages or folders temporaly, and convert to a longTerm one ast the earliest availabe time. Once the abstracted message comes to the users inbox, it get's converted into a persited entryid.
    ''' </summary>
    ''' <remarks>
    ''' <para>There should be no implementations searching folder or store for mesages that are ocntained in the shorttermentryid, instead that should happen on the item at the present time.</para>
    ''' <para>There could be an implementation on unsaved changes, or a new local instanciated object.</para>
    ''' </remarks>
    Public Class ExchangeShortTermEntryID
        Inherits ShortTermEntryID

        Public Sub New()
        End Sub
        Public Sub new(ByVal base As EntryID)
            MyBase.New(base)
        End Sub

        ''' <summary>
        ''' Boolean value for this shorttermentryid is set if it represents a folder.
        ''' </summary>
        ''' <remarks>
        ''' Logical OR this with IsMessage for clerification.
        ''' </remarks>
        Public ReadOnly Property IsFolder() As Boolean
            Get
                ' This reads a little-endian Int16 at byte 20, so the array must be at least 22
                ' bytes. 0 marks a folder and 6 marks a message. Any other value makes both
                ' IsFolder and IsMessage false.
                Return BitConverter.ToInt16(Bytes, 20) = 0
            End Get
        End Property
        ''' <summary>
        ''' Boolean value for INindicating if the shorttermentryid represents a message. 
        ''' </summary>
        ''' <remarks>
        ''' Logical OR this with IsFolder for clerification. If both are false, it can have an unknown puropus or representation format.  
        ''' </remarks>
        Public ReadOnly Property IsMessage() As Boolean
            Get
                Return BitConverter.ToInt16(Bytes, 20) = &H6
            End Get
        End Property


        ''' <summary>
        ''' I'm not quite sure what this proptagarray gives us as a representation. It might represent the correlation id or ordinal in a message, or similar.
        ''' </summary>
        Public ReadOnly Property GlobalCounter() As Long
            Get
                Dim x(7) As Byte
                ' The last 6 bytes are a big-endian 48-bit value. They are placed in the low end
                ' of an 8-byte buffer and reversed for the little-endian conversion. For example,
                ' a tail of 00 00 00 00 01 02 gives 258. The array needs at least 6 bytes.
                Buffer.BlockCopy(Bytes, Bytes.Length - 6, x, 2, 6)
                Array.Reverse(x)
                Return BitConverter.ToInt64(x, 0)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Concrete implementaiotn for an entryid used with the oneoffaddress email address. only mail address is implemented 
    ''' </summary>
    Public Class OneOffAddressEntryID
        Inherits EntryID

        ''' <summary>
        ''' The flags are the 2 bytes starting 2 bytes after the base part. The display name starts
        ''' 2 bytes after the flags, and AddressType and Address follow it, each after the previous
        ''' string's terminator.
        ''' </summary>
        Protected ReadOnly FlagBitsOffset = EndOfBaseOffset + 2
        Protected ReadOnly DisplayNameOffset = EndOfBaseOffset + 4

        ''' <summary>
        ''' Create a new instance of OneOffAddressEntryID. Flags are read as Address and display name are unicode, reply action are not used, html and body text encoded, do not allow lookups up in addressbook, MIME format. 
        ''' </summary>
        Public Sub New()
            Bytes = HexToBytes("00000000812B1FA4BEA310199D6E00DD010F5402000000004449535000534D5450004144445200")
        End Sub
        ''' <summary>
        ''' CreateC a new instance with specific email information
        ''' </summary>
        Public Sub New(ByVal DisplayName As String, ByVal EmailAddress As String, ByVal AddressType As String)
            ' The template comes first so that each setter has a layout to splice into. Each
            ' setter works out string positions from the bytes as they are at that moment.
            MyClass.New()
            Me.DisplayName = DisplayName
            Me.Address = EmailAddress
            Me.AddressType = AddressType
        End Sub

        ''' <summary>
        '''  The new recipient with an OneOffEntryID is typically be prompted to enter the recipients name. This property can then be set according to their input.
        ''' </summary>
        Public Property DisplayName() As String
            Get
                Return ReadTerminatedString(DisplayNameOffset)
            End Get
            Set(ByVal value As String)
                ' A null or empty name is replaced by the Address currently stored in the bytes.
                If String.IsNullOrEmpty(value)
                    value = Address
                End If
                ' This splices in the new name and keeps the bytes before the old name and
                ' everything after its terminator. The old name's size comes from the current
                ' bytes, so DisplayName must be read before Bytes is replaced. In Unicode, "Bob"
                ' takes 3 * 2 + 2 = 8 bytes; otherwise it takes 3 + 1 = 4 bytes.
                Dim baseBytes = Bytes.Take(DisplayNameOffset)

                Dim str As Byte()
                Dim str2 As Byte()
                ' The width of each string depends on the Unicode flag as it stands now, so that
                ' flag has to be set before any string is written.
                If (AddressAndDisplayNameAreUnicode) 
                    str = System.Text.Encoding.Unicode.GetBytes(value + Chr(0))
                    str2 = Bytes.Skip (DisplayNameOffset+ DisplayName.Length * 2 + 2).ToArray
                Else
                    str = System.Text.Encoding.Default.GetBytes(value + Chr(0))
                    str2 = Bytes.Skip (DisplayNameOffset+ System.Text.Encoding.Default.GetByteCount(DisplayName)+ 1).ToArray
                End If

                Bytes = baseBytes.Concat(str).Concat(str2).ToArray
            End Set
        End Property
        ''' <summary>
        ''' This kind of entryid can be instanciated to several addresstypes to support several mailsystems. 
        ''' </summary>
        Public Property AddressType() As String
            Get
                If (AddressAndDisplayNameAreUnicode)
                    ' AddressType begins right after the display name's terminator, which is 2
                    ' bytes in Unicode and 1 byte otherwise.
                    Return ReadTerminatedString(DisplayNameOffset + (DisplayName.Length*2) + 2)
                Else
                    Return ReadTerminatedString(DisplayNameOffset + Text.Encoding.Default.GetByteCount(DisplayName) + 1)
                End If
            End Get
            Set(ByVal value As String)
                If (AddressAndDisplayNameAreUnicode)
                        ' This is a three-part splice: everything up to AddressType, the new value
                        ' with its terminator, and everything after the old AddressType's
                        ' terminator.
                        Dim str1 = Bytes.Take(DisplayNameOffset + DisplayName.Length*2 + 2).ToArray
                        Dim str2 As Byte() = Text.Encoding.Unicode.GetBytes(value + Chr(0))
                        Dim str3 = Bytes.Skip(DisplayNameOffset + DisplayName.Length * 2 + 2 + AddressType.Length * 2 + 2).ToArray
                    Bytes = str1.Concat(str2).Concat(str3).ToArray
                Else
                         Dim str1 = Bytes.Take(DisplayNameOffset + Text.Encoding.Default.GetByteCount(DisplayName) + 1).ToArray
                         Dim str2 As Byte() = Text.Encoding.Default.GetBytes(value + Chr(0))
                         Dim str3 = Bytes.Skip(DisplayNameOffset + Text.Encoding.Default.GetByteCount(DisplayName) + 1 + Text.Encoding.Default.GetByteCount(AddressType) + 1).ToArray
                     Bytes = str1.Concat(str2).Concat(str3).ToArray
                    End If

                
            End Set
        End Property

        Public Property Address() As String
            Get
                If (AddressAndDisplayNameAreUnicode)
                    ' Address is the third string and is placed after the terminators of both
                    ' earlier strings.
                    Return ReadTerminatedString(DisplayNameOffset + (DisplayName.Length * 2) + 2 + (AddressType.Length*2) + 2)
                Else
                    Return ReadTerminatedString(DisplayNameOffset + Text.Encoding.Default.GetByteCount(DisplayName) + 1 + Text.Encoding.Default.GetByteCount(AddressType) + 1)
                End If
            End Get
            Set(ByVal value As String)
                If (AddressAndDisplayNameAreUnicode)
                    ' Address is treated as the last field, so nothing after it is kept.
                    Dim str1 = Bytes.Take(DisplayNameOffset + DisplayName.Length * 2 + 2 + AddressType.Length * 2 + 2).ToArray
                    Dim str2 As Byte() = Text.Encoding.Unicode.GetBytes(value + Chr(0))
                    Bytes = str1.Concat(str2).ToArray
                Else
                    Dim str1 = Bytes.Take(DisplayNameOffset + Text.Encoding.Default.GetByteCount(DisplayName) + 1 + Text.Encoding.Default.GetByteCount(AddressType) + 1).ToArray
                    Dim str2 As Byte() = Text.Encoding.Default.GetBytes(value + Chr(0))
                    Bytes = str1.Concat(str2).ToArray
                End If

            End Set
        End Property
        ''' <summary>
        ''' This returns "" when the offset is outside the array. If no terminator is found, the
        ''' string runs to the end of the array.
        ''' </summary>
        Private Function ReadTerminatedString(ByVal offset As Integer) As String
            Dim data As Byte() = Bytes
            If offset < 0 OrElse offset >= data.Length Then
                Return ""
            End If
            Dim terminator As Integer
            If (AddressAndDisplayNameAreUnicode)
                terminator = offset
                ' In Unicode mode the scan moves in 2-byte steps from the offset and stops at a 00
                ' 00 pair that starts on an even distance from the offset.
                Do While terminator + 1 < data.Length AndAlso (data(terminator) <> 0 OrElse data(terminator + 1) <> 0)
                    terminator += 2
                Loop
                If terminator + 1 >= data.Length Then
                    ' With no terminator, the read is cut to an even byte count so that no half
                    ' character is read. For example, offset 10 in a 15-byte array reads 4 bytes.
                    terminator = offset + ((data.Length - offset) \ 2) * 2
                End If
                Return System.Text.Encoding.Unicode.GetString(data, offset, terminator - offset)
            Else
                ' In ANSI mode the string ends at the first zero byte at or after the offset.
                terminator = Array.IndexOf(data, CByte(0), offset)
                If terminator < 0 Then
                    terminator = data.Length
                End If
                Return System.Text.Encoding.Default.GetString(data, offset, terminator - offset)
            End If
        End Function

        Private Property FlagBits As flags.OneOffFlagBits
            Get
                ' An array shorter than the flag offset reads as no flags set.
                If Bytes.Length < FlagBitsOffset
                    Return CType(0, OneOffFlagBits)
                End If
                ' The two flag bytes are stored most significant byte first, so they are swapped
                ' before being read as a little-endian Int16. For example, stored bytes 01 80 read
                ' as 0x8001, are swapped to 80 01, and give 0x0180, which is the Unicode bit
                ' (0x80) plus the MIME bit (0x100).
                Dim value() As Byte = BitConverter.GetBytes(BitConverter.ToInt16(Bytes, FlagBitsOffset))
                Array.Reverse(value)
                Return CType(BitConverter.ToInt16(value, 0), OneOffFlagBits)
            End Get
            Set(ByVal value As flags.OneOffFlagBits)
                ' The value is written back most significant byte first, in place. The array must
                ' already reach FlagBitsOffset + 2.
                Dim b() As Byte = BitConverter.GetBytes(CUShort(value))
                Array.Reverse(b)
                Buffer.BlockCopy(b, 0, Bytes, FlagBitsOffset, 2)
            End Set
        End Property

        Public Property MACEncoding As flags.MACEncoding
            Get
                Return CType((FlagBits And &H6000) >> 13, flags.MACEncoding)
            End Get
            Set(ByVal value As flags.MACEncoding)
                FlagBits = CType(FlagBits And (Not &H6000) Or (CShort(value) << 13), flags.OneOffFlagBits)
            End Set
        End Property

        Public Property Format As flags.OneOffMessageFormat
            Get
                Return CType((FlagBits And &H1E00) >> 9, OneOffMessageFormat)
            End Get
            Set(ByVal value As flags.OneOffMessageFormat)
                FlagBits = CType(FlagBits And (Not &H1E00) Or (CShort(value) << 9), flags.OneOffFlagBits)
            End Set
        End Property

        ''' <summary>
        ''' Bit 0x100 selects MIME. SendAsTNEF has no bit of its own, so setting either of these
        ''' properties changes the other.
        ''' </summary>
        Public Property SendAsMIME As Boolean
            Get
                Return (FlagBits And &H100) <> &H0
            End Get
            Set(ByVal value As Boolean)
                If value
                  FlagBits = CType((FlagBits Or &H100), flags.OneOffFlagBits)
                Else
                  FlagBits = CType((FlagBits And (Not &H100)), flags.OneOffFlagBits)
                End If
            End Set
        End Property

        Public Property SendAsTNEF As Boolean
            Get
                Return Not SendAsMIME
            End Get
            Set(ByVal value As Boolean)
                SendAsMIME = Not value
            End Set
        End Property

        ''' <summary>
        ''' Bit 0x80 controls how the strings are read and where AddressType and Address are found.
        ''' Changing it does not re-encode strings that are already stored.
        ''' </summary>
        Public Property AddressAndDisplayNameAreUnicode As Boolean
            Get
                Return (FlagBits And &H80) <> &H0
            End Get
            Set(ByVal value As Boolean)
                If value
                  FlagBits = CType((FlagBits Or &H80), flags.OneOffFlagBits)
                Else
                  FlagBits = CType((FlagBits And (Not &H80)), flags.OneOffFlagBits)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Bit 0x10.
        ''' </summary>
        Public Property DoNotAllowAddressBookLookups As Boolean
            Get
                Return (FlagBits And &H10) <> &H0
            End Get
            Set(ByVal value As Boolean)
                If value
                  FlagBits = CType((FlagBits Or &H10), flags.OneOffFlagBits)
                Else
                  FlagBits = CType((FlagBits And (Not &H10)), flags.OneOffFlagBits)
                End If
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Concrete implementation of AddressBookEntryID, which is used as a reference for items in the addressbook, pointing to items (contacts, users, distrubution lists). This Entry has to be casted to EntryID by it self, or an extension method, as there are static methods that create such an entryid.
    ''' It should be further consulted I addressbook documentation on how to use addressbook, and how nameresolution or comparison works.
    ''' </summary>
    ''' <remarks>
    ''' <para>This entryid represents an object in an addressbook at a present or offline mailingserver. A mailsystem with a remoteserver should have a cache that enables users to work offlien if caching is allowed. A mailclient, running a Exchangeversion 2003, typically has a scheduled download of the addressbook to a usable form. Older forms of ExchangeServer 2000 require the synchronization of the GAL to the oabfiles. In Server versions 2001-2007 office can be connected to the endpoint of the webserver, and does this automatitically and on behalf of the user. In Exchange server version 2008, the addressbook realtime synchronization to the offline cache is done with an endpoint of the web service or by scheduled synchrinizations.</para>
    ''' As it stands right now, there is no support for addressbooks other than Exchange addressbooks, and no offline synchronizer for these addressbooks. TO impelemnt support for this, there has to be a consiracy to create abstract methods and clases for accessing such resources as addressbooks, or mailbox.
    ''' </remarks>
    Public Class AddressBookEntryID
        Inherits EntryID

        Public Sub New()
        End Sub
        ''' <summary>
        ''' This shared method creates a new AddressBookEntryID with the basevalue, and sets the DisplayType and the X500 DN. 
        ''' </summary>
        ''' <param name="userDN">The DN of the addressbook entry that this AddressBookEntryID represents</param>
        ''' <param name="displayType">This value is typically set by a MAPI call, and is used by the client to estimate if additional information is needed for the item, or if simple draw could work. A DisplayType of AddrEntrySendandReceiveWithdistribution drawing too much information, whilte only the X500 DN string is needed. </param>
        Public Shared Function Create(ByVal userDN As String, ByVal displayType As AddrEntryDisplayType) As AddressBookEntryID
            ' The template is converted to EntryID and then to AddressBookEntryID. DisplayType is
            ' written in place, and the X500 setter keeps the first EndOfBaseOffset + 8 bytes,
            ' which include Version and DisplayType.
            Dim newAbeid = CType(CType("00000000DCA740C8C042101AB4B908002B2FE18201000000000000002F", EntryID), AddressBookEntryID)
            newAbeid.DisplayType = displayType
            newAbeid.X500 = userDN
            Return newAbeid
        End Function

        ''' <summary>
        ''' Gets or sets the version member. This should always be 0, and wqill normally be 0 when created. It represents a value in a complex AddressBookEntryIDStructure and is of limited interest.
        ''' </summary>
        ''' <remarks>Version is the revision or version number of the entryID, and is described in 
        ''' <para>
        ''' [MSDN-AE] Microsoft Corporation, Use of Address Book Entry IDs.
        ''' <see href="http://msdn.microsoft.com/en-us/library/ms526047.aspx"/>
        ''' </para>
        ''' <para>
        ''' Version is never called by any metod members in the current API version, and assumes it will always be zero. If data is serilized, or entryIDs are serilied, this should be examined to make sure the version is set. This can be further elaborated on in the ItemEntryID method, as there is little documentation of that method.
        ''' </para>
        ''' </remarks>
        Public Property Version() As Integer
            Get
                ' The layout is Version (Int32) at EndOfBaseOffset, DisplayType (Int32) at +4, and
                ' the DN from +8 to the end.
                Return BitConverter.ToInt32(Bytes, EndOfBaseOffset)
            End Get
            Set(ByVal value As Integer)
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0, Bytes, EndOfBaseOffset, 4)
            End Set
        End Property
        ''' <summary>
        ''' Gets or sets the value of the display type of the user. Normally the value should be flag that is applicable, or 0 by defualt to caller. The displaytype are turned into proptags in addressbook containers.
        ''' </summary>
        ''' <remarks>
        ''' Available flags, are 0 (AddrEntryMailUser), 3 (AddrEntrySendandReceive), 4 (AddrEntryAddressBookContainer), 5 (AddrEntryPableGroup), and 100 (AddrEntrySendandReceiveWithdistribution). These values are further explained in [MSDNPT], but only the documentation from Microsoft Office SharePont Server documentaiton is present at time of writing.
        ''' <para>
        ''' [MSDNPT] Microsoft Corporation, PR_DISPLAY_TYPE
        ''' <see href="http://msdn.microsoft.com/en-us/library/ms534814.aspx"/>
        ''' </para>
        ''' </remarks>
        Public Property DisplayType() As AddrEntryDisplayType
            Get
                Return CType(BitConverter.ToInt32(Bytes, EndOfBaseOffset + 4), AddrEntryDisplayType)
            End Get
            Set(ByVal value As AddrEntryDisplayType)
                Buffer.BlockCopy(BitConverter.GetBytes(CType(value, UInteger)), 0, Bytes, EndOfBaseOffset + 4, 4)
            End Set
        End Property
        ''' <summary>
        ''' Set the x500 DN for the user being referenced. nust be unique and can range from 00 to 0xFF in length. This typically identifies an org, then an OU, and then a CN. An example of such an name would be:
        ''' <para>/o=FIRSTORG/ou=Adminintrative/cn=Recipients</para>
        ''' </summary>
        ''' <remarks>
        ''' The X500 DN string can be at max 0xFF length (255), and should be at least 1.
        ''' </remarks>
        Public Property X500() As String
            Get
                ' The DN runs to the end of the array, and trailing NUL bytes are trimmed.
                Return System.Text.Encoding.Default.GetString(Bytes, EndOfBaseOffset + 8, Length() - EndOfBaseOffset - 8).TrimEnd(Chr(0))
            End Get
            Set(ByVal value As String)
                ' Copies the bytes necessary to a new memoryAddress
                Dim AdEID = New Byte(EndOfBaseOffset + 7) {}
                Array.Copy(Bytes, AdEID, AdEID.Length)
                ' Creates a test array containging the new X500 DN.
                Dim DNArray = New Byte(value.Length) {}
                Array.Copy(System.Text.Encoding.Default.GetBytes(value), DNArray, DNArray.Length - 1)
                ' Concactenates the information in a new array, having the original information, together with the X500DN
                Bytes = AdEID.Concat(DNArray).ToArray()
            End Set
        End Property
    End Class
    ''' <summary>
    ''' The ExchangeMessageEntryID was created so that there is no need for the caller to know about too much information about a meesage entryid, and it properly is somewhat obsolete in other addreses. For other releases and personal information, the IPM_AB_LOCAL addressbook could be implemneted to hold personal contact information, as can be done by Outlook.
    ''' <para>
    ''' For backward compatibility and information persistance, this can be retained, and is repsentative of the message entryid, as can be read from a folders entry.
    ''' </para>
    ''' </summary>
    ''' <remarks>
    ''' <para>
    ''' I.e., see [MSDN-PRS] Microsoft corporation, Responsibillties for Store Providers. <see href="http://msdn.microsoft.com/en-us/library/ms529385.aspx">Microsoft Support</see>
    ''' </para>
    ''' </remarks>
    Public Class ExchangeMessageEntryID
        Inherits ExchangeFolderEntryID
        Public Sub New()
            MyBase.New()
        End Sub

#Region "Properties"
        Public Property MessageDatabaseGuid() As Guid
            Get
                Dim b() As Byte = Array.CreateInstance(GetType(Byte), 16)
                Buffer.BlockCopy(Bytes, FolderEntryIDLength, b, 0, 16)
                Return New Guid(b)
            End Get
            Set(ByVal value As Guid)
                Buffer.BlockCopy(value.ToByteArray, 0, Bytes, FolderEntryIDLength, 16)
            End Set
        End Property
        ''' <summary>
        ''' Gets or sets the globaly unique id of an message. The sequential sender, indicator, meisageid is essential for proper addressing.
        ''' </summary>
        ''' <remarks>
        ''' Globally unique value (ID) of the item. This is generated by the store and is used to simplify searching folders for a given item.
        ''' </remarks>
        Public Property MessageGlobalCounter() As Long
            Get
                Dim b() As Byte = Array.CreateInstance(GetType(Byte), 8)
                ' The 6 counter bytes are big-endian and are copied behind 2 zero bytes, so the
                ' result is always between 0 and 2^48 - 1.
                Buffer.BlockCopy(Bytes, FolderEntryIDLength + 16, b, 2, 6)
                Array.Reverse(b)
                Return BitConverter.ToInt64(b, 0)
            End Get
            Set(ByVal value As Long)
                ' Only the low 48 bits of value are kept, and they are written most significant
                ' byte first.
                Dim b() As Byte = BitConverter.GetBytes(value)
                Array.Reverse(b)
                Buffer.BlockCopy(b, 2, Bytes, FolderEntryIDLength + 16, 6)
            End Set
        End Property
        ''' <summary>
        ''' Gets or sets the type of message this entry represents 
        ''' </summary>
        ''' <remarks>
        ''' Exaple of this could be a message itself, a (voicemail) attachment, shared calendars, custom calendars and similar intrinsic items (like occurrences objects of calendar items). Normaly the value Ipm.Note will appear here.
        ''' </remarks>
        Public Property MessageType() As Flags.ExchangeMessageTypeFromEntryID
            Get
                Return CType(BitConverter.ToInt16(Bytes, EndOfBaseOffset), ExchangeMessageTypeFromEntryId)
            End Get
            Set(ByVal value As Flags.ExchangeMessageTypeFromEntryID)
                ' Only the first two bytes of the converted value are written, which are its low
                ' 16 bits, little-endian.
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0, Bytes, EndOfBaseOffset, 2)
            End Set
        End Property
        Public ReadOnly Property FolderEntryID As ExchangeFolderEntryID
            Get
                ' The type change and the truncation are applied to the result of Clone(), not to
                ' Me. A public folder message gives a PublicFolder id, any other a PrivateFolder id.
                Dim cln = DirectCast(Clone(), ExchangeMessageEntryID)
                cln.FolderType = If(MessageType = Flags.ExchangeMessageTypeFromEntryID.PublicMessage, flags.ExchangeFolderTypeFromEntryID.PublicFolder, flags.ExchangeFolderTypeFromEntryID.PrivateFolder)
                ' This keeps the first FolderEntryIDLength bytes and drops the message GUID and
                ' counter.
                cln.Bytes = cln.Bytes.Take(FolderEntryIDLength).ToArray
                Return CType(CType(cln.Bytes, EntryID), ExchangeFolderEntryID)
            End Get
        End Property


#End Region
    End Class
    ''' <summary>
    ''' This is an abstraction of a folder object, meant to be behind an indentifier pragma
    ''' </summary>
    Public Class ExchangeFolderEntryID
        Inherits EntryID

        Protected ReadOnly FolderEntryIDLength As Integer = 46

        Public Sub New()
        End Sub

    #Region "Properties"

        ''' <summary>
        ''' Gets the record key of the storeobject that this entryid is a part of.
        ''' </summary>
        ''' <remarks>
        ''' <para>
        ''' This guid will, if left unchanged, return the same value in every call. It is for our convinience that we mark it as a recordkey in the code, a reference is not provided in to any MSDNArticle. In oder to change it, the call ChangeStore() should be called, and Bytes should be coppied to the new mailstore entryid.
        '''</para>
        ''' </remarks>
        Public Property StoreRecordKey() As Guid
            Get
                Return ProviderGUID
            End Get
            Set(ByVal value As Guid)
                ProviderGUID = value
            End Set
        End Property

        Public Property FolderDatabaseGuid() As Guid
            Get
                Dim b() As Byte = Array.CreateInstance(GetType(Byte), 16)
                ' The layout after the base part is FolderType (Int16), the database GUID at +2
                ' and the 6-byte counter at +18.
                Buffer.BlockCopy(Bytes, EndOfBaseOffset + 2, b, 0, 16)
                Return New Guid(b)
            End Get
            Set(ByVal value As Guid)
                Buffer.BlockCopy(value.ToByteArray, 0, Bytes, EndOfBaseOffset + 2, 16)
            End Set
        End Property

        Public Property FolderGlobalCounter() As Long
            Get
                Dim b() As Byte = Array.CreateInstance(GetType(Byte), 8)
                ' This uses the same 6-byte big-endian counter layout as the message counter,
                ' placed after the 2-byte type and the 16-byte GUID.
                Buffer.BlockCopy(Bytes, EndOfBaseOffset + 2 + 16, b, 2, 6)
                Array.Reverse(b)
                Return BitConverter.ToInt64(b, 0)
            End Get
            Set(ByVal value As Long)
                Dim b() As Byte = BitConverter.GetBytes(value)
                Array.Reverse(b)
                Buffer.BlockCopy(b, 2, Bytes, EndOfBaseOffset + 2 + 16, 6)
            End Set
        End Property

        Public Property FolderType() As ExchangeFolderTypeFromEntryId
            Get
                Return CType(BitConverter.ToInt16(Bytes, EndOfBaseOffset), ExchangeFolderTypeFromEntryId)
            End Get
            Set(ByVal value As ExchangeFolderTypeFromEntryId)
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0, Bytes, EndOfBaseOffset, 2)
            End Set
        End Property
#End Region


#Region "shared Methods"
        Public Shared Shadows Function FromMessageID(ByVal messageID As ExchangeMessageEntryID) As ExchangeFolderEntryID
            Dim msgID = DirectCast(messageID.Clone(), ExchangeMessageEntryID)
            ' FolderEntryID takes the folder type from the message type, so the clone's type is left as it is.
            Return msgID.FolderEntryID
        End Function
#End Region

        Public Function CreateMessageID(ByVal MessageID As PR_SOURCE_KEY, Optional ByVal IsPublicfolderMessage As Boolean = False) As ExchangeMessageEntryID
            Return CreateMessageID(MessageID.DatabaseGuid, MessageID.GlobalCounter, IsPublicfolderMessage)
        End Function
        Public Function CreateMessageID(ByVal MessageDatabaseGuid As Guid, ByVal MessageGlobalCounter As Long, _
                               Optional ByVal IsPublicfolderMessage As Boolean = False) As ExchangeMessageEntryID
              Return CreateMessageID(MessageDatabaseGuid.ToByteArray, MessageGlobalCounter, IsPublicfolderMessage)
        End Function

        Public Function CreateMessageID(ByVal MessageDatabaseGuid() As Byte, ByVal MessageGlobalCounter As Long, _
                        Optional ByVal IsPublicFolderMessage As Boolean = False) As ExchangeMessageEntryID

            ' The message id is this array followed by a 16-byte database GUID and a 6-byte
            ' counter, so it is 24 bytes longer. The parts are appended at Bytes.Length, but
            ' MessageDatabaseGuid and MessageGlobalCounter read at FolderEntryIDLength (46). They
            ' line up only when this folder id is exactly 46 bytes long.
            Dim msgID(Bytes.Length - 1 + 24) As Byte
            Buffer.BlockCopy(Bytes, 0, msgID, 0, Bytes.Length)
            Buffer.BlockCopy(MessageDatabaseGuid, 0, msgID, Bytes.Length, 16)
            Dim guc() As Byte = BitConverter.GetBytes(MessageGlobalCounter)
            Array.Reverse(guc)
            ' The counter goes in as 6 bytes, most significant first, and the top 2 bytes of the
            ' Long are dropped. For example, 0x010203040506 is stored as 01 02 03 04 05 06.
            Buffer.BlockCopy(guc, 2, msgID, Bytes.Length + 16, 6)
            Dim msgEID As New ExchangeMessageEntryID
            msgEID.Bytes = msgID
            ' MessageType writes over the 2 bytes at EndOfBaseOffset that held this folder's
            ' FolderType.
            If IsPublicFolderMessage
                msgEID.MessageType = Flags.ExchangeMessageTypeFromEntryID.PublicMessage
            Else
                msgEID.MessageType = Flags.ExchangeMessageTypeFromEntryID.PrivateMessage
            End If
            Return msgEID
        End Function
    End Class

    ''' <summary>
    ''' This is the only implementation this API supports for OstEntryIDs
    ''' </summary>
    Public Class PSTObjectEntryID
        Inherits EntryID
        ''' <summary>
        ''' We have explicitly created a new Empty constructor so we can asume that Typeid is pstObjectID.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        '''  For PSTObjectEntryID, NodeType is the lower 5 bits of the lowest byte of the GlobalCounter data. Lets find it.
        ''' </summary>
        Public Property NodeType() As PSTNodeTypes
            Get
                Dim bts(3) As Byte
                Buffer.BlockCopy(Bytes, EndOfBaseOffset, bts, 0, 4)
                ' The node type is the low 5 bits of the little-endian UInt32 at EndOfBaseOffset,
                ' so it ranges from 0 to 31.
                Return CType(BitConverter.ToInt32(bts, 0) And &H1F, PSTNodeTypes)
            End Get
            Set(ByVal value As PSTNodeTypes)
                ' This clears the low 5 bits of the counter and puts the node type there, leaving
                ' the other 27 bits unchanged. For example, counter 0x421 with node type 2 becomes
                ' 0x422.
                Dim temp = GlobalCounter
                temp = temp And UInt64.MaxValue - &H1FUL
                temp = temp Or CType(value, UInt16)
                GlobalCounter = CType(temp, UInt32)

            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the puropus or content represented in the entryid. This item is the lower 27 bits of the last byte of GlobalCounter.
        ''' </summary>
        Public Property GlobalCounter() As UInt32
            Get
                ' The counter is the little-endian UInt32 at EndOfBaseOffset, and NodeType shares
                ' its low 5 bits.
                Dim bts(3) As Byte
                Buffer.BlockCopy(Bytes, EndOfBaseOffset, bts, 0, 4)
                Return BitConverter.ToUInt32(bts, 0)
            End Get
            Set(ByVal value As UInt32)
                Dim bts() As Byte = BitConverter.GetBytes(value)
                Buffer.BlockCopy(bts, 0, Bytes, EndOfBaseOffset, 4)
            End Set
        End Property
    End Class

    Public Class ContabFolderEntryID
        Inherits entryid
        Public Sub New()
            Mybase.new()
        End Sub
        Public Property ContabVersion as integer
            Get
                Return BitConverter.ToInt32(Bytes, EndOfBaseOffset)
            End Get
            Set
            End Set
        End Property
        Public Property ContabType As Integer
            Get
                Return BitConverter.ToInt32(Bytes, EndOfBaseOffset + 4)
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property


    End Class


    Public Class ContactAddressbookEntryID
        Inherits EntryID
        Const __baseValue = "00000000FE42AA0A18C71A10E8850B651C24000003000000040000000000000046000000"

        ''' <summary>
        ''' The layout after the base part is Version, Type, EmailAddressIndex and the embedded id's
        ''' length (4 bytes each), then the embedded id at +16.
        ''' </summary>
        Protected ReadOnly Property VersionOffset() As Integer
            Get
                Return EndOfBaseOffset
            End Get
        End Property
        Protected ReadOnly Property ContabTypeOffset As Integer
            Get
                return EndOfBaseOffset + 4
            End Get
        End Property
        Protected ReadOnly Property EmailIndexOffset As Integer
            Get
                return ContabTypeOffset + 4
            End Get
        End Property
        Protected ReadOnly Property ContactObjectEIDLengthOffset As Integer
            Get
                return EmailIndexOffset + 4
            End Get
        End Property
        Protected ReadOnly Property ContactObjectEIDOffset As Integer
            Get
                return ContactObjectEIDLengthOffset + 4
            End Get
        End Property

        Public Sub New()
            Bytes = HexToBytes(__baseValue)
        End Sub

        Public Property Version As UInteger
            Get
                return BitConverter.ToUInt32(Bytes, VersionOffset)
            End Get
            Set(value As UInteger)
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0, Bytes, VersionOffset, 4)
            End Set
        End Property
        Public Property Type As Flags.ContactAddressBookEntryIDTypes
            Get
                return CType(BitConverter.ToUInt32(Bytes, ContabTypeOffset), Flags.ContactAddressBookEntryIDTypes)
            End Get
            Set(value As Flags.ContactAddressBookEntryIDTypes)
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0,Bytes, ContabTypeOffset, 4)
            End Set
        End Property
        Public property EmailAddressIndex As Flags.ContactAddressBookEntryIDEmailIndex
            Get
                return CType(BitConverter.ToUInt32(Bytes, EmailIndexOffset), Flags.ContactAddressBookEntryIDEmailIndex)
            End Get
            Set(value As Flags.ContactAddressBookEntryIDEmailIndex)
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0,Bytes, EmailIndexOffset, 4)
            End Set
        End Property
        Public Property ContactObjectEntryIDLength as Integer
            Get
                Return BitConverter.ToUInt32(Bytes, ContactObjectEIDLengthOffset)
            End Get
            Set(value As Integer)
                Buffer.BlockCopy(BitConverter.GetBytes(value), 0, Bytes, ContactObjectEIDLengthOffset, 4)
            End Set
        End Property
        Public Property ContactObjectEntryID As EntryID
            Get
                ' The length field decides how many bytes are read from ContactObjectEIDOffset. A
                ' length of 0 gives an empty array.
                Dim entry = New Byte(ContactObjectEntryIDLength -1) {}
                Buffer.BlockCopy(Bytes, ContactObjectEIDOffset, entry, 0, entry.Length)
                Return EntryID.FromBytes(entry)
            End Get
            Set(value As EntryID)
                ' The header array is ContactObjectEIDOffset bytes long. The new array is
                ' ContactObjectEIDOffset + value.Length bytes, and value is written at
                ' ContactObjectEIDOffset. The
                ' result is the header followed by value. The length field is not rewritten here,
                ' so set ContactObjectEntryIDLength to value.Length for the getter to read the
                ' whole id back.
                Dim base = New Byte(ContactObjectEIDOffset - 1) {}
                Buffer.BlockCopy(Bytes, 0, base, 0, base.Length)
                Bytes = new Byte(base.Length + value.Length -1) {}
                Buffer.BlockCopy(base, 0,Bytes, 0, base.Length)
                Buffer.BlockCopy(value.ToArray, 0,Bytes, ContactObjectEIDOffset, value.Length)
            End Set
        End Property
    End Class

    Public Class PublicStoreEntryID
        Inherits StoreEntryID

        ''' <summary>
        ''' The name's offset depends on MdbTypeGuidOffset from StoreEntryID.
        ''' </summary>
        Protected ReadOnly ServerShortNameOffset As Integer = MdbTypeGuidOffset + 20
        Public Sub New
            Mybase.new
        End Sub

        Public Property ServerShortName() As String
            Get
                Dim shortNameByteStrings As New List(Of Byte)
                Dim ctr as Integer = 0
                ' An offset at or past the end gives "".
                If ServerShortNameOffset < Bytes.Length
                    ' The scan reads up to the first zero byte after the offset.
                    Do Until Bytes(ServerShortNameOffset + CTR) = 0
                        shortNameByteStrings.Add(Bytes(ServerShortNameOffset + CTR))
                        ctr += 1
                    Loop
                    Return Text.Encoding.Default.GetString(shortNameByteStrings.ToArray)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                Dim head() As Byte = New Byte(ServerShortNameOffset - 1) {}
                Buffer.BlockCopy(Bytes, 0, head, 0, head.Length)


                Dim value_addition() As Byte = Text.Encoding.Default.GetBytes(value + ControlChars.NullChar)
                ' If the new name runs past the current array, the array is rebuilt as head plus
                ' name, and the bytes that followed the old name are dropped.
                If head.Length + value_addition.Length > Bytes.Length
                    Bytes = Array.CreateInstance(GetType(Byte), head.Length + value_addition.Length)
                    Buffer.BlockCopy(head, 0, Bytes, 0, head.Length)
                    buffer.BlockCopy(value_addition, 0, Bytes, head.Length, value_addition.Length)
                Else
                    ' The tail holds exactly the bytes after the old name's terminator. For
                    ' example, with a length of 40, an offset of 30 and the old name "AB", the
                    ' tail is 40 - 30 - 2 - 1 = 7 bytes.
                    Dim tail(( Length() - ( ServerShortNameOffset + 1 + ServerShortName.Length + 1))) As Byte
                    Buffer.BlockCopy(Bytes, Bytes.length - tail.Length, tail, 0, tail.Length)
                    Bytes = New Byte(head.Length + value_addition.Length + tail.Length -1) {}
                    Array.Copy(head, 0, Bytes, 0 , head.Length)
                    Array.Copy(value_addition, 0, Bytes, head.Length, value_addition.Length)
                    Array.Copy(tail, 0, Bytes, head.Length + value_addition.Length, tail.Length)
                End If
            End Set
        End Property

    End Class
    End Namespace
