' Runs the steps a migration job performs against a target directory object. It works out the
' prefixed or suffixed sAMAccountName and cn for a new target object, checks that a matched object
' has a suitable schema class, creates the object in the target container and deletes it again. It
' also mail-enables the object through the target Exchange PowerShell wrapper and picks a mail
' alias. DoCreateObject names the new object with DoGetPrePostSamAccountName and DoGetPerPostRDN
' before handing off to DoBuildSynchTarget. The Do functions that return iBase.Status also set a
' ByRef shouldReturn flag that callers use to stop the current object.
Imports System.DirectoryServices


Partial Public Class Logic
    ''' <summary>
    ''' Returns the source sAMAccountName, or an empty string when the source has none; GroupMode
    ''' picks the GroupOptions or UserOptions set. Prefix and suffix are added only when a rename
    ''' flag is on and PrePostSamAccountNameAttribute is also True. Both strings are concatenated
    ''' whichever rename flag is set, so with Prefix "T_", Suffix "" and "jdoe" the result is
    ''' "T_jdoe".
    ''' </summary>
    Shared Function DoGetPrePostSamAccountName(ByVal Options As options, ByVal _BaseDirObject As DirectoryEntry, ByVal GroupMode As Boolean) As String
        If _BaseDirObject.Properties.Contains("SamAccountName") = False Then Return String.Empty
        If GroupMode = True Then
            If Options.GroupOptions.RenamewithPrefix = True OrElse Options.GroupOptions.RenameWithSuffix = True Then
                If Options.GroupOptions.PrePostSamAccountNameAttribute = True Then
                    ' Prefix and Suffix are both applied here even if only one of RenamewithPrefix
                    ' or RenameWithSuffix is True, so an unused one must be empty.
                    Return Options.GroupOptions.Prefix & LDAP.Common.GetProp(_BaseDirObject, "SamAccountName", False).ToString & Options.GroupOptions.Suffix
                Else
                    Return LDAP.Common.GetProp(_BaseDirObject, "SamAccountName", False).ToString
                End If
            Else
                Return LDAP.Common.GetProp(_BaseDirObject, "SamAccountName", False).ToString
            End If
        Else
            ' User branch mirrors the group branch above, reading the same three switches from
            ' UserOptions instead.
            If Options.UserOptions.RenamewithPrefix = True OrElse Options.UserOptions.RenameWithSuffix = True Then
                If Options.UserOptions.PrePostSamAccountNameAttribute = True Then
                    Return Options.UserOptions.Prefix & LDAP.Common.GetProp(_BaseDirObject, "SamAccountName", False).ToString & Options.UserOptions.Suffix
                Else
                    Return LDAP.Common.GetProp(_BaseDirObject, "SamAccountName", False).ToString
                End If
            Else
                Return LDAP.Common.GetProp(_BaseDirObject, "SamAccountName", False).ToString
            End If
        End If


    End Function

    ''' <summary>
    ''' Rejects a matched target object whose schema class does not fit the agreement's target type:
    ''' user-type agreements need a class containing "user", contact agreements need one containing
    ''' "contact". Office 365 based targets and every other TargetObjectType pass with
    ''' ErrStatus.None. TargetDirObject is typed Object, so SchemaClassName is resolved late-bound
    ''' at run time.
    ''' </summary>
    Shared Function DoCheckObjectClass(ByRef shouldReturn As Boolean, ByVal Options As options, ByVal TargetDirObject As Object) As iBase.Status
        shouldReturn = False 'not returning outside
        Select Case Options.TargetObjectType
            Case iBase.ObjectType.MailboxEnabledUser, iBase.ObjectType.MailEnabledUser, iBase.ObjectType.MailboxEnabledUserLinked
                ' String.Contains is an ordinal, case-sensitive substring test, so any class name
                ' that contains "user" is accepted.
                If Options.IsOffice365BasedTarget = False AndAlso TargetDirObject.SchemaClassName.Contains("user") = False Then
                    Dim m As String = ("Matching object " & LDAP.Common.GetStringProp(TargetDirObject, My.Resources.Strings.DistinguishedName, vbCr) _
                        & " is of a class " & TargetDirObject.SchemaClassName & ". This is not the correct type to allow " _
                        & "the agreement to match with this object.")
                    LogEvent(m, Options.LogInfo, False, True, ConsoleColor.Green)
                    'if we have a matched object, but in the incorrect class (for example a contact in a mail enabled user agreement, stop and report it)
                    shouldReturn = True
                    ' A class mismatch sets shouldReturn and returns Failed with the same text
                    ' that was logged.
                    Return New iBase.Status(iBase.ErrStatus.Failed, m, "")
                End If
            Case iBase.ObjectType.MailEnabledContact
                If Options.IsOffice365BasedTarget = False AndAlso TargetDirObject.SchemaClassName.Contains("contact") = False Then
                    Dim m As String = ("Matching object " & LDAP.Common.GetStringProp(TargetDirObject, My.Resources.Strings.DistinguishedName, vbCr) _
                        & " is of a class " & TargetDirObject.SchemaClassName & ". This is not the correct type to allow " _
                        & "the agreement to match with this object.")
                    LogEvent(m, Options.LogInfo, False, True, ConsoleColor.Green)
                    'if we have a matched object, but in the incorrect class (for example a contact in a mail enabled user agreement, stop and report it)
                    shouldReturn = True
                    Return New iBase.Status(iBase.ErrStatus.Failed, m, "")
                End If
        End Select
        ' Reached for a matching class, for an Office 365 target, or for any object type not
        ' listed in the Select.
        Return New iBase.Status(iBase.ErrStatus.None, "", "")
    End Function

    ''' <summary>
    ''' Returns the source cn to use as the new object's RDN, or an empty string when the source has
    ''' no cn. Unlike the sAMAccountName variant, there is no PrePostSamAccountNameAttribute gate:
    ''' the prefix and suffix are added whenever either rename flag is set. With Suffix " (old)" and
    ''' cn "John Doe" the result is "John Doe (old)".
    ''' </summary>
    Shared Function DoGetPerPostRDN(ByVal Options As options, ByVal _BaseDirObject As DirectoryEntry, ByVal GroupMode As Boolean) As String
        If _BaseDirObject.Properties.Contains("cn") = False Then Return String.Empty
        If GroupMode = True Then
            If Options.GroupOptions.RenamewithPrefix = True OrElse Options.GroupOptions.RenameWithSuffix = True Then
                Return Options.GroupOptions.Prefix & LDAP.Common.GetProp(_BaseDirObject, "cn", False).ToString & Options.GroupOptions.Suffix
            Else
                Return LDAP.Common.GetProp(_BaseDirObject, "cn", False).ToString
            End If
        Else
            If Options.UserOptions.RenamewithPrefix = True OrElse Options.UserOptions.RenameWithSuffix = True Then
                Return Options.UserOptions.Prefix & LDAP.Common.GetProp(_BaseDirObject, "cn", False).ToString & Options.UserOptions.Suffix
            Else
                Return LDAP.Common.GetProp(_BaseDirObject, "cn", False).ToString
            End If
        End If
    End Function

    ''' <summary>
    ''' Creates the target object for a source entry and hands the new entry back through the ByRef
    ''' TargetDirObject. It binds the agreement's target container, optionally rebuilds the source's
    ''' container path beneath it, chooses a naming value and calls DoBuildSynchTarget. ObjectIsNew
    ''' is set only when creation succeeds; every failure sets shouldReturn and returns Failed. The
    ''' container entry is closed and disposed on each path after a successful bind.
    ''' </summary>
    Shared Function DoCreateObject(ByVal TargetDC As EllerixDomainController, ByRef ObjectIsNew As Boolean, ByRef shouldReturn As Boolean, ByVal options As options, ByVal _TargetDirectory As NetCredential, ByVal _basedirobject As System.DirectoryServices.DirectoryEntry, ByVal TargetObjectTypeToCreate As iBase.ObjectType, ByVal LinkAttribute As iBase.LinkAttrib, ByVal UseLinkAttribute As Boolean, Optional ByRef TargetDirObject As DirectoryEntry = Nothing) As iBase.Status
        shouldReturn = False

        Dim targetContainer As DirectoryEntry = Nothing

        Try
            ' A bind that throws and a bind that returns Nothing are both reported as failures
            ' below, so creation never proceeds without a container.
            targetContainer = LDAP.Common.GetAdObject(options.TargetLocation, _TargetDirectory.Domain, _TargetDirectory.Username, _TargetDirectory.Password, False, False, Nothing)
        Catch ex As Exception

            LogEvent(My.Resources.Strings.CouldNotBindToTheTargetContainer & options.TargetLocation & My.Resources.Strings.ToCreateTheNewObjectTheErrorWas & ex.ToString, options.LogInfo, False, False, ConsoleColor.Green)
            shouldReturn = True
            Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.CouldNotBindToTheTargetContainer & options.TargetLocation & My.Resources.Strings.ToCreateTheNewObjectTheErrorWas & ex.ToString, "")
        End Try

        If targetContainer Is Nothing Then
            LogEvent(My.Resources.Strings.CouldNotBindToTheTargetContainer & options.TargetLocation & My.Resources.Strings.ToCreateTheNewObject, options.LogInfo, False, False, ConsoleColor.Green)
            shouldReturn = True
            Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.CouldNotBindToTheTargetContainer & options.TargetLocation & My.Resources.Strings.ToCreateTheNewObject, "")
        End If

        Try
            If TargetObjectTypeToCreate = iBase.ObjectType.MailEnabledGroup Then
                LogEvent("Creating new object in target for source group " & LDAP.Common.GetStringProp(_basedirobject, My.Resources.Strings.DistinguishedName, vbCr), options.LogInfo, False, False, ConsoleColor.Green)
            Else
                LogEvent(My.Resources.Strings.CreatingNewObjectInTargetForSourceUser & LDAP.Common.GetStringProp(_basedirobject, My.Resources.Strings.DistinguishedName, vbCr), options.LogInfo, False, False, ConsoleColor.Green)
            End If

            ' When enabled, the containers named in the source object's distinguishedName are
            ' recreated under the target container. If that fails, the error is logged and the
            ' agreement's root container is used instead.
            If options.PreserveSourceObjectContainerNames = True Then
                LogEvent("Attempting to build target container structure..", options.LogInfo, False, False, ConsoleColor.Green)
                Dim newPath As DirectoryEntry = Nothing
                Try
                    newPath = Common.MakeDirectoryStructure(targetContainer, Common.GetContainerDetailsFromDN(LDAP.Common.GetStringProp(_basedirobject, "distinguishedName", vbCr)))
                Catch ex As Exception
                    LogEvent("Error building target container structure. Defaulting to root container selected for this agreement. The error was: " & ex.Message.ToString, options.LogInfo, False, True, ConsoleColor.Green)
                End Try

                ' The original container is disposed only if MakeDirectoryStructure returned a
                ' different entry, so an entry that is still in use is never disposed.
                If newPath IsNot Nothing Then
                    If newPath IsNot targetContainer Then
                        targetContainer.Close()
                        targetContainer.Dispose()
                    End If
                    targetContainer = newPath
                End If
            End If


            ' The naming value falls back in order: the prefixed sAMAccountName, then the raw
            ' mailNickname with no prefix or suffix, then a random GUID fragment when neither
            ' exists.
            If _basedirobject.Properties.Contains(My.Resources.Strings.SamAccountName) = True Then
                Dim SamAccountName As String = DoGetPrePostSamAccountName(options, _basedirobject, options.IsGroupMode)
                Dim RDN As String = DoGetPerPostRDN(options, _basedirobject, options.IsGroupMode)
                ' The link attribute name passed on is CustomLinkAttribute when LinkAttribute is
                ' Custom, otherwise the enum member's own name; the source GUID travels with it as
                ' the value to link on.
                TargetDirObject = DoBuildSynchTarget(TargetDC, targetContainer, RDN, SamAccountName, TargetObjectTypeToCreate, _basedirobject.Guid.ToString, IIf(options.LinkAttribute = iBase.LinkAttrib.Custom, options.CustomLinkAttribute, System.Enum.GetName(GetType(iBase.LinkAttrib), options.LinkAttribute)), UseLinkAttribute, options, _basedirobject)
            ElseIf _basedirobject.Properties.Contains(My.Resources.Strings.MailNickName) = True Then
                Dim Mailnickname As String = LDAP.Common.GetStringProp(_basedirobject, My.Resources.Strings.MailNickName, vbCr)
                Dim RDN As String = DoGetPerPostRDN(options, _basedirobject, options.IsGroupMode)
                TargetDirObject = DoBuildSynchTarget(TargetDC, targetContainer, RDN, Mailnickname, TargetObjectTypeToCreate, _basedirobject.Guid.ToString, IIf(options.LinkAttribute = iBase.LinkAttrib.Custom, options.CustomLinkAttribute, System.Enum.GetName(GetType(iBase.LinkAttrib), options.LinkAttribute)), UseLinkAttribute, options, _basedirobject)
            Else
                'no samaccount or mailnickname in source, scribble something together for the initial create..
                Dim RDN As String = DoGetPerPostRDN(options, _basedirobject, options.IsGroupMode)
                ' Guid.ToString gives 36 characters in the default format, and the first
                ' MaxSamAccountName of them are kept; a length above 36 would throw and end in the
                ' Catch below.
                Dim SamAccountName As String = Guid.NewGuid.ToString.Substring(0, Common.MaxSamAccountName) 'samaccounts have a max length
                TargetDirObject = DoBuildSynchTarget(TargetDC, targetContainer, RDN, SamAccountName, TargetObjectTypeToCreate, _basedirobject.Guid.ToString, IIf(options.LinkAttribute = iBase.LinkAttrib.Custom, options.CustomLinkAttribute, System.Enum.GetName(GetType(iBase.LinkAttrib), options.LinkAttribute)), UseLinkAttribute, options, _basedirobject)
            End If

            ' The container is released only after DoBuildSynchTarget returns, because the new
            ' child is created through it.
            targetContainer.Close()
            targetContainer.Dispose()

            ' Set only once DoBuildSynchTarget has returned without throwing; on the Catch path it
            ' is left unchanged.
            ObjectIsNew = True

            LogEvent(My.Resources.Strings.NewObjectCreatedInTheTargetContainer & options.TargetLocation & My.Resources.Strings.ForSourceObject & LDAP.Common.GetStringProp(_basedirobject, My.Resources.Strings.DistinguishedName, vbCr), options.LogInfo, False, False, ConsoleColor.Green)
        Catch ex As Exception
            ' targetContainer is non-null here, because a Nothing bind returned earlier and it is
            ' replaced only by a non-null newPath.
            targetContainer.Close()
            targetContainer.Dispose()
            LogEvent(My.Resources.Strings.CouldNotCreateNewObjectInTheTargetContainer & options.TargetLocation & My.Resources.Strings.ForSourceObject & LDAP.Common.GetStringProp(_basedirobject, My.Resources.Strings.DistinguishedName, vbCr) & ". The error was: " & ex.ToString, options.LogInfo, False, True, ConsoleColor.Green)
            shouldReturn = True
            Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.CouldNotCreateNewObjectInTheTargetContainer & options.TargetLocation & My.Resources.Strings.ForSourceObject & LDAP.Common.GetStringProp(_basedirobject, My.Resources.Strings.DistinguishedName, vbCr) & ". The error was: " & ex.ToString, "")
        End Try

        Return New iBase.Status(iBase.ErrStatus.None, "", "")

    End Function

    ''' <summary>
    ''' Deletes the target object through its parent's Children collection and commits the change.
    ''' On success the ByRef entry is set to Nothing so the caller cannot keep using the deleted
    ''' object. A missing parent returns Failed. An exception still sets shouldReturn but returns
    ''' ErrStatus.None, with the error text in the status message.
    ''' </summary>
    Shared Function DoRemoveObjectOnTarget(ByRef shouldReturn As Boolean, ByVal _Basedirobject As DirectoryEntry, ByRef _TagretDirObject As DirectoryEntry, ByVal Options As options) As iBase.Status
        shouldReturn = False

        'in this function, we:
        'start by removing/deleting the target object.

        LogEvent(My.Resources.Strings.RemovingPreviouslyCreatedObjectPerJobOptionsTargetTo & _TagretDirObject.Path & My.Resources.Strings.MatchingSource & LDAP.Common.GetStringProp(_Basedirobject, My.Resources.Strings.DistinguishedName, vbCr), Options.LogInfo, False, False, ConsoleColor.Yellow)

        Dim _ParentDir As DirectoryEntry = Nothing
        Try
            ' Parent yields a separate DirectoryEntry, which this method closes and disposes on
            ' every path once obtained.
            _ParentDir = _TagretDirObject.Parent
            If _ParentDir IsNot Nothing Then

                _ParentDir.Children.Remove(_TagretDirObject)
                ' The removal is not written to the directory until CommitChanges runs on the
                ' parent.
                _ParentDir.CommitChanges()
                _ParentDir.Close()
                _ParentDir.Dispose()

                LogEvent(My.Resources.Strings.PreviouslyCreatedObjectRemovedPerJobOptionsForSource & LDAP.Common.GetStringProp(_Basedirobject, My.Resources.Strings.DistinguishedName, vbCr), Options.LogInfo, False, False, ConsoleColor.Yellow)

                _TagretDirObject = Nothing
            Else
                Dim onObjectError As String = My.Resources.Strings.CouldNotRemoveTargetObjectMatchingSource & LDAP.Common.GetStringProp(_Basedirobject, My.Resources.Strings.DistinguishedName, vbCr)
                LogEvent(onObjectError, Options.LogInfo, False, False, ConsoleColor.Green)
                shouldReturn = True
                Return New iBase.Status(iBase.ErrStatus.Failed, onObjectError, "")
            End If
        Catch ex As Exception
            If _ParentDir IsNot Nothing Then
                _ParentDir.Close()
                _ParentDir.Dispose()
            End If
            'if we had an original object, dont BAIL
            Dim onObjectError As String = My.Resources.Strings.ErrorRemovingPreviouslyCreatedObjectMatchingSource & LDAP.Common.GetStringProp(_Basedirobject, My.Resources.Strings.DistinguishedName, vbCr) & ". Error: " & ex.ToString
            LogEvent(onObjectError, Options.LogInfo, False, True, ConsoleColor.Green)

            shouldReturn = True
            ' The caller is told to stop, but the status is not marked Failed, so code that checks
            ' only ErrStatus treats the failed delete as non-fatal.
            Return New iBase.Status(iBase.ErrStatus.None, onObjectError, "")

        End Try

        Return New iBase.Status(iBase.ErrStatus.None, "", "")

    End Function

    ''' <summary>
    ''' Mail-enables an existing target AD object by dispatching on Options.TargetObjectType to the
    ''' matching Exchange PowerShell wrapper call. The result is returned through
    ''' PowerShellReturnObject. After each call a non-empty Err means failure: it is logged,
    ''' shouldReturn is set and Failed is returned. Mailbox types first clear the value-2 bit of
    ''' userAccountControl and, with coexistence on, then write targetAddress.
    ''' </summary>
    Public Shared Function DoTargetEnableObject(ByRef PowerShellReturnObject As Object, _
                                                ByVal Mailnickname As String, _
                                                ByVal ExtMailAddress As String, _
                                                ByVal TargetDB As EXStore, _
                                                ByVal Err As String, _
                                                ByRef shouldReturn As Boolean, _
                                                ByVal TargetDirObject As DirectoryEntry, _
                                                ByVal _TargetExchangeOrg As EXOrgInfo, _
                                                ByVal Options As options, _
                                                ByVal BaseDirObject As DirectoryEntry, _
                                                ByVal SourceDircetory As NetCredential) As iBase.Status
        shouldReturn = False
        ' new objects need to be mail enabled IF
        ' - they are writeable, and
        ' - mailboxEnableAllnew is chosen OR
        ' - mail-enabling for new writable objects is selected

        ' if the TARGET object is mail enabled, the  mailnickname and external email address wont be empty
        If Options.TargetObjectType = iBase.ObjectType.MailboxEnabledUser Then
            'For exisiting AD objects, we swtich their state with useraccountcontrol
            Dim UACvar = LDAP.Common.GetProp(TargetDirObject, My.Resources.Strings.Useraccountcontrol, False)
            'we scrag acttive anyway so we get a io pending context that supports the mailboxenable cmdlet, then we re-enable once mailboxed
            LDAP.Common.SetProp(TargetDirObject, My.Resources.Strings.Useraccountcontrol, UACvar And -3, True)
            ' By this point UACvar And -3 has cleared the value-2 bit of userAccountControl (514
            ' becomes 512) and written it back. The mailbox is then created on TargetDB.Name for
            ' the object's distinguishedName with Mailnickname as its alias.
            PowerShellReturnObject = _TargetExchangeOrg.ExchangePowerShell.MailboxEnableExistingADUser(LDAP.Common.GetProp(TargetDirObject, My.Resources.Strings.DistinguishedName, False).ToString, TargetDB.Name, Mailnickname, Err)
            If Err <> String.Empty Then
                LogEvent(My.Resources.Strings.ErrorTryingToCreateMailboxTheErrorWas & Err, Options.LogInfo, False, False, ConsoleColor.Green)
                shouldReturn = True
                Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.ErrorTryingToCreateMailboxTheErrorWas & Err, "")
            End If
            ' With coexistence on, targetAddress is set to the external address after the mailbox
            ' exists. If the write throws, RefreshCache reloads the entry's property cache so the
            ' rejected value does not linger in it.
            If Options.EnableCoExistance Then
                Try
                    'exisiting mail recipient object so we just set the Target Address, also, coexistance only really matters if we SOUCE the  exchange org
                    LDAP.Common.SetProp(TargetDirObject, My.Resources.Strings.TargetAddress, ExtMailAddress, True)
                Catch ex As Exception
                    TargetDirObject.RefreshCache()
                    Dim LogMessage = My.Resources.Strings.CouldNotSetTheTargetaddressOf & ExtMailAddress & My.Resources.Strings.ForTheTargetObjectErrorMessageIfAny & ex.ToString
                    LogEvent(LogMessage, Options.LogInfo, False, False, ConsoleColor.Green)
                    shouldReturn = True
                    Return New iBase.Status(iBase.ErrStatus.Failed, LogMessage, "")
                End Try
            End If

        ElseIf Options.TargetObjectType = iBase.ObjectType.MailboxEnabledUserLinked Then
            'For exisiting AD objects, we swtich their state with useraccountcontrol
            Dim UACvar = LDAP.Common.GetProp(TargetDirObject, My.Resources.Strings.Useraccountcontrol, False)
            ''because AD objects are disbaled by default unless STARTED with sm account, we scrag acttive anyway so we get a io pending context that supports the mailboxenable cmdlet, then we re-enable once mailboxed
            LDAP.Common.SetProp(TargetDirObject, My.Resources.Strings.Useraccountcontrol, UACvar And -3, True)
            ' A linked mailbox needs the trustee resolved from the source object. An empty result
            ' fails before any Exchange call, and the logged Err is usually still empty at that
            ' point.
            Dim sourceTrustee = GetTrusteFromDirectoryEntry(BaseDirObject, False, "")
            If Not String.IsNullOrEmpty(sourceTrustee) Then
                ' Same call as the plain mailbox case, plus True, the source trustee and the
                ' source directory credentials for the linked master account.
                PowerShellReturnObject = _TargetExchangeOrg.ExchangePowerShell.MailboxEnableExistingADUser(LDAP.Common.GetProp(TargetDirObject, My.Resources.Strings.DistinguishedName, False).ToString, TargetDB.Name, Mailnickname, Err, True, sourceTrustee, SourceDircetory)
                If Err <> String.Empty Then
                    LogEvent(My.Resources.Strings.ErrorTryingToCreateLinkedMailboxTheErrorWas & Err, Options.LogInfo, False, False, ConsoleColor.Green)
                    shouldReturn = True
                    Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.ErrorTryingToCreateLinkedMailboxTheErrorWas & Err, "")
                End If
            Else
                LogEvent(My.Resources.Strings.CouldNotResolveTheSourceUsersSIDMakeSureYouHavePermissions & Err, Options.LogInfo, False, False, ConsoleColor.Green)
                shouldReturn = True
                Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.CouldNotResolveTheSourceUsersSIDMakeSureYouHavePermissions & Err, "")
            End If
            ' Same coexistence step as the plain mailbox branch: write targetAddress, and on
            ' failure refresh the cache and stop.
            If Options.EnableCoExistance Then
                Try
                    'exisiting mail recipient object so we just set the Target Address, also, coexistance only really matters if we SOUCE the  exchange org
                    LDAP.Common.SetProp(TargetDirObject, My.Resources.Strings.TargetAddress, ExtMailAddress, True)
                Catch ex As Exception
                    TargetDirObject.RefreshCache()
                    LogEvent(My.Resources.Strings.CouldNotSetTheTargetaddressOf & ExtMailAddress & My.Resources.Strings.ForTheTargetObjectErrorMessageIfAny & ex.ToString, Options.LogInfo, False, False, ConsoleColor.Green)
                    shouldReturn = True
                    Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.CouldNotSetTheTargetaddressOf & ExtMailAddress & My.Resources.Strings.ForTheTargetObjectErrorMessageIfAny & ex.ToString, "")
                End Try
            End If

        ElseIf Options.TargetObjectType = iBase.ObjectType.MailEnabledContact Then
            ' A contact is enabled with both the external address and the alias; no
            ' userAccountControl change is made for contacts.
            PowerShellReturnObject = _TargetExchangeOrg.ExchangePowerShell.EnableMailContact(LDAP.Common.GetProp(TargetDirObject, My.Resources.Strings.DistinguishedName, False).ToString, ExtMailAddress, Mailnickname, Err)
            If Err <> String.Empty Then
                LogEvent(My.Resources.Strings.ErrorMailEnablingContactTheErrorWas & Err, Options.LogInfo, False, False, ConsoleColor.Green)
                shouldReturn = True
                Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.ErrorMailEnablingContactTheErrorWas & Err, "")
            End If

        ElseIf Options.TargetObjectType = iBase.ObjectType.MailEnabledUser Then
            ' A mail user likewise gets the external address and alias, with userAccountControl
            ' left untouched.
            PowerShellReturnObject = _TargetExchangeOrg.ExchangePowerShell.EnableMailUser(LDAP.Common.GetProp(TargetDirObject, My.Resources.Strings.DistinguishedName, False).ToString, ExtMailAddress, Mailnickname, Err)
            If Err <> String.Empty Then
                LogEvent(My.Resources.Strings.ErrorMailEnablingUserTheErrorWas & Err, Options.LogInfo, False, False, ConsoleColor.Green)
                shouldReturn = True
                Return New iBase.Status(iBase.ErrStatus.Failed, My.Resources.Strings.ErrorMailEnablingUserTheErrorWas & Err, "")
            End If

        ElseIf Options.TargetObjectType = iBase.ObjectType.MailEnabledGroup Then
            ' A group takes only the alias; ExtMailAddress is not used for this type.
            PowerShellReturnObject = _TargetExchangeOrg.ExchangePowerShell.EnableGroup(LDAP.Common.GetProp(TargetDirObject, My.Resources.Strings.DistinguishedName, False).ToString, Mailnickname, Err)
            If Err <> String.Empty Then
                Dim LogMessage = "Error mail-enabling group. The error was: " & Err
                LogEvent(LogMessage, Options.LogInfo, False, False, ConsoleColor.Green)
                shouldReturn = True
                Return New iBase.Status(iBase.ErrStatus.Failed, LogMessage, "")
            End If
        End If
        ' Any TargetObjectType not handled above makes no Exchange call and returns
        ' ErrStatus.None.
        Return New iBase.Status(iBase.ErrStatus.None, "", "")
    End Function

    ''' <summary>
    ''' Uses the source mailNickname when present. Otherwise it starts from sAMAccountName and
    ''' appends a counter until IsDupeMailNickName no longer finds it in the target GC. Either
    ''' result goes through CleanMailAlias, and the duplicate check runs on the uncleaned value.
    ''' </summary>
    Public Shared Sub DoGetMailNickName(ByRef Mailnickname As String, ByVal baseDirObject As DirectoryEntry, ByVal Options As options, ByVal _targetGC As DirectoryEntry)
        'we use vbcr in because in DoProjectedToCsv, the texts are copied back using a vbcr datasplitter (and the csv is crap for custom attributes that contain commas)
        If baseDirObject.Properties.Contains(My.Resources.Strings.MailNickName) = True Then
            Mailnickname = CleanMailAlias(LDAP.Common.GetStringProp(baseDirObject, My.Resources.Strings.MailNickName, vbCr), Options.DefaultReplaceChar, Nothing)
        Else
            Dim Alias1 As String = LDAP.Common.GetProp(baseDirObject, My.Resources.Strings.SamAccountName, False)
            Dim tempint = 1
            ' Trace for "jdoe" taken twice: first "jdoe1"; it ends with "1", so one character is
            ' removed and "jdoe2" is tried, and so on. A name already ending in the counter digit,
            ' such as "user1", goes straight to "user2".
            While IsDupeMailNickName(_targetGC, Alias1)
                ' The integer is converted to text for EndsWith, and its digit count sets how many
                ' trailing characters Remove drops.
                If Alias1.EndsWith(tempint) Then
                    Alias1 = Alias1.Remove(Alias1.Length - tempint.ToString.Length)
                    tempint += 1
                    Alias1 = Alias1 & tempint.ToString
                Else
                    Alias1 = Alias1 & tempint.ToString
                End If
            End While
            Mailnickname = CleanMailAlias(Alias1, Options.DefaultReplaceChar, Nothing)
        End If
    End Sub
End Class
