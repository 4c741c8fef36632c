' Supports syncing objects from a source Active Directory to a target one. It finds a source
' object's target match through a link attribute that holds the source GUID, builds the list of
' syncable schema attributes, and resets target objects that lack key Exchange attributes. It also
' writes the target's legacyExchangeDN back to the source as an X500 proxy address, runs the
' property copy, and records each source-target pair in a tracking table. Several routines share
' an options object that names the link attribute: the custom attribute name when the enum value
' is Custom, otherwise the enum member name. The USN helpers read an object's uSNChanged and a
' domain controller's highestCommittedUSN, dnsHostName and invocationID. Results go back as
' iBase.Status values, and several routines log exceptions and carry on instead of throwing.
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory

Partial Public Class Logic


#Region " Way Back Functions "

    ''' <summary>
    ''' DoFindUserOnGuid
    ''' </summary>
    ''' <param name="UseLinkAttribute">Boolean</param>
    ''' <param name="LinkAttribute">LinkAttrib</param>
    ''' <param name="SourceUser">DirectoryEntry</param>
    ''' <param name="TargetGC">DirectoryEntry</param>
    ''' <returns>Status object</returns>
    Public Shared Function DoFindUserOnGuid(ByVal UseLinkAttribute As Boolean, ByVal LinkAttribute As iBase.LinkAttrib, ByVal SourceUser As DirectoryEntry, ByVal TargetGC As DirectoryEntry, ByRef TargetDirObject As DirectoryEntry, Options As options, TargetDirInfo As NetCredential) As iBase.Status

        ' When link-attribute matching is off, no search runs, TargetDirObject keeps whatever the
        ' caller passed in, and the function still returns Completed.
        If UseLinkAttribute Then

            LogEvent("Searching target for matching object with " & SourceUser.Guid.ToString & " in " & IIf(Options.LinkAttribute = iBase.LinkAttrib.Custom, Options.CustomLinkAttribute, System.Enum.GetName(GetType(iBase.LinkAttrib), Options.LinkAttribute)), Options.LogInfo, , False, ConsoleColor.Green)

            Try

                ' The searched attribute name comes from Options.LinkAttribute: the custom
                ' attribute name for Custom, otherwise the enum member name itself.
                TargetDirObject = FindMatchBasedOnGUID(TargetGC, SourceUser.Guid.ToString, IIf(Options.LinkAttribute = iBase.LinkAttrib.Custom, Options.CustomLinkAttribute, System.Enum.GetName(GetType(iBase.LinkAttrib), Options.LinkAttribute)), TargetDirInfo)

            Catch ex As Exception

                ' Any search exception becomes a Failed status that carries the full exception
                ' text, and no target object is reported.
                Dim msg As String = "Error searching target for matching object with " & SourceUser.Guid.ToString & " in " & System.Enum.GetName(GetType(iBase.LinkAttrib), LinkAttribute) & My.Resources.Strings.stError & ex.ToString

                LogEvent(msg, Options.LogInfo, , True, ConsoleColor.Green)

                Return New iBase.Status(iBase.ErrStatus.Failed, msg)

            End Try

            ' Finding nothing is not an error, because both outcomes return Completed, so callers
            ' must test TargetDirObject for Nothing to tell a match from no match.
            If TargetDirObject IsNot Nothing Then

                LogEvent("Found matching object based on " & SourceUser.Guid.ToString & " in " & System.Enum.GetName(GetType(iBase.LinkAttrib), LinkAttribute) & " attribute. Matching user is: " & TargetDirObject.Path, Options.LogInfo, , False, ConsoleColor.Green)

            Else

                LogEvent("No matching object found based on " & SourceUser.Guid.ToString & " in " & System.Enum.GetName(GetType(iBase.LinkAttrib), LinkAttribute) & " attribute.", Options.LogInfo, , False, ConsoleColor.Green)

            End If

        End If

        Return New iBase.Status(iBase.ErrStatus.Completed)

    End Function

    ''' <summary>
    ''' GetSchemaAttributes
    ''' </summary>
    ''' <paramref name="Credentials"></paramref>
    ''' <paramref name="ObjectClass"></paramref>
    ''' <paramref name="AppendToList"></paramref>
    ''' <returns>PropsCollection</returns>
    Public Shared Function GetSchemaAttributes(Credentials As NetCredential, ObjectClass As String, Optional ByVal AppendToList As PropsCollection = Nothing) As PropsCollection

        ' Binds to the forest with the given credentials; when that yields Nothing the function
        ' returns Nothing rather than an empty list, so callers must handle both.
        Dim f As System.DirectoryServices.ActiveDirectory.Forest = LDAP.GetForest(Credentials.ServerName, Credentials.Domain, Credentials.Username, Credentials.Password)

        If f Is Nothing Then Return Nothing

        Dim s As System.DirectoryServices.ActiveDirectory.ActiveDirectorySchema = f.Schema
        Dim c As ActiveDirectorySchemaClass = s.FindClass(ObjectClass)
        ' Only the class's optional attributes are walked, so mandatory attributes enter the
        ' result only if AppendToList already holds them.
        Dim p As ActiveDirectorySchemaPropertyCollection = c.OptionalProperties

        Dim l As New PropsCollection

        ' Entries from AppendToList come first and schema attributes are appended after them; no
        ' duplicate check is made between the two sources.
        If AppendToList IsNot Nothing Then l.AddRange(AppendToList)

        ' Names on this exclusion list are skipped for the string, Boolean and Int syntaxes
        ' handled below.
        Dim excludeList As List(Of String) = GetExcludedProps()

        For Each item As ActiveDirectorySchemaProperty In p

            ' Defunct attributes and those kept on tombstoned objects are left out entirely.
            If Not item.IsDefunct AndAlso Not item.IsOnTombstonedObject Then

                Dim rangedlower As Integer?
                Dim rangedupper As Integer?

                Select Case item.Syntax

                    ' OctetString, SecurityDescriptor and Int64 attributes are matched only to be
                    ' ignored, so binary, security-descriptor and large-integer values are never
                    ' offered for sync.
                    Case ActiveDirectory.ActiveDirectorySyntax.OctetString

                        'Only add work safe properties

                    Case ActiveDirectory.ActiveDirectorySyntax.SecurityDescriptor

                    Case ActiveDirectory.ActiveDirectorySyntax.Int64

                    ' String-like and Boolean attributes are added with their schema range when
                    ' both bounds exist, or otherwise with Int32.MinValue to Int32.MaxValue
                    ' standing for an open range.
                    Case ActiveDirectory.ActiveDirectorySyntax.CaseExactString, ActiveDirectory.ActiveDirectorySyntax.CaseIgnoreString, ActiveDirectory.ActiveDirectorySyntax.NumericString, ActiveDirectory.ActiveDirectorySyntax.DirectoryString, ActiveDirectory.ActiveDirectorySyntax.Bool, ActiveDirectory.ActiveDirectorySyntax.IA5String, ActiveDirectory.ActiveDirectorySyntax.PrintableString

                        If excludeList.Contains(item.Name) = False Then

                            rangedupper = item.RangeUpper
                            rangedlower = item.RangeLower

                            ' With both bounds set, the schema's own limits are kept, e.g.
                            ' RangeLower 1 and RangeUpper 64 give a property with lower 1 and
                            ' upper 64.
                            If rangedupper.HasValue AndAlso rangedlower.HasValue Then

                                ' description is always added as single-valued whatever the schema
                                ' says, since the third constructor argument is True here rather
                                ' than item.IsSingleValued.
                                If item.Name = "description" Then

                                    l.Add(New Synch_Property(item.Name, item.Syntax, True, item.IsIndexed, item.IsInGlobalCatalog, item.RangeUpper.Value, item.RangeLower.Value))

                                Else

                                    ' Any exception while building the property is swallowed and
                                    ' that attribute is simply left out of the list.
                                    Try

                                        ' Attributes prefixed msDS- or msExch are still listed but
                                        ' hidden from the UI and disabled, unless the lowercased
                                        ' name equals the string compared below.
                                        If item.Name.StartsWith("msDS-") OrElse item.Name.StartsWith("msExch") Then

                                            Dim newProp As New Synch_Property(item.Name, item.Syntax, item.IsSingleValued, item.IsIndexed, item.IsInGlobalCatalog, item.RangeUpper.Value, item.RangeLower.Value)

                                            If item.Name.ToLower = "msexchhidefromaddressLists" Then

                                                'This is the only way we have found to have the sync work when you mail enable 

                                                newProp.ShowInUI = True
                                                newProp.IsEnabled = True

                                            Else

                                                newProp.ShowInUI = False
                                                newProp.IsEnabled = False

                                            End If

                                            l.Add(newProp)

                                        Else

                                            l.Add(New Synch_Property(item.Name, item.Syntax, item.IsSingleValued, item.IsIndexed, item.IsInGlobalCatalog, item.RangeUpper.Value, item.RangeLower.Value))

                                        End If

                                    Catch ex As Exception

                                    End Try

                                End If

                            ElseIf rangedupper Is Nothing AndAlso rangedlower Is Nothing Then

                                ' With neither bound set, the same rules apply but the range is
                                ' recorded as the full Int32 span.
                                If item.Name = "description" Then

                                    l.Add(New Synch_Property(item.Name, item.Syntax, True, item.IsIndexed, item.IsInGlobalCatalog, Int32.MaxValue, Int32.MinValue))

                                Else

                                    Try

                                        If item.Name.StartsWith("msDS-") OrElse item.Name.StartsWith("msExch") Then

                                            Dim newProp As New Synch_Property(item.Name, item.Syntax, item.IsSingleValued, item.IsIndexed, item.IsInGlobalCatalog, Int32.MaxValue, Int32.MinValue)

                                            If item.Name.ToLower = "msexchhidefromaddresslists" Then

                                                'This is the only way we have found to have the sync work when you mail enable 

                                                newProp.ShowInUI = True
                                                newProp.IsEnabled = True

                                            Else

                                                newProp.ShowInUI = False
                                                newProp.IsEnabled = False

                                            End If

                                            l.Add(newProp)

                                        Else

                                            l.Add(New Synch_Property(item.Name, item.Syntax, item.IsSingleValued, item.IsIndexed, item.IsInGlobalCatalog, Int32.MaxValue, Int32.MinValue))

                                        End If

                                    Catch ex As Exception

                                    End Try

                                End If

                            Else

                                ' With exactly one bound set, description and non-prefixed names
                                ' fall back to the full Int32 span.
                                If item.Name = "description" Then

                                    l.Add(New Synch_Property(item.Name, item.Syntax, True, item.IsIndexed, item.IsInGlobalCatalog, Int32.MaxValue, Int32.MinValue))

                                Else

                                    Try

                                        If item.Name.StartsWith("msDS-") OrElse item.Name.StartsWith("msExch") Then

                                            Dim newProp As New Synch_Property(item.Name, item.Syntax, item.IsSingleValued, item.IsIndexed, item.IsInGlobalCatalog, item.RangeUpper.Value, item.RangeLower.Value)

                                            If item.Name.ToLower = "msexchhidefromaddressLists" Then

                                                'This is the only way we have found to have the sync work when you mail enable 

                                                newProp.ShowInUI = True
                                                newProp.IsEnabled = True

                                            Else

                                                newProp.ShowInUI = False
                                                newProp.IsEnabled = False

                                            End If

                                            l.Add(newProp)

                                        Else

                                            l.Add(New Synch_Property(item.Name, item.Syntax, item.IsSingleValued, item.IsIndexed, item.IsInGlobalCatalog, Int32.MaxValue, Int32.MinValue))

                                        End If

                                    Catch ex As Exception

                                    End Try

                                End If

                            End If

                        End If

                    ' Int attributes ignore schema ranges and always get the full Int32 span; all
                    ' are hidden and disabled except internetEncoding, which is shown in the UI
                    ' but starts disabled.
                    Case ActiveDirectory.ActiveDirectorySyntax.Int

                        If excludeList.Contains(item.Name) Then Continue For

                        Try

                            Select Case item.Name.ToLower

                                Case "internetencoding"

                                    Dim ie As New Synch_Property(item.Name, item.Syntax, item.IsSingleValued, item.IsIndexed, item.IsInGlobalCatalog, Int32.MaxValue, Int32.MinValue)

                                    ie.ShowInUI = True
                                    ie.IsEnabled = False
                                    l.Add(ie)

                                Case Else

                                    Dim synItem As New Synch_Property(item.Name, item.Syntax, item.IsSingleValued, item.IsIndexed, item.IsInGlobalCatalog, Int32.MaxValue, Int32.MinValue)
                                    synItem.ShowInUI = False
                                    synItem.IsEnabled = False
                                    l.Add(synItem)

                            End Select

                        Catch ex As Exception

                        End Try

                    ' Every other syntax, such as distinguished-name or time-valued attributes, is
                    ' dropped.
                    Case Else

                End Select

            End If

        Next

        ' Class, schema and forest objects are released in reverse order of acquisition once the
        ' list is built.
        c.Dispose()
        s.Dispose()
        f.Dispose()

        Return l

    End Function

#End Region

    ''' <summary>
    ''' Returns False as soon as any one of mailNickname, legacyExchangeDN, homeMdb or targetAddress
    ''' holds a non-empty string, checked in that order; only an object with none of them counts as
    ''' plain.
    ''' </summary>
    Public Shared Function IsObjectPlainOrNew(ObjectToTest As DirectoryEntry) As Boolean

        Dim ret As Boolean = True

        If Not String.IsNullOrEmpty(LDAP.Common.GetStringProp(ObjectToTest, "mailnickname", vbCr)) Then

            ret = False

        ElseIf Not String.IsNullOrEmpty(LDAP.Common.GetStringProp(ObjectToTest, "legacyExchangeDN", vbCr)) Then

            ret = False

        ElseIf Not String.IsNullOrEmpty(LDAP.Common.GetStringProp(ObjectToTest, "homeMdb", vbCr)) Then

            ret = False

        ElseIf Not String.IsNullOrEmpty(LDAP.Common.GetStringProp(ObjectToTest, "targetAddress", vbCr)) Then

            ret = False

        End If

        Return ret

    End Function

