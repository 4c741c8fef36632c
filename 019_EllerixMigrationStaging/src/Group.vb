' Migrates one source directory group: DoWork matches a target by GUID or link attribute, else by
' duplicate mailNickname, sAMAccountName or proxy-address checks ruled by job options, then
' creates or mail-enables it, copies properties and syncs membership, manager and send
' restrictions. DoWhatIfwork runs the lookups and name-length checks with no creation, enabling or
' copy steps. DoWork's arguments pick a first pass that provisions and adds members, or a link
' stage that re-nests groups and restrictions. Caller-supplied dictionaries can share state across
' Group instances: _ResolvedMembers caches DN lookups, _TargetUserData maps source GUIDs to target
' DNs, _MemberResults gathers report rows. A per-group .GDF file records seen members, so
' DoLoadorCreateGroupMembershipCache, DoMembers and DoSourceGroupMemberDeletes must run in that
' order.
Option Explicit On
Imports System.DirectoryServices
Public Class Group
    Implements iBase, IDisposable
#Region " Privates "

    ''' <summary>
    ''' Source group entry passed to the constructor; its Guid names the .GDF membership file, is
    ''' the key under which this group is recorded in _TargetUserData, and is the value written into
    ''' link attributes.
    ''' </summary>
    Private _BaseDirObject As DirectoryEntry = Nothing
    ''' <summary>
    ''' Target counterpart of the group, Nothing until a lookup matches or an object is created;
    ''' Dispose(Boolean) disposes only this entry, leaving every caller-supplied entry open.
    ''' </summary>
    Private _TargetDirObject As DirectoryEntry = Nothing
    ''' <summary>
    ''' Source-side global catalog entry, searched by DoFinalMembers, DoMembers and DoManager to
    ''' turn member DNs into objectGUIDs.
    ''' </summary>
    Private _SourceGC As DirectoryEntry = Nothing
    ''' <summary>
    ''' Target-side global catalog entry, passed to the GUID lookup and to the three duplicate
    ''' checks.
    ''' </summary>
    Private _TargetGC As DirectoryEntry = Nothing
    ''' <summary>
    ''' Object type handed to Logic.DoCreateObject when no target exists yet.
    ''' </summary>
    Private _TargetObjectTypeToCreate As iBase.ObjectType = Nothing
    Private _SourceDirectory As NetCredential = Nothing
    Private _TargetDirectory As NetCredential = Nothing
    Private _PropsCollection As PropsCollection = Nothing
    ''' <summary>
    ''' Assigning Nothing to a Boolean yields False, so an unset flag means link attributes are not
    ''' used.
    ''' </summary>
    Private _UseLinkAttribute As Boolean = Nothing
    ''' <summary>
    ''' Which attribute carries the source GUID on the target; the constructor rejects None while
    ''' UseLinkAttribute is True.
    ''' </summary>
    Private _LinkAttribute As iBase.LinkAttrib = Nothing
    Private _Options As options = Nothing
    Private _PropStats As List(Of Synch_PropertyStatus) = Nothing
    Private _SourceExchangeOrg As EXOrgInfo = Nothing
    Private _TargetExchangeOrg As EXOrgInfo = Nothing
    ''' <summary>
    ''' May be Nothing in what-if mode, since the constructor demands it only otherwise; DoWork
    ''' passes it to Logic.UpdateUserDataTable.
    ''' </summary>
    Private _UserDataTable As DS_SynchObjectDataBase = Nothing
    ''' <summary>
    ''' Maps a source object GUID, in Guid.ToString form, to the target DN; member, restriction and
    ''' manager resolution read it, and DoWork adds this group's own entry so groups processed later
    ''' can nest it.
    ''' </summary>
    Private _TargetUserData As Dictionary(Of String, String) = Nothing
    ''' <summary>
    ''' Cache keyed by lower-cased source DN; entries added by any search here are visible to every
    ''' holder of the same dictionary, so later lookups of that DN skip the global catalog search.
    ''' </summary>
    Private _ResolvedMembers As Dictionary(Of String, ResolvedMemberDetails)
    ''' <summary>
    ''' Report rows per group, received ByRef; DoesMemberResultKeyExist finds keys by SourceGuid,
    ''' and RemoveDupeMember keeps one row per member DN.
    ''' </summary>
    Private _MemberResults As Dictionary(Of GroupInfo, List(Of MemberResult))
    ''' <summary>
    ''' Report key for this group, built from source and target entries; DoesMemberResultKeyExist
    ''' may replace it with an existing key that has the same SourceGuid.
    ''' </summary>
    Private _GroupInfo As GroupInfo = Nothing
    Private disposedValue As Boolean
#End Region
#Region " Properties "
    Public ReadOnly Property BaseDirObject() As DirectoryServices.DirectoryEntry Implements iBase.BaseDirObject
        Get
            Return _BaseDirObject
        End Get
    End Property
    Public ReadOnly Property LinkAttribute() As iBase.LinkAttrib Implements iBase.LinkAttribute
        Get
            Return _LinkAttribute
        End Get
    End Property
    Public ReadOnly Property Options() As options Implements iBase.Options
        Get
            Return _Options
        End Get
    End Property
    Public ReadOnly Property PropsCollection() As PropsCollection Implements iBase.PropsCollection
        Get
            Return _PropsCollection
        End Get
    End Property
    Public ReadOnly Property PropStats() As List(Of Synch_PropertyStatus) Implements iBase.PropStats
        Get
            Return _PropStats
        End Get
    End Property
    Public ReadOnly Property SourceDircetory() As NetCredential Implements iBase.SourceDircetory
        Get
            Return _SourceDirectory
        End Get
    End Property
    Public ReadOnly Property SourceExchangeOrg() As EXOrgInfo Implements iBase.SourceExchangeOrg
        Get
            Return _SourceExchangeOrg
        End Get
    End Property
    Public ReadOnly Property SourceGC() As DirectoryEntry Implements iBase.SourceGC
        Get
            Return _SourceGC
        End Get
    End Property
    ''' <summary>
    ''' Returns the live target entry, which DoWork and DoWhatIfwork replace as matches are made; it
    ''' is Nothing before a match and is read by DoManager when setting the manager ACL.
    ''' </summary>
    Public ReadOnly Property TagretDirObject() As DirectoryServices.DirectoryEntry Implements iBase.TagretDirObject
        Get
            Return _TargetDirObject
        End Get
    End Property
    Public ReadOnly Property TargetDirectory() As NetCredential Implements iBase.TargetDirectory
        Get
            Return _TargetDirectory
        End Get
    End Property
    Public ReadOnly Property TargetExchangeOrg() As EXOrgInfo Implements iBase.TargetExchangeOrg
        Get
            Return _TargetExchangeOrg
        End Get
    End Property
    Public ReadOnly Property TargetGC() As DirectoryEntry Implements iBase.TargetGC
        Get
            Return _TargetGC
        End Get
    End Property
    Public ReadOnly Property TargetObjectTypeToCreate() As iBase.ObjectType Implements iBase.TargetObjectTypeToCreate
        Get
            Return _TargetObjectTypeToCreate
        End Get
    End Property
    Public ReadOnly Property UseLinkAttribute() As Boolean Implements iBase.UseLinkAttribute
        Get
            Return _UseLinkAttribute
        End Get
    End Property
    ''' <summary>
    ''' Disposes only the target entry, and only on the first call made with disposing True; the
    ''' flag is set even when disposing is False, so a later Dispose(True) then does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso Not Me._TargetDirObject Is Nothing Then
                Me._TargetDirObject.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub
#End Region
#Region " New "
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Validates every required argument before storing any of them, so a throw leaves no partly
    ''' filled instance. ResolvedMembers and MemberResults are not checked for Nothing, yet
    ''' DoMembers and DoFinalMembers use both directly, so callers must supply them. LinkAttribute
    ''' defaults to None, which is accepted only while UseLinkAttribute is False.
    ''' </summary>
    Public Sub New(ByRef UserDataBase As DS_SynchObjectDataBase, ByVal SourceDir As NetCredential, ByVal TargetDir As NetCredential, ByVal SourceObject As DirectoryEntry, ByVal PropCollection As PropsCollection, ByVal SourceGC As DirectoryEntry, ByVal targetGC As DirectoryEntry, ByVal Options As options, ByVal TargetObjectTypeToCreate As iBase.ObjectType, ByVal SourceExchangeOrg As EXOrgInfo, ByVal TargetExchangeOrg As EXOrgInfo, ByVal UseLinkAttribute As Boolean, ByVal TargetUserData As Dictionary(Of String, String), ByRef MemberResults As Dictionary(Of GroupInfo, List(Of MemberResult)), ByVal ResolvedMembers As Dictionary(Of String, ResolvedMemberDetails), Optional ByVal LinkAttribute As iBase.LinkAttrib = iBase.LinkAttrib.None)
        If SourceDir Is Nothing Then Throw New ArgumentNullException("SourceDir")
        If TargetDir Is Nothing Then Throw New ArgumentNullException("TargetDir")
        If SourceObject Is Nothing Then Throw New ArgumentNullException("SourceObject")
        If PropCollection Is Nothing Then Throw New ArgumentNullException("PropCollection")
        If SourceGC Is Nothing Then Throw New ArgumentNullException("SourceGC")
        If targetGC Is Nothing Then Throw New ArgumentNullException("targetGC")
        If Options Is Nothing Then Throw New ArgumentNullException("Options")
        If SourceExchangeOrg Is Nothing Then Throw New ArgumentNullException("SourceExchangeOrg")
        If TargetExchangeOrg Is Nothing Then Throw New ArgumentNullException(My.Resources.Strings.TargetExchangeOrg)
        ' Outside what-if mode the user data table is required because DoWork writes to it through
        ' Logic.UpdateUserDataTable; in what-if mode Nothing is accepted.
        If Options.IsWhatIfMode = False Then
            If UserDataBase Is Nothing Then
                Throw New ArgumentNullException("DatatableIsNull")
            End If
        End If
        ' Only Nothing is rejected; an empty dictionary passes and simply means no member can yet
        ' be mapped to a target DN.
        If TargetUserData Is Nothing Then Throw New ArgumentException("The target user data is null or empty")
        Try
            ' Reading NativeGuid forces the source entry to bind; any failure is replaced by a
            ' generic exception carrying the resource message, and the original error is dropped.
            Dim nativeGuid As String = SourceObject.NativeGuid
        Catch ex As Exception
            Throw New Exception(My.Resources.Strings.TheSourceDirectoryEntryIsNotValidOrCorrectlyBound)
        End Try
        If Options.IsWhatIfMode = False Then
            ' An empty property collection is tolerated only in what-if mode; DoWhatIfwork never
            ' reads the collection.
            If PropCollection.Count = 0 Then Throw New NotSupportedException(My.Resources.Strings.ThePropsCollectionCannotBeEmpty)
        End If
        ' Example: UseLinkAttribute True with the default LinkAttribute None throws
        ' NotSupportedException; UseLinkAttribute False accepts any LinkAttribute value, including
        ' None.
        If UseLinkAttribute = True Then
            If LinkAttribute = iBase.LinkAttrib.None Then
                Throw New NotSupportedException(My.Resources.Strings.TheLinkAttributeMustBeSpecifiedWentTheUseLinkAttribute)
            End If
        End If
        _Options = Options
        _UseLinkAttribute = UseLinkAttribute
        _LinkAttribute = LinkAttribute
        _SourceDirectory = SourceDir
        _TargetDirectory = TargetDir
        _BaseDirObject = SourceObject
        _PropsCollection = PropCollection
        _TargetGC = targetGC
        _SourceGC = SourceGC
        _TargetObjectTypeToCreate = TargetObjectTypeToCreate
        _SourceExchangeOrg = SourceExchangeOrg
        _TargetExchangeOrg = TargetExchangeOrg
        _UserDataTable = UserDataBase
        _TargetUserData = TargetUserData
        _ResolvedMembers = ResolvedMembers
        _MemberResults = MemberResults
    End Sub
