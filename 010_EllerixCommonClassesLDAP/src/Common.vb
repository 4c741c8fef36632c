' Reads, writes and locates objects in an LDAP directory through System.DirectoryServices, and
' builds a model of Exchange servers and databases from the configuration partition. The
' DirectoryEntry readers funnel into GetProp, and the SearchResult readers into GetSRProp; both
' normalize missing, single and multi-valued attributes, and the typed getters convert from there.
' The writers SetProp, AddToProp and DeleteProp first make sure the attribute is loaded into the
' entry's property cache; SetProp and AddToProp refresh that cache again when a commit fails.
' CloneDirEntry is the shared way to reach another object on the same server with the same
' credentials, and the RootDSE helpers use it to find the default, configuration and per-DC
' entries. The nested ExchServersAndDatabases classes search the Exchange services container and
' resolve mailboxes lazily from database backlinks, while a process-wide dictionary caches NetBIOS
' domain names by domain DN.
Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions

Public Class Common

    ''' <summary>
    ''' Shared by every caller for the life of the process and never cleared. Keys are domain DNs
    ''' compared case-insensitively, and values are NetBIOS domain names. Only the single-argument
    ''' GetNetBIOSDomainNameFromDirObject writes to it; both overloads read it.
    ''' </summary>
    Private Shared _cachedDomains As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Values that CreateContainer writes into the new object's systemFlags attribute. Members are
    ''' single bits, so they can be combined with Or.
    ''' </summary>
    Public Enum CreateObject_ConfigFlags
        CanMove = &H20000000
        CanRename = &H40000000
        DontMoveToDeletedObjectsOnDelete = &H2000000
        ''' <summary>
        ''' Despite its name, MoveAndDelete is only CanMove Or CanRename and does not include
        ''' DontMoveToDeletedObjectsOnDelete. AllFlags, which is CreateContainer's default, ORs all
        ''' three bits.
        ''' </summary>
        MoveAndDelete = CreateObject_ConfigFlags.CanMove Or CreateObject_ConfigFlags.CanRename
        AllFlags = CreateObject_ConfigFlags.CanMove Or CreateObject_ConfigFlags.CanRename Or CreateObject_ConfigFlags.DontMoveToDeletedObjectsOnDelete
    End Enum

    ''' <summary>
    ''' Each member is its own bit of a Long, so values are combined with Or. ExchangeMailbox
    ''' compares msExchRecipientTypeDetails against PublicFolderMailbox, and the public folder
    ''' mailbox filter in ExchServersAndDatabases uses that same number as literal text.
    ''' </summary>
    <Flags()> _
    Public Enum RecipientTypeDetails As Long
        None = 0
        UserMailbox = 1
        LinkedMailbox = 2
        SharedMailbox = 4
        LegacyMailbox = 8
        RoomMailbox = 16
        EquipmentMailbox = 32
        MailContact = 64
        MailUser = 128
        MailUniversalDistributionGroup = 256
        MailNonUniversalGroup = 512
        MailUniversalSecurityGroup = 1024
        DynamicDistributionGroup = 2048
        PublicFolder = 4096
        SystemAttendantMailbox = 8192
        SystemMailbox = 16384
        MailForestContact = 32768
        User = 65536
        Contact = 131072
        UniversalDistributionGroup = 262144
        UniversalSecurityGroup = 524288
        NonUniversalGroup = 1048576
        DisabledUser = 2097152
        MicrosoftExchange = 4194304
        ArbitrationMailbox = 8388608
        MailboxPlan = 16777216
        LinkedUser = 33554432
        RoomList = 268435456
        DiscoveryMailbox = 536870912
        RoleGroup = 1073741824
        RemoteUserMailbox = -2147483648
        Computer = 4294967296
        RemoteRoomMailbox = 8589934592
        RemoteEquipmentMailbox = 17179869184
        RemoteSharedMailbox = 34359738368
        PublicFolderMailbox = 68719476736
        TeamMailbox = 137438953472
        RemoteTeamMailbox = 274877906944
        MonitoringMailbox = 549755813888
        GroupMailbox = 1099511627776
        ''' <summary>
        ''' Equals 2^41 − 1, which sets every bit from 0 through 40 in one mask.
        ''' </summary>
        AllUniqueRecipientTypes = 2199023255551
    End Enum

    ''' <summary>
    ''' The directory's 64-bit integer value (the ADSI LargeInteger class), as a plain object that
    ''' implements its dispatch interface, so SetProp can create one with New on any runtime and set
    ''' its halves.
    ''' </summary>
    <Guid("927971F5-0939-11D1-8BE1-00C04FD8D503"), _
        ClassInterface(ClassInterfaceType.None)> _
    Private Class ADLargeInt
        Implements IADLargeInt

        ''' <summary>
        ''' HighPart holds the upper 32 bits of the 64-bit value and LowPart the lower 32 bits, each
        ''' as a signed Int32. SetProp splits a Long into these halves, and GetProp and GetInt64Prop
        ''' join them back.
        ''' </summary>
        <DispId(2)> _
        Public Property HighPart() As Integer Implements Common.IADLargeInt.HighPart
        <DispId(3)> _
        Public Property LowPart() As Integer Implements Common.IADLargeInt.LowPart
    End Class

    ''' <summary>
    ''' Imported as a COM dispatch interface under its GUID. This lets a large-integer value that a
    ''' property cache returns be recognized with TypeOf ... Is IADLargeInt and read through
    ''' HighPart and LowPart.
    ''' </summary>
    <Guid("9068270B-0939-11D1-8BE1-00C04FD8D503"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), ComImport()> _
    Private Interface IADLargeInt
        Property HighPart() As Integer
        Property LowPart() As Integer
    End Interface

    ''' <summary>
    ''' Removes an entry through its parent's Children collection. The return value reports the
    ''' outcome: True when the removal went through, False when children blocked it or when any
    ''' exception occurred. Exceptions are never passed to the caller. DeToBeRemoved is ByRef so the
    ''' forced path can dispose the caller's reference and set it to Nothing.
    ''' </summary>
    Public Shared Function DeleteContainer(ByRef DeToBeRemoved As System.DirectoryServices.DirectoryEntry, Optional ByVal DontDeleteIfHasChildern As Boolean = False) As Boolean

        ' Only a Nothing entry throws; every later failure is turned into a False result.
        If DeToBeRemoved Is Nothing Then Throw New ArgumentException("DE")

        Dim ParentEntry As DirectoryEntry = Nothing
        Try
            ParentEntry = DeToBeRemoved.Parent

            ' This is the guarded path: the children are counted, and removal happens only when
            ' there are none. Here the entry is neither disposed nor cleared, so the caller still
            ' owns DeToBeRemoved afterwards.
            If DontDeleteIfHasChildern = True Then
                Dim ChildCount As Integer = 0
                Dim ChildObj As DirectoryEntry

                ' The children are only counted, never touched. A single child is enough to return
                ' False.
                For Each ChildObj In DeToBeRemoved.Children
                    ChildCount += 1
                Next

                If ChildCount = 0 Then
                    ParentEntry.Children.Remove(DeToBeRemoved)
                    DeleteContainer = True
                Else
                    DeleteContainer = False
                End If
            Else
                ' This is the unconditional path: the removal is attempted whatever the children
                ' are. After success the entry is disposed and the caller's variable becomes
                ' Nothing through ByRef.
                ParentEntry.Children.Remove(DeToBeRemoved)
                DeToBeRemoved.Dispose()
                DeToBeRemoved = Nothing
                DeleteContainer = True
            End If

        Catch ex As Exception
            ' Any exception, whether from reading Parent, enumerating children or the removal
            ' itself, lands here and is dropped.
            DeleteContainer = False
        Finally
            ' The parent entry is obtained here and released in every case, including failures.
            If ParentEntry IsNot Nothing Then ParentEntry.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Creates a "container" class child named cn=Name under RootDE, commits it, and then applies
    ''' optional extra attributes one at a time. Per-attribute failures are collected instead of
    ''' thrown. The new entry is returned, and the caller owns it and must dispose it.
    ''' </summary>
    Public Shared Function CreateContainer(ByVal RootDE As DirectoryEntry, _
                                            ByVal Name As String, _
                                            Optional ByVal Flags As Common.CreateObject_ConfigFlags = Common.CreateObject_ConfigFlags.AllFlags, _
                                            Optional ByVal Props As Hashtable = Nothing, _
                                            Optional ByRef FailedProps As Hashtable = Nothing) As DirectoryEntry


        CreateContainer = Nothing

        ' FailedProps is replaced on every call, even when validation throws right after. The
        ' caller always receives a fresh table, keyed by attribute name, with the exception for
        ' each attribute that failed.
        FailedProps = New Hashtable

        If RootDE Is Nothing Then Throw New ArgumentException("DE")
        If Name = String.Empty Then Throw New ArgumentException("Name")
        ' The permission check runs before anything is added, so a denied caller gets an
        ' ActiveDirectoryOperationException and the directory is left untouched.
        If Not Utilities.VerifyWriteContainer(RootDE, False) Then
            Throw New System.DirectoryServices.ActiveDirectory.ActiveDirectoryOperationException( _
                                "You do not have the required permission to create objects in " & RootDE.Path & ".")
        End If

        ' Children.Add only builds a pending entry in memory. Nothing exists on the server until
        ' the first CommitChanges.
        Dim NewContainer As DirectoryEntry = RootDE.Children.Add("cn=" & Name, "container")

        'Add to the DE so we dont need to make 2 round trips ...

        Common.SetProp(NewContainer, "systemFlags", Flags, False)

        Try
            ' This first commit creates the object with systemFlags already set, because SetProp
            ' was called with commit False and only put the value in the cache. A failure here is
            ' handled by the outer Catch, which disposes the entry and rethrows.
            NewContainer.CommitChanges()

            If Props IsNot Nothing Then
                Dim PropObj As Object
                Dim Entry As DictionaryEntry

                ' Each extra attribute is set and committed on its own. A bad value therefore only
                ' adds an entry to FailedProps and does not block the attributes after it.
                Dim enumer As IDictionaryEnumerator = Props.GetEnumerator()
                Do While enumer.MoveNext()
                    PropObj = enumer.Current

                    ' A Hashtable enumerator yields boxed DictionaryEntry values, which are
                    ' unboxed here. The key must be a String because it is passed on as the
                    ' attribute name.
                    Entry = If(PropObj Is Nothing, New DictionaryEntry(), DirectCast(PropObj, DictionaryEntry))

                    Try
                        Common.SetProp(NewContainer, CType(Entry.Key, String), Entry.Value, True)
                    Catch ex As Exception
                        ' The RefreshCache call reloads the entry from the server, so a rejected
                        ' value is not still pending in the cache when the next attribute commits.
                        FailedProps.Add(Entry.Key, ex)
                        NewContainer.RefreshCache()
                    End Try

                Loop
            End If

            ' The entry is returned even when some attributes failed. Callers need to check
            ' FailedProps.Count to tell full success from partial success.
            CreateContainer = NewContainer
        Catch ex As Exception
            ' This path is reached only when the creating commit itself fails. The half-built
            ' entry is disposed and the original exception is rethrown.
            NewContainer.Dispose()
            Throw
        End Try

    End Function