#Region " Functions that may all deprecate or tune-up"

    ''' <summary>
    ''' Checks a target object against the Exchange attributes its target type needs, resets
    ''' Exchange data when they are missing, and then stamps the link attribute with the source
    ''' GUID.
    ''' </summary>
    Public Shared Function DoCheckObjectRequiredProps(ByRef ObjectIsNew As Boolean, ByRef ObjectWasCleared As Boolean, options As options, TargetDirObject As DirectoryEntry, LinkAttribute As iBase.LinkAttrib, SourceGuid As String) As iBase.Status

        Select Case options.targetobjecttype

            Case iBase.objectType.mailboxenableduser, iBase.objectType.mailboxenableduserlinked

                ' Mailbox-enabled targets missing mailNickName are only logged; nothing is reset
                ' and the ByRef flags stay untouched.
                If LDAP.Common.GetStringProp(TargetDirObject, My.Resources.Strings.MailNickName) = String.Empty Then

                    LogEvent(My.Resources.Strings.TheExistingTargetObjectIsMissingKeyExchangeProperties, options.LogInfo, , , ConsoleColor.Green)

                End If

            Case iBase.objectType.mailenableduser, iBase.objectType.MailEnabledContact

                ' Mail-enabled users and contacts need both mailNickName and targetAddress, and
                ' missing either one triggers the reset.
                If Not TargetDirObject.Properties.Contains(My.Resources.Strings.MailNickName) OrElse Not TargetDirObject.Properties.Contains(My.Resources.Strings.TargetAddress) Then

                    LogEvent(My.Resources.Strings.TheExistingTargetObjectIsMissingKeyExchangeProperties, options.LogInfo, , , ConsoleColor.Green)

                    DoResetExchangeProps(TargetDirObject, LinkAttribute)

                    ' The ByRef flags are set only when a reset happened; on every other path they
                    ' keep the caller's values.
                    ObjectIsNew = True
                    ObjectWasCleared = True

                End If

            Case iBase.objectType.mailenabledgroup

                ' Groups need only mailNickName; no targetAddress check is made for them.
                If Not TargetDirObject.Properties.Contains(My.Resources.Strings.MailNickName) Then

                    LogEvent(My.Resources.Strings.TheExistingTargetObjectIsMissingKeyExchangeProperties, options.LogInfo, , , ConsoleColor.Green)

                    DoResetExchangeProps(TargetDirObject, LinkAttribute)

                    ObjectIsNew = True
                    ObjectWasCleared = True

                End If

        End Select

        ' The link attribute is written on every path, including object types that match no case
        ' above and objects that were not reset.
        LDAP.Common.SetProp(TargetDirObject, CStr(IIf(LinkAttribute = iBase.LinkAttrib.Custom, options.CustomLinkAttribute, System.Enum.GetName(GetType(iBase.LinkAttrib), LinkAttribute))), SourceGuid, True)

        ' Always returns None with empty texts, so problems here surface only as exceptions, not
        ' as a failed status.
        Return New iBase.Status(iBase.ErrStatus.None, "", "")

    End Function

    ''' <summary>
    ''' Copies the target's legacyExchangeDN into the source's proxyAddresses as an X500 address
    ''' unless a matching entry already exists, then stamps and commits the target when it was
    ''' cleared; all of it runs only when UpdateSourceWithX500 is on.
    ''' </summary>
    Public Shared Sub DoAddx500FromTargetToSource(ObjectWasCleared As Boolean, PowerShellReturnObject As System.Object, _Options As options, _TargetDirObject As DirectoryEntry, _BaseDirObject As DirectoryEntry, _UseLinkAttribute As Boolean, _LinkAttribute As iBase.LinkAttrib)

        If _Options.UpdateSourceWithX500 Then

            Dim TargetLegacyExchangeDNX500 As String = String.Empty

            If PowerShellReturnObject IsNot Nothing Then

                Try

                    ' Reads LegacyExchangeDN from the first element of the PowerShell result by
                    ' late binding; any failure, such as a missing element or property, falls back
                    ' to the value on the target entry.
                    TargetLegacyExchangeDNX500 = CStr(PowerShellReturnObject(0).properties("LegacyExchangeDN").value)

                Catch ex As Exception

                    TargetLegacyExchangeDNX500 = LDAP.Common.GetStringProp(_TargetDirObject, My.Resources.Strings.LegacyExchangeDN)

                End Try

            Else

                TargetLegacyExchangeDNX500 = LDAP.Common.GetStringProp(_TargetDirObject, My.Resources.Strings.LegacyExchangeDN)

            End If

            ' An empty DN means no X500 address is considered, but the ObjectWasCleared step below
            ' still runs.
            If TargetLegacyExchangeDNX500 <> String.Empty Then

                LogEvent(My.Resources.Strings.CheckingIfLegacyExchangeDNAddressX500 & TargetLegacyExchangeDNX500 & My.Resources.Strings.IsAMemberOfSourceObjectsProxyaddressesCollection, _Options.LogInfo, , , ConsoleColor.Green)

                Dim AddX500ToBase As Boolean = True

                Dim Proxy As Object = LDAP.Common.GetProp(_BaseDirObject, My.Resources.Strings.ProxyAddresses, True)

                ' Only an array result is scanned; any other value leaves AddX500ToBase True.
                If TypeOf Proxy Is Array Then

                    For Each s As String In Proxy

                        ' The X500 prefix followed by the DN counts as already present in any
                        ' letter case, and so does a longer entry that merely begins with them.
                        If s.StartsWith(My.Resources.Strings.X500lower & TargetLegacyExchangeDNX500, StringComparison.InvariantCultureIgnoreCase) Then

                            AddX500ToBase = False

                        End If

                    Next

                End If

                If AddX500ToBase Then

                    ' The list to write is rebuilt from EmailAddressCollectionToString rather than
                    ' the raw proxy value, and it is written only when that text contains two
                    ' consecutive line breaks; otherwise nothing changes.
                    Proxy = EmailAddressCollectionToString(_BaseDirObject)

                    If TypeOf Proxy Is String AndAlso Proxy.ToString.Contains(vbNewLine & vbNewLine) Then

                        ' Splitting on the CR and LF characters with empty entries removed turns
                        ' "a", CR, LF, CR, LF, "b" into just "a" and "b", so blank lines
                        ' disappear.
                        Proxy = Proxy.ToString.Split(vbNewLine.ToCharArray, StringSplitOptions.RemoveEmptyEntries)

                        Dim Proxies As New List(Of String)

                        Proxies.AddRange(Proxy)

                        Proxies.Add(My.Resources.Strings.X500lower & TargetLegacyExchangeDNX500)

                        Try

                            LogEvent(My.Resources.Strings.AddingLegacyExchangeDNAddressX500 & TargetLegacyExchangeDNX500 & My.Resources.Strings.ToSourceObjectsProxyaddressesCollectionAsASecondary, _Options.LogInfo, , , ConsoleColor.Green)

                            ' CommitChanges sends every pending property change on the entry.
                            ' Discarding pending local changes first keeps unrelated earlier
                            ' edits out of the commit below.
                            _BaseDirObject.RefreshCache()

                            ' One commit empties proxyAddresses and writes the whole list,
                            ' including the new X500 entry, so a failed write leaves the
                            ' addresses on the server as they were.
                            _BaseDirObject.Properties(My.Resources.Strings.ProxyAddresses).Clear()
                            _BaseDirObject.Properties(My.Resources.Strings.ProxyAddresses).AddRange(Proxies.ToArray)
                            _BaseDirObject.CommitChanges()

                        Catch ex As Exception

                            LogEvent(My.Resources.Strings.ErrorLegacyExchangeDNAddressX500 & TargetLegacyExchangeDNX500 & My.Resources.Strings.ToSourceObjectsProxyaddressesCollectionError & ex.ToString, _Options.LogInfo, , , ConsoleColor.Green)

                            ' After a failed commit the cache is reloaded so the queued clear and
                            ' add do not linger on the entry for a later CommitChanges.
                            _BaseDirObject.RefreshCache()

                        End Try

                    End If

                Else

                    LogEvent(My.Resources.Strings.LegacyExchangeDNAddressX500 & TargetLegacyExchangeDNX500 & My.Resources.Strings.IsAMemberOfSourceObjectsProxyaddressesCollectionSkipping, _Options.LogInfo, , , ConsoleColor.Green)

                End If

            End If

            ' This step sits inside the UpdateSourceWithX500 check, so with that option off a
            ' cleared target is neither stamped nor committed here.
            If ObjectWasCleared Then

                If _UseLinkAttribute Then

                    ' Writes the source object's GUID into the link attribute, named as elsewhere:
                    ' the custom attribute name for Custom, otherwise the enum member name.
                    _TargetDirObject.Properties(CStr(IIf(_LinkAttribute = iBase.LinkAttrib.Custom, _Options.CustomLinkAttribute, System.Enum.GetName(GetType(iBase.LinkAttrib), _LinkAttribute)))).Value = _BaseDirObject.Guid.ToString

                End If

                ' The target is committed whenever it was cleared, even with link matching off, so
                ' any changes pending on it are saved.
                _TargetDirObject.CommitChanges()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Passes a one-element list holding the source's legacyExchangeDN as an X500 address, or an
    ''' empty string when the source has none, to DoEmailAddressMigration together with both
    ''' objects.
    ''' </summary>
    Public Shared Sub DoEmailAddressMig(PowerShellReturnObject As System.Object, BaseDirObject As DirectoryEntry, TargetDirObject As DirectoryEntry, Options As options)

        Dim SourceEmailAddress(0) As String

        SourceEmailAddress(0) = ""

        If BaseDirObject.Properties.Contains(My.Resources.Strings.LegacyExchangeDN) Then SourceEmailAddress(0) = My.Resources.Strings.X500 & LDAP.Common.GetProp(BaseDirObject, My.Resources.Strings.LegacyExchangeDN).ToString

        DoEmailAddressMigration(BaseDirObject, TargetDirObject, SourceEmailAddress, Options)

        If PowerShellReturnObject IsNot Nothing Then PowerShellReturnObject = Nothing

    End Sub

    ''' <summary>
    ''' Records or refreshes the tracking row pairing a source object with its target; a Nothing
    ''' table makes the call do nothing.
    ''' </summary>
    Public Shared Sub UpdateUserDataTable(source As DirectoryEntry, target As DirectoryEntry, UserDataTable As DS_SynchObjectDataBase, Config As options)

        If UserDataTable IsNot Nothing Then

            Dim UserRow As DS_SynchObjectDataBase.Ts_SynchDatabaseRow = Nothing

            ' Looks rows up by source GUID text; a row is reused only when exactly one matches, so
            ' zero or several matches lead to a new row.
            Dim ssresults As DS_SynchObjectDataBase.Ts_SynchDatabaseRow() = UserDataTable.Ts_SynchDatabase.Select("SourceGUID = '" & source.Guid.ToString & "'")

            If ssresults IsNot Nothing AndAlso ssresults.Length = 1 Then

                UserRow = ssresults(0)

            End If

            If UserRow Is Nothing Then

                UserRow = CType(UserDataTable.Ts_SynchDatabase.Rows.Add(), DS_SynchObjectDataBase.Ts_SynchDatabaseRow)

            End If

            UserRow.SourceGUID = source.Guid
            UserRow.TargetGUID = target.Guid

            UserRow.DisplayName = LDAP.Common.GetStringProp(source, My.Resources.Strings.Cn)

            UserRow.SourceDistinguishedName = LDAP.Common.GetStringProp(source, My.Resources.Strings.DistinguishedName)
            UserRow.TargetDistinguishedName = LDAP.Common.GetStringProp(target, My.Resources.Strings.DistinguishedName)

            ' Marking the row current clears any stale tracking, so a pair seen again restarts its
            ' stale count at zero.
            UserRow.LastUpdated = DateTime.Now()
            UserRow.IsStale = False
            UserRow.StaleCount = 0

            ' The source's uSNChanged is stored only with USN tracking on and delete-and-recreate
            ' off; otherwise 0 is stored.
            If Config.UseUSNBasedObjectTracking AndAlso Not Config.DeleteAndRecreate Then

                UserRow.uSNChanged = Logic.uSNChangedFromDirectoryEntry(source)

            Else

                UserRow.uSNChanged = 0

            End If

            ' AcceptChanges marks the row unchanged, so this edit no longer shows as a pending
            ' change to code that reads DataRow state.
            UserRow.AcceptChanges()

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Reads one object's current uSNChanged with a base-scope search that asks only for that
    ''' attribute; a Nothing entry or an empty search result gives 0.
    ''' </summary>
    Public Shared Function uSNChangedFromDirectoryEntry(De As DirectoryEntry) As Long

        If De IsNot Nothing Then

            Using ds As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(False, De, SearchScope.Base, "(objectclass=*)", New String() {"uSNChanged"})

                Dim res As SearchResult = ds.FindOne

                If res IsNot Nothing Then

                    Return LDAP.Common.GetSRProp(res, "uSNChanged")

                Else

                    Return 0

                End If

            End Using

        Else

            Return 0

        End If

    End Function

    ''' <summary>
    ''' Collects a domain controller's highestCommittedUSN and dnsHostName from RootDSE, then
    ''' follows dsServiceName to that server's settings object to read its invocationID.
    ''' </summary>
    Public Shared Function GetuSNSynchData(DC As String, Port As Integer, Domain As String, UserName As String, Password As String) As uSNSynchData

        Dim ret As uSNSynchData = New uSNSynchData

        ' RootDSE is bound on the given DC and port, so the values describe that one server and
        ' not whichever controller the domain name resolves to.
        Using OuterDE As DirectoryEntry = LDAP.Common.GetAdObject("LDAP://" & DC & ":" & Port.ToString & "/RootDSE", Domain, UserName, Password, False, False)

            ret.HighestCommitedUSN = LDAP.Common.GetProp(OuterDE, "highestCommittedUSN")
            ret.dnsHostName = LDAP.Common.GetProp(OuterDE, "dnsHostName")

            Using InnerDE As DirectoryEntry = LDAP.Common.GetAdObject("LDAP://" & DC & ":" & Port.ToString & "/" & LDAP.Common.GetProp(OuterDE, "dsServiceName"), Domain, UserName, Password, False, False)

                ' invocationID is read as a byte array and turned straight into a Guid; the inner
                ' entry is bound on the same DC and port with the same credentials.
                ret.invocationID = New Guid(CType(LDAP.Common.GetProp(InnerDE, "invocationID"), Byte()))

            End Using

        End Using

        Return ret

    End Function

    ''' <summary>
    ''' Runs the property sync and folds the per-property results into one status, counting
    ''' failures, logging their exceptions and failing the object when any critical property failed.
    ''' </summary>
    Public Shared Function DoSourceToTargetPropertyCopy(ByRef shouldReturn As Boolean, Options As options, BaseDirObject As DirectoryEntry, TargetDirObject As DirectoryEntry, PropsCollection As PropsCollection) As iBase.Status

        ' shouldReturn starts False and becomes True only on a critical failure, which signals the
        ' caller to stop processing this object.
        shouldReturn = False

        Try

            LogEvent(My.Resources.Strings.StartingPropertyCopyFromSource & BaseDirObject.Path & My.Resources.Strings.ToTargetObject & TargetDirObject.Path, Options.LogInfo, , , ConsoleColor.Green)

            Dim ret As List(Of Synch_PropertyStatus) = DoPropSynch(BaseDirObject, TargetDirObject, PropsCollection, Options)

            If ret IsNot Nothing Then

                Dim failedCount As Integer = 0

                Dim criticalFailure As Boolean = False

                For Each propstate As Synch_PropertyStatus In ret

                    If propstate.Failed = True Then

                        failedCount += 1

                        If propstate.Exception IsNot Nothing Then

                            LogEvent(vbTab & vbTab & My.Resources.Strings.FailedError & propstate.Exception.ToString, Options.LogInfo, , , ConsoleColor.Green)

                        End If

                        If propstate.Prop.IsCriticalProp Then

                            criticalFailure = True

                        End If

                    End If

                Next

                ' Example: 10 results with 2 non-critical failures log "10 total & 2 failed to
                ' copy." and return None, but if either of those 2 were critical the object fails
                ' instead.
                If criticalFailure Then

                    Dim msg As String = "A property marked as a critical property failed to copy. Failing this object per the UI settings."

                    LogEvent(msg, Options.LogInfo, , True, ConsoleColor.Green)

                    shouldReturn = True
                    Return New iBase.Status(iBase.ErrStatus.Failed, msg)

                Else

                    LogEvent(My.Resources.Strings.SummaryStatusOfProperties & " " & ret.Count.ToString & " total & " & failedCount.ToString & " failed to copy.", Options.LogInfo, , , ConsoleColor.Green)

                End If

            Else

                ' A Nothing result from DoPropSynch is logged as no status available and still
                ' returns None.
                LogEvent(My.Resources.Strings.NotStatusAvailableForPropertyCopyFromSource & BaseDirObject.Path & My.Resources.Strings.ToTargetObject & TargetDirObject.Path, Options.LogInfo, , , ConsoleColor.Green)

            End If

        Catch ex As Exception

            ' Exceptions from the sync or the loop are only logged, and the function then returns
            ' None as it does on success.
            LogEvent(My.Resources.Strings.ErrorDuringPropertyCopyFromSource & BaseDirObject.Path & My.Resources.Strings.ToTargetObject & TargetDirObject.Path & My.Resources.Strings.stError & ex.ToString, Options.LogInfo, , , ConsoleColor.Green)

        End Try

        Return New iBase.Status(iBase.ErrStatus.None)
    End Function

End Class