#End Region
#Region "Whatif Method"
    ''' <summary>
    ''' Builds the report key for this group from both entries, so _TargetDirObject must be set
    ''' first or reading its Guid fails. DoWork calls it after a target is matched, and the link
    ''' stage calls it only when _GroupInfo is still Nothing; DoFinalMembers and DoMembers then
    ''' index _MemberResults with the result.
    ''' </summary>
    Private Sub BuildGroupInfoObjectForUseInReporting()
        _GroupInfo = New GroupInfo
        _GroupInfo.SourceDN = LDAP.Common.GetStringProp(_BaseDirObject, "distinguishedName", vbCr)
        _GroupInfo.TargetDN = LDAP.Common.GetStringProp(_TargetDirObject, "distinguishedName", vbCr)
        _GroupInfo.SourceGuid = _BaseDirObject.Guid
        _GroupInfo.TargetGuid = _TargetDirObject.Guid
        _GroupInfo.DisplayName = LDAP.Common.GetStringProp(_BaseDirObject, "displayName", vbCr)
    End Sub
    ''' <summary>
    ''' Dry run of DoWork's matching: it performs the GUID or link lookup, the name-length checks
    ''' and the three duplicate searches, returning at the first decisive outcome. Completed with an
    ''' empty DN covers both a GUID match and no target found; Failed and FailedDupeCheck carry the
    ''' message as second value.
    ''' </summary>
    Public Function DoWhatIfwork() As iBase.Status
        Dim TargetUserGuid As String = String.Empty
        Dim TargetSamAccountName As String = String.Empty
        ' Finds the target by GUID, or by the link attribute when UseLinkAttribute is set, through
        ' the target global catalog and the target credentials.
        Dim status As iBase.Status = Logic.DoFindUserOnGuid(Me._UseLinkAttribute, Me._LinkAttribute, Me._BaseDirObject, Me._TargetGC, Me._TargetDirObject, Me.Options, Me.TargetDirectory)
        ' Only Failed stops here; any other reason code falls through, and the outcome is then
        ' decided by whether a target entry came back.
        If status.ReasonCode = iBase.ErrStatus.Failed Then Return status
        If Not Me._TargetDirObject Is Nothing Then
            ' A GUID or link match ends the dry run; the entry is closed and disposed but the
            ' field keeps the reference, so nothing later on this instance should read it.
            _TargetDirObject.Close()
            _TargetDirObject.Dispose()
            Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
        End If
        'target obj not found
        'target perimeters check attributes with length and or limitations to the target object
        Dim proposedSamAcount As String = Logic.DoGetPrePostSamAccountName(Options, _BaseDirObject, True)
        ' An empty proposal skips the limit check. Example: with a limit of N, a proposed name of
        ' N characters passes and one of N+1 returns Failed after logging.
        If proposedSamAcount <> String.Empty Then
            If proposedSamAcount.Length > Common.MaxGroupSamAccountName Then
                Logic.LogEvent("The proposed SamAccountName " & proposedSamAcount & " exceeds the maximum total size of " & Common.MaxGroupSamAccountName.ToString, Options.LogInfo, False, True, ConsoleColor.Green)
                Return New iBase.Status(iBase.ErrStatus.Failed, "The proposed SamAccountName " & proposedSamAcount & " exceeds the maximum total size of " & Common.MaxGroupSamAccountName.ToString, "")
            End If
        End If
        ' The RDN proposal gets the same treatment against Common.MaxRDN; both checks run before
        ' any directory search, so an over-long name fails even where a duplicate would have
        ' matched.
        Dim proposedCN_RDN As String = Logic.DoGetPerPostRDN(Options, _BaseDirObject, True)
        If proposedCN_RDN <> String.Empty Then
            If proposedCN_RDN.Length > Common.MaxRDN Then
                Logic.LogEvent("The proposed CN (RDN) '" & proposedCN_RDN & "' exceeds the maximum total size of " & Common.MaxRDN.ToString, Options.LogInfo, False, True, ConsoleColor.Green)
                Return New iBase.Status(iBase.ErrStatus.Failed, "The proposed CN (RDN) '" & proposedCN_RDN & "' exceeds the maximum total size of " & Common.MaxRDN.ToString, "")
            End If
        End If
        ' The alias search runs only when the source carries the mailNickname attribute named by
        ' the resource string.
        If Me._BaseDirObject.Properties.Contains(My.Resources.Strings.MailNickName) Then
            'TargetObject not found on check for duplicates on migrated user use link or proxy first.
            'The BaseDirObject generally cannot contain these attributes. 
            Try
                Logic.LogEvent("Starting search in target for duplicate MailNickName (Alias) for source group " & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), Options.LogInfo, False, False, ConsoleColor.Green)
                ' TargetUserGuid starts empty and the check receives it; the code then relies on
                ' it holding the matching target GUID, which GetAdObject binds with the target
                ' credentials.
                If Logic.DoCheckForDupeMailNickname(Me._BaseDirObject, _BaseDirObject.Guid.ToString, Me._TargetGC, TargetUserGuid, False) = True Then
                    Dim msg As String = My.Resources.Strings.DuplicateObjectFoundMatchingMailNickNameAliasFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & My.Resources.Strings.DuplicateObject & TargetUserGuid
                    Logic.LogEvent(msg, Options.LogInfo, False, False, ConsoleColor.Green)
                    ' Option matrix for a duplicate: FailObjectifTargetExists True with
                    ' TreatMatchingObjectsAsMatch False returns FailedDupeCheck; False with True
                    ' adopts the match; both True or both False fall to the Else and report
                    ' Completed without adopting anything.
                    If Me._Options.FailObjectifTargetExists = True AndAlso Me._Options.TreatMatchingObjectsAsMatch = False Then
                        Logic.LogEvent(My.Resources.Strings.JobOptionsDoNotAllowContinueWhenPossibleDuplicateObjects, Options.LogInfo, False, False, ConsoleColor.Green)
                        ' TargetSamAccountName is never assigned in this method, so the third
                        ' value here is empty.
                        Return New iBase.Status(iBase.ErrStatus.FailedDupeCheck, msg, TargetSamAccountName)
                    ElseIf Me._Options.FailObjectifTargetExists = False AndAlso Me._Options.TreatMatchingObjectsAsMatch = True Then
                        ' GetAdObject binds the found GUID with the target domain, user name and
                        ' password given to the constructor.
                        Me._TargetDirObject = LDAP.Common.GetAdObject(TargetUserGuid, _TargetDirectory.Domain, _TargetDirectory.Username, _TargetDirectory.Password, False, False, Nothing)
                        ' A match is adopted only when its schema class equals the source's, so a
                        ' group is not paired with, for example, a user that shares its alias; a
                        ' failed bind lands in the same Else and returns Failed.
                        If Not Me._TargetDirObject Is Nothing AndAlso Me._BaseDirObject.SchemaClassName = Me._TargetDirObject.SchemaClassName Then
                            Logic.LogEvent(My.Resources.Strings.UsingPossibleDuplicateObject, Options.LogInfo, False, False, ConsoleColor.Green)
                        Else
                            Logic.LogEvent(My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, Options.LogInfo, False, False, ConsoleColor.Green)
                            Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, "")
                        End If
                        ' The Else above returns whenever the entry is Nothing, so this test
                        ' always passes and adoption ends with Completed.
                        If Not Me._TargetDirObject Is Nothing Then
                            TargetUserGuid = String.Empty
                            Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
                        End If
                    Else
                        Logic.LogEvent(My.Resources.Strings.JobOptionsAllowContinueWhenPossibleDuplicateObjects, Options.LogInfo, False, False, ConsoleColor.Green)
                        Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
                    End If
                Else
                    Logic.LogEvent(My.Resources.Strings.NoDuplicateObjectFoundMatchingMailNickNameAliasFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), Options.LogInfo, False, False, ConsoleColor.Green)
                End If
            Catch ex As Exception
                ' Any exception from the search, the bind or logging becomes Failed carrying the
                ' full exception text, ending the dry run.
                Dim msg As String = My.Resources.Strings.ErrorSearchingTargetForDuplicateMailNickNameAliasFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & My.Resources.Strings.stError & ex.ToString
                Logic.LogEvent(msg, Me.Options.LogInfo, False, True, ConsoleColor.Green)
                Return New iBase.Status(iBase.ErrStatus.Failed, msg, "")
            End Try
        End If
        'MailNickName length happens to be the same as sAMAccountName
        If TargetUserGuid = String.Empty Then
            ' Runs only while no GUID has been recorded, and only when the source has
            ' sAMAccountName; the option matrix below mirrors the alias check.
            If Me._BaseDirObject.Properties.Contains(My.Resources.Strings.SamAccountName) Then
                'TargetObject not found on check for duplicates on migrated user use link or proxy first.
                'The BaseDirObject generally cannot contain these attributes. 
                Try
                    Logic.LogEvent("Starting search in target for duplicate SamAccountName for source group " & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), Options.LogInfo, False, False, ConsoleColor.Green)
                    If Logic.DoCheckForDupeSamAccountName(Me._BaseDirObject, Me._TargetGC, Me.Options, TargetUserGuid, False) = True Then
                        Dim msg As String = My.Resources.Strings.DuplicateObjectFoundMatchingSamAccountNameFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & My.Resources.Strings.DuplicateObject & TargetSamAccountName
                        Logic.LogEvent(msg, Options.LogInfo, False, False, ConsoleColor.Green)
                        If Me._Options.FailObjectifTargetExists = True AndAlso Me._Options.TreatMatchingObjectsAsMatch = False Then
                            Logic.LogEvent(My.Resources.Strings.JobOptionsDoNotAllowContinueWhenPossibleDuplicateObjects, Options.LogInfo, False, False, ConsoleColor.Green)
                            Return New iBase.Status(iBase.ErrStatus.FailedDupeCheck, msg, TargetSamAccountName)
                        ElseIf Me._Options.FailObjectifTargetExists = False AndAlso Me._Options.TreatMatchingObjectsAsMatch = True Then
                            Me._TargetDirObject = LDAP.Common.GetAdObject(TargetUserGuid, _TargetDirectory.Domain, _TargetDirectory.Username, _TargetDirectory.Password, False, False, Nothing)
                            If Not Me._TargetDirObject Is Nothing AndAlso Me._BaseDirObject.SchemaClassName = Me._TargetDirObject.SchemaClassName Then
                                Logic.LogEvent(My.Resources.Strings.UsingPossibleDuplicateObject, Options.LogInfo, False, False, ConsoleColor.Green)
                            Else
                                Logic.LogEvent(My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, Options.LogInfo, False, False, ConsoleColor.Green)
                                Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, "")
                            End If
                            If Not Me._TargetDirObject Is Nothing Then
                                TargetUserGuid = String.Empty
                                Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
                            End If
                        Else
                            Logic.LogEvent(My.Resources.Strings.JobOptionsAllowContinueWhenPossibleDuplicateObjects, Options.LogInfo, False, False, ConsoleColor.Green)
                            Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
                        End If
                    Else
                        Logic.LogEvent(My.Resources.Strings.NoDuplicateObjectFoundMatchingSamAccountNameFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), Options.LogInfo, False, False, ConsoleColor.Green)
                    End If
                Catch ex As Exception
                    Dim msg As String = My.Resources.Strings.ErrorSearchingTargetForDuplicateSamAccountNameForSource & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & My.Resources.Strings.stError & ex.ToString
                    Logic.LogEvent(msg, Me.Options.LogInfo, False, True, ConsoleColor.Green)
                    Return New iBase.Status(iBase.ErrStatus.Failed, msg, "")
                End Try

            End If
        End If
        ' The proxy-address search has no attribute guard and runs whenever the earlier checks
        ' left TargetUserGuid empty.
        If TargetUserGuid = String.Empty Then
            'TargetObject not found on check for duplicates on migrated user use link or proxy first.
            'The BaseDirObject generally cannot contain these attributes. 
            Try
                Logic.LogEvent("Starting search in target for duplicate ProxyAddresses for source group " & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), Options.LogInfo, False, False, ConsoleColor.Green)
                If Logic.DoCheckForDupeProxyAddresses(Me._BaseDirObject, Me._TargetGC, TargetUserGuid, False, "") = True Then
                    Dim msg As String = My.Resources.Strings.DuplicateObjectFoundMatchingProxyAddressesFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & My.Resources.Strings.DuplicateObject & TargetSamAccountName
                    Logic.LogEvent(msg, Options.LogInfo, False, False, ConsoleColor.Green)
                    If Me._Options.FailObjectifTargetExists = True AndAlso Me._Options.TreatMatchingObjectsAsMatch = False Then
                        Logic.LogEvent(My.Resources.Strings.JobOptionsDoNotAllowContinueWhenPossibleDuplicateObjects, Options.LogInfo, False, False, ConsoleColor.Green)
                        Return New iBase.Status(iBase.ErrStatus.FailedDupeCheck, msg, TargetSamAccountName)
                    ElseIf Me._Options.FailObjectifTargetExists = False AndAlso Me._Options.TreatMatchingObjectsAsMatch = True Then
                        Me._TargetDirObject = LDAP.Common.GetAdObject(TargetUserGuid, _TargetDirectory.Domain, _TargetDirectory.Username, _TargetDirectory.Password, False, False, Nothing)
                        If Not Me._TargetDirObject Is Nothing AndAlso Me._BaseDirObject.SchemaClassName = Me._TargetDirObject.SchemaClassName Then
                            Logic.LogEvent(My.Resources.Strings.UsingPossibleDuplicateObject, Options.LogInfo, False, False, ConsoleColor.Green)
                        Else
                            Logic.LogEvent(My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, Options.LogInfo, False, False, ConsoleColor.Green)
                            Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, "")
                        End If
                        If Not Me._TargetDirObject Is Nothing Then
                            TargetUserGuid = String.Empty
                            Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
                        End If
                    Else
                        Logic.LogEvent(My.Resources.Strings.JobOptionsAllowContinueWhenPossibleDuplicateObjects, Options.LogInfo, False, False, ConsoleColor.Green)
                        Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
                    End If
                Else
                    Logic.LogEvent(My.Resources.Strings.NoDuplicateObjectFoundMatchingProxyAddressesFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), Options.LogInfo, False, False, ConsoleColor.Green)
                End If
            Catch ex As Exception
                Dim msg As String = My.Resources.Strings.ErrorSearchingTargetForDuplicateProxyAddressesForSource & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & My.Resources.Strings.stError & ex.ToString
                Logic.LogEvent(msg, Me.Options.LogInfo, False, True, ConsoleColor.Green)
                Return New iBase.Status(iBase.ErrStatus.Failed, msg, "")
            End Try
        End If
        'Do final check.
        If Not Me._TargetDirObject Is Nothing Then
            ' The DN comes back as the third value only when an entry is held; without one the dry
            ' run still reports Completed, meaning a new object would be created.
            Return New iBase.Status(iBase.ErrStatus.Completed, "", LDAP.Common.GetStringProp(_TargetDirObject, "distinguishedName", vbCr))
        Else
            'No target object will report completed.
            Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
        End If

    End Function