#Region " Retrieval of props from DirectoryEntry Property Collections "

    ''' <summary>
    ''' Reads an attribute from a search result without binding to the object. Several values come
    ''' back as a copied Object array. One value comes back as that value, or as a one-element array
    ''' when AlwaysReturnAsArray is set. A missing attribute, no values or any read error give an
    ''' empty array or Nothing. Example: an attribute with values "a" and "b" returns {"a","b"} in
    ''' both modes.
    ''' </summary>
    Public Shared Function GetSRProp(ByVal SR As SearchResult, _
                                    ByVal PropName As String, _
                                    Optional ByVal AlwaysReturnAsArray As Boolean = False) As Object

        ' Return the Property if it exists. Return something else on failure.
        '
        '   This function is DIFFERENT from GetProp because it does not demand a DirectoryEntry
        '   in the out of process model.

        If SR Is Nothing Then Throw New ArgumentNullException("SR")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

        Try
            ' A missing attribute is a normal result here, not an error: it gives an empty array
            ' or Nothing depending on the flag.
            If Not SR.Properties.Contains(PropName) Then
                If AlwaysReturnAsArray Then
                    Return New Object() {}
                Else
                    Return Nothing
                End If
            End If

            ' CopyTo fills a new array sized Count, with upper bound Count − 1, so the caller gets
            ' an array that is detached from the result collection.
            If SR.Properties(PropName).Count > 1 Then
                Dim PropArray((SR.Properties(PropName).Count - 1)) As Object
                SR.Properties(PropName).CopyTo(PropArray, 0)
                Return PropArray
            ElseIf SR.Properties(PropName).Count = 1 Then
                If AlwaysReturnAsArray Then
                    Return New Object() {SR.Properties(PropName)(0)}
                Else
                    Return SR.Properties(PropName)(0)
                End If
            Else
                ' An attribute that is present but has zero values is handled exactly like a
                ' missing one.
                If AlwaysReturnAsArray Then
                    Return New Object() {}
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception
            ' Any exception while reading is swallowed and mapped to the same empty result as a
            ' missing attribute.
            If AlwaysReturnAsArray Then
                Return New Object() {}
            Else
                Return Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns a Boolean attribute from a search result. A missing attribute throws
    ''' NotImplementedException by default, or gives False when ThrowErrorIfPropDoesNotExist is
    ''' False. A present value that is not a Boolean throws a plain Exception; this includes a
    ''' multi-valued attribute, because GetSRProp returns it as an array.
    ''' </summary>
    Public Shared Function GetSRBooleanProp(ByVal SR As SearchResult, _
                                            ByVal PropName As String, _
                                            Optional ByVal ThrowErrorIfPropDoesNotExist As Boolean = True) As Boolean

        'Check if Needed Prop Exists ...
        If SR Is Nothing Then Throw New ArgumentNullException("SR")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

        If Not SR.Properties.Contains(PropName) Then
            If ThrowErrorIfPropDoesNotExist = True Then
                Throw New NotImplementedException("The Property " & PropName & " does not exist on this object")
            Else
                Return False
            End If
        End If

        ' GetSRProp is called in scalar mode, so for a single value RetVal holds that value
        ' itself.
        Dim RetVal As Object = GetSRProp(SR, PropName)
        If TypeOf RetVal Is Boolean Then
            Return CBool(RetVal)
        Else
            Throw New Exception("The property" & PropName & " is not a boolean value type.")
        End If

    End Function

    ''' <summary>
    ''' Returns an Int32 attribute from a search result. Integer values pass through unchanged and
    ''' numeric strings are parsed. Every other case gives 0: an unparsable string, a multi-valued
    ''' attribute (an array), any other type, or a missing attribute when
    ''' ThrowErrorIfPropDoesNotExist is False.
    ''' </summary>
    Public Shared Function GetSRInt32Prop(ByVal SR As SearchResult, _
                                          ByVal PropName As String, _
                                          Optional ByVal ThrowErrorIfPropDoesNotExist As Boolean = True) As Integer

        'Check if Needed Prop Exists ...
        If SR Is Nothing Then Throw New ArgumentNullException("SR")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

        If Not SR.Properties.Contains(PropName) Then
            If ThrowErrorIfPropDoesNotExist = True Then
                Throw New NotImplementedException("The Property '" & PropName & "' does not exist on this object")
            Else
                ' Nothing converts to 0 in an Integer function, so a missing attribute and a zero
                ' value look the same to the caller.
                Return Nothing
            End If
        End If

        Dim RetVal As Object = GetSRProp(SR, PropName)
        If TypeOf RetVal Is Integer Then

            Return CInt(RetVal)

        ElseIf TypeOf RetVal Is String Then

            Dim RetInt As Integer
            ' Example: the string "42" returns 42, while "4x" fails TryParse and returns 0.
            If Integer.TryParse(CStr(RetVal), RetInt) Then
                Return RetInt
            Else
                Return 0
            End If

        Else
            ' Returns 0 for arrays and for non-string, non-integer values.
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Builds a new, unbound DirectoryEntry that has the source's authentication type, user name,
    ''' password and property-cache mode, pointing at the same object, another absolute path or
    ''' another DN on the same server. Optionally it switches the scheme to GC or LDAP. Most helpers
    ''' in this file use it to move from one entry to a related one without asking for credentials
    ''' again. The caller owns the clone and must dispose it.
    ''' </summary>
    Public Shared Function CloneDirEntry(ByVal source As DirectoryEntry, Optional ByVal NewPath As String = "", _
                                         Optional ByVal ConnectionPrefix As String = "") As DirectoryEntry

        'Return the cloned object
        ' Path should be one of the folowing:
        '   "LDAP://server/DN"
        '   "LDAP://server"
        '   "LDAP://DN"
        '   "DN"

        'Valid ConnectionPrefixes:
        ' GC
        ' LDAP

        If Not String.IsNullOrEmpty(ConnectionPrefix) Then
            ' The prefix check is case-insensitive, so "gc" and "ldap" are accepted. Any other
            ' non-empty prefix throws FormatException before any entry is created.
            If ConnectionPrefix.ToUpper <> "GC" AndAlso ConnectionPrefix.ToUpper <> "LDAP" Then
                Throw New System.FormatException("The ConnectionPrefix parameter of this method must be either GC or LDAP, or empty.  No other values are accepted.")
            End If
        End If

        'Clone The DirectoryEntry
        Dim ClonedDE As New DirectoryEntry

        If String.IsNullOrEmpty(NewPath) Then
            ClonedDE.Path = source.Path
        ElseIf NewPath.StartsWith("LDAP://") OrElse NewPath.StartsWith("GC://") Then
            ClonedDE.Path = NewPath
        Else
            'Assume that it is a DN
            If NewPath.StartsWith("/") Then NewPath = NewPath.Substring(1)
            ClonedDE.Path = String.Join("/", source.Path.Split("/".ToCharArray(), 4), 0, 3) & "/" & NewPath
        End If

        If Not String.IsNullOrEmpty(ConnectionPrefix) Then
            ClonedDE.Path = ConnectionPrefix & ClonedDE.Path.Substring(ClonedDE.Path.IndexOf(":"))
        End If

        ' Copying the authentication settings and credentials keeps the clone bound the same way
        ' as the source. The password is not publicly readable, so it is read by calling a
        ' non-public instance method named GetPassword through reflection, with case-insensitive
        ' binding.
        ClonedDE.AuthenticationType = source.AuthenticationType
        ClonedDE.Username = source.Username
        ClonedDE.UsePropertyCache = source.UsePropertyCache

        'Load Password (using reflection because it is wrapped in a friend method
        ClonedDE.Password = CStr( _
                                source.GetType.GetMethod( _
                                            "GetPassword", _
                                            Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase Or _
                                            Reflection.BindingFlags.NonPublic).Invoke(source, Nothing _
                                            ) _
                          )

        Return ClonedDE
    End Function

    ''' <summary>
    ''' Resolves the NetBIOS domain name for the domain that DE's server defaults to, and remembers
    ''' it in _cachedDomains. A cache hit still needs the default root entry and its
    ''' distinguishedName, because that DN is the cache key.
    ''' </summary>
    Public Shared Function GetNetBIOSDomainNameFromDirObject(ByVal DE As DirectoryEntry) As String

        ' A GC path is switched to LDAP first. The crossRef lookup below then runs over LDAP
        ' against the configuration partition.
        If DE.Path.StartsWith("GC:") Then DE = Common.CloneDirEntry(DE, , "LDAP")

        ' The default root entry belongs to this method and is disposed here, so only the string
        ' result leaves the method.
        Using DefaultRoot As DirectoryEntry = Common.GetDefaultRootEntry(DE)

            Dim DN As String = Common.GetStringProp(DefaultRoot, "distinguishedName")

            ' A cache hit returns without searching the configuration partition.
            If _cachedDomains.ContainsKey(DN) Then
                Return _cachedDomains.Item(DN)
            End If

            ' Three steps, in order: RootDSE gives configurationNamingContext, that DN becomes the
            ' search root, and a subtree search finds the crossRef whose ncName equals the domain
            ' DN. The resources are initialized in this order because each one depends on the one
            ' before it.
            Using crossRefRoot As DirectoryEntry = Common.CloneDirEntry(DE, "/RootDSE"), confRoot As DirectoryEntry = _
                Common.CloneDirEntry(DE, Common.GetStringProp(crossRefRoot, "configurationNamingContext")), _
                searcher As DirectorySearcher = Common.CreateDirectorySearcher(False, confRoot, SearchScope.Subtree, _
                                                                               "(ncname=" & DN & ")", "netBiosName")

                ' Only the first match is used. If FindOne finds nothing, GetSRStringProp receives
                ' Nothing and throws ArgumentNullException, and no cache entry is written.
                _cachedDomains(DN) = Common.GetSRStringProp(searcher.FindOne(), "netbiosname", ControlChars.Cr)

                Return _cachedDomains(DN)
            End Using
        End Using

    End Function

    ''' <summary>
    ''' Resolves a NetBIOS domain name from any object DN by cutting the DN down to its domain part.
    ''' It checks _cachedDomains first and otherwise queries the configuration partition on every
    ''' call. This overload only reads the cache.
    ''' </summary>
    Public Shared Function GetNetBIOSDomainNameFromDirObject(ByVal RootDE As DirectoryEntry, ByVal DN As String) As String

        ' Keeps the DN from the first "dc=", matched case-insensitively. Example:
        ' "CN=u,OU=x,DC=a,DC=b" becomes "DC=a,DC=b". A DN with no dc= part makes IndexOf return
        ' −1, and Substring then throws ArgumentOutOfRangeException.
        Dim domainDN As String = DN.Substring(DN.IndexOf("dc=", StringComparison.OrdinalIgnoreCase))


        ' Lower-casing the key makes no difference to the lookup, because the dictionary already
        ' compares keys with OrdinalIgnoreCase.
        If _cachedDomains.ContainsKey(domainDN.ToLower) Then
            'if the method is used in a stress condition, it is safer not to hit the Configuration Partition at all

            Return _cachedDomains.Item(domainDN.ToLower)
        Else

            ' This is the same RootDSE, configuration partition and crossRef search chain as the
            ' other overload, rooted at RootDE's server and credentials.
            Using crossRefRoot As DirectoryEntry = Common.CloneDirEntry(RootDE, "/RootDSE"), confRoot As DirectoryEntry = _
            Common.CloneDirEntry(RootDE, Common.GetStringProp(crossRefRoot, "configurationNamingContext")), _
            searcher As DirectorySearcher = Common.CreateDirectorySearcher(False, confRoot, SearchScope.Subtree, _
                                                                           "(ncname=" & domainDN & ")", _
                                                                           "netBiosName")

                Return Common.GetSRStringProp(searcher.FindOne(), "netbiosname", ControlChars.Cr)

            End Using

        End If


    End Function

    ''' <summary>
    ''' Returns a search-result attribute as text. Several string values are joined with
    ''' MultiValueDelimiter, which defaults to a carriage return. A single string is returned as it
    ''' is. Non-string values, empty values and a missing attribute give an empty string, unless
    ''' ThrowErrorIfPropDoesNotExist asks for an exception on a missing attribute.
    ''' </summary>
    Public Shared Function GetSRStringProp(ByVal SR As SearchResult,
                                           ByVal PropName As String,
                                           Optional ByVal MultiValueDelimiter As String = ControlChars.Cr,
                                           Optional ByVal ThrowErrorIfPropDoesNotExist As Boolean = False) As String


        'Check if Needed Prop Exists ...
        If SR Is Nothing Then Throw New ArgumentNullException("SR")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

        If Not SR.Properties.Contains(PropName) Then
            If ThrowErrorIfPropDoesNotExist = True Then
                Throw New NotImplementedException("The Property " & PropName & " does not exist on this object")
            Else
                Return ""
            End If
        End If

        ' GetSRProp in array mode always returns an Object array here, which may be empty, so the
        ' Length checks below are safe.
        Dim RetVal As Object() = CType(GetSRProp(SR, PropName, True), Object())
        Dim mvValue As StringBuilder

        ' Only the first element is type-checked. Example: values "a" and "b" with delimiter ","
        ' are appended as "a,b,", and the trailing delimiter is then removed to give "a,b".
        If RetVal.Length > 1 AndAlso TypeOf RetVal(0) Is String Then

            mvValue = New StringBuilder

            For Each MVStrVal As String In RetVal
                mvValue.Append(MVStrVal).Append(MultiValueDelimiter)
            Next

            'Remove last delimiter
            mvValue.Remove(mvValue.Length - MultiValueDelimiter.Length, MultiValueDelimiter.Length)

            Return mvValue.ToString

        ElseIf RetVal.Length = 1 AndAlso TypeOf RetVal(0) Is String Then

            ' A single value needs no joining and is returned directly.
            Return CStr(RetVal(0))

        Else

            ' This covers an empty value set and non-string values such as byte arrays or
            ' integers.
            Return String.Empty

        End If

    End Function

    ''' <summary>
    ''' Returns one byte-array value of a search-result attribute. MultivaluedIndex chooses among
    ''' several values. Failures give an empty array or Nothing, depending on
    ''' ReturnEmptyArrayOnFail. A missing attribute throws NotImplementedException only when
    ''' ReturnEmptyArrayOnFail is False.
    ''' </summary>
    Public Shared Function GetSRBinaryProp(ByVal SR As SearchResult, _
                                           ByVal PropName As String, _
                                           Optional ByVal MultivaluedIndex As Integer = 0, _
                                           Optional ByVal ReturnEmptyArrayOnFail As Boolean = True) As Byte()


        'Check if Needed Prop Exists ...
        If SR Is Nothing Then Throw New ArgumentNullException("SR")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

        ' With the default ReturnEmptyArrayOnFail True, a missing attribute is not an error and
        ' gives a zero-length array.
        If Not SR.Properties.Contains(PropName) Then
            If ReturnEmptyArrayOnFail Then
                Return New Byte(-1) {}
            Else
                Throw New NotImplementedException("The Property " & PropName & " does not exist on this object")
            End If
        End If

        Dim RetVal As Object() = CType(GetSRProp(SR, PropName, True), Object())

        ' This branch handles multi-valued attributes and is the only place MultivaluedIndex is
        ' used.
        If RetVal.Length > 1 Then 'Multi Value Binary

            ' An index past the end is clamped to the last value. Example: 3 values and index 7
            ' return value 2. A negative index is not clamped.
            If MultivaluedIndex >= RetVal.Length Then MultivaluedIndex = RetVal.Length - 1

            If RetVal(MultivaluedIndex) Is Nothing Then
                If ReturnEmptyArrayOnFail = True Then
                    Return New Byte(-1) {}
                Else
                    Return Nothing
                End If
            ElseIf TypeOf RetVal(MultivaluedIndex) Is Byte() Then
                ' The stored byte array is returned as it is, not copied.
                Return DirectCast(RetVal(MultivaluedIndex), Byte())
            Else
                If ReturnEmptyArrayOnFail = True Then
                    Return New Byte(-1) {}
                Else
                    Return Nothing
                End If
            End If

        ElseIf (RetVal.Length = 1 AndAlso TypeOf RetVal(0) Is Byte()) Then

            If RetVal(0) Is Nothing Then
                If ReturnEmptyArrayOnFail Then
                    Return New Byte(-1) {}
                Else
                    Return Nothing
                End If
            Else
                ' A single-valued attribute ignores MultivaluedIndex and returns its only value.
                Return DirectCast(RetVal(0), Byte())
            End If
        Else
            ' This covers no values, or a single value that is not a byte array.
            If ReturnEmptyArrayOnFail Then
                Return New Byte(-1) {}
            Else
                Return Nothing
            End If
        End If

    End Function

    ''' <summary>
    ''' Clears every value of propName on DE, and commits when CommitChanges is True. Commit errors
    ''' are swallowed unless ThrowErrorOnException is True, in which case they are rethrown. The
    ''' pending clear then stays in the cache, since there is no refresh.
    ''' </summary>
    Public Shared Sub DeleteProp(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal propName As String, ByVal CommitChanges As Boolean, Optional ByVal ThrowErrorOnException As Boolean = False)

        If DE Is Nothing Then Throw New ArgumentException("DE")
        If System.String.IsNullOrEmpty(propName) Then Throw New ArgumentException("PropName")

        Try

            ' The attribute is loaded into the cache first, so the Clear below acts on a
            ' collection that reflects the server.
            If Not DE.Properties.Contains(propName) Then DE.RefreshCache(New String() {propName})

        Catch ex As Exception

            ' If loading that single attribute fails, the whole cache is reloaded instead, and a
            ' failure of that reload is ignored as well.
            Try
                DE.RefreshCache()
            Catch
            End Try

        End Try

        ' Clear only marks the attribute for removal in the cache. The server changes on
        ' CommitChanges.
        DE.Properties(propName).Clear()

        If CommitChanges Then
            Try
                DE.CommitChanges()
            Catch ex As Exception

                If ThrowErrorOnException Then
                    Throw
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Reports whether the attribute has at least one value on the server. Any exception, such as
    ''' an unknown attribute or a bind failure, gives False, because the function then ends without
    ''' setting a result.
    ''' </summary>
    Public Shared Function PropExists(ByVal de As DirectoryEntry, ByVal PropName As String) As Boolean

        Try
            ' Reloading just this attribute makes the answer reflect the server rather than stale
            ' cache contents.
            de.RefreshCache(New String() {PropName})

            Return de.Properties(PropName).Count > 0
        Catch
        Finally

            Try
                ' The Finally block always reloads the whole cache. Uncommitted changes on de are
                ' therefore replaced by server values, so callers should not have pending edits
                ' when they call this.
                de.RefreshCache()
            Catch
            End Try

        End Try

    End Function

    ''' <summary>
    ''' Appends Value, or every element when Value is an array, to the existing values of PropName
    ''' instead of replacing them, and commits when asked. An empty string adds nothing and does not
    ''' commit.
    ''' </summary>
    Public Shared Sub AddToProp(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String, ByVal Value As Object, ByVal CommmitChanges As Boolean)

        If DE Is Nothing Then Throw New System.ArgumentNullException("DE")
        If String.IsNullOrEmpty(PropName) Then Throw New System.ArgumentNullException("PropName")
        ' Nothing is rejected with ArgumentException, unlike SetProp, which treats Nothing as
        ' "clear".
        If Value Is Nothing Then Throw New ArgumentException("Value")

        Try

            ' The attribute is loaded first so the new values are added after what the server
            ' already holds. If that fails, a full reload is tried and its own failure is ignored.
            If Not DE.Properties.Contains(PropName) Then DE.RefreshCache(New String() {PropName}) ' if the cache does not contain the property ..

        Catch ex As Exception

            Try
                DE.RefreshCache()
            Catch ex2 As Exception
            End Try

        End Try


        ' The condition is true for any non-string and for a non-empty string. An empty string
        ' skips the whole block, so nothing is added and nothing is committed.
        If Not TypeOf Value Is String OrElse Not String.IsNullOrEmpty(CStr(Value)) Then

            If Value Is Nothing Then
                Exit Sub
            End If

            ' Arrays are added element by element through AddRange, so one call can append several
            ' values.
            If TypeOf Value Is Array Then

                DE.Properties(PropName).AddRange(Value)

            Else

                DE.Properties(PropName).Add(Value)

            End If

            ' On a failed commit the cache is reloaded to discard the rejected additions, and the
            ' exception is rethrown.
            If CommmitChanges Then
                Try
                    DE.CommitChanges()
                Catch ex As Exception
                    DE.RefreshCache()
                    Throw
                End Try
            End If

        End If

    End Sub

    ''' <summary>
    ''' Replaces all values of PropName with Value. An empty string, an empty array or Nothing clear
    ''' the attribute instead. A Long is stored as an ADLargeInt.
    ''' </summary>
    Public Shared Sub SetProp(ByVal DE As System.DirectoryServices.DirectoryEntry, ByVal PropName As String, ByVal Value As Object, ByVal CommmitChanges As Boolean)
        'This method adds the Property if it does not exists; else it replaces all the values with the value supplied ...

        If DE Is Nothing Then Throw New System.ArgumentNullException("DE")

        Try
            ' The attribute is loaded before it is replaced. If fetching fails, a full reload is
            ' tried and its failure is ignored.
            If Not DE.Properties.Contains(PropName) Then DE.RefreshCache(New String() {PropName}) ' if the cache does not contain the property ..
        Catch ex As Exception

            'If Not Exists the fetch will fail raising an exception ..
            Try

                DE.RefreshCache()
            Catch ex2 As Exception
            End Try
        End Try

        ' The three clearing cases (empty string, empty array, Nothing) all turn into removing the
        ' attribute at commit time.
        If TypeOf Value Is String AndAlso String.IsNullOrEmpty(CStr(Value)) = True Then
            DE.Properties(PropName).Clear()
        ElseIf TypeOf Value Is Array AndAlso CType(Value, Array).Length = 0 Then
            'Delete Array Props ...
            DE.Properties(PropName).Clear()

        ElseIf TypeOf Value Is Long Then
            ' A Long is split into two Int32 halves. The right shift is arithmetic, so (v << 32)
            ' >> 32 sign-extends the low word into an Int32. Example: 4294967295 gives HighPart 0
            ' and LowPart −1, and −1 gives HighPart −1 and LowPart −1.
            Dim LI As New ADLargeInt
            LI.HighPart = CInt((CLng(Value) >> 32))
            LI.LowPart = CInt((CLng(Value) << 32) >> 32)
            DE.Properties(PropName).Value = LI
        ElseIf Value Is Nothing Then

            DE.Properties(PropName).Clear()

        Else
            ' Any other value, including Integer, Boolean, byte arrays and non-empty arrays, is
            ' assigned as the whole new value set.
            DE.Properties(PropName).Value = Value

        End If

        ' A failed commit reloads the cache so the rejected value is not still pending, and the
        ' exception is rethrown.
        If CommmitChanges Then
            Try
                DE.CommitChanges()
            Catch ex As Exception
                DE.RefreshCache()
                Throw
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Calls GetProp in array mode and casts the result. A missing attribute gives an empty Object
    ''' array.
    ''' </summary>
    Public Shared Function GetArrayProp(ByVal de As System.DirectoryServices.DirectoryEntry, ByVal PropName As String) As System.Array
        Return CType(Common.GetProp(de, PropName, True), System.Array)
    End Function

    ''' <summary>
    ''' Turns each value into text with ToString. An attribute with a single value still gives a
    ''' one-element array.
    ''' </summary>
    Public Shared Function GetStringArray(ByVal de As System.DirectoryServices.DirectoryEntry, ByVal PropName As String) As String()

        Dim strArray As New List(Of String)

        For Each Value As Object In Common.GetArrayProp(de, PropName)
            strArray.Add(Value.ToString)
        Next

        Return strArray.ToArray

    End Function

    ''' <summary>
    ''' Reads an attribute from DE's property cache, loading it first when needed. A large integer
    ''' is turned into a Long and, when AlwaysReturnAsArray is set, a scalar is wrapped in an array.
    ''' A missing attribute, or any read error, gives an empty array or Nothing. The typed
    ''' DirectoryEntry getters and GetArrayProp go through this method.
    ''' </summary>
    Public Shared Function GetProp(ByVal DE As System.DirectoryServices.DirectoryEntry, _
                                   ByVal PropName As String, _
                                   Optional ByVal AlwaysReturnAsArray As Boolean = False) As Object

        ' Return the Property if it exists. Return something else on failure.
        '   This works in proc.

        If DE Is Nothing Then Throw New System.ArgumentNullException("DE parameter is null")
        If String.IsNullOrEmpty(PropName) Then Throw New System.ArgumentNullException("PropName parameter is null or empty.")

        Try
            ' A ranged name such as "homeMDBBL;range=0-999" is fetched with the range. The values
            ' are then cached under the bare name, so the name is cut at ";" to "homeMDBBL" before
            ' it is read. Unlike the plain path, this always goes back to the server.
            If PropName.ToLower.Contains(";range") Then
                DE.RefreshCache(New String() {PropName})
                PropName = PropName.Substring(0, PropName.IndexOf(";"))
            ElseIf Not DE.Properties.Contains(PropName) Then
                ' A plain attribute is fetched only when it is not already in the cache, so
                ' repeated reads reuse the cache.
                DE.RefreshCache(New String() {PropName})
            End If

        Catch ex As Exception

            'assuming it fails because the attributeescope is base ...
            DE.RefreshCache()

        End Try

        ' If the RefreshCache in the Catch above fails, for example because the bind fails, that
        ' exception propagates to the caller. Errors from here on are caught instead.
        Try
            If DE.Properties.Contains(PropName) Then

                GetProp = DE.Properties(PropName).Value

                ' A large integer is rebuilt as (HighPart << 32) + (LowPart And &HFFFFFFFF). The
                ' mask stops a negative low word from borrowing from the high word. Example:
                ' HighPart 0 and LowPart −1 give 4294967295.
                If TypeOf GetProp Is Common.IADLargeInt Then

                    With DirectCast(GetProp, Common.IADLargeInt)
                        GetProp = (CType(.HighPart, Long) << 32) + (CType(.LowPart, Long) And &HFFFFFFFFL)
                    End With

                ElseIf AlwaysReturnAsArray = True AndAlso Not TypeOf GetProp Is Array Then
                    ' Only scalars are wrapped. Existing arrays pass through, and a converted Long
                    ' is not wrapped because that branch comes first.
                    GetProp = New Object() {GetProp}

                End If

            Else
                'Prop doesn't exist.
                If AlwaysReturnAsArray = True Then
                    ' A missing attribute gives a zero-length Object array in array mode, so
                    ' callers can loop without checking for Nothing.
                    Return Array.CreateInstance(GetType(Object), 0)
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception

            ' Logging is opt-in. The error is appended to a debug file in the application base
            ' directory only when such a file already exists there.
            If System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "Ldap.debug.txt") Then
                System.IO.File.AppendAllText(AppDomain.CurrentDomain.BaseDirectory & "ldap.debug.txt", DateTime.Now.ToString("s") & ":: " & ex.ToString() & ControlChars.CrLf & ControlChars.CrLf)
            End If

            'assuming it fails because the attributeescope is base ...
            Try

                ' The cache is reloaded after the error, and a failure of that reload is ignored.
                DE.RefreshCache()
            Catch ex2 As Exception
            End Try

            If AlwaysReturnAsArray = True Then
                Return Array.CreateInstance(GetType(Object), 0)
            Else
                Return Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Copies an octet-string attribute into a new byte array. Anything else, including
    ''' multi-valued binary attributes, gives an empty array or Nothing.
    ''' </summary>
    Public Shared Function GetBinaryProp(ByVal DE As System.DirectoryServices.DirectoryEntry, _
                                            ByVal PropName As String, _
                                            Optional ByVal ReturnEmptyArrayOnFail As Boolean = True) As Byte()


        If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
        If String.IsNullOrEmpty(PropName) Then Throw New System.ArgumentNullException("PropName parameter is null or empty.")

        Dim RetVal As Object = Common.GetProp(DE, PropName)


        ' The first element is checked with a late-bound index. A multi-valued binary attribute
        ' arrives as an array of byte arrays, so it fails this test and goes to the fallback.
        If TypeOf RetVal Is Array AndAlso CType(RetVal, Array).Length > 0 AndAlso TypeOf RetVal(0) Is Byte Then

            Dim MaxIndex As Integer = CType(RetVal, Array).Length - 1
            Dim NewValue As Byte() = CType(Array.CreateInstance(GetType(Byte), MaxIndex + 1), Byte())

            For i As Integer = 0 To MaxIndex Step 1
                ' The bytes are copied one at a time into a new array, so changing the result
                ' leaves the cached value unchanged.
                NewValue(i) = CByte(RetVal(i))
            Next

            Return NewValue

        ElseIf ReturnEmptyArrayOnFail Then

            Return New Byte(-1) {}

        Else
            Return Nothing
        End If


    End Function

    ''' <summary>
    ''' Returns the attribute when it is a Boolean. A missing attribute and any other type both give
    ''' False.
    ''' </summary>
    Public Shared Function GetBooleanProp(ByVal DE As System.DirectoryServices.DirectoryEntry, _
                                        ByVal PropName As String) As Boolean

        If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
        If System.String.IsNullOrEmpty(PropName) Then Throw New System.ArgumentNullException("PropName parameter is null or empty.")

        Dim RetVal As Object = Common.GetProp(DE, PropName, False)

        If TypeOf RetVal Is Boolean Then
            Return CType(RetVal, Boolean)
        Else
            ' Nothing converts to False in a Boolean function, so "missing" and "false" look the
            ' same to the caller.
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' The default for a missing attribute is 0.
    ''' </summary>
    Public Shared Function GetInt64Prop(ByVal DE As System.DirectoryServices.DirectoryEntry, _
                                        ByVal PropName As String) As Int64
        Return GetInt64Prop(DE, PropName, 0)
    End Function

    ''' <summary>
    ''' Returns a 64-bit attribute. A large-integer value is rebuilt from its halves, a Long is
    ''' returned directly, and a string is parsed. A numeric string that fails to parse gives 0.
    ''' Nothing and any other type, Integer included, give ValueIfNotExists.
    ''' </summary>
    Public Shared Function GetInt64Prop(ByVal DE As System.DirectoryServices.DirectoryEntry, _
                                        ByVal PropName As String, _
                                        ByVal ValueIfNotExists As Int64) As Int64

        If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
        If System.String.IsNullOrEmpty(PropName) Then Throw New System.ArgumentNullException("PropName parameter is null or empty.")

        Dim RetVal As Object = Common.GetProp(DE, PropName, False)

        ' This uses the same high/low joining as GetProp. It still applies when GetProp has left a
        ' large-integer object unconverted.
        If TypeOf RetVal Is IADLargeInt Then

            With CType(RetVal, IADLargeInt)
                Return (CType(.HighPart, Long) << 32) + (CType(.LowPart, Long) And &HFFFFFFFFL)
            End With

        ElseIf TypeOf RetVal Is Int64 Then
            Return CType(RetVal, Int64)
        ElseIf TypeOf RetVal Is String Then
            Dim temp As Int64

            ' A string that parses to 0 also fails the second test, but that branch returns 0 as
            ' well. Only unparsable text behaves differently from ValueIfNotExists.
            If Int64.TryParse(DirectCast(RetVal, String), temp) AndAlso temp <> Nothing Then
                Return temp
            Else
                Return CLng(0)
            End If


        Else
            'Assuming that the prop does not exists ..
            Return ValueIfNotExists
        End If

    End Function

    ''' <summary>
    ''' Returns an Int32 attribute. A numeric string is parsed, and an unparsable string gives 0,
    ''' not ValueIfNotExists. Nothing and other types, such as Long or arrays, give
    ''' ValueIfNotExists.
    ''' </summary>
    Public Shared Function GetInt32Prop(ByVal DE As System.DirectoryServices.DirectoryEntry, _
                                        ByVal PropName As String, _
                                        ByVal ValueIfNotExists As Int32) As Int32


        If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
        If System.String.IsNullOrEmpty(PropName) Then Throw New System.ArgumentNullException("PropName parameter is null or empty.")

        Dim RetVal As Object = Common.GetProp(DE, PropName, False)

        If TypeOf RetVal Is Int32 Then
            Return CType(RetVal, Int32)
        ElseIf TypeOf RetVal Is String Then
            Dim temp As Int32

            ' Example: "512" returns 512, while "abc" returns 0 even when ValueIfNotExists is
            ' something else.
            If Int32.TryParse(CType(RetVal, String), temp) Then
                Return temp
            Else
                Return 0
            End If
        Else
            'Assuming that the prop does not exists ..
            Return ValueIfNotExists
        End If

    End Function

    ''' <summary>
    ''' The default for a missing attribute is 0.
    ''' </summary>
    Public Shared Function GetInt32Prop(ByVal DE As System.DirectoryServices.DirectoryEntry, _
                                        ByVal PropName As String) As Int32

        Return GetInt32Prop(DE, PropName, 0)

    End Function

#End Region

    ''' <summary>
    ''' Finds server objects under configContainer in the given site whose msExchCurrentServerRoles
    ''' has bit 4 set and whose serialNumber contains "ersion 14". It returns one cloned entry per
    ''' match, and the caller owns them all. siteDN is inserted into the filter text as given.
    ''' </summary>
    Public Shared Function Get2010CASServersForSite(configContainer As DirectoryEntry, siteDN As String) As DirectoryEntry()

        Dim servers As New List(Of DirectoryEntry)()

        ' The matching rule OID 1.2.840.113556.1.4.803 is the LDAP bitwise-AND rule, so ":=4"
        ' matches when that bit is set, whatever the other bits are.
        Using searcher = CreateDirectorySearcher(False, configContainer, SearchScope.Subtree, _
                                                 "(&(msexchserversite=" & siteDN & _
                                                 ")(msExchCurrentServerRoles:1.2.840.113556.1.4.803:=4)(serialNumber=*ersion 14*))", _
                                                 New String() {"distinguishedName"})

            Using results = searcher.FindAll()

                ' A Nothing result gives an empty array instead of an exception.
                If results Is Nothing Then
                    Return servers.ToArray()
                End If

                For Each SR As SearchResult In results
                    ' SR.Path is a full ADsPath, so CloneDirEntry uses it unchanged and only
                    ' copies configContainer's credentials and authentication settings.
                    servers.Add(CloneDirEntry(configContainer, SR.Path))
                Next

            End Using

        End Using

        Return servers.ToArray()

    End Function

    ''' <summary>
    ''' Same search as the 2010 variant, but with role bit 16384 and serialNumber containing "ersion
    ''' 15.0".
    ''' </summary>
    Public Shared Function Get2013CASServersForSite(configContainer As DirectoryEntry, siteDN As String) As DirectoryEntry()

        Dim servers As New List(Of DirectoryEntry)()

        ' The 2013, 2016 and 2019 searches use the same role bit and differ only in the
        ' serialNumber substring: 15.0, 15.1 or 15.2.
        Using searcher = CreateDirectorySearcher(False, configContainer, SearchScope.Subtree, _
                                                 "(&(msexchserversite=" & siteDN & _
                                                 ")(msExchCurrentServerRoles:1.2.840.113556.1.4.803:=16384)(serialNumber=*ersion 15.0*))", _
                                                 New String() {"distinguishedName"})

            Using results = searcher.FindAll()

                If results Is Nothing Then
                    Return servers.ToArray()
                End If

                For Each SR As SearchResult In results
                    servers.Add(CloneDirEntry(configContainer, SR.Path))
                Next

            End Using

        End Using

        Return servers.ToArray()

    End Function

    ''' <summary>
    ''' Same as the 2013 search, except that serialNumber must contain "ersion 15.1".
    ''' </summary>
    Public Shared Function Get2016CASServersForSite(configContainer As DirectoryEntry, siteDN As String) As DirectoryEntry()

        Dim servers As New List(Of DirectoryEntry)()

        Using searcher = CreateDirectorySearcher(False, configContainer, SearchScope.Subtree, _
                                                 "(&(msexchserversite=" & siteDN & _
                                                 ")(msExchCurrentServerRoles:1.2.840.113556.1.4.803:=16384)(serialNumber=*ersion 15.1*))", _
                                                 New String() {"distinguishedName"})

            Using results = searcher.FindAll()

                If results Is Nothing Then
                    Return servers.ToArray()
                End If

                For Each SR As SearchResult In results
                    servers.Add(CloneDirEntry(configContainer, SR.Path))
                Next

            End Using

        End Using

        Return servers.ToArray()

    End Function

    ''' <summary>
    ''' Same as the 2013 search, except that serialNumber must contain "ersion 15.2".
    ''' </summary>
    Public Shared Function Get2019CASServersForSite(configContainer As DirectoryEntry, siteDN As String) As DirectoryEntry()

        Dim servers As New List(Of DirectoryEntry)()

        Using searcher = CreateDirectorySearcher(False, configContainer, SearchScope.Subtree, _
                                                 "(&(msexchserversite=" & siteDN & _
                                                 ")(msExchCurrentServerRoles:1.2.840.113556.1.4.803:=16384)(serialNumber=*ersion 15.2*))", _
                                                 New String() {"distinguishedName"})

            Using results = searcher.FindAll()

                If results Is Nothing Then
                    Return servers.ToArray()
                End If

                For Each SR As SearchResult In results
                    servers.Add(CloneDirEntry(configContainer, SR.Path))
                Next

            End Using

        End Using

        Return servers.ToArray()

    End Function

    ''' <summary>
    ''' Reloads only networkAddress, then hands its values to the overload that parses them. A
    ''' missing attribute gives an empty string.
    ''' </summary>
    Public Shared Function GetFQDNFromNetworkAddress(DE As DirectoryEntry) As String
        ' Refreshing just this one attribute keeps other cached values, including uncommitted
        ' ones, unchanged.
        DE.RefreshCache(New String() {"networkAddress"})

        If DE.Properties.Contains("networkAddress") Then
            Return GetFQDNFromNetworkAddress(DE.Properties("networkAddress"))
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns the host part of the first value that begins with "ncacn_ip_tcp" (case-insensitive),
    ''' or an empty string when no value does.
    ''' </summary>
    Public Shared Function GetFQDNFromNetworkAddress(NetworkAddress As PropertyValueCollection) As String

        For Each addr As Object In NetworkAddress
            If TypeOf addr Is String AndAlso DirectCast(addr, String).StartsWith("ncacn_ip_tcp", StringComparison.OrdinalIgnoreCase) Then
                ' The value is split on ":" and element 1 is taken. Example: "ncacn_ip_tcp:NAME"
                ' gives "NAME". A matching value with no colon has no element 1, so the lookup
                ' throws IndexOutOfRangeException.
                Return DirectCast(addr, String).Split(New Char() {":"c})(1)
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Same parsing as the PropertyValueCollection overload, for values that come from a search
    ''' result.
    ''' </summary>
    Public Shared Function GetFQDNFromNetworkAddress(NetworkAddress As ResultPropertyValueCollection) As String

        For Each addr As Object In NetworkAddress
            If TypeOf addr Is String AndAlso DirectCast(addr, String).StartsWith("ncacn_ip_tcp", StringComparison.OrdinalIgnoreCase) Then
                Return DirectCast(addr, String).Split(New Char() {":"c})(1)
            End If
        Next

        Return ""

    End Function


    ''' <summary>
    ''' Returns the first value of a multi-valued attribute that matches RegexPattern,
    ''' case-insensitive by default, or Nothing when none matches.
    ''' </summary>
    Public Shared Function GetFirstMatchFromMultiValueString(DE As DirectoryEntry, _
                                                             MultiValuedPropName As String, _
                                                             RegexPattern As String, _
                                                             Optional RegexOptions As RegexOptions = System.Text.RegularExpressions.RegexOptions.IgnoreCase) As String

        Return DirectCast(Common.GetStringArray(DE, MultiValuedPropName), IEnumerable(Of String)).FirstOrDefault( _
                    Function(txt) Regex.IsMatch(txt, RegexPattern, RegexOptions))
    End Function

    ''' <summary>
    ''' Returns an attribute as text. String arrays are joined with MultiValueDelimiter, and a
    ''' single string is returned directly. Arrays of non-strings, other scalars such as numbers or
    ''' Booleans, and a missing attribute all give an empty string.
    ''' </summary>
    Public Shared Function GetStringProp(ByVal DE As System.DirectoryServices.DirectoryEntry, _
                                        ByVal PropName As String, _
                                        Optional ByVal MultiValueDelimiter As String = ControlChars.Cr) As String


        If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
        If System.String.IsNullOrEmpty(PropName) Then Throw New System.ArgumentNullException("PropName parameter is null or empty.")

        Dim PropObject As Object = Common.GetProp(DE, PropName, False)

        ' Several string values arrive as an array from GetProp. Only the first element is
        ' type-checked before every element is cast to String.
        If TypeOf PropObject Is Array Then

            If CType(PropObject, Array).Length > 0 AndAlso TypeOf PropObject(0) Is String Then

                Dim mvValue As New StringBuilder

                For Each MVStrVal As String In CType(PropObject, Array)
                    ' Example: namingContexts values "X" and "Y" joined with the default carriage
                    ' return give "X" + Cr + "Y". GetRootEntries splits on that same carriage
                    ' return.
                    mvValue.Append(MVStrVal).Append(MultiValueDelimiter)
                Next

                'Remove last delimiter
                mvValue.Remove(mvValue.Length - MultiValueDelimiter.Length, MultiValueDelimiter.Length)

                Return mvValue.ToString

            Else

                Return String.Empty

            End If

        ElseIf TypeOf PropObject Is String Then
            ' A single string value comes back as it is.
            Return DirectCast(PropObject, String)

        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Builds a credentialed entry for rootPath on Server. It first reads defaultNamingContext from
    ''' RootDSE to choose the bind style, and tries the process identity before the supplied
    ''' credentials. When the default naming context starts with "o=", the user name is rewritten
    ''' and Secure is not added. The caller owns the returned entry.
    ''' </summary>
    Public Shared Function GetDirectoryEntry(ByVal Server As String, ByVal User As String, ByVal Password As String, Optional ByVal rootPath As String = "/RootDSE") As DirectoryEntry

        ' rootPath is normalized to begin with "/". A bare "/" becomes "/RootDSE", so "DC=a,DC=b"
        ' ends up as "/DC=a,DC=b".
        If Not rootPath.StartsWith("/") Then rootPath = "/" & rootPath

        If rootPath = "/" Then
            rootPath = "/RootDSE"
        End If

        ' The first attempt uses no credentials, so it binds as the calling process. If that read
        ' fails, GetStringProp throws, and the Catch retries with the supplied user name and
        ' password.
        Dim DE As New DirectoryEntry("LDAP://" & Server & "/RootDSE")

        Dim defaultNamingContext As String

        Try

            defaultNamingContext = GetStringProp(DE, "defaultnamingcontext")

        Catch ex As Exception
            ' The failed entry is disposed before the second attempt. The retry uses Secure and
            ' ServerBind, and its own failure propagates to the caller.
            DE.Dispose()

            DE = New DirectoryEntry("LDAP://" & Server & "/RootDSE", _
                            User, _
                            Password, _
                            DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.ServerBind)

            defaultNamingContext = GetStringProp(DE, "defaultnamingcontext")

        End Try

        If defaultNamingContext.StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then

            If User.Contains("@") Then
                User = "cn=" & User.Split("@"c)(0) & ",dc=" & User.Split("@"c)(1) & ",cn=admin"
            ElseIf User.Contains("\") Then
                User = "cn=" & User.Split("\"c)(1) & ",dc=" & User.Split("\"c)(0) & ",cn=admin"
            ElseIf User.Contains("/") Then
                User = "cn=" & User.Split("/"c)(1) & ",dc=" & User.Split("/"c)(0) & ",cn=admin"
            End If

        Else
            ' Secure authentication is added only for naming contexts that do not start with "o=".
            DE.AuthenticationType = DE.AuthenticationType Or DirectoryServices.AuthenticationTypes.Secure
        End If

        DE.Path = DE.Path.Replace("/RootDSE", rootPath)

        ' ServerBind is always added. The possibly rewritten user name and the password are set
        ' last, and they take effect on the next bind.
        DE.AuthenticationType = DE.AuthenticationType Or DirectoryServices.AuthenticationTypes.ServerBind
        DE.Username = User
        DE.Password = Password

        Return DE

    End Function

    ''' <summary>
    ''' Binds as the calling process to rootPath on Server, then adds Secure when
    ''' defaultNamingContext starts with "o=" and always adds ServerBind. This is the opposite
    ''' Secure choice from the credentialed overload. The caller owns the entry.
    ''' </summary>
    Public Shared Function GetDirectoryEntry(ByVal Server As String, Optional ByVal rootPath As String = "/RootDSE") As DirectoryEntry

        If rootPath = "/" Then
            rootPath = "/RootDSE"
        End If

        'Authtype for PW based
        Dim defaultNamingContext As String
        ' Unlike the other overload, rootPath is not given a leading "/" here. It must already
        ' start with one to form a valid path.
        Dim DE As New DirectoryEntry("LDAP://" & Server & rootPath)

        ' defaultnamingcontext is read from the rootPath entry itself. When rootPath is not
        ' RootDSE the attribute is usually absent, so the result is an empty string and Secure is
        ' not added.
        defaultNamingContext = GetStringProp(DE, "defaultnamingcontext")

        If defaultNamingContext.StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then
            DE.AuthenticationType = DE.AuthenticationType Or DirectoryServices.AuthenticationTypes.Secure
        End If

        DE.AuthenticationType = DE.AuthenticationType Or DirectoryServices.AuthenticationTypes.ServerBind

        Return DE

    End Function

    Public Shared Function GetDefaultRootEntry(ByVal Server As String, ByVal User As String, ByVal Password As String) As DirectoryEntry
        Dim DE As New DirectoryEntry("LDAP://" & Server & "/RootDSE")

        Dim defaultNamingContext As String

        Try

            defaultNamingContext = GetStringProp(DE, "defaultnamingcontext")

        Catch ex As Exception
            DE.Dispose()

            DE = New DirectoryEntry("LDAP://" & Server & "/RootDSE", _
                            User, _
                            Password, _
                            DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.ServerBind)

            defaultNamingContext = GetStringProp(DE, "defaultnamingcontext")

        End Try


        If defaultNamingContext.StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then

            If User.Contains("@") Then
                User = "cn=" & User.Split("@"c)(0) & ",dc=" & User.Split("@"c)(1) & ",cn=admin"
            ElseIf User.Contains("\") Then
                User = "cn=" & User.Split("\"c)(1) & ",dc=" & User.Split("\"c)(0) & ",cn=admin"
            ElseIf User.Contains("/") Then
                User = "cn=" & User.Split("/"c)(1) & ",dc=" & User.Split("/"c)(0) & ",cn=admin"
            End If

        Else
            DE.AuthenticationType = DE.AuthenticationType Or DirectoryServices.AuthenticationTypes.Secure
        End If

        ' The path moves from RootDSE to the domain root named by defaultNamingContext, on the
        ' same server.
        DE.Path = DE.Path.Replace("/RootDSE", "/" & defaultNamingContext)

        DE.AuthenticationType = DE.AuthenticationType Or DirectoryServices.AuthenticationTypes.ServerBind
        DE.Username = User
        DE.Password = Password
        Return DE
    End Function

    ''' <summary>
    ''' Binds to Server's RootDSE as the calling process and moves the path to the default naming
    ''' context. Secure is added only for "o=" naming contexts, and ServerBind always. The caller
    ''' owns the entry.
    ''' </summary>
    Public Shared Function GetDefaultRootEntry(ByVal Server As String) As DirectoryEntry

        'Authtype for PW based
        Dim defaultNamingContext As String

        Dim DE As New DirectoryEntry("LDAP://" & Server & "/RootDSE")
        defaultNamingContext = GetStringProp(DE, "defaultnamingcontext")

        If defaultNamingContext.StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then

            DE.AuthenticationType = DE.AuthenticationType Or DirectoryServices.AuthenticationTypes.Secure

        End If

        DE.Path = DE.Path.Replace("/RootDSE", "/" & defaultNamingContext)
        DE.AuthenticationType = DE.AuthenticationType Or DirectoryServices.AuthenticationTypes.ServerBind

        Return DE

    End Function

    ''' <summary>
    ''' Clones entry to its server's RootDSE with the same credentials, then points the clone at the
    ''' default naming context. The caller owns the result, and the authentication flags are copied
    ''' unchanged from entry.
    ''' </summary>
    Public Shared Function GetDefaultRootEntry(ByVal entry As DirectoryEntry) As System.DirectoryServices.DirectoryEntry

        Dim DE As DirectoryEntry = CloneDirEntry(entry, "/RootDSE")

        Dim defaultNamingContext As String = GetStringProp(DE, "defaultnamingcontext")

        DE.Path = DE.Path.Replace("/RootDSE", "/" & defaultNamingContext)

        Return DE

    End Function

    ''' <summary>
    ''' Clones entry to RootDSE and repoints it at the DN in RootDSE's serverName attribute. The
    ''' result is bound to the same server with the same credentials, and the caller owns it.
    ''' </summary>
    Public Shared Function GetDCEntry(ByVal entry As DirectoryEntry) As System.DirectoryServices.DirectoryEntry

        Dim DE As DirectoryEntry = CloneDirEntry(entry, "/RootDSE")

        Dim serverName As String = GetStringProp(DE, "serverName")

        DE.Path = DE.Path.Replace("/RootDSE", "/" & serverName)

        Return DE

    End Function


    ''' <summary>
    ''' Reads dsServerName from RootDSE, binds to that DN, and returns its parent entry. Despite the
    ''' name, the returned entry is the object that contains the NTDS settings, not the settings
    ''' object.
    ''' </summary>
    Public Shared Function GetNtdsServerNameForDC(DC As DirectoryEntry) As System.DirectoryServices.DirectoryEntry

        Using DSE As DirectoryEntry = CloneDirEntry(DC, "/RootDSE")
            Dim NTDSServerName As String = GetStringProp(DSE, "dsServerName")

            Using ntds As DirectoryEntry = CloneDirEntry(DC, NTDSServerName)

                ' Parent creates a new entry before the Using blocks dispose the intermediate
                ' entries. The caller owns the returned parent.
                Return ntds.Parent
            End Using
        End Using


    End Function

    ''' <summary>
    ''' Returns the configuration naming context of entry's server, or a child of it when subPath is
    ''' given. The result is Nothing when no naming context has the configuration class. The caller
    ''' owns the returned entry.
    ''' </summary>
    Public Shared Function GetConfigContainer(ByVal entry As DirectoryEntry, Optional ByVal subPath As String = "") As System.DirectoryServices.DirectoryEntry

        Dim retEnt As DirectoryEntry = Nothing

        Dim roots() As DirectoryEntry = GetRootEntries(entry)

        For Each root As DirectoryEntry In roots

            ' Naming contexts come from RootDSE's namingContexts in server order, and the first
            ' one whose schema class is "configuration" wins.
            If root.SchemaClassName.Equals("configuration", StringComparison.OrdinalIgnoreCase) Then

                If Not String.IsNullOrEmpty(subPath) Then

                    ' A trailing comma is added when it is missing, so "cn=Partitions" and
                    ' "cn=Partitions," both work.
                    If Not subPath.EndsWith(",") Then
                        subPath &= ","
                    End If
                    ' Example: subPath "cn=Partitions" and a configuration DN
                    ' "CN=Configuration,DC=a" give the clone path DN
                    ' "cn=Partitions,CN=Configuration,DC=a" on the same server.
                    retEnt = CloneDirEntry(root, subPath & GetStringProp(root, "distinguishedName"))
                    Exit For
                Else
                    retEnt = root
                    Exit For
                End If
            Else
                ' Naming contexts checked before the match are closed here. The remaining ones are
                ' left as they are once the loop exits.
                root.Close()
            End If

        Next

        Return retEnt

    End Function


    ''' <summary>
    ''' Lists domain controllers from the configuration partition. Server objects under cn=Sites are
    ''' joined to crossRefs under cn=Partitions by their domain DN. Each server yields the site
    ''' entry, the server entry, the DNS host name, the NetBIOS and DNS domain names, a bit from
    ''' NTDS Settings options, msDS-IsRODC and the operating system text. Servers that fail any step
    ''' are logged and skipped, not thrown.
    ''' </summary>
    Public Shared Function GetDomainControllersInfo(ByVal dir As DirectoryEntry, Optional OnlyFromThisDomainDN As String = "") As DomainControllerInfo()

        ' Any entry that is not already the configuration object is swapped for the configuration
        ' container of its server.
        If dir.SchemaClassName <> "configuration" Then

            dir = GetConfigContainer(dir, "")

        End If

        If Not String.IsNullOrEmpty(OnlyFromThisDomainDN) Then
            ' The optional filter is cut to its domain part from the first "DC=". Example:
            ' "CN=x,DC=a,DC=b" becomes "DC=a,DC=b". It is later compared with each server's domain
            ' DN, ignoring case.
            OnlyFromThisDomainDN = OnlyFromThisDomainDN.Substring(OnlyFromThisDomainDN.IndexOf("DC=", StringComparison.OrdinalIgnoreCase))
        End If

        Dim dcs As New List(Of DomainControllerInfo)

        ' The partition map is keyed by ncName, ignoring case. Every crossRef child is added,
        ' including ones without a NetBIOS name, and a later duplicate ncName overwrites an
        ' earlier one.
        Dim domainInfoDic As New Dictionary(Of String, DomainPartitionInfo)(StringComparer.OrdinalIgnoreCase)
        'Get the domains and names

        Dim partitions As DirectoryEntry = GetConfigContainer(dir, "cn=Partitions")

        ' Each child of cn=Partitions becomes a DomainPartitionInfo that keeps its entry and its
        ' NetBiosName, dnsRoot and ncName.
        For Each partition As Object In partitions.Children

            domainInfoDic(GetStringProp(DirectCast(partition, DirectoryEntry), "ncName")) _
                = New DomainPartitionInfo(DirectCast(partition, DirectoryEntry), _
                                          GetStringProp(DirectCast(partition, DirectoryEntry), "NetBiosName"), _
                                          GetStringProp(DirectCast(partition, DirectoryEntry), "dnsRoot"), _
                                          GetStringProp(DirectCast(partition, DirectoryEntry), "ncName"))

        Next

        ' Server objects are searched under cn=Sites. The search returns full result objects
        ' because each server is then bound and read.
        Dim sites As DirectoryEntry = GetConfigContainer(dir, "cn=Sites")


        'Get the DCs

        Using searcher As DirectorySearcher = CreateDirectorySearcher(True, sites, SearchScope.Subtree, "(&(objectclass=server))")

            ' Each server is handled inside its own Try, so one bad server only produces a log
            ' entry and the loop moves on.
            Using servers As SearchResultCollection = searcher.FindAll()

                For Each server As SearchResult In servers
                    Try
                        ' Servers with no distinguishedName, dnsHostname or serverReference are
                        ' skipped silently through Continue For.
                        Dim ServerEntry As DirectoryEntry = server.GetDirectoryEntry

                        Dim serverDN As String = Common.GetStringProp(ServerEntry, "distinguishedName")

                        If String.IsNullOrEmpty(serverDN) Then
                            Continue For
                        End If

                        Dim serverFQDN As String = Common.GetStringProp(ServerEntry, "dnsHostname")

                        If String.IsNullOrEmpty(serverFQDN) Then
                            Continue For
                        End If

                        Dim severReference As String = Common.GetStringProp(ServerEntry, "serverReference")

                        If String.IsNullOrEmpty(severReference) Then
                            Continue For
                        End If

                        ' The domain DN is taken from serverReference starting at the first "dc=".
                        ' Example: "CN=DC1,OU=Domain Controllers,DC=a,DC=b" gives "DC=a,DC=b". A
                        ' reference with no dc= part throws, and that server is logged and
                        ' skipped.
                        Dim dn As String = severReference.Substring(severReference.IndexOf("dc=", StringComparison.OrdinalIgnoreCase))

                        If String.IsNullOrEmpty(dn) Then
                            Continue For
                        End If

                        ' When a domain filter was given, servers of other domains are skipped.
                        If Not String.IsNullOrEmpty(OnlyFromThisDomainDN) AndAlso Not OnlyFromThisDomainDN.Equals(dn, StringComparison.OrdinalIgnoreCase) Then
                            Continue For
                        End If


                        Dim serverRefEntry As DirectoryEntry = CloneDirEntry(ServerEntry, severReference)

                        ' A domain DN with no matching crossRef throws KeyNotFoundException, so
                        ' that server is logged and skipped.
                        Dim domainNetBios As String = domainInfoDic.Item(dn).NetBIOSName

                        ' "cn=servers," is 11 characters long, so the text after it is the DN of
                        ' the site. Example: "CN=DC1,CN=Servers,CN=S1,CN=Sites,..." gives
                        ' "CN=S1,CN=Sites,...", which becomes the site entry.
                        Dim name As String = serverDN.Substring(serverDN.IndexOf("cn=servers", StringComparison.OrdinalIgnoreCase) + 11)

                        Dim serverEntry2 As DirectoryEntry = CloneDirEntry(dir, name)

                        ' Children.Find throws when the NTDS Settings child is missing, so that
                        ' server is logged and skipped.
                        Dim NTDSSettings As DirectoryEntry = ServerEntry.Children.Find("cn=NTDS Settings")

                        ' Tests bit 0 (mask 1) of the NTDS Settings options. A missing options
                        ' value reads as 0. Despite the variable name, the constructor call below
                        ' stores this value in IsGlobalCatalog.
                        Dim isReadOnly As Boolean = ((Common.GetInt32Prop(NTDSSettings, "options") And 1) = 1)

                        Dim msdsRODCProp As Boolean = Common.PropExists(ServerEntry, "msDS-IsRODC")

                        ' msDS-IsRODC is read only when it exists. PropExists reloads the server
                        ' entry's cache as a side effect.
                        Dim isRODC As Boolean = If(msdsRODCProp, Common.GetBooleanProp(ServerEntry, "msDS-IsRODC"), False)

                        Dim osVersion As String

                        ' Operating system details come from the computer object named by
                        ' serverReference. A failure here gives a placeholder text with the error
                        ' message instead of dropping the server.
                        Try
                            osVersion = String.Concat(Common.GetStringProp(serverRefEntry, "operatingSystem"), " - ", Common.GetStringProp(serverRefEntry, "operatingSystemVersion"))
                        Catch ex As Exception
                            osVersion = "<Unable to get version: " & ex.Message & ">"
                        End Try


                        ' The arguments go in the constructor's order: partition, site entry,
                        ' server entry, FQDN, NetBIOS name, DNS name, site name, then isReadOnly
                        ' into IsGlobalCatalog and isRODC into IsReadOnlyDC.
                        dcs.Add(New DomainControllerInfo(domainInfoDic.Item(dn), _
                                                         serverEntry2, _
                                                         ServerEntry, _
                                                         serverFQDN, _
                                                         domainNetBios, _
                                                         domainInfoDic.Item(dn).DnsName, _
                                                         Common.GetStringProp(serverEntry2, "name"), _
                                                         isReadOnly, _
                                                         isRODC, _
                                                         osVersion))

                    Catch ex As Exception
                        ' Per-server errors are appended with a timestamp and the process name to
                        ' UnhandledExceptions.txt in the application directory. The server is then
                        ' left out of the result.
                        IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - Current Method: Common.GetDomainControllersInfo" & vbCrLf & vbTab & ex.Message & vbCrLf & vbCrLf & vbCrLf)
                    End Try

                Next

            End Using

        End Using

        Return dcs.ToArray()

    End Function

    ''' <summary>
    ''' Binds to Server's RootDSE and returns one cloned entry per value of namingContexts, carrying
    ''' the supplied credentials. The user name is rewritten for "o=" directories, and Secure is
    ''' added otherwise. An empty namingContexts gives a zero-length array, and the caller owns
    ''' every entry.
    ''' </summary>
    Public Shared Function GetRootEntries(ByVal server As String, ByVal User As String, ByVal Password As String) As DirectoryEntry()

        Dim dse As New DirectoryEntry("LDAP://" & server & "/RootDSE")

        ' This read happens before any credentials are set, so it binds as the calling process.
        If GetStringProp(dse, "defaultnamingcontext").StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then

            If User.Contains("@") Then
                User = "cn=" & User.Split("@"c)(0) & ",dc=" & User.Split("@"c)(1) & ",cn=admin"
            ElseIf User.Contains("\") Then
                User = "cn=" & User.Split("\"c)(1) & ",dc=" & User.Split("\"c)(0) & ",cn=admin"
            ElseIf User.Contains("/") Then
                User = "cn=" & User.Split("/"c)(1) & ",dc=" & User.Split("/"c)(0) & ",cn=admin"
            End If

        Else
            dse.AuthenticationType = dse.AuthenticationType Or DirectoryServices.AuthenticationTypes.Secure
        End If

        ' ServerBind and the credentials are set on dse before the clones are made, and
        ' CloneDirEntry copies them to every naming-context entry.
        dse.AuthenticationType = dse.AuthenticationType Or DirectoryServices.AuthenticationTypes.ServerBind
        dse.Username = User
        dse.Password = Password

        'Pass in the Root DSE ....

        Dim roots As String() = GetStringProp(dse, "namingContexts").Split(ControlChars.Cr.ToString().ToCharArray(), StringSplitOptions.RemoveEmptyEntries)

        ' GetUpperBound(0) + 1 equals the number of contexts, and is 0 when the split gave
        ' nothing.
        Dim retRoots() As DirectoryEntry = CType(Array.CreateInstance(GetType(DirectoryEntry), roots.GetUpperBound(0) + 1), Global.System.DirectoryServices.DirectoryEntry())

        For e As Int32 = 0 To roots.GetUpperBound(0) Step 1

            retRoots(e) = Common.CloneDirEntry(dse, roots(e))

        Next

        Return retRoots

    End Function

    ''' <summary>
    ''' Same as the credentialed overload, but it starts from a clone of entry's RootDSE, so the
    ''' credentials come from entry. Secure is added for "o=" contexts and ServerBind always. The
    ''' caller owns every returned entry.
    ''' </summary>
    Public Shared Function GetRootEntries(ByVal entry As DirectoryEntry) As System.DirectoryServices.DirectoryEntry()

        Dim dse As DirectoryEntry = CloneDirEntry(entry, "/RootDSE")


        If GetStringProp(dse, "defaultnamingcontext").StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then
            dse.AuthenticationType = dse.AuthenticationType Or DirectoryServices.AuthenticationTypes.Secure
        End If

        dse.AuthenticationType = dse.AuthenticationType Or DirectoryServices.AuthenticationTypes.ServerBind
        Dim roots As String() = GetStringProp(dse, "namingContexts").Split(ControlChars.Cr.ToString().ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
        Dim retRoots() As DirectoryEntry = CType(Array.CreateInstance(GetType(DirectoryEntry), roots.GetUpperBound(0) + 1), DirectoryEntry())

        For e As Int32 = 0 To roots.GetUpperBound(0) Step 1
            retRoots(e) = Common.CloneDirEntry(dse, roots(e))

        Next
        Return retRoots

    End Function

    ''' <summary>
    ''' Measures TCP connect time to TargetHostName:TCP_Port up to PingCount times over IPv4 and
    ''' returns each time in milliseconds. The first failed connect ends the series, so the list can
    ''' be shorter than PingCount, and it is empty when the first attempt fails.
    ''' </summary>
    Public Shared Function TcpPing(ByVal TargetHostName As String, ByVal TCP_Port As Integer, Optional ByVal PingCount As Integer = 5, Optional ByVal PingIntervalMS As Integer = 500) As List(Of Double)

        Dim returnValue As New List(Of Double)
        Dim stpW As New Stopwatch

        For i As Int32 = 1 To PingCount

            ' A new socket is used for each attempt, so every sample is a full connect. The Using
            ' block disposes the socket even after Exit For.
            Using ConnSock As New Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)
                ConnSock.Blocking = True

                stpW.Reset()
                stpW.Start()

                Try
                    ' Only the Connect call is timed. The stopwatch is reset and started just
                    ' before it and stopped right after.
                    ConnSock.Connect(TargetHostName, TCP_Port)
                    stpW.Stop()

                    Dim connectionTime As Double = stpW.Elapsed.TotalMilliseconds

                    returnValue.Add(connectionTime)

                    ConnSock.Close()

                Catch ex As Exception

                    Try
                        ConnSock.Close()
                    Catch ex2 As Exception

                    End Try

                    ' A failure ends the loop right away. The Sleep below is skipped, and the
                    ' Finally block still stops the stopwatch.
                    Exit For

                Finally
                    stpW.Stop()

                End Try

                ' The pause also runs after the last successful attempt, so a full series takes at
                ' least PingCount × PingIntervalMS milliseconds.
                System.Threading.Thread.Sleep(PingIntervalMS) 'No need to test again and again ...

            End Using

        Next

        Return returnValue

    End Function

#Region "  Get Exchange Entry from OU entry "

    ''' <summary>
    ''' Builds the full Exchange servers and databases model from the configuration partition
    ''' reachable through configEntry.
    ''' </summary>
    Public Shared Function GetExchangeServersAndDatabases(ByVal configEntry As DirectoryServices.DirectoryEntry) As ExchServersAndDatabases

        Return New ExchServersAndDatabases(configEntry)

    End Function

#End Region

#Region " Common Searching Functions "

    ''' <summary>
    ''' Runs a subtree search under searchRoot and binds each result to a DirectoryEntry. No
    ''' attributes are requested, so the whole set is loaded. The caller owns every returned entry.
    ''' </summary>
    Public Shared Function FindDirectoryObject(ByVal searchRoot As DirectoryEntry, ByVal searchFilter As String) As DirectoryEntry()

        Dim returnValue As New List(Of DirectoryEntry)

        Using srcr As DirectorySearcher = CreateDirectorySearcher(True, searchRoot, SearchScope.Subtree, searchFilter)

            Using results As SearchResultCollection = srcr.FindAll()

                For Each result As SearchResult In results

                    returnValue.Add(result.GetDirectoryEntry)

                Next

            End Using

        End Using

        Return returnValue.ToArray()
    End Function

    ''' <summary>
    ''' Builds a configured DirectorySearcher that the caller must dispose. When no properties are
    ''' passed, ParamArray supplies an empty array and the searcher keeps its property list empty,
    ''' so all attributes are loaded. Passing Nothing explicitly throws.
    ''' </summary>
    Public Shared Function CreateDirectorySearcher(ByVal CacheResults As Boolean, _
                                                   ByVal RootDE As DirectoryEntry, _
                                                   ByVal Scope As SearchScope, _
                                                   ByVal Filter As String, _
                                                   ByVal ParamArray PropertiesToLoad As String()) As DirectorySearcher
        ' A common method used by all functions to make sure the enumeration of computers is reliable.

        If RootDE Is Nothing Then Throw New ArgumentNullException("RootDE parameter is null")
        If PropertiesToLoad Is Nothing Then Throw New ArgumentNullException("PropertiesToLoad parameter is null or empty.")

        Dim searchFor As New DirectorySearcher(RootDE)

        With searchFor

            .PropertiesToLoad.Clear()

            ' The list is cleared first so only the requested attributes are loaded. An empty
            ' request leaves it empty.
            If PropertiesToLoad IsNot Nothing AndAlso PropertiesToLoad.Length > 0 Then
                .PropertiesToLoad.AddRange(PropertiesToLoad)
            End If

            ' A non-zero PageSize makes the searcher use paged results, so result sets larger than
            ' one server response still come back in full.
            .SearchScope = Scope

            'Page size of N
            .PageSize = 99

            'ChaseReferrals
            .ReferralChasing = ReferralChasingOption.External

            'Filter
            .Filter = Filter

            'Adjust the server time limit (in seconds ...)
            .ServerTimeLimit = New TimeSpan(0, 5, 0) 'Set 5 minutes

            ' CacheResults decides whether the results can be enumerated more than once. Callers
            ' that only loop once pass False.
            .CacheResults = CacheResults

            'Set up client timeout
            .ClientTimeout = New TimeSpan(0, 5, 0) 'Set 5 minutes

            'Set up server side timeout
            .ServerPageTimeLimit = New TimeSpan(0, 5, 0) 'Set 5 Minutes

        End With


        ' The searcher holds RootDE but does not own it, so disposing the searcher leaves RootDE
        ' to the caller.
        Return searchFor

    End Function

#End Region

#Region " Get AD Object "


    Private Shared Function DoADBind(ByVal Username As String, _
                                     ByVal password As String, _
                                     ByVal domain As String, _
                                     ByVal BindOptions As System.DirectoryServices.AuthenticationTypes, _
                                     ByVal Connectionstring As String, _
                                     ByVal is55 As Boolean) As DirectoryServices.DirectoryEntry


        Dim Result As DirectoryEntry
        Dim UserName2 As String

        If is55 Then
            ' Username in the form of cn=<name>,dc=<domain>,cn=admin

            If Username.Contains("@") Then
                UserName2 = "cn=" & Username.Split("@"c)(0) & ",dc=" & Username.Split("@"c)(1) & ",cn=admin"
            ElseIf Username.Contains("/") Then
                UserName2 = "cn=" & Username.Split("/"c)(1) & ",dc=" & Username.Split("/"c)(0) & ",cn=admin"
            ElseIf Username.Contains("\") Then
                UserName2 = "cn=" & Username.Split("\"c)(1) & ",dc=" & Username.Split("\"c)(0) & ",cn=admin"
            Else
                UserName2 = "cn=" & Username & ",dc=" & domain & ",cn=admin"
            End If

            ' For is55 any bind options the caller passed are replaced by ServerBind alone.
            BindOptions = System.DirectoryServices.AuthenticationTypes.ServerBind

        Else
            ' Without a domain the user name is passed as given, which suits "u@d" or
            ' already-qualified names.
            If String.IsNullOrEmpty(domain) Then
                UserName2 = Username
            Else
                UserName2 = domain & "\" & Username
            End If
        End If

        ' An empty user name, or a plain name with no domain and no "@", "\" or "/", binds without
        ' credentials, so the password is ignored.
        If String.IsNullOrEmpty(Username) OrElse (String.IsNullOrEmpty(domain) AndAlso Username.IndexOfAny("@\/".ToCharArray()) = -1) Then
            Result = New DirectoryEntry(Connectionstring)

        ElseIf Not Connectionstring.StartsWith("LDAP://cn=", StringComparison.OrdinalIgnoreCase) Then
            Result = New DirectoryEntry(Connectionstring, _
                                      UserName2, _
                                      password, _
                                      BindOptions Or System.DirectoryServices.AuthenticationTypes.ServerBind _
                                      )
        Else
            'LDP Specific.
            Result = New DirectoryEntry(Connectionstring, _
                                      UserName2, _
                                      password, _
                                      BindOptions _
                                      )
        End If


        ' DirectoryEntry binds lazily, so touching NativeGuid makes a bad path or bad credentials
        ' throw inside GetAdObject's Try blocks. GC paths and is55 binds skip this.
        If Not Connectionstring.Contains("GC://") AndAlso Not is55 Then
            Dim nativeGuid As String = Result.NativeGuid
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Binds to an object by DN or ADsPath, trying three times. First the path as given, then the
    ''' path with its RDN values escaped by TranslateDNPath, then that path again with Encryption
    ''' added. The first bind that succeeds is returned. An empty DN, or three failures, give
    ''' Nothing, and the last exception is stored in refEx.
    ''' </summary>
    Public Shared Function GetAdObject(ByVal ObjectDN As String, _
                                       Optional ByVal domain As String = "", _
                                       Optional ByVal Username As String = "", _
                                       Optional ByVal Password As String = "", _
                                       Optional ByVal Is55 As Boolean = False, _
                                        Optional ByVal ServerLessBind As Boolean = False, _
                                       Optional ByRef refEx As Exception = Nothing) As DirectoryServices.DirectoryEntry

        Dim Result As DirectoryEntry = Nothing
        ' An empty DN skips all attempts and returns Nothing without setting refEx.
        If ObjectDN <> String.Empty Then

            Dim BindOptions As System.DirectoryServices.AuthenticationTypes = AuthenticationTypes.Secure

            ' ServerLessBind adds ReadonlyServer to Secure, and this carries into all three
            ' attempts.
            If ServerLessBind Then
                BindOptions = AuthenticationTypes.Secure Or AuthenticationTypes.ReadonlyServer
            End If

            Dim Connectionstring As String

            If ObjectDN.Contains("LDAP://") Or ObjectDN.Contains("GC://") Then
                Connectionstring = ObjectDN
            Else
                Connectionstring = "LDAP://" & ObjectDN
            End If

            ' The errors of the first two attempts are discarded, so refEx only ever holds the
            ' third attempt's exception.
            Try
                Return DoADBind(Username, Password, domain, BindOptions, Connectionstring, Is55)
            Catch
            End Try

            ' If TranslateDNPath itself throws, Connectionstring keeps its previous value and the
            ' third attempt retries that untranslated path.
            Try
                Connectionstring = TranslateDNPath(Connectionstring)

                Return DoADBind(Username, Password, domain, BindOptions, Connectionstring, Is55)
            Catch
            End Try


            ' Encryption is added on top of the earlier options for the last attempt only.
            Try
                BindOptions = BindOptions Or AuthenticationTypes.Encryption
                Return DoADBind(Username, Password, domain, BindOptions, Connectionstring, Is55)
            Catch ex As Exception
                refEx = ex
                Return Nothing
            End Try

        End If

        Return Result

    End Function

    Public Shared Function TranslateDNPath(ByVal inputStr As String) As String

        Dim delimitedChars As String = "DC|CN|OU|O|STREET|L|ST|C|UID"

        ' The lookbehind requires "TYPE=" at the start or after a comma, and the lazy value ends
        ' just before the next ",TYPE=" or at the end. A comma that is not followed by a known
        ' type therefore stays inside the value: in "CN=A, B,OU=X" the first value is "A, B".
        Dim pattern As String = String.Format("(?<=(?:,|^)(?<precede>{0})=).+?(?:(?=,(?:{0})=)|$)", delimitedChars)

        Dim server As String = ""
        Dim port As String = ""
        Dim connType As String = ""


        ' ExtractDN throws ArgumentException when no "TYPE=" part is found, and otherwise fills
        ' server, port and connType when they are present.
        Dim DN As String = ExtractDN(inputStr, server, port, connType)

        Dim serverPrefix As String = ""
        If connType <> "" Then
            serverPrefix = connType & "://"
            If server <> "" Then
                serverPrefix &= server
                If port <> "" Then
                    serverPrefix &= ":" & port
                End If
                serverPrefix &= "/"
            End If
        End If

        Try

            'Process the RDN one by one
            'splitted into smaller pieces
            Dim dnRegex As New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Compiled Or RegexOptions.Singleline)
            ' Each match is one RDN value. The attribute type is captured in the "precede" group
            ' inside the lookbehind and reused with its original case.
            Dim matches As MatchCollection = dnRegex.Matches(DN)


            'Rebuild the DN again
            Dim str As New StringBuilder("")

            Dim translatedToken As String
            If matches.Count > 0 Then

                ' Values are escaped one at a time, so the commas that separate RDNs are never
                ' escaped, only those inside values.
                For Each rdn As Match In matches
                    translatedToken = Common.TranslateToken(rdn.Value)
                    ' TranslateToken gives an empty string when its escaping fails, and Nothing
                    ' for an empty value. Both abort the whole translation here.
                    If String.IsNullOrEmpty(translatedToken) Then
                        Throw New ArgumentException(String.Format("TranslateDNPath: invalid RDN {0}", rdn.Value))
                    End If

                    ' A comma separator goes before every RDN after the first.
                    If str.Length > 0 Then
                        str.Append(String.Format(",{0}={1}", rdn.Groups("precede").Value, translatedToken))
                    Else
                        'reinsert types
                        str.Append(String.Format("{0}={1}", rdn.Groups("precede").Value, translatedToken))
                    End If

                Next

            End If

            ' When no RDN matched, only the prefix is returned.
            Return serverPrefix & str.ToString

        Catch ex As Exception
            Throw
        End Try


    End Function

    ''' <summary>
    ''' Escapes a single RDN value: a leading space or "#" and a trailing space become hex escapes,
    ''' and any of / &lt; &gt; ; " = , + CR LF * or a stray backslash become backslash plus two hex
    ''' digits. A value without reserved characters is returned after the space and "#" handling
    ''' only. Nothing or empty gives Nothing, and a failure gives an empty string.
    ''' </summary>
    Public Shared Function TranslateToken(ByVal inputStr As String) As String

        If inputStr Is Nothing OrElse inputStr = "" Then
            Return Nothing
        End If

        'fix the leading/trailing space
        ' 2.4.2.4 Distinguished Names
        ' A leading space or trailing space in a name component MUST be escaped with a leading "\20"
        If inputStr.StartsWith(" ") Then
            ' A leading space becomes "\20", because the hex code of a space is 20. Example: " A"
            ' becomes "\20A".
            inputStr = "\" & AscW(" ").ToString("X2") & inputStr.Substring(1)
        ElseIf inputStr.StartsWith("#") Then
            ' A leading "#" becomes "\23". This is an ElseIf, so a value that starts with a space
            ' never gets this step.
            inputStr = "\" & AscW("#").ToString("X2") & inputStr.Substring(1)
        End If

        ' A trailing space that is not already escaped becomes "\20". Example: "A " becomes
        ' "A\20".
        If inputStr.EndsWith(" ") AndAlso Not inputStr.EndsWith("\ ") Then
            inputStr = inputStr.Substring(0, inputStr.Length - 1) & "\20"
        End If

        'Check if the token already has weird char which makes it invalid
        Dim pattern As String = "[/<>;""=,+\r\n*]"

        'Check if RDN component contains reserved characters
        If Not Regex.IsMatch(inputStr, pattern) Then
            ' The hex escapes added above contain no reserved character, so a value with only
            ' those escapes leaves here.
            Return inputStr
        End If

        ' The first pass turns characters that are already backslash-escaped into hex, keeping the
        ' existing backslash: "a\,b" becomes "a\2Cb". The second pass hex-escapes bare reserved
        ' characters and backslashes not followed by two hex digits: "a+b" becomes "a\2Bb" and
        ' "a\qb" becomes "a\5Cqb". Existing "\2C"-style escapes pass through both passes
        ' unchanged.
        Try
            'process the first pattern. 
            'We check for values with abnormalities such as
            'escaped reserved characters
            'improper escape usage of the backslash character
            'parts of the name must be separated by a comma   ( ¸ ). 
            'This must be done after the DN is parsed into name components

            inputStr = EncodeTokenIntoHexByPattern(inputStr, "(?<=\\)(?<reserved>[/<>;""=,+\r\n*])|(?<=\\)(?<reserved>\\)(?![/<>;""=,+\r\n*])", "reserved")

            'process the second pattern.
            'We check for values that need mapping
            inputStr = EncodeTokenIntoHexByPattern(inputStr, "(?<!\\)(?<reserved>[/<>;""=,+\r\n*])|(?<reserved>\\)(?![0-9a-f]{2})", "reserved", False)

        Catch ex As Exception
            'critical error here
            'the designated string could not be encoded
            'propably due to invalid escaping sequence

            Return String.Empty

        End Try

        ' A value that had reserved characters is returned with both escaping passes applied.
        Return inputStr

    End Function

    ''' <summary>
    ''' Uses one regex to split an input into optional scheme, server and port, and the DN that
    ''' starts at the first known "TYPE=" part. The ByRef outputs are assigned only when their group
    ''' matched, so the caller's initial values remain otherwise.
    ''' </summary>
    Private Shared Function ExtractDN(ByVal inputStr As String, ByRef server As String, ByRef port As String, ByRef connectionType As String) As String

        ' The scheme part is optional and anchored at the start. The dn group must begin with CN,
        ' OU, DC, O, STREET, L, ST, C or UID followed by "=".
        Dim pattern As String = "(?:^(?<ConnType>LDAP|GC)://(?:(?<server>[\w!@#$%^&()-_'{}.~]+?)(?::(?<port>\d+))?/)?)?(?<dn>(?:CN|OU|DC|O|STREET|L|ST|C|UID)=.+)"

        Dim DN As String = ""

        Dim m As Match = Regex.Match(inputStr, pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        If m.Success Then
            DN = m.Groups("dn").Value

            If m.Groups("ConnType").Success Then connectionType = m.Groups("ConnType").Value.ToUpper
            If m.Groups("server").Success Then server = m.Groups("server").Value
            If m.Groups("port").Success Then port = m.Groups("port").Value
        Else
            ' Input with no recognizable "TYPE=" part is rejected here, and GetAdObject's second
            ' attempt then fails.
            Throw New ArgumentException("ObjectDN parameter is invalid in ExtractADSPrefix")
        End If

        Return DN

    End Function

    ''' <summary>
    ''' Rebuilds inputStr, replacing the single character captured by group replGrp in each match
    ''' with its two-digit hex code. With ignoreBackSlash False a backslash is written first.
    ''' Unmatched text is copied unchanged. The matchOptions parameter is not used, and matching
    ''' always uses IgnoreCase and Singleline.
    ''' </summary>
    Private Shared Function EncodeTokenIntoHexByPattern(ByVal inputStr As String, ByVal pattern As String, ByVal replGrp As String, Optional ByVal ignoreBackSlash As Boolean = True, Optional ByVal matchOptions As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline) As String

        Dim matches As MatchCollection = Regex.Matches(inputStr, pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        Dim encodedDN As New StringBuilder

        Dim laststart As Integer
        If matches.Count > 0 Then

            laststart = 0
            For Each m As Match In matches

                Dim spaces As Integer
                ' The index of the captured character, not of the whole match, decides where
                ' copying stops. Lookbehinds make the two usually the same.
                spaces = m.Groups(replGrp).Captures(0).Index


                ' Copies the text between the previous replaced character and this one.
                encodedDN.Append(inputStr.Substring(laststart, spaces - laststart))

                If ignoreBackSlash = True Then
                    ' With ignoreBackSlash True only the hex digits are written, because the
                    ' escaping backslash already in the input stays in front. Example: "," becomes
                    ' "2C" after an existing "\".
                    encodedDN.Append(Asc(m.Groups(replGrp).Value).ToString("X2"))
                Else
                    ' A bare reserved character gets a new backslash as well. Example: "+" becomes
                    ' "\2B".
                    encodedDN.Append("\")
                    encodedDN.Append(Asc(m.Groups(replGrp).Value).ToString("X2"))
                End If


                ' Exactly one character is consumed per match, so copying resumes just after it.
                laststart = m.Groups(replGrp).Captures(0).Index + 1
            Next

            ' The text after the last match is copied to finish the result.
            encodedDN.Append(inputStr.Substring(laststart, inputStr.Length - laststart))
        Else
            encodedDN.Append(inputStr)
        End If

        Return encodedDN.ToString

    End Function


#End Region

#Region " Helper Classes "
    ''' <summary>
    ''' Holds one domain controller as collected by GetDomainControllersInfo: the server entry, its
    ''' site entry, the domain partition info and values read at collection time. The entries stay
    ''' open and belong to whoever holds this object.
    ''' </summary>
    Public Class DomainControllerInfo
        Public ReadOnly Entry As System.DirectoryServices.DirectoryEntry
        Public ReadOnly SiteEntry As System.DirectoryServices.DirectoryEntry
        Public ReadOnly Partition As Common.DomainPartitionInfo
        Public ReadOnly FQDN As String
        Public ReadOnly NetBiosDomain As String
        Public ReadOnly DNSDomain As String
        Public ReadOnly SiteName As String
        Public ReadOnly IsGlobalCatalog As Boolean
        Public ReadOnly IsReadOnlyDC As Boolean
        Public ReadOnly OSVersion As String

        ''' <summary>
        ''' The fields are assigned in the order listed. GetDomainControllersInfo passes the NTDS
        ''' Settings options bit as isGlobalCatalog and msDS-IsRODC as isReadOnlyDC.
        ''' </summary>
        Public Sub New(ByVal partition As Common.DomainPartitionInfo, _
                        ByVal siteEntry As System.DirectoryServices.DirectoryEntry, _
                        ByVal entry As System.DirectoryServices.DirectoryEntry, _
                        ByVal fQDN As String, _
                        ByVal netBiosDomain As String, _
                        ByVal dNSDomain As String, _
                        ByVal siteName As String,
                        ByVal isGlobalCatalog As Boolean, _
                        ByVal isReadOnlyDC As Boolean, _
                        ByVal oSVersion As String)
            Me.Entry = entry
            Me.SiteEntry = siteEntry
            Me.Partition = partition
            Me.FQDN = fQDN
            Me.NetBiosDomain = netBiosDomain
            Me.DNSDomain = dNSDomain
            Me.SiteName = siteName
            Me.IsGlobalCatalog = isGlobalCatalog
            Me.IsReadOnlyDC = isReadOnlyDC
            Me.OSVersion = oSVersion
        End Sub

    End Class

    ''' <summary>
    ''' Describes one crossRef under cn=Partitions: its entry plus its NetBIOS name, DNS root and
    ''' naming-context DN. For crossRefs without those attributes the strings are empty.
    ''' </summary>
    Public Class DomainPartitionInfo
        Public Entry As System.DirectoryServices.DirectoryEntry
        Public ReadOnly NetBIOSName As String
        Public ReadOnly DnsName As String
        Public ReadOnly NCName As String

        Public Sub New(ByVal entry As System.DirectoryServices.DirectoryEntry, _
                       ByVal netBIOSName As String, _
                       ByVal dnsName As String, _
                       ByVal nCName As Object)
            Me.Entry = entry
            Me.NetBIOSName = netBIOSName
            Me.DnsName = dnsName
            ' nCName is declared as Object and cast to String, so a non-string value throws
            ' InvalidCastException here.
            Me.NCName = CType(nCName, String)
        End Sub

    End Class

    ''' <summary>
    ''' Builds Exchange servers, mailbox and public folder databases, and public folder mailboxes
    ''' once in the constructor, then exposes them as arrays. Each property call returns a new array
    ''' copy of the stored collections.
    ''' </summary>
    Public Class ExchServersAndDatabases

        ''' <summary>
        ''' Servers are keyed by server DN, ignoring case, so each server appears once even when it
        ''' owns several databases.
        ''' </summary>
        Private _servers As New Dictionary(Of String, ExchangeServer)(StringComparer.OrdinalIgnoreCase)
        Private _mbxDatabases As New List(Of ExchangeMailboxDatabase)
        Private _pfDatabases As New List(Of ExchangePublicFolderDatabase)
        Private _pfMailboxes As New List(Of ExchangeMailbox)

        Private _exchContainer As DirectoryEntry

        ''' <summary>
        ''' Copied from the dictionary values on each call, in no guaranteed order.
        ''' </summary>
        Public ReadOnly Property Servers() As ExchangeServer()
            Get
                Return _servers.Values.ToArray()
            End Get
        End Property

        Public ReadOnly Property MailboxDatabases() As ExchangeMailboxDatabase()
            Get
                Return _mbxDatabases.ToArray()
            End Get
        End Property

        Public ReadOnly Property PublicFolderMailboxes() As ExchangeMailbox()
            Get
                Return _pfMailboxes.ToArray()
            End Get
        End Property

        Public ReadOnly Property PublicFolderDatabases() As ExchangePublicFolderDatabase()
            Get
                Return _pfDatabases.ToArray()
            End Get
        End Property


        ''' <summary>
        ''' Works in four steps, in order. It finds all mailbox and public folder databases under
        ''' the Exchange services container. It finds public folder mailboxes and keeps those whose
        ''' homeMDB is one of the mailbox databases found. It adds one server per distinct server DN
        ''' of the mailbox databases, then any further servers that only host public folder
        ''' databases. Every database binds to its owning server during construction.
        ''' </summary>
        Public Sub New(ByVal configEntry As DirectoryServices.DirectoryEntry)

            ' The Exchange services container under configuration is the search root for the
            ' databases and the source entry for server clones. It is kept for the whole object's
            ' life.
            Me._exchContainer = Common.GetConfigContainer(configEntry, "cn=Microsoft Exchange,cn=Services")

            'first harvest the database and the servers it is related to ..
            Using srcr As DirectorySearcher = Common.CreateDirectorySearcher(True, _
                                                                             Me._exchContainer, _
                                                                             SearchScope.Subtree, _
                                                                             "(|(objectcategory=msExchPrivateMDB)(objectcategory=msExchPublicMDB))", _
                                                                             "objectClass")

                Using results As SearchResultCollection = srcr.FindAll()

                    For Each result As SearchResult In results

                        ' objectClass is multi-valued. GetSRStringProp joins the values, so
                        ' EndsWith tests the last value in the list.
                        If Common.GetSRStringProp(result, "objectClass").EndsWith("msExchPrivateMDB", StringComparison.OrdinalIgnoreCase) Then
                            _mbxDatabases.Add(New ExchangeMailboxDatabase(result.GetDirectoryEntry))
                        ElseIf Common.GetSRStringProp(result, "objectClass").EndsWith("msExchPublicMDB", StringComparison.OrdinalIgnoreCase) Then
                            _pfDatabases.Add(New ExchangePublicFolderDatabase(result.GetDirectoryEntry))
                        End If


                    Next

                End Using
            End Using


            'Now get mailboxes in the public folder store

            Dim rootEntry As DirectoryEntry = Common.GetDefaultRootEntry(configEntry)


            'remember to exclude PublicMailboxes ....
            Using srcr As DirectorySearcher = Common.CreateDirectorySearcher(True, _
                                                                             rootEntry, _
                                                                             SearchScope.Subtree, _
                                                                             "(&(msExchRecipientTypeDetails=68719476736)(!(msExchCU=*))(|(&(msExchVersion<=2251799813685248)(!(msExchVersion=2251799813685248)))(!(msExchVersion=*))))", _
                                                                             New String() {"distinguishedName", "msExchRecipientTypeDetails", "displayName", "msExchMailboxGuid", "homeMDB"})

                ' The search runs over the domain naming context for recipients whose
                ' msExchRecipientTypeDetails equals the PublicFolderMailbox value. It also
                ' requires no msExchCU and an msExchVersion strictly below 2251799813685248 or
                ' absent.
                Using results As SearchResultCollection = srcr.FindAll()

                    For Each result As SearchResult In results
                        ' Copying the loop variable into a local gives the lambda below this
                        ' iteration's value.
                        Dim savedResult As SearchResult = result

                        Dim savedDB As ExchangeMailboxDatabase

                        ' The mailbox is matched to a known database by comparing homeMDB with
                        ' each database DN, ignoring case.
                        savedDB = _mbxDatabases.FirstOrDefault(Function(db) db.DN.Equals(Common.GetSRStringProp(savedResult, "homeMDB"), StringComparison.OrdinalIgnoreCase))

                        If savedDB IsNot Nothing Then
                            ' Mailboxes whose homeMDB is not among the databases found are
                            ' dropped. Kept ones reuse the database's entry for later binds.
                            Me._pfMailboxes.Add(New ExchangeMailbox(savedDB.Entry, Common.GetSRStringProp(savedResult, "distinguishedName")))
                        End If

                    Next
                End Using
            End Using

            ' Servers are created only for server DNs not seen yet, so a server with several
            ' databases is built once.
            For Each MbDB As ExchangeMailboxDatabase In Me._mbxDatabases

                Dim tempMbDb As ExchangeMailboxDatabase = MbDB

                ' tempMbDb is a local copy so the Where lambda compares against this database and
                ' not a later loop value.
                If Not Me._servers.ContainsKey(MbDB.ServerDN) Then

                    Dim CasPfDBs As IEnumerable(Of ExchangePublicFolderDatabase)

                    ' Public folder databases are assigned to the server by FQDN match, ignoring
                    ' case, not by server DN.
                    CasPfDBs = Me._pfDatabases.Where(Function(d) d.ServerFQDN.Equals(tempMbDb.ServerFQDN, StringComparison.OrdinalIgnoreCase))


                    ' The server entry is a clone of the Exchange container at the server DN. The
                    ' full mailbox list is passed, and the server constructor keeps only its own
                    ' databases.
                    Me._servers(MbDB.ServerDN) _
                        = New ExchangeServer(Common.CloneDirEntry(Me._exchContainer, MbDB.ServerDN),
                                             Me._mbxDatabases, CasPfDBs.ToArray())

                End If
            Next

            ' Servers that host only public folder databases are added last.
            For Each PfDb As ExchangePublicFolderDatabase In Me._pfDatabases
                If Not Me._servers.ContainsKey(PfDb.ServerDN) Then

                    ' Unlike the loop above, these servers receive every public folder database,
                    ' with no filtering by server.
                    Me._servers(PfDb.ServerDN) _
                        = New ExchangeServer(Common.CloneDirEntry(Me._exchContainer, PfDb.ServerDN),
                                             Me._mbxDatabases, Me._pfDatabases.ToArray())
                End If
            Next

        End Sub


        ''' <summary>
        ''' Describes one Exchange server: name, FQDN from networkAddress, SerialNumber text and a
        ''' version number derived from it, plus the mailbox and public folder databases assigned to
        ''' it.
        ''' </summary>
        Public Class ExchangeServer

            Public ReadOnly Entry As DirectoryEntry

            Public ReadOnly Name As String
            Public ReadOnly FQDN As String
            Public ReadOnly VersionString As String
            Public ReadOnly VersionNumber As Integer

            Private ReadOnly _MailboxDatabases As ExchangeMailboxDatabase()
            Private ReadOnly _PublicFolderDatabases As ExchangePublicFolderDatabase()

            'Marked for removal.  Use Constructor with list.
            Friend Sub New(serverEntry As System.DirectoryServices.DirectoryEntry)

                ' This constructor finds its own databases by searching the whole Exchange
                ' services container and matching msExchOwningServer to this server's DN.
                Entry = serverEntry

                Name = Common.GetStringProp(Entry, "name")
                FQDN = Common.GetFQDNFromNetworkAddress(Entry)
                VersionString = Common.GetStringProp(Entry, "SerialNumber")

                ' The version is chosen by substring tests on SerialNumber, checked in this order.
                ' Example: text containing "ersion 15.1" gives 2016, while "ersion 5.5" gives 55.
                ' Text that matches none of the tests gives 2000.
                If VersionString.Contains("ersion 15.0") Then
                    VersionNumber = 2013
                ElseIf VersionString.Contains("ersion 15.2") Then
                    VersionNumber = 2019
                ElseIf VersionString.Contains("ersion 15.1") Then
                    VersionNumber = 2016
                ElseIf VersionString.Contains("ersion 14") Then
                    VersionNumber = 2010
                ElseIf VersionString.Contains("ersion 8") Then
                    VersionNumber = 2007
                ElseIf VersionString.Contains("ersion 6.5") Then
                    VersionNumber = 2003
                ElseIf VersionString.Contains("ersion 5.5") Then
                    VersionNumber = 55
                Else
                    VersionNumber = 2000
                End If

                Dim ServerDN As String = Common.GetStringProp(serverEntry, "distinguishedName")

                Dim exchContainer As DirectoryEntry = Common.GetConfigContainer(serverEntry, "cn=Microsoft Exchange,cn=Services")

                Dim mbxDBs As New List(Of ExchangeMailboxDatabase)
                Dim pfDBs As New List(Of ExchangePublicFolderDatabase)

                ' Two attributes are loaded: objectClass to tell the two database kinds apart, and
                ' msExchOwningServer to filter by owner.
                Using srcr As DirectorySearcher = Common.CreateDirectorySearcher(True, exchContainer, SearchScope.Subtree, "(|(objectcategory=msExchPrivateMDB)(objectcategory=msExchPublicMDB))", "objectClass", "msExchOwningServer")

                    Using results As SearchResultCollection = srcr.FindAll

                        For Each result As SearchResult In results

                            ' Only the first objectClass value is compared, with exact equality
                            ' ignoring case. This differs from ExchServersAndDatabases, which
                            ' checks the end of the joined list.
                            If result.Properties("objectClass")(0).ToString().Equals("msExchPrivateMDB", StringComparison.OrdinalIgnoreCase) Then

                                If Common.GetSRStringProp(result, "msExchOwningServer").Equals(ServerDN, StringComparison.OrdinalIgnoreCase) Then
                                    mbxDBs.Add(New ExchangeMailboxDatabase(result.GetDirectoryEntry))
                                End If

                            ElseIf result.Properties("objectClass")(0).ToString().Equals("msExchPublicMDB", StringComparison.OrdinalIgnoreCase) Then

                                If Common.GetSRStringProp(result, "msExchOwningServer").Equals(ServerDN, StringComparison.OrdinalIgnoreCase) Then
                                    pfDBs.Add(New ExchangePublicFolderDatabase(result.GetDirectoryEntry))
                                End If

                            End If
                        Next

                    End Using

                End Using

                ' Both arrays are always set here, possibly empty, so the properties never see
                ' Nothing from this constructor.
                Me._PublicFolderDatabases = pfDBs.ToArray()
                Me._MailboxDatabases = mbxDBs.ToArray()

            End Sub

            ''' <summary>
            ''' Uses a database list the caller already collected instead of searching. It keeps
            ''' only the databases whose ServerDN equals this entry's distinguishedName, ignoring
            ''' case. The public folder array is stored as given, Nothing included.
            ''' </summary>
            Friend Sub New(ByVal entry As DirectoryEntry, ByVal databases As List(Of ExchangeMailboxDatabase), Optional ByVal pfDatabase As ExchangePublicFolderDatabase() = Nothing)

                Me.Entry = entry

                Me.Name = Common.GetStringProp(entry, "name")
                Me.FQDN = Common.GetFQDNFromNetworkAddress(entry)
                Me.VersionString = Common.GetStringProp(entry, "SerialNumber")

                If Me.VersionString.Contains("ersion 15.0") Then
                    Me.VersionNumber = 2013
                ElseIf Me.VersionString.Contains("ersion 15.2") Then
                    Me.VersionNumber = 2019
                ElseIf Me.VersionString.Contains("ersion 15.1") Then
                    Me.VersionNumber = 2016
                ElseIf Me.VersionString.Contains("ersion 14") Then
                    Me.VersionNumber = 2010
                ElseIf Me.VersionString.Contains("ersion 8") Then
                    Me.VersionNumber = 2007
                ElseIf Me.VersionString.Contains("ersion 6.5") Then
                    Me.VersionNumber = 2003
                ElseIf Me.VersionString.Contains("ersion 5.5") Then
                    Me.VersionNumber = 55
                Else
                    Me.VersionNumber = 2000
                End If

                Dim ServerDN As String = Common.GetStringProp(entry, "distinguishedName")

                Dim mbxDBs As New List(Of ExchangeMailboxDatabase)

                ' A Nothing list leaves the server with no mailbox databases, which is how
                ' GetServerEntry builds one.
                If databases IsNot Nothing Then
                    For Each db As ExchangeMailboxDatabase In databases.Where(Function(d) d.ServerDN.Equals(ServerDN, StringComparison.OrdinalIgnoreCase))
                        mbxDBs.Add(db)
                    Next
                End If


                ' pfDatabase is stored without filtering. When it is Nothing, the property below
                ' returns an empty array.
                Me._PublicFolderDatabases = pfDatabase
                Me._MailboxDatabases = mbxDBs.ToArray()

            End Sub

            ''' <summary>
            ''' Returns the stored array, or an empty array when none was set.
            ''' </summary>
            Public ReadOnly Property MailboxDatabases() As ExchangeMailboxDatabase()
                Get
                    If Me._MailboxDatabases Is Nothing Then
                        Return {}
                    Else
                        Return Me._MailboxDatabases
                    End If
                End Get
            End Property

            ''' <summary>
            ''' Returns an empty array in place of Nothing, so callers can loop without checking.
            ''' </summary>
            Public ReadOnly Property PublicFolderDatabases() As ExchangePublicFolderDatabase()
                Get
                    If Me._PublicFolderDatabases Is Nothing Then
                        Return {}
                    End If

                    Return Me._PublicFolderDatabases
                End Get
            End Property


            ''' <summary>
            ''' Summing MailboxCount makes each database load its mailbox backlinks, so this
            ''' ToString can cost many directory reads.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Me.FQDN & " [" & Me.VersionNumber & "] - " & Me.MailboxDatabases.Sum(Function(d) d.MailboxCount).ToString() & " Mailboxes"
            End Function


        End Class

        ''' <summary>
        ''' Common data for mailbox and public folder databases: the database entry, name and DN,
        ''' plus its owning server's name, DN, FQDN and version.
        ''' </summary>
        Public MustInherit Class ExchangeDatabase

            Public ReadOnly Entry As DirectoryEntry

            Public ReadOnly Name As String
            Public ReadOnly DN As String
            Public ReadOnly ServerName As String
            Public ReadOnly ServerDN As String
            Public ReadOnly ServerFQDN As String
            Public ReadOnly ServerVersion As Integer

            ''' <summary>
            ''' Takes the server details from the caller. Only the DN is read from the directory.
            ''' ServerVersion stays 0 with this constructor.
            ''' </summary>
            Public Sub New(ByVal entry As DirectoryEntry, _
                           ByVal name As String, _
                           ByVal serverName As String, _
                           ByVal serverDN As String, _
                           ByVal serverFQDN As String)

                Me.Entry = entry
                Me.Name = name
                Me.ServerName = serverName
                Me.ServerDN = serverDN
                Me.ServerFQDN = serverFQDN

                ' The DN is read through the entry, so the entry has to be bindable at
                ' construction time.
                Me.DN = Common.GetStringProp(entry, "distinguishedName")

            End Sub

            ''' <summary>
            ''' Reads name and DN from the entry, then binds to the DN in msExchOwningServer to fill
            ''' in the server fields. The server entry is disposed before returning.
            ''' </summary>
            Public Sub New(ByVal entry As DirectoryEntry)

                Me.Entry = entry
                Me.Name = Common.GetStringProp(entry, "name")
                Me.DN = Common.GetStringProp(entry, "distinguishedName")


                ' The server is reached by cloning the database entry, so it uses the same server
                ' and credentials.
                Using serverEntry As DirectoryServices.DirectoryEntry = Common.CloneDirEntry(entry, Common.GetStringProp(entry, "msExchOwningServer"))
                    Me.ServerName = Common.GetStringProp(serverEntry, "name")
                    Me.ServerFQDN = Common.GetFQDNFromNetworkAddress(serverEntry)
                    Me.ServerDN = Common.GetStringProp(serverEntry, "distinguishedName")

                    Dim versionString As String = Common.GetStringProp(serverEntry, "SerialNumber")

                    If versionString.Contains("ersion 15.0") Then
                        Me.ServerVersion = 2013
                    ElseIf versionString.Contains("ersion 15.2") Then
                        Me.ServerVersion = 2019
                    ElseIf versionString.Contains("ersion 15.1") Then
                        Me.ServerVersion = 2016
                    ElseIf versionString.Contains("ersion 14") Then
                        Me.ServerVersion = 2010
                    ElseIf versionString.Contains("ersion 8") Then
                        Me.ServerVersion = 2007
                    ElseIf versionString.Contains("ersion 6.5") Then
                        Me.ServerVersion = 2003
                    ElseIf versionString.Contains("ersion 5.5") Then
                        Me.ServerVersion = 55
                    Else
                        Me.ServerVersion = 2000
                    End If

                End Using

            End Sub

            ''' <summary>
            ''' Builds a server object from the stored ServerDN without a database list. Its
            ''' MailboxDatabases and PublicFolderDatabases are therefore empty. The caller owns the
            ''' cloned entry inside it.
            ''' </summary>
            Public Function GetServerEntry() As ExchangeServer

                Return New ExchangeServer(CloneDirEntry(Me.Entry, Me.ServerDN), Nothing)

            End Function

        End Class

        ''' <summary>
        ''' A public folder database, with ToString showing only its name.
        ''' </summary>
        Public Class ExchangePublicFolderDatabase
            Inherits ExchangeDatabase

            Public Sub New(ByVal entry As DirectoryEntry, _
                           ByVal name As String, _
                           ByVal serverName As String, _
                           ByVal serverDN As String, _
                           ByVal serverFQDN As String)
                MyBase.New(entry, name, serverName, serverDN, serverFQDN)
            End Sub

            Public Sub New(ByVal entry As DirectoryEntry)
                MyBase.New(entry)
            End Sub

            Public Overrides Function ToString() As String
                Return Me.Name
            End Function

        End Class

        ''' <summary>
        ''' A mailbox database whose mailboxes are read lazily, on first access, from the homeMDBBL
        ''' backlink attribute in ranges of 1000.
        ''' </summary>
        Public Class ExchangeMailboxDatabase
            Inherits ExchangeDatabase

            ''' <summary>
            ''' Stays empty until Mailboxes is first read, and is filled only once after that.
            ''' </summary>
            Private _mailboxes As New List(Of ExchangeMailbox)

            Public Sub New(ByVal entry As DirectoryEntry, _
                           ByVal name As String, _
                           ByVal serverName As String, _
                           ByVal serverDN As String, _
                           ByVal serverFQDN As String)
                MyBase.New(entry, name, serverName, serverDN, serverFQDN)
            End Sub

            Public Sub New(ByVal entry As DirectoryEntry)
                MyBase.New(entry)
            End Sub

            ''' <summary>
            ''' Reading this triggers the same lazy load as Mailboxes.
            ''' </summary>
            Public ReadOnly Property MailboxCount() As Integer
                Get
                    Return Me.Mailboxes.Count
                End Get
            End Property

            ''' <summary>
            ''' Loads the mailbox DNs when the cache is empty. A database with no mailboxes
            ''' therefore queries the server again on every access.
            ''' </summary>
            Public ReadOnly Property Mailboxes() As ExchangeMailbox()
                Get
                    If Me._mailboxes.Count = 0 Then

                        ' The first range asks for values 0 through 999. GetProp fetches the
                        ' ranged attribute and returns it under the bare name.
                        Dim mbxDnArray As String() = Common.GetStringArray(Me.Entry, "homeMDBBL;range=0-999")

                        For Each mbxdn As String In mbxDnArray
                            Me._mailboxes.Add(New ExchangeMailbox(Me.Entry, mbxdn))
                        Next

                        ' A page of exactly 1000 values means more may follow. A shorter page ends
                        ' the loop.
                        While mbxDnArray.Length = 1000

                            ' The next range starts at the number of mailboxes loaded so far.
                            ' Example: with 2500 backlinks the requests are 0-999, 1000-1999 and
                            ' 2000-2999, and the third returns 500 values, which ends the loop.
                            mbxDnArray = Common.GetStringArray(Me.Entry, "homeMDBBL;range=" & Me._mailboxes.Count.ToString() & "-" & (Me._mailboxes.Count + 999).ToString())

                            For Each mbxdn As String In mbxDnArray
                                Me._mailboxes.Add(New ExchangeMailbox(Me.Entry, mbxdn))
                            Next
                        End While
                    End If

                    ' A copy is returned, so callers cannot change the cached list.
                    Return Me._mailboxes.ToArray

                End Get
            End Property

            Public Overrides Function ToString() As String

                Return Me.Name & " - " & Me.MailboxCount & " Mailboxes"

            End Function

        End Class

        ''' <summary>
        ''' Represents a mailbox by its DN and the database entry used to reach it. The recipient
        ''' type, mailbox GUID and hierarchy flag are read only on first use and then cached.
        ''' </summary>
        Public Class ExchangeMailbox

            Public ReadOnly DN As String
            Private _dbEntry As DirectoryEntry

            ''' <summary>
            ''' A nullable Boolean: no value means the recipient type has not been read yet.
            ''' </summary>
            Private _isPF As Boolean?

            Public ReadOnly Property IsPublicFolderMailbox() As Boolean
                Get
                    If Not Me._isPF.HasValue Then
                        Using mbx As DirectoryEntry = Me.GetEntry()
                            ' The test is exact equality with PublicFolderMailbox, not a bit test,
                            ' so a value with any other bit also set gives False.
                            Me._isPF = Common.GetInt64Prop(mbx, "msExchRecipientTypeDetails") = CLng(Common.RecipientTypeDetails.PublicFolderMailbox)
                        End Using
                    End If

                    Return Me._isPF.Value
                End Get
            End Property

            ''' <summary>
            ''' Guid.Empty marks "not loaded yet", so a mailbox whose real GUID is empty would be
            ''' re-read on each access.
            ''' </summary>
            Private _guid As System.Guid
            Public ReadOnly Property Guid() As System.Guid
                Get
                    If Me._guid = System.Guid.Empty Then
                        Using mbx As DirectoryEntry = Me.GetEntry()
                            ' The 16-byte msExchMailboxGuid becomes a Guid. A missing attribute
                            ' gives an empty byte array, and the Guid constructor throws
                            ' ArgumentException for it.
                            Me._guid = New System.Guid(Common.GetBinaryProp(mbx, "msExchMailboxGuid", True))
                        End Using
                    End If

                    Return Me._guid
                End Get
            End Property

            ''' <summary>
            ''' A nullable Boolean: no value means the hierarchy check has not run yet.
            ''' </summary>
            Private _isHierarchy As Boolean?

            Public ReadOnly Property IsPublicFolderHierarchyMailbox() As Boolean
                Get
                    If Not Me._isHierarchy.HasValue Then

                        ' The Exchange organization object is looked for among the children of the
                        ' services container reached from the database entry.
                        Using confEntry As DirectoryEntry = Common.GetConfigContainer(Me._dbEntry, "cn=Microsoft Exchange,cn=Services")

                            For Each de As DirectoryEntry In confEntry.Children.Cast(Of DirectoryEntry)

                                Using de

                                    ' Each child is disposed after its check, and only
                                    ' organization containers are examined.
                                    If de.SchemaClassName = "msExchOrganizationContainer" Then

                                        Dim defaultPFMbx As String = Common.GetStringProp(de, "msExchDefaultPublicFolderMailbox")

                                        ' The mailbox counts as the hierarchy mailbox when its
                                        ' GUID text appears in the organization's default public
                                        ' folder mailbox value, ignoring case.
                                        Me._isHierarchy = defaultPFMbx.IndexOf(Me.Guid.ToString(), StringComparison.OrdinalIgnoreCase) >= 0
                                    End If

                                End Using

                            Next

                        End Using


                    End If

                    Return Me._isHierarchy.Value
                End Get
            End Property

            ''' <summary>
            ''' Each call returns a new bound clone on the database entry's server with the same
            ''' credentials. The caller must dispose it, as the properties above do with Using.
            ''' </summary>
            Public Function GetEntry() As DirectoryEntry
                Return Common.CloneDirEntry(Me._dbEntry, Me.DN)
            End Function

            ''' <summary>
            ''' Only stores the DN and the database entry. Nothing is read from the directory until
            ''' a property needs it.
            ''' </summary>
            Public Sub New(ByVal dbEntry As DirectoryEntry, ByVal mbxDN As String)
                Me.DN = mbxDN
                Me._dbEntry = dbEntry
            End Sub

        End Class

    End Class

#End Region

End Class
