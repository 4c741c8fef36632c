' Synchronises one source directory object into a target directory. The constructor checks and
' stores the source entry, credentials, global catalogs, Exchange organisation data and options.
' DoWork looks for the target by GUID or link attribute. If none is found, it searches the target
' for duplicates by mailNickname, sAMAccountName and proxyAddresses, then links an accepted
' duplicate or creates a new object. A newly created object ends that call; a later call that
' finds it linked enables it, then copies attributes, adjusts recipient-policy attributes,
' migrates addresses, sets the manager, updates the data table and can run a post-script.
' DoWhatIfWork runs only the lookup, length and duplicate checks, and Dispose closes the source
' and target entries.
Imports Microsoft.VisualBasic
Imports System.Net.Mail.MailAddress
Imports System.DirectoryServices
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Principal
Imports System.Security.Permissions
Imports System.Text.RegularExpressions
Imports Ellerix.Migration.Staging.LDAP
''' <summary>
''' Pairs one source directory entry with its target counterpart for the life of the instance. Every
''' collaborator arrives through the constructor and is only read afterwards. The exceptions are
''' _TargetDirObject, which the lookup, an accepted duplicate or creation fills in, and the two
''' dictionaries that DoManager reads and fills.
''' </summary>
Public Class User
    Implements iBase, IDisposable

    ''' <summary>
    ''' The source object being synchronised. Lookups, duplicate checks, the attribute copy and the
    ''' coexistence address update all read or write this entry, and Dispose closes it.
    ''' </summary>
    Private _BaseDirObject As System.DirectoryServices.DirectoryEntry = Nothing
    ''' <summary>
    ''' Matched or created target entry, Nothing until a GUID or link lookup, an accepted duplicate
    ''' or DoCreateObject supplies it. It is declared Object, so calls such as Close, Dispose and
    ''' SchemaClassName on it are bound late at run time.
    ''' </summary>
    Private _TargetDirObject As Object = Nothing
    ''' <summary>
    ''' Source global catalog entry; DoManager searches it to turn the manager DN into an
    ''' objectGUID. Dispose leaves it open.
    ''' </summary>
    Private _SourceGC As System.DirectoryServices.DirectoryEntry = Nothing
    ''' <summary>
    ''' Target global catalog entry used by the GUID lookup and all three duplicate searches. The
    ''' constructor accepts Nothing here for an Office 365 based target.
    ''' </summary>
    Private _TargetGC As System.DirectoryServices.DirectoryEntry = Nothing
    Private _TargetObjectTypeToCreate As iBase.ObjectType = iBase.ObjectType.None
    Private _SourceDirectory As NetCredential = Nothing
    Private _TargetDirectory As NetCredential = Nothing
    Private _PropsCollection As PropsCollection = Nothing
    ''' <summary>
    ''' Stored from the constructor and passed to the lookup and creation helpers. The
    ''' UseLinkAttribute property reads _LinkAttribute instead of this field.
    ''' </summary>
    Private _UseLinkAttribute As Boolean = False
    Private _LinkAttribute As iBase.LinkAttrib = iBase.LinkAttrib.None
    Private _Options As options = Nothing
    Private _PropStats As List(Of Synch_PropertyStatus) = Nothing
    Private _SourceExchangeOrg As EXOrgInfo = Nothing
    Private _TargetExchangeOrg As EXOrgInfo = Nothing
    ''' <summary>
    ''' Data table received by reference and handed to UpdateUserDataTable near the end of DoWork.
    ''' It may be Nothing in what-if mode, where the constructor does not require it.
    ''' </summary>
    Private _UserDataTable As DS_SynchObjectDataBase = Nothing
    Private disposedValue As Boolean
    ''' <summary>
    ''' Cache of manager DNs already resolved against the source global catalog. It is keyed by the
    ''' lower-cased DN, so references that differ only in case share one entry, and it lives only as
    ''' long as this instance.
    ''' </summary>
    Private _ResolvedMembers As New Dictionary(Of String, ResolvedMemberDetails)
    ''' <summary>
    ''' Lookups use Guid.ToString output as the key, which is the lower-case hyphenated form. Keys
    ''' in a supplied dictionary must use that same form, or the manager is reported as unresolved.
    ''' </summary>
    Private _TargetUserData As New Dictionary(Of String, String)
    Public ReadOnly Property SourceExchangeOrg() As EXOrgInfo Implements iBase.SourceExchangeOrg
        Get
            Return _SourceExchangeOrg
        End Get
    End Property
    Public ReadOnly Property TargetExchangeOrg() As EXOrgInfo Implements iBase.TargetExchangeOrg
        Get
            Return _TargetExchangeOrg
        End Get
    End Property
    Public ReadOnly Property PropStats() As List(Of Synch_PropertyStatus) Implements iBase.PropStats
        Get
            Return (_PropStats)
        End Get
    End Property

    Public ReadOnly Property Options() As options Implements iBase.Options
        Get
            Return (_Options)
        End Get
    End Property

    Public ReadOnly Property LinkAttribute() As iBase.LinkAttrib Implements iBase.LinkAttribute
        Get
            Return (_LinkAttribute)
        End Get
    End Property

    ''' <summary>
    ''' Converts the enum with CBool, so any non-zero LinkAttrib value gives True. The result
    ''' follows the chosen link attribute, not the constructor's UseLinkAttribute argument.
    ''' </summary>
    Public ReadOnly Property UseLinkAttribute() As Boolean Implements iBase.UseLinkAttribute
        Get
            Return (CBool(_LinkAttribute))
        End Get
    End Property

    Public ReadOnly Property PropsCollection() As PropsCollection Implements iBase.PropsCollection
        Get
            Return (_PropsCollection)
        End Get
    End Property
    Public ReadOnly Property BaseDirObject() As DirectoryEntry Implements iBase.BaseDirObject
        Get
            Return (_BaseDirObject)
        End Get
    End Property

    Public ReadOnly Property SourceDircetory() As NetCredential Implements iBase.SourceDircetory
        Get
            Return _SourceDirectory
        End Get
    End Property

    Public ReadOnly Property SourceGC() As DirectoryEntry Implements iBase.SourceGC
        Get
            Return _SourceGC
        End Get
    End Property

    ''' <summary>
    ''' Returns the Object-typed field as a DirectoryEntry through a run-time conversion; Nothing
    ''' passes through unchanged.
    ''' </summary>
    Public ReadOnly Property TagretDirObject() As DirectoryEntry Implements iBase.TagretDirObject
        Get
            Return _TargetDirObject
        End Get
    End Property

    Public ReadOnly Property TargetDirectory() As NetCredential Implements iBase.TargetDirectory
        Get
            Return _TargetDirectory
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
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Cleans up once. Each entry's Close and Dispose sit in their own Try, so a failure on the
        ' target entry does not stop the source entry from being closed. Both global catalog
        ' entries and the data table are left untouched. disposedValue is set even when disposing
        ' is False.
        If Not Me.disposedValue Then
            If disposing Then

                If Not _TargetDirObject Is Nothing Then
                    Try
                        _TargetDirObject.Close()
                        _TargetDirObject.Dispose()
                    Catch
                    End Try

                End If

                If Not _BaseDirObject Is Nothing Then
                    Try
                        _BaseDirObject.Close()
                        _BaseDirObject.Dispose()
                    Catch
                    End Try

                End If
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the managed cleanup through Dispose(True), then calls SuppressFinalize so the
        ' runtime skips finalization for an instance that is already cleaned up.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Sub New(ByRef UserDataBase As DS_SynchObjectDataBase, _
            ByVal SourceDir As NetCredential, _
            ByVal TargetDir As NetCredential, _
            ByVal SourceObject As DirectoryEntry, _
            ByVal PropCollection As PropsCollection, _
            ByVal SourceGC As DirectoryEntry, _
            ByVal targetGC As DirectoryEntry, _
            ByVal Options As options, _
            ByVal TargetObjectTypeToCreate As iBase.ObjectType, _
            ByVal SourceExchangeOrg As EXOrgInfo, _
            ByVal TargetExchangeOrg As EXOrgInfo, _
            ByVal UseLinkAttribute As Boolean, _
             Optional ByVal LinkAttribute As iBase.LinkAttrib = iBase.LinkAttrib.None, _
            Optional ByVal TargetSyncedObjects As Dictionary(Of String, String) = Nothing)

        ' Check Input Values for Nothing
        If SourceDir Is Nothing Then Throw New ArgumentNullException("SourceDir")
        If TargetDir Is Nothing Then Throw New ArgumentNullException("TargetDir")
        If SourceObject Is Nothing Then Throw New ArgumentNullException("SourceObject")
        If PropCollection Is Nothing Then Throw New ArgumentNullException("PropCollection")
        If SourceGC Is Nothing Then Throw New ArgumentNullException("SourceGC")
        ' An Office 365 based target has no target global catalog requirement. For any other
        ' target, targetGC must be supplied.
        If Not Options.IsOffice365BasedTarget Then If targetGC Is Nothing Then Throw New ArgumentNullException("targetGC")
        If Options Is Nothing Then Throw New ArgumentNullException("Options")
        If SourceExchangeOrg Is Nothing Then Throw New ArgumentNullException("SourceExchangeOrg")
        ' TargetExchangeOrg may likewise be Nothing for an Office 365 based target. DoWork then
        ' passes Nothing to DoCreateObject in place of the organisation's DC.
        If Not Options.IsOffice365BasedTarget Then If TargetExchangeOrg Is Nothing Then Throw New ArgumentNullException(My.Resources.Strings.TargetExchangeOrg)
        ' DoWhatIfWork never writes to the data table, so in what-if mode a Nothing table is
        ' accepted.
        If Options.IsWhatIfMode = False Then
            If UserDataBase Is Nothing Then Throw New ArgumentNullException("DatatableIsNull")
        End If
        
        ' Maps source objectGUID strings to target DNs and, when supplied, replaces the empty
        ' dictionary created with the field. DoManager reads it to find the target manager.
        If Not TargetSyncedObjects Is Nothing Then _TargetUserData = TargetSyncedObjects


        ' Check if my incoming DirectoryEntry object is bound correctly
        Try
            ' Reading NativeGuid makes the DirectoryEntry bind to the directory. An unreachable or
            ' wrongly addressed source therefore fails here, with the original exception replaced
            ' by a resource-text message, rather than partway through DoWork.
            Dim oGuid As String = SourceObject.NativeGuid
        Catch ex As Exception
            Throw New System.Exception(My.Resources.Strings.TheSourceDirectoryEntryIsNotValidOrCorrectlyBound)
        End Try

        If Not Options.IsWhatIfMode Then
            ' Enforced only outside what-if mode, because DoWhatIfWork never copies attributes and
            ' an empty collection does no harm there.
            If PropCollection.Count = 0 Then Throw New NotSupportedException(My.Resources.Strings.ThePropsCollectionCannotBeEmpty)
        End If


        ' ensure we have valid link attributes if uselinkattribute is set to true
        If UseLinkAttribute Then
            ' A link-based lookup needs a concrete attribute. Asking for linking with None throws
            ' NotSupportedException.
            If LinkAttribute = iBase.LinkAttrib.None Then
                Throw New NotSupportedException(My.Resources.Strings.TheLinkAttributeMustBeSpecifiedWentTheUseLinkAttribute)
            End If
        End If


        ' Fields are assigned only after every check has passed. A rejected argument therefore
        ' leaves nothing half-stored for later members to read.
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
    End Sub

    ''' <summary>
    ''' Follows DoWork's decision path without creating, enabling or copying anything. It returns
    ''' Completed when a linked target already exists, when no duplicate is found, or when the
    ''' options let processing continue. FailedDupeCheck carries the duplicate's DN in its third
    ''' field, and Failed reports length, class or search errors.
    ''' </summary>
    Function DoWhatIfWork() As iBase.Status

        Dim tmpStatus As iBase.Status
        'Objects to store status messages
        Dim TargetSearchString As String = String.Empty


        LogEvent(My.Resources.Strings.StartingProcessForSourceObject & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), _Options.LogInfo)
        ' The lookup may fill _TargetDirObject, and the field is tested right afterwards. Only a
        ' Failed reason code stops the run; other codes continue.
        tmpStatus = DoFindUserOnGuid(_UseLinkAttribute, _LinkAttribute, _BaseDirObject, _TargetGC, _TargetDirObject, _Options, _TargetDirectory)

        If tmpStatus.ReasonCode = iBase.ErrStatus.Failed Then Return tmpStatus


        ' A target already linked to the source ends the simulation as Completed with an empty DN.
        ' The entry is closed and disposed at once, but the field keeps the reference, which
        ' Dispose later closes again inside its own Try.
        If Not _TargetDirObject Is Nothing Then
            _TargetDirObject.Close()
            _TargetDirObject.Dispose()

            Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
        End If
        ' Computes the sAMAccountName the target would receive; an empty result skips the check. A
        ' longer name fails the object before any search. For example, against a limit of 20 a
        ' 21-character proposal fails, and the message quotes both the name and the limit.
        Dim PreProposedTargetSam As String = DoGetPrePostSamAccountName(_Options, _BaseDirObject, False)
        Dim PreErrMsg As String
        Dim PreMaxSize As Integer
        If Not PreProposedTargetSam = String.Empty Then
            If PreProposedTargetSam.Length > Common.MaxSamAccountName Then
                PreMaxSize = Common.MaxSamAccountName
                PreErrMsg = "The proposed SamAccountName '" & PreProposedTargetSam & "' exceeds the maximum total size of " & PreMaxSize.ToString
                LogEvent(PreErrMsg, _Options.LogInfo, , True)
                Return New iBase.Status(iBase.ErrStatus.Failed, PreErrMsg, "")
            End If
        End If

        ' Applies the same length guard to the proposed CN, measured against Common.MaxRDN.
        Dim PostProposedTargetRDN As String = DoGetPerPostRDN(_Options, _BaseDirObject, False)
        If Not PostProposedTargetRDN = String.Empty Then
            If PostProposedTargetRDN.Length > Common.MaxRDN Then
                Dim PostErrMsg As String
                Dim PostMaxSize As Integer
                PostMaxSize = Common.MaxRDN
                PostErrMsg = "The proposed CN (RDN) '" & PostProposedTargetRDN & "' exceeds the maximum total size of " & PostMaxSize.ToString
                LogEvent(PostErrMsg, _Options.LogInfo, , True)
                Return New iBase.Status(iBase.ErrStatus.Failed, PostErrMsg, "")
            End If
        End If

        LogEvent(My.Resources.Strings.SearchingForPossibleDuplicatesInTargetForSourceObject & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), _Options.LogInfo)

        ' The searches run in a fixed order: mailNickname, then sAMAccountName, then
        ' proxyAddresses. Each later search runs only while TargetSearchString is still empty,
        ' meaning the earlier ones found nothing. This first search runs only if the source
        ' carries a mailNickname.
        If _BaseDirObject.Properties.Contains(My.Resources.Strings.MailNickName) Then


            Try
                LogEvent(My.Resources.Strings.StartingSearchInTargetForDuplicateMailNickNameAlias & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), _Options.LogInfo)
                Dim tmpTargetObjectDn As String = String.Empty
                ' The check gets the source GUID string and writes the DN of a matching target
                ' object into tmpTargetObjectDn. That DN is then used both in the messages and to
                ' bind the duplicate.
                If DoCheckForDupeMailNickname(_BaseDirObject, _BaseDirObject.Guid.ToString, _TargetGC, tmpTargetObjectDn, False) Then
                    TargetSearchString = My.Resources.Strings.DuplicateObjectFoundMatchingMailNickNameAliasFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & _
                    My.Resources.Strings.DuplicateObject & tmpTargetObjectDn
                    LogEvent(TargetSearchString, _Options.LogInfo)
                    ' The two options choose the outcome. FailObjectifTargetExists alone returns
                    ' FailedDupeCheck with the duplicate's DN. TreatMatchingObjectsAsMatch alone
                    ' binds the duplicate as the match. With both set or both clear, the Else
                    ' branch logs and lets the object continue.
                    If _Options.FailObjectifTargetExists AndAlso Not _Options.TreatMatchingObjectsAsMatch Then
                        LogEvent(My.Resources.Strings.JobOptionsDoNotAllowContinueWhenPossibleDuplicateObjects, _Options.LogInfo)
                        Return New iBase.Status(iBase.ErrStatus.FailedDupeCheck, TargetSearchString, tmpTargetObjectDn)
                    ElseIf Not _Options.FailObjectifTargetExists AndAlso _Options.TreatMatchingObjectsAsMatch Then


                        _TargetDirObject = LDAP.Common.GetAdObject(tmpTargetObjectDn,
                                                                 _TargetDirectory.Domain, _TargetDirectory.Username, _TargetDirectory.Password,
                                                                 False, False, Nothing)

                        ' The duplicate is accepted only if it binds and has the same schema class
                        ' as the source. A source user matched against a target contact fails here
                        ' with a Failed status.
                        If Not _TargetDirObject Is Nothing AndAlso _BaseDirObject.SchemaClassName = _TargetDirObject.SchemaClassName Then
                            LogEvent(My.Resources.Strings.UsingPossibleDuplicateObject, _Options.LogInfo)

                        Else
                            LogEvent(My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, _Options.LogInfo)
                            Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, "")
                        End If
                        ' Only a bound entry reaches this point, because the other branch has
                        ' already returned. What-if mode ends here as Completed with an empty DN
                        ' and writes nothing to the duplicate.
                        If Not _TargetDirObject Is Nothing Then
                            tmpTargetObjectDn = String.Empty

                            Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
                        End If

                    Else
                        LogEvent(My.Resources.Strings.JobOptionsAllowContinueWhenPossibleDuplicateObjects, _Options.LogInfo)
                        Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
                    End If
                Else
                    LogEvent(My.Resources.Strings.NoDuplicateObjectFoundMatchingMailNickNameAliasFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), _Options.LogInfo)

                End If
            Catch ex As Exception

                ' Any exception from the search or the bind becomes a Failed status carrying the
                ' full exception text. One broken lookup fails this object without throwing to the
                ' caller.
                Dim tmpStr As String = My.Resources.Strings.ErrorSearchingTargetForDuplicateMailNickNameAliasFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & _
                My.Resources.Strings.stError _
                & ex.ToString
                LogEvent(tmpStr, _Options.LogInfo, , True)
                Return New iBase.Status(iBase.ErrStatus.Failed, tmpStr, "")
            End Try
        End If


        ' Skipped when the mailNickname search already found a duplicate. Here False is always
        ' passed, so the contact-to-user bypass that DoWork applies is never used in what-if mode.
        If TargetSearchString = String.Empty Then
            If _BaseDirObject.Properties.Contains(My.Resources.Strings.SamAccountName) Then
                Try
                    LogEvent(My.Resources.Strings.StartingSearchInTargetForDuplicateSamAccountNameFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), _Options.LogInfo)
                    Dim tmpTargetObjectDn As String = String.Empty
                    If DoCheckForDupeSamAccountName(_BaseDirObject, _TargetGC, _Options, tmpTargetObjectDn, False) Then
                        TargetSearchString = My.Resources.Strings.DuplicateObjectFoundMatchingSamAccountNameFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & _
                       My.Resources.Strings.DuplicateObject & tmpTargetObjectDn
                        LogEvent(TargetSearchString, _Options.LogInfo)
                        If _Options.FailObjectifTargetExists AndAlso Not _Options.TreatMatchingObjectsAsMatch Then
                            LogEvent(My.Resources.Strings.JobOptionsDoNotAllowContinueWhenPossibleDuplicateObjects, _Options.LogInfo)
                            Return New iBase.Status(iBase.ErrStatus.FailedDupeCheck, TargetSearchString, tmpTargetObjectDn)
                        ElseIf Not _Options.FailObjectifTargetExists AndAlso _Options.TreatMatchingObjectsAsMatch Then


                            _TargetDirObject = LDAP.Common.GetAdObject(tmpTargetObjectDn,
                                                                     _TargetDirectory.Domain, _TargetDirectory.Username, _TargetDirectory.Password,
                                                                     False, False, Nothing)

                            If Not _TargetDirObject Is Nothing AndAlso _BaseDirObject.SchemaClassName = _TargetDirObject.SchemaClassName Then
                                LogEvent(My.Resources.Strings.UsingPossibleDuplicateObject, _Options.LogInfo)

                            Else
                                LogEvent(My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, _Options.LogInfo)
                                Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, "")
                            End If
                            If Not _TargetDirObject Is Nothing Then
                                tmpTargetObjectDn = String.Empty

                                Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
                            End If

                        Else
                            LogEvent(My.Resources.Strings.JobOptionsAllowContinueWhenPossibleDuplicateObjects, _Options.LogInfo)
                            Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
                        End If
                    Else
                        LogEvent(My.Resources.Strings.NoDuplicateObjectFoundMatchingSamAccountNameFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), _Options.LogInfo)

                    End If
                Catch ex As Exception

                    Dim tmpStr As String = My.Resources.Strings.ErrorSearchingTargetForDuplicateSamAccountNameForSource & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & _
                    My.Resources.Strings.stError & ex.ToString
                    LogEvent(tmpStr, _Options.LogInfo, , True)
                    Return New iBase.Status(iBase.ErrStatus.Failed, tmpStr, "")
                End Try
            End If
        End If

        ' Runs without first checking that the source has proxyAddresses, unlike the two earlier
        ' searches. The same option rules decide between failing, matching and continuing.
        If TargetSearchString = String.Empty Then

            Try
                LogEvent(My.Resources.Strings.StartingSearchInTargetForDuplicateProxyAddressesFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), _Options.LogInfo)
                Dim tmpTargetObjectDn As String = String.Empty
                If DoCheckForDupeProxyAddresses(_BaseDirObject, _TargetGC, tmpTargetObjectDn, False, "") Then
                    TargetSearchString = My.Resources.Strings.DuplicateObjectFoundMatchingProxyAddressesFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & _
                  My.Resources.Strings.DuplicateObject & tmpTargetObjectDn
                    LogEvent(TargetSearchString, _Options.LogInfo)
                    If _Options.FailObjectifTargetExists AndAlso Not _Options.TreatMatchingObjectsAsMatch Then
                        LogEvent(My.Resources.Strings.JobOptionsDoNotAllowContinueWhenPossibleDuplicateObjects, _Options.LogInfo)
                        Return New iBase.Status(iBase.ErrStatus.FailedDupeCheck, TargetSearchString, tmpTargetObjectDn)

                    ElseIf Not _Options.FailObjectifTargetExists AndAlso _Options.TreatMatchingObjectsAsMatch Then


                        _TargetDirObject = LDAP.Common.GetAdObject(tmpTargetObjectDn,
                                                                 _TargetDirectory.Domain, _TargetDirectory.Username, _TargetDirectory.Password,
                                                                 False, False, Nothing)

                        If Not _TargetDirObject Is Nothing AndAlso _BaseDirObject.SchemaClassName = _TargetDirObject.SchemaClassName Then
                            LogEvent(My.Resources.Strings.UsingPossibleDuplicateObject, _Options.LogInfo)

                        Else
                            LogEvent(My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, _Options.LogInfo)
                            Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, "")
                        End If
                        If Not _TargetDirObject Is Nothing Then
                            tmpTargetObjectDn = String.Empty

                            Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
                        End If

                    Else
                        LogEvent(My.Resources.Strings.JobOptionsAllowContinueWhenPossibleDuplicateObjects, _Options.LogInfo)
                        Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
                    End If
                Else
                    LogEvent(My.Resources.Strings.NoDuplicateObjectFoundMatchingProxyAddressesFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), _Options.LogInfo)

                End If
            Catch ex As Exception

                Dim tmpStr As String = My.Resources.Strings.ErrorSearchingTargetForDuplicateProxyAddressesForSource & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & _
                My.Resources.Strings.stError & ex.ToString
                LogEvent(tmpStr, _Options.LogInfo, , True)
                Return New iBase.Status(iBase.ErrStatus.Failed, tmpStr, "")
            End Try
        End If
        ' The result is Completed either way; the DN field is filled only when a target entry is
        ' still held.
        If Not _TargetDirObject Is Nothing Then
            Return New iBase.Status(iBase.ErrStatus.Completed, "", LDAP.Common.GetStringProp(_TargetDirObject, "distinguishedName", vbCr))
        Else
            Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
        End If

    End Function


    ''' <summary>
    ''' Flags an object whose info attribute contains a fixed marker phrase. String.Contains is
    ''' ordinal and case-sensitive, so only that exact wording matches. A missing or empty info
    ''' attribute yields False. The method is Shared and uses no instance state.
    ''' </summary>
    Private Shared Function DoTestForMemberExcluded(ByVal SourceObjectSearchResult As SearchResult) As Boolean
        Dim RemoveMember As Boolean
        Dim sourceinfoprop As String = String.Empty
        If SourceObjectSearchResult.Properties.Contains("info") Then
            sourceinfoprop = LDAP.Common.GetSRStringProp(SourceObjectSearchResult, "info", vbCr, False)
        End If
        If Not String.IsNullOrEmpty(sourceinfoprop) AndAlso sourceinfoprop.Contains("in support of migrated Exchange object") Then
            RemoveMember = True
        End If
        Return RemoveMember
    End Function

    ''' <summary>
    ''' Escapes characters that are special in LDAP filter values as a backslash plus two hex
    ''' digits. The backslash is replaced first so escapes added later are not escaped again:
    ''' "CN=A\, B (IT)" becomes "CN=A\5c, B \28IT\29". Were the backslash handled last, "\28" would
    ''' turn into "\5c28".
    ''' </summary>
    Private Function EscapeDN(ByVal dn As String) As String
        Dim tmpStr As String = dn
        If tmpStr.Contains("\") Then tmpStr = tmpStr.Replace("\", "\5c")
        If tmpStr.Contains("*") Then tmpStr = tmpStr.Replace("*", "\2a")
        If tmpStr.Contains("(") Then tmpStr = tmpStr.Replace("(", "\28")
        If tmpStr.Contains(")") Then tmpStr = tmpStr.Replace(")", "\29")
        If tmpStr.Contains("/") Then tmpStr = tmpStr.Replace("/", "\2f")
        Return tmpStr
    End Function

    ''' <summary>
    ''' Copies the source manager reference to the target. The manager DN is resolved to an
    ''' objectGUID through the source global catalog or the cache. That GUID is looked up in
    ''' _TargetUserData to get the target DN, the target entry is bound to confirm it exists, and
    ''' the DN is written to the target's manager attribute. Handled failures are logged, not
    ''' returned, so DoWork carries on.
    ''' </summary>
    Private Sub DoManager()
        Dim ManagerPropStr As String = String.Empty
        Dim ManagerTargetStr As String = String.Empty
        If _BaseDirObject.Properties.Contains("manager") Then

            ' The filter keeps a {0} placeholder, and the searcher is created with this raw text.
            ' Only on a cache miss does it receive the formatted, escaped filter before FindOne
            ' runs.
            Dim ManagerSearchFilter As String = "(&(objectCategory=*)(objectClass=*)" + "(" + My.Resources.Strings.DistinguishedName + "={0}))"
            Dim SourceObjectSearcher As System.DirectoryServices.DirectorySearcher = LDAP.Common.CreateDirectorySearcher(False, _SourceGC, DirectoryServices.SearchScope.Subtree, ManagerSearchFilter, New String() {My.Resources.Strings.DistinguishedName, "objectGUID", "cn", "objectCategory", "displayName", "mail", "samAccountName"})
            ManagerPropStr = LDAP.Common.GetStringProp(_BaseDirObject, "manager", vbCr)
            LogEvent("The Source object's Manager is listed as " & ManagerPropStr, _Options.LogInfo)
            Dim ResolvedApprover As Boolean
            Dim ResolvedApproverGuid As Guid
            ' On a cache hit, the GUID and the exclusion flag come from the earlier result without
            ' a new search. An excluded entry leaves ResolvedApprover False, so no manager is
            ' written.
            If _ResolvedMembers.ContainsKey(ManagerPropStr.ToLower) Then
                ResolvedApproverGuid = _ResolvedMembers(ManagerPropStr.ToLower).SourceUserGUID
                LogEvent("Manager DN " & ManagerPropStr & " has been resolved via cache to source user DisplayName:" & _ResolvedMembers(ManagerPropStr.ToLower).CN & " with a guid of " & ResolvedApproverGuid.ToString, _Options.LogInfo)
                ResolvedApprover = True
                If _ResolvedMembers(ManagerPropStr.ToLower).Excluded Then
                    LogEvent("Source Manager member DN " & ManagerPropStr & " is a contact object created by the Ellerix Migration Suite for Exchange and will not be added to the target group.", _Options.LogInfo, , , ConsoleColor.Yellow)
                    ResolvedApprover = False
                End If

            Else
                SourceObjectSearcher.Filter = String.Format(ManagerSearchFilter, EscapeDN(ManagerPropStr))
                Dim res = SourceObjectSearcher.FindOne()
                If Not res Is Nothing Then
                    If res.Properties.Contains("objectGUID") Then
                        ' objectGUID is read as bytes and wrapped in a Guid, so its ToString form
                        ' matches the keys of _TargetUserData.
                        ResolvedApproverGuid = New Guid(LDAP.Common.GetSRBinaryProp(res, "objectGUID", 0, True))
                        LogEvent("Manager DN " & ManagerPropStr & " has been resolved to source user DisplayName:" & LDAP.Common.GetSRStringProp(res, "displayName", vbCr, False) & " with a guid of " & ResolvedApproverGuid.ToString, _Options.LogInfo)
                        ResolvedApprover = True
                        Dim ExcludeApprover As Boolean = DoTestForMemberExcluded(res)

                        ' Caches the result under the lower-cased DN; a missing displayName, mail
                        ' or sAMAccountName is stored as "N/A". IIf evaluates both arms, so the
                        ' property reader is called even when the value is absent. The ContainsKey
                        ' guard keeps Dictionary.Add from throwing on a duplicate key.
                        If Not _ResolvedMembers.ContainsKey(ManagerPropStr.ToLower) Then
                            _ResolvedMembers.Add(ManagerPropStr.ToLower, _
                                                 New ResolvedMemberDetails(LDAP.Common.GetSRStringProp(res, "cn", vbCr, False), _
                                                                                  LDAP.Common.GetSRStringProp(res, My.Resources.Strings.DistinguishedName, vbCr, False), _
                                                                                  ResolvedApproverGuid, _
                                                                                  LDAP.Common.GetSRStringProp(res, "objectCategory", vbCr, False), _
                                                                                  IIf(res.Properties.Contains("displayName"), _
                                                                                      LDAP.Common.GetSRStringProp(res, "displayName", vbCr, False), "N/A"), _
                                                                                  IIf(res.Properties.Contains("mail"), _
                                                                                      LDAP.Common.GetSRStringProp(res, "mail", vbCr, False), "N/A"), _
                                                                                  IIf(res.Properties.Contains("SamAccountName"), _
                                                                                      LDAP.Common.GetSRStringProp(res, "SamAccountName", vbCr, False), "N/A"), _
                                                                                  ExcludeApprover))
                        End If
                        ' An excluded manager is still cached, so a later lookup for the same DN
                        ' skips it without searching again.
                        If ExcludeApprover Then
                            LogEvent("Source manager member DN " & ManagerPropStr & " is a contact object created by the Ellerix Migration Suite for Exchange and will not be added to the target group. This object will be marked as completed, however, it will not be a member of the target group.", _Options.LogInfo, , , ConsoleColor.Yellow)
                            ResolvedApprover = False
                        End If
                    Else
                        LogEvent("Source manager DN " & ManagerPropStr & " could not be resolved", _Options.LogInfo)
                        ResolvedApprover = False
                    End If
                Else
                    LogEvent("Source manager DN " & ManagerPropStr & " could not be resolved to its objectGUID", _Options.LogInfo)
                    ResolvedApprover = False
                End If
            End If



            ' A manager is applied only when it is resolved, not excluded, and its GUID string is
            ' a key of _TargetUserData. Otherwise the log explains that the target must first
            ' exist through another agreement.
            If ResolvedApprover Then
                If _TargetUserData.ContainsKey(ResolvedApproverGuid.ToString) Then

                    LogEvent("Source manager has been resolved to target object " & (_TargetUserData(ResolvedApproverGuid.ToString)) & ". Attempting to add manager to target group", _Options.LogInfo)
                    Try
                        Dim TargetManagerDirObject As System.DirectoryServices.DirectoryEntry = LDAP.Common.GetAdObject(("LDAP://" & _TargetDirectory.ServerName & ":" & _TargetDirectory.LdapPort.ToString & "/" & (_TargetUserData(ResolvedApproverGuid.ToString).Replace("/", "\/"))),
                                                             _TargetDirectory.Domain, _TargetDirectory.Username, _TargetDirectory.Password,
                                                             False, False, Nothing)
                        If Not TargetManagerDirObject Is Nothing Then
                            Try
                                LogEvent("Attempting to add resolved manager to target object.  Target DN: " & (_TargetUserData(ResolvedApproverGuid.ToString)), _Options.LogInfo)
                                ' Writes the plain target DN, without the path escaping, into the
                                ' target object's manager attribute. A SetProp failure is caught
                                ' here, so the manager entry below is still disposed.
                                LDAP.Common.SetProp(_TargetDirObject, "manager", (_TargetUserData(ResolvedApproverGuid.ToString)), True)

                            Catch ex2 As Exception
                                LogEvent("Failed to update the manager.  Make sure the user " & WindowsIdentity.GetCurrent.Name & _
                                         " has administrative permission to the target domain." & vbCrLf & _
                                         "Exception: " & ex2.Message.ToString, _Options.LogInfo)
                                ManagerTargetStr = String.Empty
                            End Try
                            TargetManagerDirObject.Dispose()

                        End If
                    Catch ex As Exception
                        ' A bind failure is logged together with the name of the running Windows
                        ' account; the run continues with no manager set.
                        LogEvent("Failed to resolve manager.  Make sure the user " & WindowsIdentity.GetCurrent.Name & _
                                 " has administrative permission to the target domain." & vbCrLf & _
                                 "Exception: " & ex.Message.ToString, _Options.LogInfo)
                        ManagerTargetStr = String.Empty
                    End Try

                Else
                    LogEvent("Source manager could not be resolved to target object. Make sure you have established the target object via a user agreement first and run this agreement again. If this member is a nested group and that group is included in this synch agreement it will be added at a later stage.", _Options.LogInfo, , True)
                End If
            Else
                LogEvent("This object has no resolved manager...", _Options.LogInfo)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Summary of What it should Do:
    ''' Goal here should be to check for each object if it is linked if not try to find out if an object exists in AD
    ''' If an object exists in the target AD and has not link but has matching properties that up, link that object
    ''' and proceed with the properties synch. If no matching object has been found create one.
    ''' In createing and linking object we need to be carefull. We should not create duplicate objects.
    ''' First step: Check for possible duplicates using collected properties. ie. Mail Nick Name Alis
    ''' Second Step: Create the object.
    ''' Third Step: Proceed with all other code and logic.
    ''' </summary>
    ''' <param name="NewObjectPassTwo">While processing the new objects in the second pass, only the !NEW! object to be provisioned will be passed by True</param>
    Function DoWork(Optional ByVal NewObjectPassTwo As Boolean = False, Optional ByVal DoRenesting As Boolean = False) As Ellerix.Migration.Staging.iBase.Status Implements iBase.DoWork




        'Objects to store status messages
        Dim TargetSearchString As String = String.Empty
        ' These flags drive the rest of the run. LinkTargetObject records that the target was
        ' found by GUID or link attribute. CreateTargetObject records that the target still needs
        ' mail or mailbox enabling. DoCreateObject sets MailEnableTargetObject, which chooses the
        ' status returned after creation. StartCoExistence is passed unchanged to
        ' DoAddx500FromTargetToSource.
        Dim StartCoExistence As Boolean = False
        Dim MailEnableTargetObject As Boolean = False
        Dim CreateTargetObject As Boolean = False
        Dim LinkTargetObject As Boolean = False

        ' Receives the object returned by DoTargetEnableObject and is later handed to
        ' DoAddx500FromTargetToSource and DoEmailAddressMig. It stays Nothing when no enabling
        ' call runs.
        Dim powerShellReturnObject As Object = Nothing

        Dim MailNickName As String = String.Empty
        Dim ExternalMailAddress As String = String.Empty
        Dim ADUserPassword As String = String.Empty

        Dim TargetDB As EXStore = Nothing
        Dim ShouldReturn As Boolean = False


        LogEvent(My.Resources.Strings.StartingProcessForSourceObject & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), _Options.LogInfo)
        Dim tmpStatus As iBase.Status
        Dim ErrMsg As String
        Dim MaxSize As Integer

        ' Office 365 based targets skip the GUID or link lookup, the migrating-skip test and
        ' delete-and-recreate, and go straight to the length and duplicate checks. A Failed lookup
        ' ends the run. A filled _TargetDirObject afterwards marks the object as linked.
        If Options.IsOffice365BasedTarget = False Then
            tmpStatus = DoFindUserOnGuid(_UseLinkAttribute, _LinkAttribute, _BaseDirObject, _TargetGC, _TargetDirObject, _Options, _TargetDirectory)
            If tmpStatus.ReasonCode = iBase.ErrStatus.Failed Then Return tmpStatus
            If Not _TargetDirObject Is Nothing Then LinkTargetObject = True

        End If

        If Options.IsOffice365BasedTarget = False Then
            ' When no linked target exists and DoFindUserOnGuidIfMigrating returns True, the
            ' object is skipped with MigratingSkip before any duplicate search or creation.
            If (_TargetDirObject Is Nothing AndAlso DoFindUserOnGuidIfMigrating(_UseLinkAttribute, _LinkAttribute, _BaseDirObject, _TargetGC, _Options, _TargetDirectory)) Then
                Return New iBase.Status(iBase.ErrStatus.MigratingSkip, "", "")
            End If
        End If

        'Following code might apply to user with options.IsOffice365BasedTarget = True
        If Not Options.IsOffice365BasedTarget Then
            ' Delete-and-recreate applies only to an already linked target and never in the second
            ' pass, so an object created in pass one is not removed again. If
            ' DoRemoveObjectOnTarget reports a removal, its status ends the run; otherwise
            ' processing continues with the existing target.
            If Not _Options.DeleteAndRecreate = True Then GoTo DeleteSkip
            If Not _TargetDirObject Is Nothing Then
                If NewObjectPassTwo = True Then GoTo DeleteSkip
                Dim RemoveTargetObject As Boolean

                tmpStatus = DoRemoveObjectOnTarget(RemoveTargetObject, _BaseDirObject, _TargetDirObject, _Options)
                If RemoveTargetObject Then
                    Return tmpStatus

                End If
            End If
        End If

DeleteSkip:

        'Following code might apply to user with options.IsOffice365BasedTarget = True
        If _TargetDirObject Is Nothing Then

            ' The same length guards as in DoWhatIfWork, applied only while no target entry is
            ' held.
            Dim PreProposedTargetSam As String = DoGetPrePostSamAccountName(_Options, _BaseDirObject, False)

            If Not PreProposedTargetSam = String.Empty Then
                If PreProposedTargetSam.Length > Common.MaxSamAccountName Then
                    MaxSize = Common.MaxSamAccountName
                    ErrMsg = "The proposed SamAccountName '" & PreProposedTargetSam & "' exceeds the maximum total size of " & MaxSize.ToString
                    LogEvent(ErrMsg, _Options.LogInfo, , True)
                    Return New iBase.Status(iBase.ErrStatus.Failed, ErrMsg, "")
                End If
            End If

            Dim PostProposedTargetRDN As String = DoGetPerPostRDN(_Options, _BaseDirObject, False)
            If Not PostProposedTargetRDN = String.Empty Then
                If PostProposedTargetRDN.Length > Common.MaxRDN Then
                    MaxSize = Common.MaxRDN
                    ErrMsg = "The proposed CN (RDN) '" & PostProposedTargetRDN & "' exceeds the maximum total size of " & MaxSize.ToString
                    LogEvent(ErrMsg, _Options.LogInfo, , True)
                    Return New iBase.Status(iBase.ErrStatus.Failed, ErrMsg, "")
                End If
            End If


            LogEvent(My.Resources.Strings.SearchingForPossibleDuplicatesInTargetForSourceObject & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), _Options.LogInfo)


            ' The searches mirror DoWhatIfWork with one difference in what follows. An accepted
            ' duplicate jumps to TargetNotMatchingSkipRest to be linked. The permissive Else
            ' branch also jumps there, but with _TargetDirObject still Nothing, so a new object is
            ' created alongside the duplicate.
            If _BaseDirObject.Properties.Contains(My.Resources.Strings.MailNickName) Then

                Try
                    LogEvent(My.Resources.Strings.StartingSearchInTargetForDuplicateMailNickNameAlias & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), _Options.LogInfo)
                    Dim tmpTargetObjectDn As String = String.Empty
                    If DoCheckForDupeMailNickname(_BaseDirObject, _BaseDirObject.Guid.ToString, _TargetGC, tmpTargetObjectDn, False) Then
                        TargetSearchString = My.Resources.Strings.DuplicateObjectFoundMatchingMailNickNameAliasFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & _
                        My.Resources.Strings.DuplicateObject & tmpTargetObjectDn
                        LogEvent(TargetSearchString, _Options.LogInfo)
                        If _Options.FailObjectifTargetExists AndAlso Not _Options.TreatMatchingObjectsAsMatch Then
                            LogEvent(My.Resources.Strings.JobOptionsDoNotAllowContinueWhenPossibleDuplicateObjects, _Options.LogInfo)
                            Return New iBase.Status(iBase.ErrStatus.FailedDupeCheck, TargetSearchString, tmpTargetObjectDn)
                        ElseIf Not _Options.FailObjectifTargetExists AndAlso _Options.TreatMatchingObjectsAsMatch Then


                            _TargetDirObject = LDAP.Common.GetAdObject(tmpTargetObjectDn,
                                                                     _TargetDirectory.Domain, _TargetDirectory.Username, _TargetDirectory.Password,
                                                                     False, False, Nothing)

                            If Not _TargetDirObject Is Nothing AndAlso _BaseDirObject.SchemaClassName = _TargetDirObject.SchemaClassName Then
                                LogEvent(My.Resources.Strings.UsingPossibleDuplicateObject, _Options.LogInfo)

                            Else
                                LogEvent(My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, _Options.LogInfo)
                                Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, "")
                            End If
                            ' Jumping past the remaining searches sends the bound duplicate into
                            ' the non-linked branch after the label. That branch writes the source
                            ' GUID into the link attribute.
                            If Not _TargetDirObject Is Nothing Then
                                tmpTargetObjectDn = String.Empty
                                GoTo TargetNotMatchingSkipRest
                            End If

                        Else
                            LogEvent(My.Resources.Strings.JobOptionsAllowContinueWhenPossibleDuplicateObjects, _Options.LogInfo)
                            GoTo TargetNotMatchingSkipRest
                        End If
                    Else
                        LogEvent(My.Resources.Strings.NoDuplicateObjectFoundMatchingMailNickNameAliasFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), _Options.LogInfo)

                    End If
                Catch ex As Exception

                    Dim tmpStr As String = My.Resources.Strings.ErrorSearchingTargetForDuplicateMailNickNameAliasFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & _
                    My.Resources.Strings.stError _
                    & ex.ToString
                    LogEvent(tmpStr, _Options.LogInfo, , True)
                    Return New iBase.Status(iBase.ErrStatus.Failed, tmpStr, "")
                End Try
            End If

            'Make sure if the target object is an mail enabled user, and the source object is an mail enabled contact, we bypass the known issue where
            'object type is a factor in 
            Dim ByPassSamFind As Boolean = False
            ' A contact source provisioned as a mail-enabled user may carry no sAMAccountName.
            ' This flag forces the sAMAccountName search to run anyway, and passes the bypass to
            ' DoCheckForDupeSamAccountName.
            If _Options.SourceFilter.SearchType = iBase.FilterSearchType.MailEnabledContact And _TargetObjectTypeToCreate = iBase.ObjectType.MailEnabledUser Then ByPassSamFind = True
            If TargetSearchString = String.Empty Then
                If _BaseDirObject.Properties.Contains(My.Resources.Strings.SamAccountName) OrElse ByPassSamFind Then

                    Try
                        Dim tmpTargetObjectDn As String = String.Empty
                        If DoCheckForDupeSamAccountName(_BaseDirObject, _TargetGC, _Options, tmpTargetObjectDn, ByPassSamFind) Then
                            TargetSearchString = My.Resources.Strings.DuplicateObjectFoundMatchingSamAccountNameFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & _
                           My.Resources.Strings.DuplicateObject & tmpTargetObjectDn
                            LogEvent(TargetSearchString, _Options.LogInfo)
                            If _Options.FailObjectifTargetExists AndAlso Not _Options.TreatMatchingObjectsAsMatch Then
                                LogEvent(My.Resources.Strings.JobOptionsDoNotAllowContinueWhenPossibleDuplicateObjects, _Options.LogInfo)
                                Return New iBase.Status(iBase.ErrStatus.FailedDupeCheck, TargetSearchString, tmpTargetObjectDn)
                            ElseIf Not _Options.FailObjectifTargetExists AndAlso _Options.TreatMatchingObjectsAsMatch Then


                                _TargetDirObject = LDAP.Common.GetAdObject(tmpTargetObjectDn,
                                                                         _TargetDirectory.Domain, _TargetDirectory.Username, _TargetDirectory.Password,
                                                                         False, False, Nothing)

                                If Not _TargetDirObject Is Nothing AndAlso _BaseDirObject.SchemaClassName = _TargetDirObject.SchemaClassName Then
                                    LogEvent(My.Resources.Strings.UsingPossibleDuplicateObject, _Options.LogInfo)

                                Else
                                    LogEvent(My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, _Options.LogInfo)
                                    Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, "")
                                End If
                                If Not _TargetDirObject Is Nothing Then
                                    tmpTargetObjectDn = String.Empty
                                    GoTo TargetNotMatchingSkipRest
                                End If

                            Else
                                LogEvent(My.Resources.Strings.JobOptionsAllowContinueWhenPossibleDuplicateObjects, _Options.LogInfo)
                                GoTo TargetNotMatchingSkipRest
                            End If
                        Else
                            LogEvent(My.Resources.Strings.NoDuplicateObjectFoundMatchingSamAccountNameFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), _Options.LogInfo)

                        End If
                    Catch ex As Exception

                        Dim tmpStr As String = My.Resources.Strings.ErrorSearchingTargetForDuplicateSamAccountNameForSource & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & _
                        My.Resources.Strings.stError & ex.ToString
                        LogEvent(tmpStr, _Options.LogInfo, , True)
                        Return New iBase.Status(iBase.ErrStatus.Failed, tmpStr, "")
                    End Try
                End If
            End If

            If TargetSearchString = String.Empty Then

                Try
                    LogEvent(My.Resources.Strings.StartingSearchInTargetForDuplicateProxyAddressesFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), _Options.LogInfo)
                    Dim tmpTargetObjectDn As String = String.Empty
                    ' The last of the three searches, reached only if both earlier ones found
                    ' nothing. The same option rules decide between failing, matching and
                    ' continuing.
                    If DoCheckForDupeProxyAddresses(_BaseDirObject, _TargetGC, tmpTargetObjectDn, False, "") Then
                        TargetSearchString = My.Resources.Strings.DuplicateObjectFoundMatchingProxyAddressesFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & _
                      My.Resources.Strings.DuplicateObject & tmpTargetObjectDn
                        LogEvent(TargetSearchString, _Options.LogInfo)
                        If _Options.FailObjectifTargetExists AndAlso Not _Options.TreatMatchingObjectsAsMatch Then
                            LogEvent(My.Resources.Strings.JobOptionsDoNotAllowContinueWhenPossibleDuplicateObjects, _Options.LogInfo)
                            Return New iBase.Status(iBase.ErrStatus.FailedDupeCheck, TargetSearchString, tmpTargetObjectDn)
                        ElseIf Not _Options.FailObjectifTargetExists AndAlso _Options.TreatMatchingObjectsAsMatch Then


                            _TargetDirObject = LDAP.Common.GetAdObject(tmpTargetObjectDn,
                                                                     _TargetDirectory.Domain, _TargetDirectory.Username, _TargetDirectory.Password,
                                                                     False, False, Nothing)

                            If Not _TargetDirObject Is Nothing AndAlso _BaseDirObject.SchemaClassName = _TargetDirObject.SchemaClassName Then
                                LogEvent(My.Resources.Strings.UsingPossibleDuplicateObject, _Options.LogInfo)

                            Else
                                LogEvent(My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, _Options.LogInfo)
                                Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.UsingPossibleDuplicateObjectsAsMatchForSourceObject, "")
                            End If
                            If Not _TargetDirObject Is Nothing Then
                                tmpTargetObjectDn = String.Empty
                                GoTo TargetNotMatchingSkipRest
                            End If

                        Else
                            LogEvent(My.Resources.Strings.JobOptionsAllowContinueWhenPossibleDuplicateObjects, _Options.LogInfo)
                            GoTo TargetNotMatchingSkipRest
                        End If
                    Else
                        LogEvent(My.Resources.Strings.NoDuplicateObjectFoundMatchingProxyAddressesFor & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr), _Options.LogInfo)

                    End If
                Catch ex As Exception

                    Dim tmpStr As String = My.Resources.Strings.ErrorSearchingTargetForDuplicateProxyAddressesForSource & LDAP.Common.GetStringProp(_BaseDirObject, My.Resources.Strings.DistinguishedName, vbCr) & _
                    My.Resources.Strings.stError & ex.ToString
                    LogEvent(tmpStr, _Options.LogInfo, , True)
                    Return New iBase.Status(iBase.ErrStatus.Failed, tmpStr, "")
                End Try
            End If


            ''############################ THIS IS WHERE THE OBJECT DOES NOT EXIST AND NEEDS TO BE PROVISIONED/CREATED
        End If
TargetNotMatchingSkipRest:
        ' With no target, DoCreateObject creates one, receiving the target organisation's Ellerix
        ' DC or Nothing when no organisation is set. This call then ends, returning the creation
        ' status when MailEnableTargetObject is set and Provisioned otherwise. Enabling and the
        ' attribute copy wait for a later call that finds the new object linked.
        If _TargetDirObject Is Nothing Then
            tmpStatus = DoCreateObject(If(_TargetExchangeOrg Is Nothing, Nothing, _TargetExchangeOrg.EllerixDC), CreateTargetObject, MailEnableTargetObject, _Options, _TargetDirectory, _BaseDirObject, _TargetObjectTypeToCreate, _LinkAttribute, _UseLinkAttribute, _TargetDirObject)
            If MailEnableTargetObject Then
                Return tmpStatus

            Else
                Return New iBase.Status(iBase.ErrStatus.Provisioned, "", "")
            End If
        Else
            ' For a target linked by GUID or link attribute, the second pass always enables it.
            ' Otherwise an unsupported class stops the run, and only a target IsObjectPlainOrNew
            ' accepts is enabled. An already Exchange-enabled target is just synchronised.
            If LinkTargetObject Then
                If NewObjectPassTwo Then
                    CreateTargetObject = True
                Else
                    Dim ClassNotSupportedFound As Boolean
                    tmpStatus = DoCheckObjectClass(ClassNotSupportedFound, _Options, _TargetDirObject)
                    If ClassNotSupportedFound Then Return tmpStatus

                    CreateTargetObject = IsObjectPlainOrNew(_TargetDirObject)
                    If CreateTargetObject Then LogEvent("The target object that was matched by GUID is not 'Exchange enabled' and will be enabled based on the settings of this agreement.", _Options.LogInfo, , , ConsoleColor.Yellow)
                End If
            Else
                ' For a target matched through a duplicate search, the class is checked and then
                ' the source GUID string is written to the link attribute. The attribute name is
                ' CustomLinkAttribute for Custom, otherwise the enum member's name. This branch
                ' reads Options.LinkAttribute, not the constructor's LinkAttribute argument.
                Dim ClassNotSupportedFound As Boolean
                tmpStatus = DoCheckObjectClass(ClassNotSupportedFound, _Options, _TargetDirObject)
                If ClassNotSupportedFound Then Return tmpStatus
                Try
                    LDAP.Common.SetProp(_TargetDirObject, IIf(Options.LinkAttribute = iBase.LinkAttrib.Custom, Options.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), Options.LinkAttribute)), _BaseDirObject.Guid.ToString, True)

                    LogEvent("Setting the link attribute " & IIf(Options.LinkAttribute = iBase.LinkAttrib.Custom, Options.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), Options.LinkAttribute)) & " to the source users GUID " & _BaseDirObject.Guid.ToString, _Options.LogInfo)
                Catch ex As Exception
                    LogEvent("Error setting the link attribute on the target object. Error: " & ex.ToString, _Options.LogInfo, , True)
                    Return New iBase.Status(iBase.ErrStatus.Failed, "Error setting the link attribute on the target object. Error: " & ex.ToString, "")
                End Try
                CreateTargetObject = IsObjectPlainOrNew(_TargetDirObject)
                If CreateTargetObject Then
                    LogEvent("The target object is not 'Exchange enabled' and will be enabled based on the settings of this agreement.", _Options.LogInfo, , , ConsoleColor.Yellow)
                Else
                    LogEvent("The target object is already 'Exchange enabled' and therefore will be only linked with the source, however, it cannot be mail-enabled based on this agreements setting. If you want this object to be provisioned based on this agreements setting you will need to remove all mail attributes and run the agreement again. Note: It will, however, have its properties synched from source to target.", _Options.LogInfo, , , ConsoleColor.Yellow)

                End If
            End If


            ' Enabling first computes the alias and the external address; the address helper can
            ' end the run through ShouldReturn. For any version string other than "2000" or
            ' "2003", a mailbox store is chosen and DoTargetEnableObject performs the enabling.
            ' The 2000 and 2003 versions are mail-enabled directly below.
            If CreateTargetObject Then
                DoGetMailNickName(MailNickName, _BaseDirObject, _Options, _TargetGC)
                tmpStatus = DoCalculateExternalMailaddress(ExternalMailAddress, ShouldReturn)
                If ShouldReturn Then Return tmpStatus
                If Not _TargetExchangeOrg.ExchangeVersionString(False) = "2000" AndAlso Not _TargetExchangeOrg.ExchangeVersionString(False) = "2003" Then
                    ' For target types that are not mailbox-enabled, this returns at once with
                    ' TargetDB left Nothing and ShouldReturn False, so DoTargetEnableObject runs
                    ' without a database.
                    tmpStatus = DoTargetMailboxStoreAssignment(TargetDB, ShouldReturn)
                    If ShouldReturn Then Return tmpStatus

                    LogEvent("Starting call to enable object in target forest..", _Options.LogInfo)
                    tmpStatus = DoTargetEnableObject(powerShellReturnObject,
                                              MailNickName,
                                              ExternalMailAddress,
                                              TargetDB,
                                              ADUserPassword,
                                              ShouldReturn, _TargetDirObject, _TargetExchangeOrg, _Options, BaseDirObject, _SourceDirectory)
                    If ShouldReturn Then Return tmpStatus
                    LogEvent("Completed call to enable object in target forest..", _Options.LogInfo)
                End If
                'Add handler to mail enabel 2000/2003 object as mailbox enables are not supported in 2003 and lower.
                If _TargetExchangeOrg.ExchangeVersionString(False) = "2000" OrElse _TargetExchangeOrg.ExchangeVersionString(False) = "2003" Then

                    ''Make code forward compatible with Exchange 2007 and UP
                    If _Options.TargetObjectType = iBase.ObjectType.MailEnabledUser Then
                        ' For 2000 and 2003 organisations only mail-enabled users and contacts are
                        ' handled. Any other target object type fails the object. An enabling
                        ' exception is returned as a Failed status carrying its full text.
                        Dim exU As New Ellerix.Migration.Staging.Ex2000and2003Mgmt

                        Try
                            LogEvent("Starting to Mail enable the target object.", _Options.LogInfo)
                            exU.MailEnableExistingPre2007User(_TargetDirObject, MailNickName, ExternalMailAddress)
                            LogEvent("The target object is now Mail enabled, and will be fully provisioned once the Recipient Update Service (RUS) has run.", _Options.LogInfo)
                        Catch ex As Exception
                            Return New iBase.Status(iBase.ErrStatus.Failed, ex.ToString, "")
                        End Try
                    ElseIf _Options.TargetObjectType = iBase.ObjectType.MailEnabledContact Then
                        Dim exC As New Ellerix.Migration.Staging.Ex2000and2003Mgmt
                        Try
                            LogEvent("Starting to Mail enable the target object.", _Options.LogInfo)
                            exC.MailEnableExistingPre2007Contact(_TargetDirObject, MailNickName, ExternalMailAddress)
                            LogEvent("The target object is now Mail enabled, and will be fully provisioned once the Recipient Update Service (RUS) has run.", _Options.LogInfo)
                        Catch ex As Exception
                            Return New iBase.Status(iBase.ErrStatus.Failed, ex.ToString, "")
                        End Try
                    Else
                        Return New iBase.Status(iBase.ErrStatus.Failed, "This version only supports Mail-enabled users at this time so this object will be skipped", "")
                    End If

                End If
                ' Writes the source GUID into a custom link attribute again after enabling. It
                ' runs only for Custom, so the IIf always picks CustomLinkAttribute here.
                If Options.LinkAttribute = iBase.LinkAttrib.Custom AndAlso Not _TargetDirObject Is Nothing Then LDAP.Common.SetProp(_TargetDirObject, IIf(Options.LinkAttribute = iBase.LinkAttrib.Custom, Options.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), Options.LinkAttribute)), _BaseDirObject.Guid.ToString, True)

                ' With coexistence on, DoSetExternalAddress also adds the GUID-based external
                ' address to the source object's proxyAddresses.
                If _Options.EnableCoExistance AndAlso Not ExternalMailAddress = String.Empty Then
                    DoSetExternalAddress(ExternalMailAddress)
                End If

            End If
        End If

        ' Runs on every path that reaches this point, including already-enabled targets.
        ' StartCoExistence is still False here, and powerShellReturnObject is Nothing unless
        ' DoTargetEnableObject ran.
        DoAddx500FromTargetToSource(StartCoExistence, powerShellReturnObject, _Options, _TargetDirObject, _BaseDirObject, _UseLinkAttribute, _LinkAttribute)


        If Not _TargetDirObject Is Nothing AndAlso Not _BaseDirObject Is Nothing Then

            ' The attribute copy runs only when both entries are held. A ShouldReturn from the
            ' copy ends the run with its status.
            tmpStatus = DoSourceToTargetPropertyCopy(ShouldReturn, _Options, _BaseDirObject, _TargetDirObject, _PropsCollection)
            If ShouldReturn Then Return tmpStatus

        End If
        ' With recipient policies off, the constant policy value is removed from
        ' msExchPoliciesIncluded and kept in msExchPoliciesExcluded. For example, Included {G, P}
        ' with Excluded {} becomes Included {P} and Excluded {G}. A second run adds nothing more,
        ' because G is already in Excluded.
        If _Options.UseRecipientPolicys = False Then
            Dim ERPDNs As New List(Of String)(LDAP.Common.GetStringArray(_TargetDirObject, "msExchPoliciesIncluded"))
            ' List.Remove inside For Each is safe only because Exit For follows at once; advancing
            ' the enumerator after the list changed would throw InvalidOperationException. Only
            ' the first match is removed, and the attribute is written only when a match exists.
            For Each strERPDN As String In ERPDNs
                If strERPDN.Equals(LDAP.Const_MsExchangePoliciesExcludedGUID, StringComparison.OrdinalIgnoreCase) Then
                    ERPDNs.Remove(strERPDN)
                    LDAP.Common.SetProp(_TargetDirObject, "msExchPoliciesIncluded", ERPDNs.ToArray, True)
                    Exit For
                End If
            Next
            ' The excluded list is written back every time, even when it already held the value
            ' and nothing changed.
            ERPDNs = New List(Of String)(LDAP.Common.GetStringArray(_TargetDirObject, "msExchPoliciesExcluded"))
            Dim SetMail As Boolean = True
            For Each strERPDN As String In ERPDNs
                If strERPDN.Equals(LDAP.Const_MsExchangePoliciesExcludedGUID, StringComparison.OrdinalIgnoreCase) Then
                    SetMail = False
                    Exit For
                End If
            Next
            If SetMail Then ERPDNs.Add(LDAP.Const_MsExchangePoliciesExcludedGUID)
            LDAP.Common.SetProp(_TargetDirObject, "msExchPoliciesExcluded", ERPDNs.ToArray, True)
        End If


        ' Address migration, the manager copy and the data-table update run in this order, all
        ' after the attribute copy.
        DoEmailAddressMig(powerShellReturnObject, _BaseDirObject, _TargetDirObject, _Options)

        DoManager()

        UpdateUserDataTable(_BaseDirObject, _TargetDirObject, _UserDataTable, _Options)

        ' The post-script runs only when a target is held and a script is configured and enabled.
        ' Its errors are logged and do not change the Completed status.
        If Not _TargetDirObject Is Nothing AndAlso _Options.PostScript IsNot Nothing AndAlso _Options.PostScript.RunScript Then
            Try
                LogEvent("Attempting to Start Post-script for object " & LDAP.Common.GetStringProp(_TargetDirObject, "distinguishedName", vbCr), _Options.LogInfo, , , ConsoleColor.Yellow)
                RunScript(New ScriptDirectoryObejcts(_BaseDirObject, _TargetDirObject), _Options, ScriptMode.PostScript)
                LogEvent("Completed Post-script for object " & LDAP.Common.GetStringProp(_TargetDirObject, "distinguishedName", vbCr), _Options.LogInfo, , , ConsoleColor.Yellow)
            Catch ex As Exception
                LogEvent("Error running Post-Script for object " & LDAP.Common.GetStringProp(_TargetDirObject, "distinguishedName", vbCr) & ". The error was:" & ex.ToString, _Options.LogInfo, , True)
            End Try
        End If


        ' Completed carries the target DN in its third field, or an empty string when no target
        ' entry is held.
        If Not _TargetDirObject Is Nothing Then
            Return New iBase.Status(iBase.ErrStatus.Completed, "", LDAP.Common.GetStringProp(_TargetDirObject, "distinguishedName", vbCr))
        Else
            Return New iBase.Status(iBase.ErrStatus.Completed, "", "")
        End If

    End Function

    ''' <summary>
    ''' Adds the external address to the source proxyAddresses as a non-primary entry unless it is
    ''' already present. The presence test is a case-insensitive StartsWith on the prefix plus the
    ''' address, so a longer entry that begins the same way also counts. Only an array result from
    ''' GetProp is scanned; any other value leaves AddExtAddress True.
    ''' </summary>
    Private Sub DoSetExternalAddress(ByVal ExtMailAddress As String)
        LogEvent(My.Resources.Strings.CheckingIfCoExistenceSmtpAddress & ExtMailAddress & My.Resources.Strings.IsAMemberOfSourceObjectsProxyaddressesCollection, _Options.LogInfo)
        Dim AddExtAddress As Boolean = True
        'Definition of property value to include data of proxyaddresses property
        Dim objValue As Object
        'Retrieve value of specified property
        objValue = LDAP.Common.GetProp(_BaseDirObject, My.Resources.Strings.ProxyAddresses, True)
        'Check if value is an array with existing elements
        If TypeOf objValue Is System.Array Then
            'At least one element exists so loop through them and check if one of these address is already of type SMTP and uses the namespace defined for this coexistence agreement
            Dim element As Object
            For Each element In objValue
                If CStr(element).StartsWith(My.Resources.Strings.Smtp & ExtMailAddress, StringComparison.InvariantCultureIgnoreCase) Then

                    AddExtAddress = False
                End If
            Next
        End If
        If AddExtAddress Then
            'External address of type SMTP isn't present, add it and make sure it isn't set as the default address
            objValue = EmailAddressCollectionToString(_BaseDirObject)
            If TypeOf objValue Is String Then
                If objValue.ToString.Contains(vbCrLf & vbCrLf) Then
                    objValue = objValue.ToString.Split(vbCrLf.ToCharArray, System.StringSplitOptions.RemoveEmptyEntries)
                    Dim tmpPxyAddresses As New List(Of String)
                    tmpPxyAddresses.AddRange(objValue)
                    tmpPxyAddresses.Add(My.Resources.Strings.Smtp & ExtMailAddress)
                    Try
                        LogEvent(My.Resources.Strings.AddingCoExistenceSmtpAddress & ExtMailAddress & My.Resources.Strings.ToSourceObjectsProxyaddressesCollectionAsASecondary, _Options.LogInfo)
                        ' Refreshes the cache so the clear acts on current values. It commits the
                        ' clear, then adds the full list including the new address and commits
                        ' again; both writes go to the source directory.
                        _BaseDirObject.RefreshCache()
                        _BaseDirObject.Properties(My.Resources.Strings.ProxyAddresses).Clear()
                        _BaseDirObject.CommitChanges()
                        _BaseDirObject.Properties(My.Resources.Strings.ProxyAddresses).AddRange(tmpPxyAddresses.ToArray)
                        _BaseDirObject.CommitChanges()
                    Catch ex As Exception
                        ' If the clear was committed but the add failed, the attribute now reads
                        ' empty. In that case the original addresses, without the new one, are
                        ' written back. Errors during this restore are swallowed.
                        LogEvent(My.Resources.Strings.ErrorAddingCoExistenceSmtpAddress & ExtMailAddress & My.Resources.Strings.ToSourceObjectsProxyaddressesCollectionError & ex.ToString, _Options.LogInfo)
                        Try
                            _BaseDirObject.RefreshCache()
                            If _BaseDirObject.Properties(My.Resources.Strings.ProxyAddresses).Count = 0 Then
                                tmpPxyAddresses.Remove(My.Resources.Strings.Smtp & ExtMailAddress)
                                _BaseDirObject.Properties(My.Resources.Strings.ProxyAddresses).AddRange(tmpPxyAddresses.ToArray)
                                _BaseDirObject.CommitChanges()
                            End If
                        Catch ex2 As Exception
                        End Try
                    End Try
                End If
            End If
        Else
            LogEvent(My.Resources.Strings.CoExistenceSmtpAddress & ExtMailAddress & My.Resources.Strings.IsAMemberOfSourceObjectsProxyaddressesCollectionSkipping, _Options.LogInfo)
        End If
    End Sub

    ''' <summary>
    ''' Picks the Exchange database, but only for mailbox target types; other types return None with
    ''' shouldReturn False and TargetDB untouched. With the override option, the first store whose
    ''' Name equals OverrideMailstoreAssignment wins. Otherwise the first store found in server,
    ''' storage group and store order is used. Finding nothing sets shouldReturn and returns Failed.
    ''' </summary>
    Private Function DoTargetMailboxStoreAssignment(ByRef TargetDB As EXStore, ByRef shouldReturn As Boolean) As iBase.Status
        shouldReturn = False
        If _Options.TargetObjectType = iBase.ObjectType.MailboxEnabledUser OrElse _Options.TargetObjectType = iBase.ObjectType.MailboxEnabledUserLinked Then

            If _Options.OverrideDefaultMailstoreAssignment Then
                For Each tmpServer As EXServerInfo In _TargetExchangeOrg.ExchangeServers
                    If Not tmpServer.StorageGroups Is Nothing Then
                        For Each tmpSg As EXStorageGroup In tmpServer.StorageGroups
                            If Not tmpSg.MailStores Is Nothing Then
                                For Each tmpMailSTore As EXStore In tmpSg.MailStores
                                    ' Exit For leaves only the store loop. The TargetDB checks
                                    ' after the storage group and server loops carry the exit
                                    ' outward.
                                    If tmpMailSTore.Name = _Options.OverrideMailstoreAssignment Then
                                        TargetDB = tmpMailSTore
                                        Exit For
                                    End If
                                Next
                            End If
                            If Not TargetDB Is Nothing Then Exit For
                        Next
                    End If
                    If Not TargetDB Is Nothing Then Exit For
                Next
            Else
                For Each tmpServer As EXServerInfo In _TargetExchangeOrg.ExchangeServers
                    If Not tmpServer.StorageGroups Is Nothing Then
                        For Each tmpSg As EXStorageGroup In tmpServer.StorageGroups
                            If Not tmpSg.MailStores Is Nothing Then
                                ' Takes the first store and exits at once, so the first storage
                                ' group that has stores ends the search. Servers or groups whose
                                ' collections are Nothing are skipped.
                                For Each tmpMailSTore As EXStore In tmpSg.MailStores
                                    TargetDB = tmpMailSTore
                                    Exit For
                                Next
                            End If
                            If Not TargetDB Is Nothing Then Exit For
                        Next
                    End If
                    If Not TargetDB Is Nothing Then Exit For
                Next

            End If
            ' Reached both when the override name matches no store and when the organisation lists
            ' no stores at all.
            If TargetDB Is Nothing Then
                LogEvent(My.Resources.Strings.TheUserSpecifiedExchangeDatabaseToCreateMailboxesOn, _Options.LogInfo)
                shouldReturn = True
                Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.TheUserSpecifiedExchangeDatabaseToCreateMailboxesOn, "")
            End If
        End If
        Return New iBase.Status(iBase.ErrStatus.None, "", "")
    End Function

    ''' <summary>
    ''' Builds the external address used when enabling. With coexistence on, an empty
    ''' CoExistanceSMTPNameSpace returns CompletedWithErrors with shouldReturn set. Otherwise the
    ''' namespace is appended directly to the source GUID string with no '@' inserted, so one
    ''' appears only if the namespace text carries it.
    ''' </summary>
    Private Function DoCalculateExternalMailaddress(ByRef ExtMailAddress As String, ByRef shouldReturn As Boolean) As iBase.Status
        shouldReturn = False
        If _Options.EnableCoExistance Then
            If _Options.CoExistanceSMTPNameSpace = String.Empty Then
                LogEvent(My.Resources.Strings.TheSMTPNamespaceIsNotValidPleaseRunTheSetupWizardAgain, _Options.LogInfo)
                shouldReturn = True
                Return New iBase.Status(iBase.ErrStatus.CompletedWithErrors, My.Resources.Strings.TheSMTPNamespaceIsNotValidPleaseRunTheSetupWizardAgain, "")

            End If
            ' Example: GUID 0f8fad5b-d9cb-469f-a165-70867728950e with namespace text N yields
            ' "0f8fad5b-d9cb-469f-a165-70867728950eN".
            ExtMailAddress = (_BaseDirObject.Guid.ToString & _Options.CoExistanceSMTPNameSpace)
        ElseIf _Options.EnableCoExistance = False AndAlso _Options.TargetObjectType = iBase.ObjectType.MailEnabledUser OrElse _Options.TargetObjectType = iBase.ObjectType.MailEnabledContact Then

            ' Reached only with coexistence off, so the AndAlso/OrElse precedence in the condition
            ' does not change the outcome. The branch runs for MailEnabledUser and
            ' MailEnabledContact targets; other types leave ExtMailAddress as passed in.
            Try

                ' The resource text is used as a regular expression and every match is removed,
                ' not only a leading prefix. If the lookup throws or finds no primary SMTP
                ' address, the object fails and shouldReturn is set.
                ExtMailAddress = Regex.Replace(LDAP.Common.GetPrimarySMTPFromProxyAddresses(_BaseDirObject, False), My.Resources.Strings.Smtp, String.Empty, RegexOptions.IgnoreCase)

            Catch ex As Exception
            End Try
            ' A swallowed exception leaves the ByRef value as the caller passed it. The test
            ' therefore relies on DoWork passing in an empty string.
            If ExtMailAddress = String.Empty Then
                LogEvent(My.Resources.Strings.CouldNotGetThePrimarySMTPAddressFromTheSourceObject, _Options.LogInfo)
                shouldReturn = True
                Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.CouldNotGetThePrimarySMTPAddressFromTheSourceObject, "")
            End If


        End If
        ' None tells the caller to proceed; whether DoWork stops is decided only by shouldReturn.
        Return New iBase.Status(iBase.ErrStatus.None, "", "")
    End Function
End Class