#End Region
#Region " Run options "
    ''' <summary>
    ''' Processes the group in one of two stages. NewObjectPassTwo False with DoRenesting False runs
    ''' the full first pass; NewObjectPassTwo True also takes that branch but skips
    ''' delete-and-recreate and the class checks on a GUID match, so the object goes straight to
    ''' enabling; NewObjectPassTwo False with DoRenesting True runs only the link stage in the final
    ''' Else. Early returns carry their own reason; the normal ends return Completed with the target
    ''' DN as third value.
    ''' </summary>
    Public Function DoWork(Optional ByVal NewObjectPassTwo As Boolean = False, Optional ByVal DoRenesting As Boolean = False) As iBase.Status Implements iBase.DoWork
        Dim TargetObjectFound As Boolean = False
        Dim TargetUserGuid As String = String.Empty
        Dim newOne As Boolean = False
        Dim IsPlain As Boolean = False
        Dim targetMailNickName As String = String.Empty
        Dim TargetSamAccountName As String = String.Empty
        Dim powerShellReturnObject As Object = Nothing
        Dim sourceGuid As String = String.Empty
        'test for existance of a target object on all levels of attribute checks
        'MailNickName, SamAccountName, TargetAddress (proxies), Or, if the use linkAttr then check for that.
        Logic.LogEvent(My.Resources.Strings.StartingProcessForSourceObject & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), Options.LogInfo, False, False, ConsoleColor.Green)
        ' Same GUID or link lookup as the dry run; a target found now is remembered in
        ' TargetObjectFound because later steps treat GUID matches differently from matches made
        ' by attribute searches.
        Dim status As iBase.Status = Logic.DoFindUserOnGuid(Me._UseLinkAttribute, Me._LinkAttribute, Me._BaseDirObject, Me._TargetGC, Me._TargetDirObject, Me.Options, Me.TargetDirectory)
        If status.ReasonCode = iBase.ErrStatus.Failed Then Return status
        If Not Me._TargetDirObject Is Nothing Then 'We found the target object by its guid so it already exists.
            TargetObjectFound = True
        End If
        If NewObjectPassTwo = True OrElse DoRenesting = False Then
            ' Delete-and-recreate applies only on the first pass: removeOk True returns the
            ' removal status at once, otherwise processing continues with the current
            ' _TargetDirObject.
            If Me._Options.DeleteAndRecreate = True AndAlso Not Me._TargetDirObject Is Nothing Then
                If NewObjectPassTwo = True Then
                    'Do not delete object found by GUID on second pass.
                Else
                    Dim removeOk As Boolean
                    ' Removal is passed both entries and the options; removeOk is the flag that
                    ' decides whether DoWork stops here.
                    Dim removeStatus As iBase.Status = Logic.DoRemoveObjectOnTarget(removeOk, Me._BaseDirObject, Me._TargetDirObject, Me.Options)
                    If removeOk = True Then Return removeStatus
                End If

            End If
            ' The limits and duplicate searches run only when the lookup found nothing; they match
            ' DoWhatIfwork except that continuing paths jump to EndChecks instead of returning.
            If Me._TargetDirObject Is Nothing Then 'target rules
                Dim proposedSamAcount As String = Logic.DoGetPrePostSamAccountName(Options, _BaseDirObject, True)
                If proposedSamAcount <> String.Empty Then
                    If proposedSamAcount.Length > Common.MaxGroupSamAccountName Then
                        Logic.LogEvent("The proposed SamAccountName " & proposedSamAcount & " exceeds the maximum total size of " & Common.MaxGroupSamAccountName.ToString, Options.LogInfo, False, True, ConsoleColor.Green)
                        Return New iBase.Status(iBase.ErrStatus.Failed, "The proposed SamAccountName " & proposedSamAcount & " exceeds the maximum total size of " & Common.MaxGroupSamAccountName.ToString, "")
                    End If
                End If
                Dim proposedCN_RDN As String = Logic.DoGetPerPostRDN(Options, _BaseDirObject, True)
                If proposedCN_RDN <> String.Empty Then
                    If proposedCN_RDN.Length > Common.MaxRDN Then
                        Logic.LogEvent("The proposed CN (RDN) '" & proposedCN_RDN & "' exceeds the maximum total size of " & Common.MaxRDN.ToString, Options.LogInfo, False, True, ConsoleColor.Green)
                        Return New iBase.Status(iBase.ErrStatus.Failed, "The proposed CN (RDN) '" & proposedCN_RDN & "' exceeds the maximum total size of " & Common.MaxRDN.ToString, "")
                    End If
                End If
                If Me._BaseDirObject.Properties.Contains((My.Resources.Strings.MailNickName)) Then
                    'TargetObject not found on check for duplicates on migrated user use link or proxy first.
                    'The BaseDirObject generally cannot contain these attributes. 
                    Try
                        Logic.LogEvent("Starting search in target for duplicate MailNickName (Alias) for source group " & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), Options.LogInfo, False, False, ConsoleColor.Green)
                        If Logic.DoCheckForDupeMailNickname(Me._BaseDirObject, _BaseDirObject.Guid.ToString, Me._TargetGC, TargetUserGuid, False) = True Then
                            Dim msg As String = My.Resources.Strings.DuplicateObjectFoundMatchingMailNickNameAliasFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & My.Resources.Strings.DuplicateObject & TargetUserGuid
                            Logic.LogEvent(msg, Options.LogInfo, False, False, ConsoleColor.Green)
                            If Me._Options.FailObjectifTargetExists = True AndAlso Me._Options.TreatMatchingObjectsAsMatch = False Then
                                Logic.LogEvent(My.Resources.Strings.JobOptionsDoNotAllowContinueWhenPossibleDuplicateObjects, Options.LogInfo, False, False, ConsoleColor.Green)
                                Return New iBase.Status(iBase.ErrStatus.FailedDupeCheck, msg, TargetSamAccountName)
                            ElseIf Me._Options.FailObjectifTargetExists = False AndAlso Me._Options.TreatMatchingObjectsAsMatch = True Then
                                Me._TargetDirObject = LDAP.Common.GetAdObject(TargetUserGuid, _TargetDirectory.Domain, _TargetDirectory.Username, _TargetDirectory.Password, False, False, Nothing)
                                If Not Me._TargetDirObject Is Nothing AndAlso Me._BaseDirObject.SchemaClassName = Me._TargetDirObject.SchemaClassName Then
                                    Logic.LogEvent(My.Resources.Strings.UsingPossibleDuplicateObject, Options.LogInfo, False, False, ConsoleColor.Green)
                                Else
                                    Logic.LogEvent(My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, Options.LogInfo, False, False, ConsoleColor.Green)
                                    Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, "")
                                End If
                                If Not Me._TargetDirObject Is Nothing Then
                                    TargetUserGuid = String.Empty
                                    ' Jumping with the adopted entry skips the remaining searches;
                                    ' TargetObjectFound is still False, so the EndChecks Else
                                    ' writes the link attribute before enabling.
                                    GoTo EndChecks
                                End If
                            Else
                                ' The options allow continuing, so EndChecks is reached with no
                                ' target entry and a new object is created even though a possible
                                ' duplicate exists.
                                Logic.LogEvent(My.Resources.Strings.JobOptionsAllowContinueWhenPossibleDuplicateObjects, Options.LogInfo, False, False, ConsoleColor.Green)
                                'Continue and let a new target object be made by agent.
                                GoTo EndChecks
                            End If
                        Else
                            Logic.LogEvent(My.Resources.Strings.NoDuplicateObjectFoundMatchingMailNickNameAliasFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), Options.LogInfo, False, False, ConsoleColor.Green)
                        End If
                    Catch ex As Exception
                        Dim msg As String = My.Resources.Strings.ErrorSearchingTargetForDuplicateMailNickNameAliasFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & My.Resources.Strings.stError & ex.ToString
                        Logic.LogEvent(msg, Me.Options.LogInfo, False, True, ConsoleColor.Green)
                        Return New iBase.Status(iBase.ErrStatus.Failed, msg, "")
                    End Try
                End If
                'MailNickName length happens to be the same as sAMAccountName
                If TargetUserGuid = String.Empty Then
                    ' Reached only when the alias search found nothing or did not run; same option
                    ' matrix and jumps as the alias block.
                    If Me._BaseDirObject.Properties.Contains((My.Resources.Strings.SamAccountName)) Then
                        'TargetObject not found on check for duplicates on migrated user use link or proxy first.
                        'The BaseDirObject generally cannot contain these attributes. 
                        Try
                            Logic.LogEvent("Starting search in target for duplicate SamAccountName for source group " & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), Options.LogInfo, False, False, ConsoleColor.Green)
                            If Logic.DoCheckForDupeSamAccountName(Me._BaseDirObject, Me._TargetGC, Me.Options, TargetUserGuid, False) = True Then
                                Dim msg As String = My.Resources.Strings.DuplicateObjectFoundMatchingSamAccountNameFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & My.Resources.Strings.DuplicateObject & TargetSamAccountName
                                Logic.LogEvent(msg, Options.LogInfo, False, False, ConsoleColor.Green)
                                If Me._Options.FailObjectifTargetExists = True AndAlso Me._Options.TreatMatchingObjectsAsMatch = False Then
                                    Logic.LogEvent(My.Resources.Strings.JobOptionsDoNotAllowContinueWhenPossibleDuplicateObjects, Options.LogInfo, False, False, ConsoleColor.Green)
                                    Return New iBase.Status(iBase.ErrStatus.FailedDupeCheck, msg, TargetSamAccountName)
                                ElseIf Me._Options.FailObjectifTargetExists = False AndAlso Me._Options.TreatMatchingObjectsAsMatch = True Then
                                    Me._TargetDirObject = LDAP.Common.GetAdObject(TargetUserGuid, _TargetDirectory.Domain, _TargetDirectory.Username, _TargetDirectory.Password, False, False, Nothing)
                                    If Not Me._TargetDirObject Is Nothing AndAlso Me._BaseDirObject.SchemaClassName = Me._TargetDirObject.SchemaClassName Then
                                        Logic.LogEvent(My.Resources.Strings.UsingPossibleDuplicateObject, Options.LogInfo, False, False, ConsoleColor.Green)
                                    Else
                                        Logic.LogEvent(My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, Options.LogInfo, False, False, ConsoleColor.Green)
                                        Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, "")
                                    End If
                                    If Not Me._TargetDirObject Is Nothing Then
                                        TargetUserGuid = String.Empty
                                        GoTo EndChecks
                                    End If
                                Else
                                    Logic.LogEvent(My.Resources.Strings.JobOptionsAllowContinueWhenPossibleDuplicateObjects, Options.LogInfo, False, False, ConsoleColor.Green)
                                    'Continue and let a new target object be made by agent.
                                    GoTo EndChecks
                                End If
                            Else
                                Logic.LogEvent(My.Resources.Strings.NoDuplicateObjectFoundMatchingSamAccountNameFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), Options.LogInfo, False, False, ConsoleColor.Green)
                            End If
                        Catch ex As Exception
                            Dim msg As String = My.Resources.Strings.ErrorSearchingTargetForDuplicateSamAccountNameForSource & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & My.Resources.Strings.stError & ex.ToString
                            Logic.LogEvent(msg, Me.Options.LogInfo, False, True, ConsoleColor.Green)
                            Return New iBase.Status(iBase.ErrStatus.Failed, msg, "")
                        End Try
                    End If

                End If
                ' Last of the three searches; if it also finds nothing, EndChecks creates a new
                ' target.
                If TargetUserGuid = String.Empty Then
                    'TargetObject not found on check for duplicates on migrated user use link or proxy first.
                    'The BaseDirObject generally cannot contain these attributes. 
                    Try
                        Logic.LogEvent("Starting search in target for duplicate ProxyAddresses for source group " & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), Options.LogInfo, False, False, ConsoleColor.Green)
                        If Logic.DoCheckForDupeProxyAddresses(Me._BaseDirObject, Me._TargetGC, TargetUserGuid, False, "") = True Then
                            Dim msg As String = My.Resources.Strings.DuplicateObjectFoundMatchingProxyAddressesFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & My.Resources.Strings.DuplicateObject & TargetSamAccountName
                            Logic.LogEvent(msg, Options.LogInfo, False, False, ConsoleColor.Green)
                            If Me._Options.FailObjectifTargetExists = True AndAlso Me._Options.TreatMatchingObjectsAsMatch = False Then
                                Logic.LogEvent(My.Resources.Strings.JobOptionsDoNotAllowContinueWhenPossibleDuplicateObjects, Options.LogInfo, False, False, ConsoleColor.Green)
                                Return New iBase.Status(iBase.ErrStatus.FailedDupeCheck, msg, TargetSamAccountName)
                            ElseIf Me._Options.FailObjectifTargetExists = False AndAlso Me._Options.TreatMatchingObjectsAsMatch = True Then
                                Me._TargetDirObject = LDAP.Common.GetAdObject(TargetUserGuid, _TargetDirectory.Domain, _TargetDirectory.Username, _TargetDirectory.Password, False, False, Nothing)
                                If Not Me._TargetDirObject Is Nothing AndAlso Me._BaseDirObject.SchemaClassName = Me._TargetDirObject.SchemaClassName Then
                                    Logic.LogEvent(My.Resources.Strings.UsingPossibleDuplicateObject, Options.LogInfo, False, False, ConsoleColor.Green)
                                Else
                                    Logic.LogEvent(My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, Options.LogInfo, False, False, ConsoleColor.Green)
                                    Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, "")
                                End If
                                If Not Me._TargetDirObject Is Nothing Then
                                    TargetUserGuid = String.Empty
                                    GoTo EndChecks
                                End If
                            Else
                                Logic.LogEvent(My.Resources.Strings.JobOptionsAllowContinueWhenPossibleDuplicateObjects, Options.LogInfo, False, False, ConsoleColor.Green)
                                'Continue and let a new target object be made by agent.
                                GoTo EndChecks
                            End If
                        Else
                            Logic.LogEvent(My.Resources.Strings.NoDuplicateObjectFoundMatchingProxyAddressesFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), Options.LogInfo, False, False, ConsoleColor.Green)
                        End If
                    Catch ex As Exception
                        Dim msg As String = My.Resources.Strings.ErrorSearchingTargetForDuplicateProxyAddressesForSource & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & My.Resources.Strings.stError & ex.ToString
                        Logic.LogEvent(msg, Me.Options.LogInfo, False, True, ConsoleColor.Green)
                        Return New iBase.Status(iBase.ErrStatus.Failed, msg, "")
                    End Try
                End If
            End If
            'End checks 
EndChecks:
            ' With no target entry a new object is created and the call ends here, before property
            ' copy, membership and manager work. isPlainOnly True returns the creation status as
            ' is; otherwise that status is discarded and Provisioned is returned.
            If Me._TargetDirObject Is Nothing Then
                Dim isPlainOnly As Boolean
                Dim status1 As iBase.Status = Logic.DoCreateObject(Me._TargetExchangeOrg.EllerixDC, newOne, isPlainOnly, Me._Options, Me._TargetDirectory, Me._BaseDirObject, Me._TargetObjectTypeToCreate, Me._LinkAttribute, Me._UseLinkAttribute, Me._TargetDirObject)
                If isPlainOnly = True Then
                    Return status1
                Else
                    Return New iBase.Status(iBase.ErrStatus.Provisioned, "", "")
                End If
            Else
                'Ok we have found the object using various methods. We now need to compare it to the current options, and then either update the GUID or enable it
                If TargetObjectFound = True Then
                    ' On pass two a GUID-matched object skips the class check and is forced into
                    ' enabling.
                    If NewObjectPassTwo = True Then
                        'Do not perform checks. Just allow it through for Object enabling.
                        newOne = True
                    Else
                        'Now check the objectClass
                        Dim isClassValid As Boolean
                        ' The flag from DoCheckObjectClass means stop: when it comes back True,
                        ' its status ends the call.
                        Dim status2 As iBase.Status = Logic.DoCheckObjectClass(isClassValid, Me._Options, Me._TargetDirObject)
                        If isClassValid = True Then Return status2
                        ' newOne True sends the matched object through mail enabling below; the
                        ' log line tells the operator why.
                        newOne = Logic.IsObjectPlainOrNew(Me._TargetDirObject)
                        If newOne = True Then Logic.LogEvent("The target object that was matched by GUID is not 'Exchange enabled' and will be enabled based on the settings of this agreement.", Options.LogInfo, False, False, ConsoleColor.Yellow)
                    End If
                Else
                    'Now check the objectClass
                    Dim isPlainValid As Boolean
                    ' Same stop rule for an object adopted through a duplicate search.
                    Dim status3 As iBase.Status = Logic.DoCheckObjectClass(isPlainValid, Me._Options, Me._TargetDirObject)
                    If isPlainValid = True Then Return status3
                    'Here we have a target object found via proxy, MailNickName, or SamAccountName. We will use the data in it to populate the linked
                    'attribute for linking them in the future.
                    Try
                        If UseLinkAttribute = True Then
                            ' The directory attribute written is the name of the LinkAttrib
                            ' member, or the custom attribute under Custom, holding the source GUID
                            ' string. CommitChanges runs even when UseLinkAttribute is False, and any
                            ' failure stops the run before enabling.
                            Me._TargetDirObject.Properties(CStr(IIf(Me.LinkAttribute = iBase.LinkAttrib.Custom, Me._Options.CustomLinkAttribute, System.Enum.GetName(GetType(iBase.LinkAttrib), Me.LinkAttribute)))).Value = Me._BaseDirObject.Guid.ToString
                        End If
                        Me._TargetDirObject.CommitChanges()
                    Catch ex As Exception
                        Logic.LogEvent("Error setting the link attribute on the target object. Error: " & ex.ToString, Me.Options.LogInfo, False, True, ConsoleColor.Green)
                        Return New iBase.Status(iBase.ErrStatus.Failed, "Error setting the link attribute on the target object. Error: " & ex.ToString, "")
                    End Try
                    'Ok Great, now recheck the object to see if it needs mail enabling.
                    newOne = Logic.IsObjectPlainOrNew(Me._TargetDirObject)
                    ' IsObjectPlainOrNew is asked again after the commit; an object that already
                    ' has mail attributes is only linked and synced, not enabled again.
                    If newOne = True Then
                        Logic.LogEvent("The target object is not 'Exchange enabled' and will be enabled based on the settings of this agreement.", Options.LogInfo, False, False, ConsoleColor.Yellow)
                    Else
                        Logic.LogEvent("The target object is already 'Exchange enabled' and therefore will be only linked with the source, however, it cannot be mail-enabled based on this agreements setting. If you want this object to be provisioned based on this agreements setting you will need to remove all mail attributes and run the agreement again. Note: It will, however, have its properties synched from source to target.", Options.LogInfo, False, False, ConsoleColor.Yellow)
                    End If
                End If

                'Now check the status of the mailbox. If not mailboxed we need to enable it
                If newOne = True Then
                    ' The alias used for enabling is computed into targetMailNickName before
                    ' either enabling route runs.
                    Logic.DoGetMailNickName(targetMailNickName, _BaseDirObject, Me._Options, Me._TargetGC)
                    ' The two version tests are complementary, so exactly one route runs. Example:
                    ' a version string of 2003 skips DoTargetEnableObject and uses
                    ' Ex2000and2003Mgmt; any other string, such as 2010, uses
                    ' DoTargetEnableObject, which also receives powerShellReturnObject for the
                    ' later x500 and address steps.
                    If Me._TargetExchangeOrg.ExchangeVersionString(False) <> "2000" AndAlso Me._TargetExchangeOrg.ExchangeVersionString(False) <> "2003" Then
                        Dim isEnableValid As Boolean
                        Dim status4 As iBase.Status = Logic.DoTargetEnableObject(powerShellReturnObject, _
                                      targetMailNickName, _
                                      String.Empty, _
                                      Nothing, _
                                      sourceGuid, _
                                      isEnableValid, _
                                      Me._TargetDirObject, _
                                      _TargetExchangeOrg, _
                                      _Options, _
                                      _BaseDirObject, _
                                      _SourceDirectory)
                        ' isEnableValid works like the other stop flags: True returns the enabling
                        ' status.
                        If isEnableValid = True Then Return status4
                    End If
                    If Me._TargetExchangeOrg.ExchangeVersionString(False) = "2000" OrElse Me._TargetExchangeOrg.ExchangeVersionString(False) = "2003" Then
                        Dim MailEnabler As New Ex2000and2003Mgmt
                        Try
                            Logic.LogEvent("Starting to Mail enable the target object.", Options.LogInfo, False, False, ConsoleColor.Green)
                            ' The pre-2007 route writes through Ex2000and2003Mgmt; per the log,
                            ' full provisioning waits for the Recipient Update Service.
                            MailEnabler.MailEnabledExistingPre2007Group(Me._TargetDirObject, targetMailNickName)
                            Logic.LogEvent("The target object is now Mail enabled, and will be fully provisioned once the Recipient Update Service (RUS) has run.", Options.LogInfo, False, False, ConsoleColor.Green)
                        Catch ex As Exception
                            ' A pre-2007 enabling failure returns Failed with the exception text
                            ' and is not logged here.
                            Return New iBase.Status(iBase.ErrStatus.Failed, ex.ToString, "")
                        End Try
                    End If
                End If
                ' Keyed on the options' LinkAttribute, not the constructor value: when it is
                ' Custom the source GUID is written to the custom attribute through SetProp,
                ' whichever route matched the target, so the inner IIf always takes its Custom
                ' branch here.
                If Me._Options.LinkAttribute = iBase.LinkAttrib.Custom Then
                    If Not Me._TargetDirObject Is Nothing Then
                        LDAP.Common.SetProp(Me._TargetDirObject, CStr(IIf((Me._Options.LinkAttribute = iBase.LinkAttrib.Custom), Me._Options.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), Me._Options.LinkAttribute))), Me._BaseDirObject.Guid.ToString, True)
                    End If
                End If
                'Prepare the GroupInfo object for reporting purposes.
                BuildGroupInfoObjectForUseInReporting()

                ' powerShellReturnObject holds whatever the enabling step left in it, and stays
                ' Nothing when enabling was skipped or took the pre-2007 route.
                Logic.DoAddx500FromTargetToSource(IsPlain, powerShellReturnObject, Me._Options, Me._TargetDirObject, Me._BaseDirObject, Me._UseLinkAttribute, Me._LinkAttribute)
                If Not Me._TargetDirObject Is Nothing AndAlso Not Me._BaseDirObject Is Nothing Then
                    Dim isPropertyStatValid As Boolean
                    'Wire call for change data to the target
                    Dim status5 As iBase.Status = Logic.DoSourceToTargetPropertyCopy(isPropertyStatValid, Me._Options, Me._BaseDirObject, Me._TargetDirObject, Me._PropsCollection)
                    If isPropertyStatValid = True Then Return status5
                End If
                ' Without recipient policies the target is pinned to the excluded-policy constant:
                ' it is removed from msExchPoliciesIncluded if present and added to
                ' msExchPoliciesExcluded once. Example: included [A, C] and excluded [] become
                ' included [A] and excluded [C]; an excluded list already holding C is written
                ' back unchanged.
                If Options.UseRecipientPolicys = False Then
                    'OK we now need to test the target object for inclusion and or exclusion of an object
                    Dim currentList As New List(Of String)(LDAP.Common.GetStringArray(Me._TargetDirObject, "msExchPoliciesIncluded"))
                    For Each Value As String In currentList
                        If Value.Equals(LDAP.Const_MsExchangePoliciesExcludedGUID, StringComparison.OrdinalIgnoreCase) Then
                            ' Exit For right after the Remove keeps the For Each from stepping
                            ' over the changed list, which would throw; only the first occurrence
                            ' is removed.
                            currentList.Remove(Value)
                            LDAP.Common.SetProp(Me._TargetDirObject, "msExchPoliciesIncluded", currentList.ToArray, True)
                            Exit For
                        End If
                    Next
                    'OK we now need to test the target object for exclusion of an object
                    currentList = New List(Of String)(LDAP.Common.GetStringArray(Me._TargetDirObject, "msExchPoliciesExcluded"))
                    Dim CanIAdd As Boolean = True
                    For Each Value As String In currentList
                        If Value.Equals(LDAP.Const_MsExchangePoliciesExcludedGUID, StringComparison.OrdinalIgnoreCase) Then
                            CanIAdd = False
                            Exit For
                        End If
                    Next
                    If CanIAdd = True Then
                        currentList.Add(LDAP.Const_MsExchangePoliciesExcludedGUID)
                    End If
                    ' SetProp runs even when nothing was added, writing back the same values.
                    LDAP.Common.SetProp(Me._TargetDirObject, "msExchPoliciesExcluded", currentList.ToArray, True)
                End If

                ' Address migration after enabling; it receives the same powerShellReturnObject as
                ' the x500 step.
                Logic.DoEmailAddressMig(powerShellReturnObject, Me._BaseDirObject, Me._TargetDirObject, Me._Options)
                ' Message size limits are copied only when the option is on and the source has
                ' delivContLength; a failed write is logged, and RefreshCache reloads the entry so
                ' the unsaved value is not sent by the next CommitChanges.
                If Me._Options.GroupOptions.PreserveGroupLimits = True AndAlso Me._BaseDirObject.Properties.Contains("delivContLength") Then
                    Try
                        Logic.LogEvent("Attempting to preserve group message size limits..", Options.LogInfo, False, False, ConsoleColor.Green)
                        LDAP.Common.SetProp(Me._TargetDirObject, "delivContLength", LDAP.Common.GetProp(Me._BaseDirObject, "delivContLength", False), True)
                        Logic.LogEvent("Group message size limits successfully preserved on target group..", Options.LogInfo, False, False, ConsoleColor.Green)
                    Catch ex As Exception
                        Logic.LogEvent("Group message size limits could not be preserved on target group. The error was: " & ex.Message, Options.LogInfo, False, True, ConsoleColor.Green)
                        Me._TargetDirObject.RefreshCache()
                    End Try

                End If
                ' Order matters: loading marks every remembered member invalid, DoMembers marks
                ' each member seen now as valid, and DoSourceGroupMemberDeletes treats the rest as
                ' removed. If DoMembers throws, the call returns Failed before the deletes and the
                ' .GDF file keeps its previous contents.
                DoLoadorCreateGroupMembershipCache()
                Try
                    DoMembers()
                Catch ex As Exception
                    Logic.LogEvent("Error processing group membership. Error: " & ex.ToString, Options.LogInfo, False, True, ConsoleColor.Green)
                    Return New iBase.Status(iBase.ErrStatus.Failed, "Error processing group membership. Error: " & ex.ToString, "")
                End Try
                ' Not wrapped in a Try, so an exception here propagates out of DoWork.
                DoSourceGroupMemberDeletes()
                ' The manager is applied only when the option is set; a source without managedBy
                ' leaves the target value untouched.
                If Me._Options.GroupOptions.PreserveGroupManager = True Then
                    DoManager()
                End If

                ' After the table update the group's own source GUID is mapped to its target DN,
                ' so groups processed later can nest it; an existing entry is kept, not
                ' overwritten.
                Logic.UpdateUserDataTable(Me._BaseDirObject, _TargetDirObject, _UserDataTable, Me._Options)
                If Not Me._TargetUserData.ContainsKey(Me._BaseDirObject.Guid.ToString) Then
                    Me._TargetUserData.Add(Me._BaseDirObject.Guid.ToString, LDAP.Common.GetStringProp(Me._TargetDirObject, "distinguishedName", vbCr))
                End If
                If Not Me._TargetDirObject Is Nothing Then
                    If Not Me.Options.PostScript Is Nothing Then
                        ' The post-script runs only when configured and enabled; it receives both
                        ' entries, and its errors are logged without changing the returned status.
                        If Me.Options.PostScript.RunScript = True Then
                            Try
                                Logic.LogEvent("Attempting to Start Post-script for object " & LDAP.Common.GetStringProp(Me._TargetDirObject, "distinguishedName", vbCr), Options.LogInfo, False, False, ConsoleColor.Yellow)
                                Logic.RunScript(New Logic.ScriptDirectoryObejcts(Me._BaseDirObject, Me._TargetDirObject), Me.Options, Logic.ScriptMode.PostScript)
                                Logic.LogEvent("Completed Post-script for object " & LDAP.Common.GetStringProp(Me._TargetDirObject, "distinguishedName", vbCr), Options.LogInfo, False, False, ConsoleColor.Yellow)
                            Catch ex As Exception
                                Logic.LogEvent("Error running Post-Script for object " & LDAP.Common.GetStringProp(Me._TargetDirObject, "distinguishedName", vbCr) _
                               & ". The error was:" & ex.ToString, Options.LogInfo, False, True, ConsoleColor.Green)
                            End Try
                        End If
                    End If 'Post Script 
                End If
                If Not Me._TargetDirObject Is Nothing Then
                    Return New iBase.Status(iBase.ErrStatus.Completed, "", LDAP.Common.GetStringProp(_TargetDirObject, "distinguishedName", vbCr))
                Else
                    Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
                End If
            End If
        Else
            ' Link stage: the target must already exist from the GUID or link lookup, since no
            ' duplicate searching or creation happens here.
            If Me._TargetDirObject Is Nothing Then
                Logic.LogEvent("The target object for source group " & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & " could not be found for the link stage.", Options.LogInfo, False, True, ConsoleColor.Green)
                Return New iBase.Status(iBase.ErrStatus.Failed, "The target object for source group " & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & " could not be found for the link stage.", "")
            End If
            ' The report key is built only when this instance has not built it during a first
            ' pass.
            If Me._GroupInfo Is Nothing Then BuildGroupInfoObjectForUseInReporting()
            'This is the link stage.
            If Me._Options.GroupOptions.PreserveGroupRestrictions = True Then
                ' Restrictions are rebuilt before re-nesting; both go through DoFinalMembers.
                DoGroupRestrictions()
            End If
            Logic.LogEvent("Starting group re-nesting process", Options.LogInfo, False, False, ConsoleColor.Green)
            Dim members2 As New List(Of String)
            If Me.BaseDirObject.Properties.Contains("member") Then
                ' Member values come back as an Object array and are cast to strings; a source
                ' without member leaves the list empty and only the no-members log runs.
                members2.AddRange(DirectCast(LDAP.Common.GetProp(Me.BaseDirObject, "member", True), Object()).Cast(Of String)())
            End If
            If Not members2 Is Nothing Then
                'First try to resolve the source and target members.
                If members2.Count <> 0 Then
                    ' IsGroupRestrictions False makes DoFinalMembers add only members whose cached
                    ' class contains group; user members were added by DoMembers on the first
                    ' pass.
                    DoFinalMembers(members2,
                                   "member",
                                   False)
                Else
                    Logic.LogEvent("Group has no members for re-nesting...", Options.LogInfo, False, False, ConsoleColor.Yellow)

                End If
            Else
                Logic.LogEvent("Could not find any members on group for re-nesting...", Options.LogInfo, False, False, ConsoleColor.Yellow)
            End If
            Logic.LogEvent("Completed group re-nesting process", Options.LogInfo, False, False, ConsoleColor.Green)
            ' The data table is updated again, but _TargetUserData is not touched in this stage.
            Logic.UpdateUserDataTable(Me._BaseDirObject, _TargetDirObject, _UserDataTable, Me._Options)
            If Not Me._TargetDirObject Is Nothing Then
                Return New iBase.Status(iBase.ErrStatus.Completed, "", LDAP.Common.GetStringProp(_TargetDirObject, "distinguishedName", vbCr))
            Else
                Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
            End If
        End If

    End Function
#End Region
#Region "Group Member Management REFACTOR enhance for more effiency."

    'Used to Purge STALE members for a synchronization agreement membership all the from the target.
    <Serializable()> _
    Public Class MemberProps
        ''' <summary>
        ''' DN the member had when last seen, used in the delete log.
        ''' </summary>
        Public SourceDN As String = String.Empty
        ''' <summary>
        ''' Reset to False at every load and set True by DoMembers when the member is seen, so False
        ''' afterwards marks a member removed from the source.
        ''' </summary>
        Public IsValid As Boolean = False
    End Class
    'Only the types of the group membership file are accepted when it is read back.
    Private NotInheritable Class MembershipFileBinder
        Inherits System.Runtime.Serialization.SerializationBinder
        ''' <summary>
        ''' Binding hook for BinaryFormatter reading a .GDF file: a type resolves only if it is the
        ''' dictionary, its entry pair or an array of pairs, MemberProps, Guid, or any
        ''' IEqualityComparer(Of Guid) such as the dictionary's comparer. Anything else, including a
        ''' name Type.GetType cannot resolve, throws SerializationException, which
        ''' DoLoadorCreateGroupMembershipCache catches to start an empty cache.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim resolved As Type = Type.GetType(typeName & ", " & assemblyName, False)
            If Not resolved Is Nothing Then
                If resolved Is GetType(Dictionary(Of Guid, MemberProps)) OrElse
                   resolved Is GetType(MemberProps) OrElse
                   resolved Is GetType(Guid) OrElse
                   resolved Is GetType(KeyValuePair(Of Guid, MemberProps)) OrElse
                   resolved Is GetType(KeyValuePair(Of Guid, MemberProps)()) OrElse
                   GetType(IEqualityComparer(Of Guid)).IsAssignableFrom(resolved) Then
                    Return resolved
                End If
            End If
            Throw New System.Runtime.Serialization.SerializationException("Unexpected type in group membership file: " & typeName)
        End Function
    End Class
    ''' <summary>
    ''' Members of this group keyed by their source objectGUID; filled from disk or empty, updated
    ''' by DoMembers and saved by DoSourceGroupMemberDeletes.
    ''' </summary>
    Private _GroupMembershipInfo As Dictionary(Of System.Guid, Group.MemberProps) = Nothing
    Private Sub DoLoadorCreateGroupMembershipCache()
        ' The file sits in the agreement folder and is named after the source group's GUID.
        ' Example: folder C:\Agr and GUID 0f8fad5b-d9cb-469f-a165-70867728950e give
        ' C:\Agr\0f8fad5b-d9cb-469f-a165-70867728950e.GDF, since Guid.ToString uses the hyphenated
        ' form without braces.
        If System.IO.File.Exists(Me._Options.AgreementFileSystemLocation & "\" & Me._BaseDirObject.Guid.ToString & ".GDF") Then
            'Load the group's membership log file.
            Try
                ' A readable file replaces the cache wholesale; its IsValid flags are reset below
                ' like any other.
                Me._GroupMembershipInfo = DeSerializeFromFile(Me._Options.AgreementFileSystemLocation & "\" & Me._BaseDirObject.Guid.ToString & ".GDF")

            Catch ex As Exception
                'If the prior run info cannot be loaded it is considered STALE and a new one is started.
                Logic.LogEvent("Error loading prior group membership info from disk. A new disk object will be created during this run, however, no membership deletes will be processed during this run. Error info: " & ex.ToString, Options.LogInfo, False, False, ConsoleColor.Yellow)
                ' Starting empty means no entry can be left invalid, so this run processes no
                ' deletes, as the log text says.
                Me._GroupMembershipInfo = New Dictionary(Of System.Guid, Group.MemberProps)
            End Try
        Else
            ' No file yet, as on the first run for this group: the cache starts empty and nothing
            ' is deleted this run.
            Me._GroupMembershipInfo = New Dictionary(Of System.Guid, Group.MemberProps)
        End If
        'Mark everything invalid right off the bat. If during this run we touch anything we will mark it valid here. This way during delete checks we know what is left over.
        For Each Item As KeyValuePair(Of Guid, Group.MemberProps) In Me._GroupMembershipInfo
            ' Only the value objects change, not the dictionary itself, so editing inside the For
            ' Each is allowed.
            Item.Value.IsValid = False
        Next
    End Sub
    'Delete target group membership if one or more members have been removed from the source group.
    'Begin delete section for deletes happening on the source.
    Private Sub DoSourceGroupMemberDeletes()
        'At this point all objects resolved during this run are marked VALID.
        'Objects still marked INVALID have been removed from the source group and are removed from the target group membership.

        'Begin: create a collection of invalid members. These are group members who have been removed from the group 
        'and MUST be removed from the target member list. 
        Dim DeletedMemberOverTimeColl As New Dictionary(Of System.Guid, Group.MemberProps)
        ' Removed members are gathered in a separate dictionary first because removing entries
        ' from _GroupMembershipInfo while enumerating it would throw.
        For Each kvp As KeyValuePair(Of System.Guid, Group.MemberProps) In Me._GroupMembershipInfo
            If kvp.Value.IsValid = False Then
                'This means that a member has been deleted from the group. 
                DeletedMemberOverTimeColl.Add(key:=kvp.Key, value:=kvp.Value)
            End If
        Next
        ' Entries are dropped from the saved cache before any target removal and whether or not
        ' deletes are enabled, so a member that left while the option was off is not removed
        ' later, and a failed removal is not retried on the next run.
        For Each kvp As KeyValuePair(Of Guid, Group.MemberProps) In DeletedMemberOverTimeColl
            _GroupMembershipInfo.Remove(kvp.Key)
        Next
        Try
            ' A save failure is only logged and does not stop the removals below.
            SerializeToFile(Me._Options.AgreementFileSystemLocation & "\" & Me._BaseDirObject.Guid.ToString & ".GDF", _GroupMembershipInfo)
        Catch ex As Exception
            Logic.LogEvent("Error saving group member status file to disk. This will limit the ability to process group membership deletes if the option is enabled. The error was: " & ex.ToString, Options.LogInfo, False, False, ConsoleColor.Yellow)
        End Try
        ' Target removals run only when the option is on.
        If Me.Options.GroupOptions.ProcessSourceGroupMemberDeletes = True Then
            Logic.LogEvent("Starting to process source group member deletes, if any.", Options.LogInfo, False, False, ConsoleColor.Green)
            For Each kvp As KeyValuePair(Of Guid, Group.MemberProps) In DeletedMemberOverTimeColl
                Dim SourceMemberDN As Guid = kvp.Key
                ' A removed member can be taken off the target group only if its source GUID still
                ' maps to a target DN.
                If Me._TargetUserData.ContainsKey(SourceMemberDN.ToString) Then
                    Logic.LogEvent("Attempting to remove source deleted member with source DN: " & kvp.Value.SourceDN & " from the target group.", Options.LogInfo, False, False, ConsoleColor.Green)
                    Try
                        ' Each removal is committed on its own, so one failure does not undo the
                        ' others.
                        Me._TargetDirObject.Properties("member").Remove(Me._TargetUserData(SourceMemberDN.ToString))
                        Me._TargetDirObject.CommitChanges()
                        Logic.LogEvent("Deleted source member with target DN: " & Me._TargetUserData(SourceMemberDN.ToString) & " has been removed from the target group", Options.LogInfo, False, False, ConsoleColor.Green)
                    Catch ex As Exception
                        ' One error code found in the exception text is logged as the member
                        ' already being absent; any other error is logged as a failure.
                        ' RefreshCache then discards the pending removal so the next commit does
                        ' not repeat it.
                        If ex.ToString.Contains("0x80072035") Then
                            Logic.LogEvent("The source member is not a member of the target group, skipping", Options.LogInfo, False, False, ConsoleColor.Green)
                        Else
                            Logic.LogEvent("The source member could not be removed from the target group. The error was: " & ex.ToString, Options.LogInfo, False, True, ConsoleColor.Green)
                        End If
                        Me._TargetDirObject.RefreshCache()
                    End Try
                End If
            Next
        End If 'Process Deletes enabled on source


    End Sub
#Region "New Serialization/Deserialization code"
    ''' <summary>
    ''' Reads a .GDF file through the restricted binder; open, read and cast failures are rethrown
    ''' to the caller. The stream is opened read-only and allows other readers.
    ''' </summary>
    Public Shared Function DeSerializeFromFile(ByVal file As String) As Dictionary(Of Guid, MemberProps)
        Dim fs As System.IO.FileStream = Nothing
        Try
            fs = New System.IO.FileStream(file, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            bf.Binder = New MembershipFileBinder()
            Return DirectCast(bf.Deserialize(fs), Dictionary(Of Guid, MemberProps))
        Catch ex As Exception
            Throw ex
        Finally
            ' fs is Nothing when the open failed, so Close is wrapped and any error from it is
            ' ignored.
            Try
                fs.Close()
            Catch ex As Exception

            End Try
        End Try
    End Function
    ''' <summary>
    ''' Writes the membership dictionary with BinaryFormatter; FileMode.Create replaces any existing
    ''' file.
    ''' </summary>
    Private Sub SerializeToFile(ByVal FileName As String, ByVal Classobject As Object)
        Dim FileStream As System.IO.FileStream = Nothing
        Try
            FileStream = New System.IO.FileStream(FileName, IO.FileMode.Create)
            Dim BinaryFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            BinaryFormatter.Serialize(FileStream, Classobject)
        Catch ex As Exception
            Throw ex
        Finally
            FileStream.Close()
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Copies send restrictions from source to target: per the log text, authOrig and
    ''' dLMemSubmitPerms hold who may send, and unauthOrig and dLMemRejectPerms who may not.
    ''' Resolved values are added through DoFinalMembers, which does not clear the target attribute
    ''' first; an attribute is cleared only in the cases below.
    ''' </summary>
    Private Sub DoGroupRestrictions()
        Logic.LogEvent("Starting group restrictions process", Options.LogInfo, False, False, ConsoleColor.Green)
        Dim users As List(Of String) = New List(Of String)
        Dim groups As List(Of String) = New List(Of String)
        Dim deniedUsers As List(Of String) = New List(Of String)
        Dim deniedgroups As List(Of String) = New List(Of String)
        ' Each multi-valued source attribute is read as an Object array and cast to strings; an
        ' absent attribute leaves its list empty.
        If Me.BaseDirObject.Properties.Contains("authOrig") Then
            users.AddRange(DirectCast(LDAP.Common.GetProp(Me.BaseDirObject, "authOrig", True), Object()).Cast(Of String)())
        End If
        If Me.BaseDirObject.Properties.Contains("dLMemSubmitPerms") Then
            groups.AddRange(DirectCast(LDAP.Common.GetProp(Me.BaseDirObject, "dLMemSubmitPerms", True), Object()).Cast(Of String)())
        End If
        If Me.BaseDirObject.Properties.Contains("unauthOrig") Then
            deniedUsers.AddRange(DirectCast(LDAP.Common.GetProp(Me.BaseDirObject, "unauthOrig", True), Object()).Cast(Of String)())
        End If
        If Me.BaseDirObject.Properties.Contains("dLMemRejectPerms") Then
            deniedgroups.AddRange(DirectCast(LDAP.Common.GetProp(Me.BaseDirObject, "dLMemRejectPerms", True), Object()).Cast(Of String)())
        End If
        ' No restrictions at all on the source clears all four target attributes in one commit;
        ' the two blocks below then do nothing.
        If users.Count = 0 AndAlso deniedgroups.Count = 0 AndAlso groups.Count = 0 AndAlso deniedUsers.Count = 0 Then
            Me._TargetDirObject.Properties("authOrig").Clear()
            Me._TargetDirObject.Properties("dLMemSubmitPerms").Clear()
            Me._TargetDirObject.Properties("unauthOrig").Clear()
            Me._TargetDirObject.Properties("dLMemRejectPerms").Clear()
            Me._TargetDirObject.CommitChanges()
            Logic.LogEvent("Group has no restrictions to process..", Options.LogInfo, False, False, ConsoleColor.Green)
        End If
        ' Within each pair an empty side is cleared and the other is filled. Example: two users
        ' and no groups add to authOrig and clear dLMemSubmitPerms; with no users, no groups but
        ' one denied user, the allow pair on the target is left as it was.
        If users.Count <> 0 OrElse groups.Count <> 0 Then
            Logic.LogEvent("Group has " & users.Count.ToString & " users & " & groups.Count.ToString & " groups that have access to send messages to this group. Updating..", Options.LogInfo, False, False, ConsoleColor.Green)

            If users.Count <> 0 Then
                DoFinalMembers(users,
                                  "authOrig",
                                  True)
            Else
                Me._TargetDirObject.Properties("authOrig").Clear()
                Me._TargetDirObject.CommitChanges()
            End If
            If groups.Count <> 0 Then
                DoFinalMembers(groups,
                                 "dLMemSubmitPerms",
                                 True)
            Else
                Me._TargetDirObject.Properties("dLMemSubmitPerms").Clear()
                Me._TargetDirObject.CommitChanges()
            End If
        End If
        ' The deny pair follows the same rule, independently of the allow pair.
        If deniedUsers.Count <> 0 OrElse deniedgroups.Count <> 0 Then
            Logic.LogEvent("Group has " & deniedUsers.Count.ToString & " users & " & deniedgroups.Count.ToString & " groups that do not have access to send messages to this group. Updating..", Options.LogInfo, False, False, ConsoleColor.Green)
            If deniedUsers.Count <> 0 Then
                DoFinalMembers(deniedUsers,
                                  "unauthOrig",
                                  True)
            Else
                Me._TargetDirObject.Properties("unauthOrig").Clear()
                Me._TargetDirObject.CommitChanges()
            End If
            If deniedgroups.Count <> 0 Then
                DoFinalMembers(deniedgroups,
                                  "dLMemRejectPerms",
                                  True)
            Else
                Me._TargetDirObject.Properties("dLMemRejectPerms").Clear()
                Me._TargetDirObject.CommitChanges()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finds an existing report key by SourceGuid rather than by object identity; on a hit
    ''' _GroupInfo is replaced by that key so later indexing of _MemberResults uses the stored
    ''' instance. Returns Nothing when absent, and GPInfo must not be Nothing.
    ''' </summary>
    Private Function DoesMemberResultKeyExist(ByVal GPInfo As GroupInfo) As GroupInfo
        Dim result As GroupInfo = Nothing
        For Each Item As KeyValuePair(Of GroupInfo, List(Of MemberResult)) In _MemberResults
            ' Guid.CompareTo returns 0 only for equal GUIDs.
            If Item.Key.SourceGuid.CompareTo(GPInfo.SourceGuid) = 0 Then
                _GroupInfo = Item.Key
                result = Item.Key
                Exit For
            End If
        Next
        Return result
    End Function


    ''' <summary>
    ''' Resolves each source DN to a target DN and adds it to MemberProperty on the target group,
    ''' recording a report row per outcome. Resolution tries the lower-cased DN in _ResolvedMembers,
    ''' then a global catalog search whose result is cached. With IsGroupRestrictions True any
    ''' object class counts; with False only entries whose cached ObjectClass contains group are
    ''' added, others are skipped without a row. Each row is preceded by RemoveDupeMember, so the
    ''' list holds the latest result per member DN.
    ''' </summary>
    Private Sub DoFinalMembers(ByVal Members As List(Of String), ByVal MemberProperty As String, ByVal IsGroupRestrictions As Boolean)
        If Not Members Is Nothing Then
            If Members.Count <> 0 Then
                ' Matches any object whose DN equals the escaped value. Example: CN=Sales
                ' (East),OU=G,DC=x is searched as CN=Sales \28East\29,OU=G,DC=x.
                Dim SourceGroupMemberFilter As String = "(&(objectCategory=*)(objectClass=*)(" & My.Resources.Strings.DistinguishedName & "={0}))"
                Dim SearchSourcegroup As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(False,
                                                                                                      Me._SourceGC,
                                                                                                      DirectoryServices.SearchScope.Subtree,
                                                                                                      SourceGroupMemberFilter,
                                                                                                      New String() {My.Resources.Strings.DistinguishedName,
                                                                                                                    "objectGUID",
                                                                                                                    "cn",
                                                                                                                    "objectCategory",
                                                                                                                    "mail",
                                                                                                                    "SamAccountName", "displayName"})
                Dim memberDisplayName As String = String.Empty
                Dim memberMail As String = String.Empty
                Dim memberSamAccountName As String = String.Empty
                ' The source group's DN, used by RemoveDupeMember to find this group's report
                ' list.
                Dim sourceDN As String = CStr(LDAP.Common.GetProp(Me.BaseDirObject, "distinguishedName", False))
                'Capture Group Info for this Group.. Get the keyname if it exist and use the array already created
                'otherwise create the key and the list.
                If DoesMemberResultKeyExist(_GroupInfo) Is Nothing Then
                    ' When no key with this SourceGuid exists, the current _GroupInfo becomes the
                    ' key; _GroupInfo must be set before this call.
                    Me._MemberResults.Add(_GroupInfo, New List(Of MemberResult))
                End If
                'End Store group info.
                For Each Restriction As String In Members
                    If IsGroupRestrictions Then
                        Logic.LogEvent("Attempting to resolve source restriction member DN " & Restriction, Options.LogInfo, False, False, ConsoleColor.Green)
                    End If
                    Dim IsGuidValid As Boolean = False
                    Dim MemberGuid As System.Guid
                    ' Cache keys are lower-cased DNs, so the lookup ignores case in the DN text.
                    If _ResolvedMembers.ContainsKey(Restriction.ToLower) Then
                        If IsGroupRestrictions Then
                            ' Restriction mode takes the cached GUID and reporting fields for any
                            ' object class.
                            MemberGuid = _ResolvedMembers.Item(Restriction.ToLower).SourceUserGUID
                            Logic.LogEvent("Member DN " & Restriction & " has been resolved via cache to source user DisplayName:" & _ResolvedMembers(Restriction.ToLower).CN & " with a guid of " & MemberGuid.ToString, Options.LogInfo, False, False, ConsoleColor.Green)
                            IsGuidValid = True
                            memberMail = _ResolvedMembers.Item(Restriction.ToLower).Mail
                            memberDisplayName = _ResolvedMembers.Item(Restriction.ToLower).displayName
                            memberSamAccountName = _ResolvedMembers.Item(Restriction.ToLower).SamAccountName
                        Else
                            ' In nesting mode a cached non-group is ignored here, leaving
                            ' IsGuidValid False.
                            If _ResolvedMembers.Item(Restriction.ToLower).ObjectClass.ToLower.Contains("group") Then
                                MemberGuid = _ResolvedMembers.Item(Restriction.ToLower).SourceUserGUID
                                Logic.LogEvent("Nested group member DN " & Restriction & " has been resolved via cache to source user DisplayName:" & _ResolvedMembers(Restriction.ToLower).CN & " with a guid of " & MemberGuid.ToString, Options.LogInfo, False, False, ConsoleColor.Green)
                                IsGuidValid = True
                            End If
                        End If
                        ' An excluded entry is never added, whatever the mode.
                        If _ResolvedMembers.Item(Restriction.ToLower).Excluded = True Then
                            Logic.LogEvent("Nested Source member DN " & Restriction & " is a contact object created by the Ellerix Migration Suite for Exchange and will not be added to the target group.", Options.LogInfo, False, False, ConsoleColor.Yellow)
                            IsGuidValid = False
                        End If
                    Else
                        SearchSourcegroup.Filter = String.Format(SourceGroupMemberFilter, EscapeDN(Restriction))
                        ' FindOne returns Nothing when no source object has this DN; that case is
                        ' reported below as failing to resolve to an objectGUID.
                        Dim res_base As SearchResult = SearchSourcegroup.FindOne
                        If Not res_base Is Nothing Then
                            If res_base.Properties.Contains("objectGUID") Then
                                ' The exclusion flag is stored with the new cache entry, so later
                                ' cache hits on this DN honour it.
                                Dim IsExcluded As Boolean = DoTestForMemberExcluded(res_base)

                                If res_base.Properties.Contains("mail") Then
                                    memberMail = LDAP.Common.GetSRStringProp(res_base, "mail", vbCr, False)
                                Else
                                    memberMail = "N/A"
                                End If
                                If res_base.Properties.Contains("SamAccountName") Then
                                    memberSamAccountName = LDAP.Common.GetSRStringProp(res_base, "SamAccountName", vbCr, False)
                                Else
                                    memberSamAccountName = "N/A"
                                End If
                                If res_base.Properties.Contains("displayName") Then
                                    memberDisplayName = LDAP.Common.GetSRStringProp(res_base, "displayName", vbCr, False)
                                Else
                                    memberDisplayName = "N/A"
                                End If
                                ' The objectGUID bytes from the search become the Guid used as key
                                ' into _TargetUserData.
                                MemberGuid = New Guid(LDAP.Common.GetSRBinaryProp(res_base, "objectGUID", 0, True))
                                Logic.LogEvent("Member DN " & Restriction & " has been resolved to source user DisplayName:" & LDAP.Common.GetSRStringProp(res_base, "cn", vbCr, False) & " with a guid of " & MemberGuid.ToString, Options.LogInfo, False, False, ConsoleColor.Green)
                                IsGuidValid = True
                                ' The shared cache gets the new entry, keyed by lower-cased DN, so
                                ' DoMembers, DoManager and other groups reuse it.
                                If _ResolvedMembers.ContainsKey(Restriction.ToLower) = False Then
                                    _ResolvedMembers.Add(Restriction.ToLower, New ResolvedMemberDetails(LDAP.Common.GetSRStringProp(res_base, "cn", vbCr, False),
                                                                                                        LDAP.Common.GetSRStringProp(res_base, My.Resources.Strings.DistinguishedName, vbCr, False),
                                                                                                        MemberGuid,
                                                                                                        LDAP.Common.GetSRStringProp(res_base, "objectCategory", vbCr, False),
                                                                                                        CStr(IIf(res_base.Properties.Contains("displayName"), LDAP.Common.GetSRStringProp(res_base, "displayName", vbCr, False), "N/A")),
                                                                                                        CStr(IIf(res_base.Properties.Contains("mail"), LDAP.Common.GetSRStringProp(res_base, "mail", vbCr, False), "N/A")),
                                                                                                        CStr(IIf(res_base.Properties.Contains("SamAccountName"), LDAP.Common.GetSRStringProp(res_base, "SamAccountName", vbCr, False), "N/A")),
                                                                                                        IsExcluded))
                                End If
                                If IsExcluded = True Then
                                    Logic.LogEvent("Source member DN " & Restriction & " is a contact object created by the Ellerix Migration Suite for Exchange and will not be added to the target group.", Options.LogInfo, False, False, ConsoleColor.Yellow)
                                    IsGuidValid = False
                                End If
                            Else
                                ' A result without objectGUID cannot be linked; its row uses
                                ' whatever display name, mail and account name the result holds,
                                ' or N/A.
                                Logic.LogEvent("Source member DN " & Restriction & " could not be resolved", Options.LogInfo, False, False, ConsoleColor.Green)
                                IsGuidValid = False
                                RemoveDupeMember(sourceDN, Restriction)
                                Me._MemberResults(_GroupInfo).Add(New MemberResult(Restriction, CType(IIf(IsGroupRestrictions, Membertype.RestrictionMember, Membertype.NestedMember), Membertype), MemberResultStatus.Failed, "Source member DN " & Restriction & " could not be resolved", CStr(IIf(res_base.Properties.Contains("displayName"), LDAP.Common.GetSRStringProp(res_base, "displayName", vbCr, False), "N/A")), CStr(IIf(res_base.Properties.Contains("mail"), LDAP.Common.GetSRStringProp(res_base, "mail", vbCr, False), "N/A")), CStr(IIf(res_base.Properties.Contains("SamAccountName"), LDAP.Common.GetSRStringProp(res_base, "SamAccountName", vbCr, False), "N/A"))))
                            End If
                        Else
                            Logic.LogEvent("Source member DN " & Restriction & " could not be resolved to its objectGUID", Options.LogInfo, False, False, ConsoleColor.Green)
                            IsGuidValid = False
                            RemoveDupeMember(sourceDN, Restriction)
                            Me._MemberResults(_GroupInfo).Add(New MemberResult(Restriction, CType(IIf(IsGroupRestrictions, Membertype.RestrictionMember, Membertype.NestedMember), Membertype), MemberResultStatus.Failed, "Source member DN " & Restriction & " could not be resolved to its objectGUID", "", "", ""))
                        End If
                    End If
                    'Here we have attempted to match the GUID, if it is not there the DN is not linked.
                    If IsGuidValid = True Then
                        'Here we have a GUID valid user. Lets try adding it to the group.
                        If Me._TargetUserData.ContainsKey(MemberGuid.ToString) Then
                            ' Restriction mode logs and goes straight to the add; nesting mode
                            ' checks the class first.
                            If IsGroupRestrictions Then
                                Logic.LogEvent("Source restriction member has been resolved to target object " & Me._TargetUserData(MemberGuid.ToString) & ". Attempting to add to target restriction group membership", Options.LogInfo, False, False, ConsoleColor.Green)
                            Else
                                'Only for Nested Groups.
                                If _ResolvedMembers.Item(Restriction.ToLower).ObjectClass.ToLower.Contains("group") Then
                                    Logic.LogEvent("Source member has been resolved to target object " & Me._TargetUserData(MemberGuid.ToString) & ". Attempting to add to target restriction group membership", Options.LogInfo, False, False, ConsoleColor.Green)
                                Else
                                    ' User members were added by DoMembers on the first pass, so
                                    ' nesting mode moves on without a row.
                                    Continue For
                                End If
                            End If
                            Try
                                ' Each value is committed on its own so one rejected member does
                                ' not block the rest.
                                Me._TargetDirObject.Properties(MemberProperty).Add(Me._TargetUserData(MemberGuid.ToString))
                                Me._TargetDirObject.CommitChanges()
                                Logic.LogEvent("Source member has been added to the target group", Options.LogInfo, False, False, ConsoleColor.Green)
                                RemoveDupeMember(sourceDN, Restriction)
                                Me._MemberResults(_GroupInfo).Add(New MemberResult(Restriction, CType(IIf(IsGroupRestrictions, Membertype.RestrictionMember, Membertype.NestedMember), Membertype), MemberResultStatus.Completed, "", _ResolvedMembers(Restriction.ToLower).displayName, _ResolvedMembers(Restriction.ToLower).Mail, _ResolvedMembers(Restriction.ToLower).SamAccountName))
                            Catch ex As Exception
                                ' An already present value is matched on the message text and
                                ' skipped without a new row, keeping any earlier row for that DN;
                                ' other errors get a Failed row. RefreshCache drops the pending
                                ' value either way.
                                If ex.Message.Contains("The object already exist") Then
                                    Logic.LogEvent("Source member already exists in the target group. Skipping", Options.LogInfo, False, False, ConsoleColor.Green)
                                Else
                                    Logic.LogEvent("Source member could not be added to target group due to an error. The error was: " & ex.Message.ToString, Options.LogInfo, False, True, ConsoleColor.Green)
                                    RemoveDupeMember(sourceDN, Restriction)
                                    Me._MemberResults(_GroupInfo).Add(New MemberResult(Restriction, CType(IIf(IsGroupRestrictions, Membertype.RestrictionMember, Membertype.NestedMember), Membertype), MemberResultStatus.Failed, "Source member could not be added to target group due to an error. The error was: " & ex.Message.ToString, _ResolvedMembers(Restriction.ToLower).displayName, _ResolvedMembers(Restriction.ToLower).Mail, _ResolvedMembers(Restriction.ToLower).SamAccountName))
                                End If
                                Me._TargetDirObject.RefreshCache()
                            End Try
                        Else
                            ' No target DN for the source GUID means the member has not been
                            ' migrated yet; a Failed row is recorded.
                            Logic.LogEvent("Source member could not be resolved to target object. Make sure you have established the target object via a user agreement first and run this agreement again.", Options.LogInfo, False, True, ConsoleColor.Green)
                            RemoveDupeMember(sourceDN, Restriction)
                            Me._MemberResults(_GroupInfo).Add(New MemberResult(Restriction, CType(IIf(IsGroupRestrictions, Membertype.RestrictionMember, Membertype.NestedMember), Membertype), MemberResultStatus.Failed, "Source member could not be resolved to target object. Make sure you have established the target object via a user agreement first and run this agreement again.", memberDisplayName, memberMail, memberSamAccountName))
                        End If
                    End If
                Next
            End If
        End If


    End Sub
    ''' <summary>
    ''' First-pass membership: resolves each source member DN to its objectGUID, marks it seen in
    ''' the .GDF cache, and adds the mapped target DN to the target group's member attribute. Only
    ''' members whose GUID is in _TargetUserData can be added; others get a Failed row. MemberCount
    ''' is the 1-based index in log lines, MemberAdded counts additions, already present values and
    ''' excluded contacts found by search, and MemberDidNotGetAdded counts failures.
    ''' </summary>
    Private Sub DoMembers()
        Logic.LogEvent("Collecting group members...", Options.LogInfo, False, False, ConsoleColor.Green)
        Dim members As List(Of String) = New List(Of String)
        If Me.BaseDirObject.Properties.Contains("member") Then
            ' GetGroupMembers supplies the member DNs; the attribute check only decides whether it
            ' is called.
            members.AddRange(LDAP.Common.GetGroupMembers(Me._BaseDirObject))
        End If
        'Store the source DN prior to resolution for reporting.
        Dim sourceDN As String = CStr(LDAP.Common.GetProp(Me.BaseDirObject, "distinguishedName", False))
        'Capture Group Info for this Group.. Get the keyname if it exist and use the array already created
        'otherwise create the key and the list.
        If DoesMemberResultKeyExist(_GroupInfo) Is Nothing Then
            Me._MemberResults.Add(_GroupInfo, New List(Of MemberResult))
        End If
        'End Store group info.
        If Not members Is Nothing Then
            If members.Count <> 0 Then
                Logic.LogEvent("Group Contains " & members.Count.ToString & " members.", Options.LogInfo, False, False, ConsoleColor.Green)
                Dim SourceGroupMemberFilter As String = "(&(objectCategory=*)(objectClass=*)(" & My.Resources.Strings.DistinguishedName & "={0}))"
                Dim SearchSourcegroup As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(False,
                                                                                                      Me._SourceGC,
                                                                                                      DirectoryServices.SearchScope.Subtree,
                                                                                                      SourceGroupMemberFilter,
                                                                                                      New String() {My.Resources.Strings.DistinguishedName,
                                                                                                                    "objectGUID",
                                                                                                                    "cn",
                                                                                                                    "objectCategory",
                                                                                                                    "mail",
                                                                                                                    "SamAccountName", "displayName", "info"})
                ' Example: five members with three added, one excluded contact found by search and
                ' one unresolved log 4 completed and 1 not added; a member whose resolution throws
                ' is in neither count.
                Dim MemberCount As Integer = 1
                Dim MemberAdded As Integer = 0
                Dim MemberDidNotGetAdded As Integer = 0


                Dim memberDisplayName As String = String.Empty
                Dim memberMail As String = String.Empty
                Dim memberSamAccountName As String = String.Empty

                For Each Member As String In members

                    Logic.LogEvent(MemberCount.ToString & ") Attempting to resolve source member DN " & Member, Options.LogInfo, False, False, ConsoleColor.Green)
                    Dim IsGuidValid As Boolean = False
                    Dim MemberGuid As System.Guid
                    ' Only resolution is inside this Try; an error is logged and the member goes
                    ' on with whatever IsGuidValid holds at that point.
                    Try
                        If Me._ResolvedMembers.ContainsKey(Member.ToLower) Then
                            MemberGuid = Me._ResolvedMembers.Item(Member.ToLower).SourceUserGUID
                            Logic.LogEvent(MemberCount.ToString & ") Member DN " & Member & " has been resolved via cache to source user DisplayName:" & _ResolvedMembers.Item(Member.ToLower).CN & " with a guid of " & MemberGuid.ToString, Options.LogInfo, False, False, ConsoleColor.Green)
                            IsGuidValid = True
                            memberMail = Me._ResolvedMembers.Item(Member.ToLower).Mail
                            memberDisplayName = Me._ResolvedMembers.Item(Member.ToLower).displayName
                            memberSamAccountName = Me._ResolvedMembers.Item(Member.ToLower).SamAccountName
                            ' An excluded cached entry is skipped without a row and without being
                            ' marked seen.
                            If Me._ResolvedMembers.Item(Member.ToLower).Excluded = True Then
                                Logic.LogEvent("Source member DN " & Member & " is a contact object created by the Ellerix Migration Suite for Exchange and will not be added to the target group.", Options.LogInfo, False, False, ConsoleColor.Yellow)
                                IsGuidValid = False
                            End If
                        Else
                            ' Not cached: the source global catalog is searched by escaped DN;
                            ' this search also loads info so DoTestForMemberExcluded can read it.
                            SearchSourcegroup.Filter = String.Format(SourceGroupMemberFilter, EscapeDN(Member))
                            Dim res_base As SearchResult = SearchSourcegroup.FindOne
                            If Not res_base Is Nothing Then
                                If res_base.Properties.Contains("objectGUID") Then

                                    MemberGuid = New Guid(LDAP.Common.GetSRBinaryProp(res_base, "objectGUID", 0, True))

                                    Logic.LogEvent(MemberCount.ToString & ") Member DN " & Member & " has been resolved to source user DisplayName:" & LDAP.Common.GetSRStringProp(res_base, "cn", vbCr, False) & " with a guid of " & MemberGuid.ToString, Options.LogInfo, False, False, ConsoleColor.Green)

                                    ' Exclusion is decided from the info attribute of the search
                                    ' result.
                                    Dim IsExcluded As Boolean = DoTestForMemberExcluded(res_base)
                                    IsGuidValid = True

                                    If res_base.Properties.Contains("mail") Then
                                        memberMail = LDAP.Common.GetSRStringProp(res_base, "mail", vbCr, False)
                                    Else
                                        memberMail = "N/A"
                                    End If
                                    If res_base.Properties.Contains("SamAccountName") Then
                                        memberSamAccountName = LDAP.Common.GetSRStringProp(res_base, "SamAccountName", vbCr, False)
                                    Else
                                        memberSamAccountName = "N/A"
                                    End If
                                    If res_base.Properties.Contains("displayName") Then
                                        memberDisplayName = LDAP.Common.GetSRStringProp(res_base, "displayName", vbCr, False)
                                    Else
                                        memberDisplayName = "N/A"
                                    End If
                                    ' Added only if absent, so the first resolution of a DN is
                                    ' kept for everyone sharing the cache.
                                    If Me._ResolvedMembers.ContainsKey(Member.ToLower) = False Then
                                        Me._ResolvedMembers.Add(Member.ToLower, New ResolvedMemberDetails(LDAP.Common.GetSRStringProp(res_base, "cn", vbCr, False),
                                                                                                            LDAP.Common.GetSRStringProp(res_base, My.Resources.Strings.DistinguishedName, vbCr, False),
                                                                                                            MemberGuid,
                                                                                                            LDAP.Common.GetSRStringProp(res_base, "objectCategory", vbCr, False),
                                                                                                        CStr(IIf(res_base.Properties.Contains("displayName"), LDAP.Common.GetSRStringProp(res_base, "displayName", vbCr, False), "N/A")),
                                                                                                        CStr(IIf(res_base.Properties.Contains("mail"), LDAP.Common.GetSRStringProp(res_base, "mail", vbCr, False), "N/A")),
                                                                                                        CStr(IIf(res_base.Properties.Contains("SamAccountName"), LDAP.Common.GetSRStringProp(res_base, "SamAccountName", vbCr, False), "N/A")),
                                                                                                            IsExcluded))
                                    End If
                                    ' An excluded contact counts as completed, gets no row and
                                    ' does not become a member.
                                    If IsExcluded = True Then
                                        'No problem we will tolerate this and simply will not add it to the member list.
                                        Logic.LogEvent("Source member DN " & Member & " is a contact object created by the Ellerix Migration Suite for Exchange and will not be added to the target group. This object will be marked as completed, however, it will not be a member of the target group.", Options.LogInfo, False, False, ConsoleColor.Yellow)
                                        MemberAdded += 1
                                        IsGuidValid = False
                                    End If
                                Else
                                    Logic.LogEvent(MemberCount.ToString & ") Source member DN " & Member & " could not be resolved", Options.LogInfo, False, False, ConsoleColor.Green)
                                    MemberDidNotGetAdded += 1
                                    IsGuidValid = False
                                    Me._MemberResults(_GroupInfo).Add(New MemberResult(Member, Membertype.NormalMember, MemberResultStatus.Failed, "Source member DN " & Member & " could not be resolved", CStr(IIf(res_base.Properties.Contains("displayName"), LDAP.Common.GetSRStringProp(res_base, "displayName", vbCr, False), "N/A")), CStr(IIf(res_base.Properties.Contains("mail"), LDAP.Common.GetSRStringProp(res_base, "mail", vbCr, False), "N/A")), CStr(IIf(res_base.Properties.Contains("SamAccountName"), LDAP.Common.GetSRStringProp(res_base, "SamAccountName", vbCr, False), "N/A"))))
                                End If
                            Else
                                Logic.LogEvent(MemberCount.ToString & ") Source member DN " & Member & " could not be resolved to its objectGUID", Options.LogInfo, False, False, ConsoleColor.Green)
                                MemberDidNotGetAdded += 1
                                IsGuidValid = False
                                Me._MemberResults(_GroupInfo).Add(New MemberResult(Member, Membertype.NormalMember, MemberResultStatus.Failed, "Source member DN " & Member & " could not be resolved to its objectGUID", "N/A", "N/A", "N/A"))
                            End If
                        End If
                    Catch ex As Exception
                        Logic.LogEvent(MemberCount.ToString & ") Error attempting to resolve source member DN " & Member & " . The error was: " & ex.ToString, Options.LogInfo, False, True, ConsoleColor.Green)
                    End Try
                    ' Only members resolved to a valid GUID are marked seen; an excluded or
                    ' unresolvable member stays invalid, so if it was recorded on an earlier run
                    ' DoSourceGroupMemberDeletes treats it as removed.
                    If IsGuidValid = True Then
                        If Not _GroupMembershipInfo.ContainsKey(MemberGuid) Then
                            _GroupMembershipInfo.Add(MemberGuid, New MemberProps)
                        End If
                        ' The DN is refreshed every run, so a renamed member is logged under its
                        ' current DN if later deleted.
                        _GroupMembershipInfo(MemberGuid).SourceDN = Member
                        _GroupMembershipInfo(MemberGuid).IsValid = True
                        ' A member without a target DN is still marked seen above, so it is not
                        ' treated as removed even though it could not be added.
                        If Me._TargetUserData.ContainsKey(MemberGuid.ToString) Then
                            Logic.LogEvent(MemberCount.ToString & ") Source member has been resolved to target object " & Me._TargetUserData(MemberGuid.ToString) & ". Attempting to add to target group membership", Options.LogInfo, False, False, ConsoleColor.Green)
                            Try
                                ' The target DN from _TargetUserData is added and committed per
                                ' member.
                                Me._TargetDirObject.Properties("member").Add(Me._TargetUserData(MemberGuid.ToString))
                                Me._TargetDirObject.CommitChanges()
                                Logic.LogEvent(MemberCount.ToString & ") Source member has been added to the target group", Options.LogInfo, False, False, ConsoleColor.Green)
                                MemberAdded += 1
                                RemoveDupeMember(sourceDN, Member)
                                ' Row type follows the cached ObjectClass: containing group gives
                                ' NestedMember, anything else NormalMember; the cache entry exists
                                ' on both resolution paths.
                                If _ResolvedMembers(Member.ToLower).ObjectClass.ToLower.Contains("group") Then
                                    Me._MemberResults(_GroupInfo).Add(New MemberResult(Member, Membertype.NestedMember, MemberResultStatus.Completed, "", _ResolvedMembers(Member.ToLower).displayName, _ResolvedMembers(Member.ToLower).Mail, _ResolvedMembers(Member.ToLower).SamAccountName))
                                Else
                                    Me._MemberResults(_GroupInfo).Add(New MemberResult(Member, Membertype.NormalMember, MemberResultStatus.Completed, "", _ResolvedMembers(Member.ToLower).displayName, _ResolvedMembers(Member.ToLower).Mail, _ResolvedMembers(Member.ToLower).SamAccountName))
                                End If
                            Catch ex As Exception
                                ' An already present value counts as completed and gets the same
                                ' row as a fresh addition.
                                If ex.Message.Contains("The object already exist") Then
                                    Logic.LogEvent(MemberCount.ToString & ") Source member already exists in the target group. Skipping", Options.LogInfo, False, False, ConsoleColor.Green)
                                    MemberAdded += 1
                                    RemoveDupeMember(sourceDN, Member)
                                    If _ResolvedMembers(Member.ToLower).ObjectClass.ToLower.Contains("group") Then
                                        Me._MemberResults(_GroupInfo).Add(New MemberResult(Member, Membertype.NestedMember, MemberResultStatus.Completed, "", _ResolvedMembers(Member.ToLower).displayName, _ResolvedMembers(Member.ToLower).Mail, _ResolvedMembers(Member.ToLower).SamAccountName))
                                    Else
                                        Me._MemberResults(_GroupInfo).Add(New MemberResult(Member, Membertype.NormalMember, MemberResultStatus.Completed, "", _ResolvedMembers(Member.ToLower).displayName, _ResolvedMembers(Member.ToLower).Mail, _ResolvedMembers(Member.ToLower).SamAccountName))
                                    End If
                                Else
                                    Logic.LogEvent(MemberCount.ToString & ") Source member could not be added to target group due to an error. The error was: " & ex.Message.ToString, Options.LogInfo, False, True, ConsoleColor.Green)
                                    MemberDidNotGetAdded += 1
                                    RemoveDupeMember(sourceDN, Member)
                                    If _ResolvedMembers(Member.ToLower).ObjectClass.ToLower.Contains("group") Then
                                        Me._MemberResults(_GroupInfo).Add(New MemberResult(Member, Membertype.NestedMember, MemberResultStatus.Failed, "Source member could not be added to target group due to an error. The error was: " & ex.Message, _ResolvedMembers(Member.ToLower).displayName, _ResolvedMembers(Member.ToLower).Mail, _ResolvedMembers(Member.ToLower).SamAccountName))
                                    Else
                                        Me._MemberResults(_GroupInfo).Add(New MemberResult(Member, Membertype.NormalMember, MemberResultStatus.Failed, "Source member could not be added to target group due to an error. The error was: " & ex.Message, _ResolvedMembers(Member.ToLower).displayName, _ResolvedMembers(Member.ToLower).Mail, _ResolvedMembers(Member.ToLower).SamAccountName))
                                    End If
                                End If
                                ' RefreshCache discards the rejected value so the next member's
                                ' commit does not resend it.
                                Me._TargetDirObject.RefreshCache()
                            End Try
                        Else
                            Logic.LogEvent(MemberCount.ToString & ") Source member could not be resolved to target object. Make sure you have established the target object via a user agreement first and run this agreement again.", Options.LogInfo, False, True, ConsoleColor.Green)
                            MemberDidNotGetAdded += 1
                            RemoveDupeMember(sourceDN, Member)
                            Me._MemberResults(_GroupInfo).Add(New MemberResult(Member, Membertype.NormalMember, MemberResultStatus.Failed, "Source member could not be resolved to target object. Make sure you have established the target object via a user agreement first and run this agreement again.", memberDisplayName, memberMail, memberSamAccountName))
                        End If
                    End If


                    MemberCount += 1
                Next
                ' The total is members.Count, so the two counters can sum to less when resolution
                ' threw or a cached entry was excluded.
                Logic.LogEvent("Completed source members. Out of " & members.Count.ToString & " total members " & MemberAdded.ToString & " completed and " & MemberDidNotGetAdded.ToString & " were not added.", Options.LogInfo, False, False, ConsoleColor.Yellow)
            Else
                Logic.LogEvent("Group Contains no members.", Options.LogInfo, False, False, ConsoleColor.Green)
            End If

        Else
            Logic.LogEvent("Group Contains no members.", Options.LogInfo, False, False, ConsoleColor.Green)
        End If
    End Sub
    ''' <summary>
    ''' Flags a member as excluded when its info attribute contains the marker phrase; a missing or
    ''' empty info gives False. Example: info reading 'Contact in support of migrated Exchange
    ''' object' returns True.
    ''' </summary>
    Private Shared Function DoTestForMemberExcluded(ByVal SourceObjectSearchResult As SearchResult) As Boolean
        Dim MemberInfo As String = String.Empty
        If SourceObjectSearchResult.Properties.Contains("info") Then
            MemberInfo = LDAP.Common.GetSRStringProp(SourceObjectSearchResult, "info", vbCr, False)
        End If
        Dim MemberIsExcluded As Boolean = False
        ' String.Contains compares ordinally, so the phrase must match in case as well.
        If Not String.IsNullOrEmpty(MemberInfo) AndAlso MemberInfo.Contains("in support of migrated Exchange object") Then MemberIsExcluded = True
        Return MemberIsExcluded
    End Function
    ''' <summary>
    ''' Removes, in every report list whose group SourceDN equals GroupDn ignoring case, the first
    ''' row whose Member equals MemberDN ignoring case. Exit For is needed because the list was just
    ''' changed inside its own For Each; the outer loop keeps going since only a list value changed,
    ''' not the dictionary.
    ''' </summary>
    Private Sub RemoveDupeMember(ByVal GroupDn As String, ByVal MemberDN As String)
        If Not Me._MemberResults Is Nothing Then
            For Each item As KeyValuePair(Of GroupInfo, List(Of MemberResult)) In Me._MemberResults
                If item.Key.SourceDN.ToLower = GroupDn.ToLower Then
                    For Each member As MemberResult In item.Value
                        If member.Member.ToLower = MemberDN.ToLower Then
                            item.Value.Remove(member)
                            Exit For
                        End If
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies the group manager: the source managedBy DN is resolved to a GUID through the cache or
    ''' a source global catalog search, mapped to a target DN through _TargetUserData, and bound on
    ''' the target to read its SID. managedBy is written and the manager ACL set only when that SID
    ''' is non-empty. A source without managedBy changes nothing on the target.
    ''' </summary>
    Private Sub DoManager()
        Dim manager As String = String.Empty
        Dim managerSID As String = String.Empty
        If Me._BaseDirObject.Properties.Contains("managedBy") Then
            Dim SourceGroupMemberFilter As String = "(&(objectCategory=*)(objectClass=*)(" & My.Resources.Strings.DistinguishedName & "={0}))"
            Dim SearchSourcegroup As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(False,
                                                                                                  Me._SourceGC,
                                                                                                  DirectoryServices.SearchScope.Subtree,
                                                                                                  SourceGroupMemberFilter,
                                                                                                  New String() {My.Resources.Strings.DistinguishedName,
                                                                                                                "objectGUID",
                                                                                                                "cn",
                                                                                                                "objectCategory"})
            manager = LDAP.Common.GetStringProp(Me._BaseDirObject, "managedBy", vbCr)
            Dim memberGuid As System.Guid
            Logic.LogEvent("The Source Groups Manager is listed as " & manager, Me._Options.LogInfo, False, False, ConsoleColor.Green)
            Dim IsGuidValid As Boolean = False
            ' Cached entries are keyed by lower-cased DN, the same cache DoMembers and
            ' DoFinalMembers fill.
            If Me._ResolvedMembers.ContainsKey(manager.ToLower) Then
                memberGuid = Me._ResolvedMembers.Item(manager.ToLower).SourceUserGUID
                Logic.LogEvent("Manager DN " & manager & " has been resolved via cache to source user DisplayName:" & Me._ResolvedMembers.Item(manager.ToLower).CN & " with a guid of " & memberGuid.ToString, Options.LogInfo, False, False, ConsoleColor.Green)
                IsGuidValid = True
                If _ResolvedMembers.Item(manager.ToLower).Excluded = True Then
                    Logic.LogEvent("Source Manager member DN " & manager & " is a contact object created by the Ellerix Migration Suite for Exchange and will not be added to the target group.", Options.LogInfo, False, False, ConsoleColor.Yellow)
                    IsGuidValid = False
                End If
            Else
                ' An uncached manager is searched by escaped DN, and the result is added to the
                ' shared cache as members are.
                SearchSourcegroup.Filter = String.Format(SourceGroupMemberFilter, EscapeDN(manager))
                Dim res_base As SearchResult = SearchSourcegroup.FindOne
                If Not res_base Is Nothing Then
                    If res_base.Properties.Contains("objectGUID") Then
                        memberGuid = New Guid(LDAP.Common.GetSRBinaryProp(res_base, "objectGUID", 0, True))
                        Logic.LogEvent("Manager DN " & manager & " has been resolved to source user DisplayName:" & LDAP.Common.GetSRStringProp(res_base, "cn", vbCr, False) & " with a guid of " & memberGuid.ToString, Options.LogInfo, False, False, ConsoleColor.Green)
                        IsGuidValid = True
                        Dim IsExcluded As Boolean = DoTestForMemberExcluded(res_base)
                        If Me._ResolvedMembers.ContainsKey(manager.ToLower) = False Then
                            Me._ResolvedMembers.Add(manager.ToLower, New ResolvedMemberDetails(LDAP.Common.GetSRStringProp(res_base, "cn", vbCr, False),
                                                                                                LDAP.Common.GetSRStringProp(res_base, My.Resources.Strings.DistinguishedName, vbCr, False),
                                                                                                memberGuid,
                                                                                                LDAP.Common.GetSRStringProp(res_base, "objectCategory", vbCr, False),
                                                                                                CStr(IIf(res_base.Properties.Contains("displayName"), LDAP.Common.GetSRStringProp(res_base, "displayName", vbCr, False), "N/A")),
                                                                                                CStr(IIf(res_base.Properties.Contains("mail"), LDAP.Common.GetSRStringProp(res_base, "mail", vbCr, False), "N/A")),
                                                                                                CStr(IIf(res_base.Properties.Contains("SamAccountName"), LDAP.Common.GetSRStringProp(res_base, "SamAccountName", vbCr, False), "N/A")),
                                                                                                IsExcluded))
                        End If
                        If IsExcluded = True Then
                            Logic.LogEvent("Source manager member DN " & manager & " is a contact object created by the Ellerix Migration Suite for Exchange and will not be added to the target group. This object will be marked as completed, however, it will not be a member of the target group.", Options.LogInfo, False, False, ConsoleColor.Yellow)
                            IsGuidValid = False
                        End If
                    Else
                        Logic.LogEvent("Source manager DN " & manager & " could not be resolved", Options.LogInfo, False, False, ConsoleColor.Green)
                        IsGuidValid = False
                    End If
                Else
                    Logic.LogEvent("Source manager DN " & manager & " could not be resolved to its objectGUID", Options.LogInfo, False, False, ConsoleColor.Green)
                    IsGuidValid = False

                End If
            End If
            If IsGuidValid = True Then
                ' The manager must already have a target object, looked up by its source GUID
                ' string.
                If Me._TargetUserData.ContainsKey(memberGuid.ToString) Then
                    Logic.LogEvent("Source manager has been resolved to target object " & Me._TargetUserData(memberGuid.ToString) & ". Attempting to add manager to target group", Options.LogInfo, False, False, ConsoleColor.Green)

                    'Here we resolve the target object into a SID and add it to the managedBy field.
                    Dim tDirEntry As DirectoryEntry = Nothing
                    Try
                        Dim tDirServer As String = "LDAP://" & Me._TargetDirectory.ServerName & ":" & Me._TargetDirectory.LdapPort.ToString & "/" & Me._TargetUserData(memberGuid.ToString).Replace("/", "\/")
                        tDirEntry = LDAP.Common.GetAdObject(tDirServer, _TargetDirectory.Domain, _TargetDirectory.Username, _TargetDirectory.Password, False, False, Nothing)
                        If Not tDirEntry Is Nothing Then
                            Try
                                Logic.LogEvent("Attempting to resolve SID value for manager object " & Me._TargetUserData(memberGuid.ToString), Options.LogInfo, False, False, ConsoleColor.Green)
                                ' GetTrusteFromDirectoryEntry supplies the SID string; an empty
                                ' result skips both the managedBy write and the ACL.
                                managerSID = Logic.GetTrusteFromDirectoryEntry(tDirEntry, False, "")
                                If Not String.IsNullOrEmpty(managerSID) Then
                                    Logic.LogEvent("Manager SID resolved to " & managerSID, Options.LogInfo, False, False, ConsoleColor.Green)
                                    ' managedBy receives the target DN, then
                                    ' Logic.SetGroupManagerACLOnGroup gets the target group and
                                    ' the SID.
                                    LDAP.Common.SetProp(Me._TargetDirObject, "managedBy", Me._TargetUserData(memberGuid.ToString), True)
                                    'Here we need to add the ACL to the group.
                                    Logic.SetGroupManagerACLOnGroup(TagretDirObject, managerSID)
                                Else
                                    Logic.LogEvent("Failed to resolve manager user's SID value.  Make sure the user " & System.Security.Principal.WindowsIdentity.GetCurrent.Name & " has administrative permission to the target domain.", Options.LogInfo, False, False, ConsoleColor.Green)
                                End If
                            Catch ex As Exception
                                Logic.LogEvent("Failed to resolve manager user's SID value.  Make sure the user " & System.Security.Principal.WindowsIdentity.GetCurrent.Name & " has administrative permission to the target domain." & ControlChars.NewLine & "Exception: " & ex.Message.ToString, Options.LogInfo, False, False, ConsoleColor.Green)
                                managerSID = String.Empty
                            End Try
                        End If
                    Catch ex As Exception
                        Logic.LogEvent("Failed to resolve manager user's SID value.  Make sure the user " & System.Security.Principal.WindowsIdentity.GetCurrent.Name & " has administrative permission to the target domain." & ControlChars.NewLine & "Exception: " & ex.Message.ToString, Options.LogInfo, False, False, ConsoleColor.Green)
                        managerSID = String.Empty
                    Finally
                        ' The manager entry is disposed on every path through this Try.
                        If Not tDirEntry Is Nothing Then
                            tDirEntry.Dispose()
                        End If
                    End Try
                Else
                    ' An unmigrated manager is only logged; no report row is written and the
                    ' target value is not changed.
                    Logic.LogEvent("Source manager could not be resolved to target object. Make sure you have established the target object via a user agreement first and run this agreement again. If this member is a nested group and that group is included in this synch agreement it will be added at a later stage.", Options.LogInfo, False, True, ConsoleColor.Green)
                    Return
                End If
            Else
                Logic.LogEvent("This group has no resolved manager...", Options.LogInfo, False, False, ConsoleColor.Green)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Escapes DN text for use inside an LDAP search filter by replacing backslash, asterisk,
    ''' parentheses and slash with a backslash and two hex digits. Backslash is replaced first so
    ''' backslashes added by later replacements are not escaped again. Example: CN=a\,b (x) becomes
    ''' CN=a\5c,b \28x\29.
    ''' </summary>
    Private Function EscapeDN(ByVal dn As String) As String
        Dim tdn As String = dn
        If tdn.Contains("\") Then
            tdn = tdn.Replace("\", "\5c")
        End If
        If tdn.Contains("*") Then
            tdn = tdn.Replace("*", "\2a")
        End If
        If tdn.Contains("(") Then
            tdn = tdn.Replace("(", "\28")
        End If
        If tdn.Contains(")") Then
            tdn = tdn.Replace(")", "\29")
        End If
        If tdn.Contains("/") Then
            tdn = tdn.Replace("/", "\2f")
        End If
        Return tdn
    End Function
#End Region
End Class
