Imports System.DirectoryServices
Imports ADSI = System.DirectoryServices
Imports System.Threading
Imports System.Net.Sockets
Imports System.Net
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class Logic


#Region "Account creation tasks" 'BOOKMARK: Account Creation tasks

    ''' <summary>
    ''' Build a skeleton object in the target
    ''' </summary>
    ''' <param name="TargetDC">the full fqdn of the dc to connect to for the creation of this object</param>
    ''' <param name="TargetLocation">The location object to use as a root for creating this object</param>
    ''' <param name="Name">the name value for the object being created</param>
    ''' <param name="SamAccountName">If not a Contact object then the sam account name of the object to use </param>
    ''' <param name="ObjClass">The objectClass of the object to create</param>
    ''' <param name="SourceGuid">The objectGUID value of the Source object represented by this object</param>
    ''' <param name="LinkAttribute">the link attribute to store the objectGUID in</param>
    ''' <param name="UseLinkAttribute">When true indicates that the link attribute should be used</param>
    ''' <param name="BaseDirObject">The source object whose userPrincipalName and groupType values are read</param>
    ''' <returns>a directory entry</returns>
    Public Shared Function DoBuildSynchTarget(
        ByVal TargetDC As EllerixDomainController,
        ByVal TargetLocation As DirectoryEntry,
        ByVal Name As String,
        ByVal SamAccountName As String,
        ByVal ObjClass As iBase.ObjectType,
        ByVal SourceGuid As String,
        ByVal LinkAttribute As String, ByVal UseLinkAttribute As Boolean,
        ByVal options As Options, ByVal BaseDirObject As DirectoryEntry, Optional ByVal NewUserPassword As String = "") As DirectoryEntry

        'Set error Preconditions
        If String.IsNullOrEmpty(Name) Then
            Throw New ArgumentException("The Name must be provided")
        End If
        If ObjClass <> iBase.ObjectType.MailEnabledContact Then
            If String.IsNullOrEmpty(SamAccountName) Then
                Throw New ArgumentException("The SamAccountName must be provided")
            End If
        End If
        If UseLinkAttribute = True Then
            If String.IsNullOrEmpty(SourceGuid) Then
                Throw New ArgumentException("The source GUID must be provided")
            End If
            If LinkAttribute = String.Empty Then
                Throw New ArgumentException("The target Link attribute cannot be none")
            End If
        End If

        ' Types not named in the Select below keep "user".
        Dim ObjClassString As String = "user"

        If ObjClass = iBase.ObjectType.None Then
            Throw New ArgumentException("Target Object type cannot be none")
        Else

            Select Case ObjClass
                Case iBase.ObjectType.MailboxEnabledUser, iBase.ObjectType.MailEnabledUser
                    ObjClassString = "user"
                Case iBase.ObjectType.MailEnabledContact
                    ObjClassString = "contact"
                Case iBase.ObjectType.MailEnabledGroup
                    ObjClassString = "group"
            End Select

        End If

        Dim NewSkeleton As DirectoryEntry 'The newly created skeleton object

        ' Check that an object does not already exist with that name
        Try
            Dim ExistingObject = TargetLocation.Children.Find("cn=" & EscapeCN(Name))
            Dim [integer] As Integer = 1
            While ExistingObject IsNot Nothing
                ExistingObject.Dispose()
                ExistingObject = Nothing
                ' Each pass appends "1" to the name as it stands, so a taken "Smith" is tried as
                ' "Smith1", then "Smith11", until Find reports no such object.
                Name = Name & [integer].ToString
                ExistingObject = TargetLocation.Children.Find("cn=" & EscapeCN(Name))
            End While

        Catch comex As DirectoryServicesCOMException
            ' Find throws rather than returning Nothing when the name is free, so that exception
            ' is the normal exit from the loop. Only the not-found case with this extended error
            ' is swallowed, and every other directory error is rethrown.
            If comex.ErrorCode = -2147016656 Then
                If comex.ExtendedError = 8333 Then
                    'the object does not exist so skip
                Else
                    Throw comex
                End If
            Else
                Throw comex
            End If
        Catch ex As Exception
            Throw ex
        End Try

        NewSkeleton = TargetLocation.Children.Add("cn=" + EscapeCN(Name), ObjClassString)

        If UseLinkAttribute Then

            ' Set before the first commit so the object is created already linked to its source.
            NewSkeleton.Properties(LinkAttribute).Value = SourceGuid

        End If

        ' Contacts get no sAMAccountName or UPN, which is why the checks above exempt them from
        ' SamAccountName.
        If ObjClass <> iBase.ObjectType.MailEnabledContact Then
            NewSkeleton.Properties(My.Resources.Strings.SamAccountName).Value = SamAccountName
            'WE ONLY SET THIS HERE FOR NEW ACCOUNTS IF REQUIRED SO THAT IF THE TARGET IS CREATED ON A CHILD DC OF THE CHILD DOMAIN THEN THE UPN IS GENUINE
            If ObjClassString = "user" Then

                If TargetDC IsNot Nothing AndAlso TargetDC.DcInfo IsNot Nothing Then
                    If Common.ObtainAppSetting("DontSetUPNonNewObjects", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = False Then
                        'READ THE SOURCE to CREATE A NEW UPN NAME RATHER THAN COPYING IT - THIS ALLOWS FOR NON MATCHING TARGET NAMES
                        Dim SourceUPNName As String = String.Empty
                        Dim SourceUPNAccountName As String = SamAccountName
                        'Read the SOURCE UPN
                        SourceUPNName = LDAP.Common.GetStringProp(BaseDirObject, "userPrincipalName", vbCr)
                        'GRAB THE PART UP TO THE @ SYMBOL FOR THE NEW NAME
                        If Not String.IsNullOrEmpty(SourceUPNName) AndAlso SourceUPNName.Contains("@") Then
                            Try
                                SourceUPNAccountName = SourceUPNName.Split("@"c)(0).Trim
                            Catch ex As Exception
                                SourceUPNAccountName = SamAccountName
                            End Try
                        End If
                        ' The new UPN keeps the name part of the source UPN but takes the target
                        ' DC's domain, so "name@old" becomes "name@" plus DCMemberofDomain.
                        ' Without a usable source UPN, SamAccountName is used.
                        NewSkeleton.Properties("userPrincipalName").Value = SourceUPNAccountName & "@" & TargetDC.DcInfo.DCMemberofDomain
                    End If
                End If

            End If
        End If

        If ObjClass = iBase.ObjectType.MailboxEnabledUser Then
            'Two early commits are required to progress as the SAM name needs to be separately comitted
            NewSkeleton.CommitChanges()
            'Now we can set the password for new users
            If String.IsNullOrEmpty(NewUserPassword) Then NewUserPassword = CreateRandomPassword()
            ' setPassword acts on the stored object, so the commit above must come first. When no
            ' password is passed, a 24-character random one is used.
            NewSkeleton.Invoke("setPassword", New Object() {NewUserPassword})
        End If

        If ObjClass = iBase.ObjectType.MailEnabledGroup Then
            Select Case LDAP.Common.GetInt32Prop(BaseDirObject, "grouptype")
                ' Source groups whose type has the negative, security-enabled bit become universal
                ' security groups. The listed positive values and any other value become universal
                ' distribution groups, so the source scope is never carried over.
                Case -2147483646, -2147483644, -2147483643, -2147483640
                    NewSkeleton.Properties("groupType").Value = Logic.ADGroupType.SecurityGroupUniversal
                Case 2, 4, 8
                    NewSkeleton.Properties("groupType").Value = Logic.ADGroupType.DistributionGroupUniversal
                Case Else
                    NewSkeleton.Properties("groupType").Value = Logic.ADGroupType.DistributionGroupUniversal
            End Select

        End If

        ' For mailbox-enabled users this is the second commit; for every other type it is the one
        ' that creates the object.
        NewSkeleton.CommitChanges()

        Return NewSkeleton

    End Function

#End Region

#Region "Common" 'BOOKMARK: Common tasks
    ''' <summary>
    ''' Check for updates from a provided URI
    ''' </summary>
    ''' <param name="URI">the full URI to check</param>
    ''' <returns>a HashTable object containing the results of the query</returns>
    ''' <exception cref="ArgumentException"></exception>
    ''' <exception cref="HttpListenerException"></exception>
    ''' <exception cref="ProtocolViolationException"></exception>
    ''' <exception cref="InvalidDataException"></exception>
    ''' <exception cref="NotSupportedException"></exception>
    ''' <exception cref="Exception"></exception>
    Public Shared Function CheckForUpdates(ByVal URI As String) As Collections.Hashtable
        Dim RetVal As Collections.Hashtable
        Dim HashOutput As New Collections.Hashtable
        RetVal = Nothing
        Try
            Using WC As New WebClient
            WC.Headers.Add("user-agent", "EllerixCollaborationSuiteForExchange/6.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)")
            Dim IOStream As IO.Stream
            IOStream = WC.OpenRead(URI)
            Using sR As New StreamReader(IOStream)
            Dim ln As String
            Dim Value As String = String.Empty
            Dim Name As String = String.Empty
            ln = sR.ReadLine
            While ln IsNot Nothing
                ' Line format: "<Name>" opens an entry, plain lines build its value, and "</...>"
                ' stores it. So "<Version>", "6.1", "</Version>" yields Version = "6.1", and a
                ' repeated name keeps the last value.
                If ln.StartsWith("</") Then
                    If HashOutput.ContainsKey(Name) Then
                        HashOutput.Item(Name) = Value
                    Else
                        HashOutput.Add(Name, Value)
                    End If
                    Value = String.Empty
                ElseIf ln.StartsWith("<") Then
                    Name = ln.Replace("<", "").Replace(">", "")
                Else
                    Value &= ln
                    ' A line ending in "/br" turns that marker into a line break. Otherwise lines
                    ' are joined with no separator.
                    If ln.EndsWith("/br") Then
                        Value = Value.Replace("/br", vbCrLf)
                    End If
                End If
                ln = sR.ReadLine
            End While
            'close stream
            IOStream.Close()
            RetVal = HashOutput
            End Using
            End Using

        Catch exhttplistener As HttpListenerException
            Throw exhttplistener

        Catch exarg As ArgumentException
            Throw exarg
        Catch ex As Exception
            Throw ex
        End Try
        Return RetVal
    End Function

    Private Shared Function CreateRandomPassword() As String
        Dim sets() As String = {"ABCDEFGHJKLMNPQRSTUVWXYZ", "abcdefghijkmnopqrstuvwxyz", "23456789", "!@#$%^&*-_=+?"}
        Dim all As String = String.Concat(sets)
        Dim chars(23) As Char
        Dim rng As New RNGCryptoServiceProvider
        ' The first four characters come one from each set, so the password always holds an
        ' upper-case letter, a lower-case letter, a digit and a symbol. The remaining 20 come from
        ' all sets together.
        For i As Integer = 0 To chars.Length - 1
            Dim pool As String = If(i < sets.Length, sets(i), all)
            chars(i) = pool(RandomIndex(rng, pool.Length))
        Next
        ' Fisher-Yates shuffle, so the guaranteed characters do not stay in the first four
        ' positions.
        For i As Integer = chars.Length - 1 To 1 Step -1
            Dim j As Integer = RandomIndex(rng, i + 1)
            Dim tmp As Char = chars(i)
            chars(i) = chars(j)
            chars(j) = tmp
        Next
        Return New String(chars)
    End Function

    Private Shared Function RandomIndex(ByVal rng As RNGCryptoServiceProvider, ByVal count As Integer) As Integer
        Dim buffer(3) As Byte
        rng.GetBytes(buffer)
        ' The remainder maps a 32-bit random value onto 0 to count-1. count must be positive,
        ' since a zero divisor throws.
        Return CInt(BitConverter.ToUInt32(buffer, 0) Mod CUInt(count))
    End Function

    Private Shared Function EscapeCN(ByVal Value As String) As String
        Dim OutputValue As String = Value
        ' Backslash is escaped first so the backslashes added by later replacements are not
        ' doubled.
        If OutputValue.Contains("\") Then OutputValue = OutputValue.Replace("\", "\\")
        If OutputValue.Contains("/") Then OutputValue = OutputValue.Replace("/", "\/")
        If OutputValue.Contains(";") Then OutputValue = OutputValue.Replace(";", "\;")
        If OutputValue.Contains("#") Then OutputValue = OutputValue.Replace("#", "\#")
        If OutputValue.Contains("+") Then OutputValue = OutputValue.Replace("+", "\+")
        If OutputValue.Contains("<") Then OutputValue = OutputValue.Replace("<", "\<")
        If OutputValue.Contains(">") Then OutputValue = OutputValue.Replace(">", "\>")
        If OutputValue.Contains(",") Then OutputValue = OutputValue.Replace(",", "\,")
        If OutputValue.Contains("=") Then OutputValue = OutputValue.Replace("=", "\=")
        Return OutputValue
    End Function

    ''' <summary>
    ''' Does the property to property synchronisation for base objects.
    ''' </summary>
    ''' <param name="Source">The Source de.</param>
    ''' <param name="Target">The Target de.</param>
    ''' <param name="props">The props.</param>
    ''' <param name="JobOptions">The options.</param>
    ''' <remarks>This is used when creating the base object from the source directory entry passed to the method</remarks>
    Public Shared Function DoPropSynch(ByVal Source As DirectoryEntry, ByVal Target As DirectoryEntry,
    ByVal props As PropsCollection, ByVal JobOptions As Options) As List(Of Synch_PropertyStatus)
        If Source Is Nothing Then Throw New ArgumentException("You must provide a source DirectoryEntry")
        If Target Is Nothing Then Throw New ArgumentException("You must provide a target DirectoryEntry")
        If props Is Nothing Then Throw New ArgumentException("You must provide a list of props to synch")
        Dim IsGroupMode As Boolean = JobOptions.IsGroupMode
        Dim Statuses As New Generic.List(Of Synch_PropertyStatus)
        ' Critical properties are copied in a full pass before any others, so their statuses come
        ' first in the returned list.
        For Each prop As Synch_Property In props
            If prop.IsCriticalProp Then
                DoPropCopy(Statuses, Source, Target, props, prop)
            End If
        Next
        For Each prop As Synch_Property In props
            If Not prop.IsCriticalProp Then
                DoPropCopy(Statuses, Source, Target, props, prop)
            End If
        Next
        Return Statuses
    End Function

    ''' <summary>
    ''' The method to perform the copy for an individual property - designed to be called only by the overriding method
    ''' </summary>
    ''' <param name="DoPropSynch">List for status read outs</param>
    ''' <param name="Source">The source DirectoryEntry object</param>
    ''' <param name="Target">The target DirectoryEntry object</param>
    ''' <param name="props">The PropsCollection object containing the property collection</param>
    ''' <param name="prop">The Synch_Property object relating to the property to be synchronised</param>
    Private Shared Sub DoPropCopy(ByVal DoPropSynch As Generic.List(Of Synch_PropertyStatus), ByVal Source As DirectoryEntry, ByVal Target As DirectoryEntry,
    ByVal props As PropsCollection, ByVal prop As Synch_Property)
        ' Properties that are disabled or hidden from the UI are skipped without a status entry.
        If prop.IsEnabled AndAlso prop.ShowInUI Then
            Try
                Dim ourValue As Object = LDAP.Common.GetProp(Source, prop.SourceProp, False)
                ' A missing source value ends the copy for this property. The target is cleared
                ' and committed only when ClearPropOnTargetIfNullOrMissing is set; otherwise no
                ' status is recorded.
                If ourValue Is Nothing Then
                    If prop.ClearPropOnTargetIfNullOrMissing Then
                        Try
                            Target.Properties.Item(prop.TargetProp).Clear()
                            Target.CommitChanges()
                            DoPropSynch.Add(New Synch_PropertyStatus(prop, False, Nothing))
                        Catch ex As Exception
                            DoPropSynch.Add(New Synch_PropertyStatus(prop, True, ex))
                            Target.RefreshCache()
                        End Try
                    End If
                    Exit Sub
                End If
                'Handle renaming here
                If prop.IsSingleValued AndAlso ourValue IsNot Nothing Then
                    ' Prefix and suffix wrap the whole value, so "Sales" with prefix "MIG-" and
                    ' suffix "-old" becomes "MIG-Sales-old". The multi-valued branches below wrap
                    ' each element the same way.
                    If prop.RenameWithPrefix OrElse prop.RenameWithSuffix Then ourValue = prop.Prefix & ourValue & prop.Suffix
                End If
                ' Overridden properties are written to OverRideBackLink.SourceProp instead of
                ' TargetProp.
                If prop.IsOverRidden Then
                    'Handle the property if the target property is overridden

                    'Handle overriding multi to single 

                    If prop.IsSingleValued AndAlso prop.OverRideBackLink.IsSingleValued Then

                        'this will override the If we are trying to Single to Single props
                        If ourValue IsNot Nothing Then LDAP.Common.SetProp(Target, prop.OverRideBackLink.SourceProp, ourValue, True)
                        DoPropSynch.Add(New Synch_PropertyStatus(prop, False, Nothing))

                    ElseIf prop.IsSingleValued AndAlso Not prop.OverRideBackLink.IsSingleValued Then

                        ' With merging on, the source value is added to the existing target values
                        ' only if absent, and the whole collection is written back. Without
                        ' merging, the target is overwritten with the single value.
                        If props.Options.MergeTargetMultiValuedProps = True Then
                            If Target.Properties.Contains(prop.OverRideBackLink.SourceProp) Then
                                'there is already a value in the target so we should transpose the strings into 
                                Dim ourTargetValue As PropertyValueCollection = Target.Properties.Item(prop.OverRideBackLink.SourceProp)
                                'We check that the view actually contains the result before adding again. 
                                If Not ourTargetValue.Contains(ourValue) Then
                                    'Add to the valuecollection 
                                    ourTargetValue.Add(ourValue)
                                End If
                                If ourTargetValue IsNot Nothing Then

                                    LDAP.Common.SetProp(Target, prop.OverRideBackLink.SourceProp, ourTargetValue.Value, True)

                                End If
                                DoPropSynch.Add(New Synch_PropertyStatus(prop, False, Nothing))
                            Else
                                If ourValue IsNot Nothing Then

                                    LDAP.Common.SetProp(Target, prop.OverRideBackLink.SourceProp, ourValue, True)

                                End If
                                DoPropSynch.Add(New Synch_PropertyStatus(prop, False, Nothing))
                            End If
                        Else
                            If ourValue IsNot Nothing Then

                                LDAP.Common.SetProp(Target, prop.OverRideBackLink.SourceProp, ourValue, True)

                            End If
                            DoPropSynch.Add(New Synch_PropertyStatus(prop, False, Nothing))
                        End If

                    ElseIf Not prop.IsSingleValued AndAlso Not prop.OverRideBackLink.IsSingleValued Then
                        If props.Options.MergeTargetMultiValuedProps = True Then
                            'If we want to reduce overhead we should immediately see if the value exists already
                            If Target.Properties.Contains(prop.OverRideBackLink.SourceProp) Then
                                'there is already a value in the target so we should transpose the strings into 
                                Dim ourTargetValue As PropertyValueCollection = Target.Properties.Item(prop.OverRideBackLink.SourceProp)
                                'We check that the view actually contains the result before adding again. 
                                If ourValue IsNot Nothing Then

                                    ' Each element is wrapped before the Contains check, so
                                    ' duplicates are judged on the renamed form.
                                    For Each item In ourValue
                                        If prop.RenameWithPrefix OrElse prop.RenameWithSuffix Then item = prop.Prefix & item & prop.Suffix
                                        If Not ourTargetValue.Contains(item) Then
                                            'Add to the valuecollection 
                                            ourTargetValue.Add(item)
                                        End If
                                    Next
                                End If
                                If ourTargetValue IsNot Nothing Then

                                    LDAP.Common.SetProp(Target, prop.OverRideBackLink.SourceProp, ourTargetValue.Value, True)

                                End If
                                DoPropSynch.Add(New Synch_PropertyStatus(prop, False, Nothing))
                            Else
                                'Set the vaues here using a for loop to deal with all
                                If prop.RenameWithPrefix OrElse prop.RenameWithSuffix Then
                                    If ourValue IsNot Nothing Then

                                        ' The source array is changed in place before being
                                        ' written.
                                        For i As Integer = 0 To ourValue.Length - 1
                                            ourValue(i) = prop.Prefix & ourValue(i) & prop.Suffix
                                        Next

                                    End If
                                    If ourValue IsNot Nothing Then LDAP.Common.SetProp(Target, prop.OverRideBackLink.SourceProp, ourValue, True)
                                Else
                                    If ourValue IsNot Nothing Then LDAP.Common.SetProp(Target, prop.OverRideBackLink.SourceProp, ourValue, True)
                                End If
                                DoPropSynch.Add(New Synch_PropertyStatus(prop, False, Nothing))
                            End If
                        Else
                            'Set the vaues here using a for loop to deal with all
                            If prop.RenameWithPrefix OrElse prop.RenameWithSuffix Then
                                If ourValue IsNot Nothing Then

                                    For i As Integer = 0 To ourValue.length - 1
                                        ourValue(i) = prop.Prefix & ourValue(i) & prop.Suffix
                                    Next

                                End If
                                If ourValue IsNot Nothing Then LDAP.Common.SetProp(Target, prop.OverRideBackLink.SourceProp, ourValue, True)
                            Else
                                If ourValue IsNot Nothing Then LDAP.Common.SetProp(Target, prop.OverRideBackLink.SourceProp, ourValue, True)
                            End If
                            DoPropSynch.Add(New Synch_PropertyStatus(prop, False, Nothing))
                        End If

                    End If
                Else
                    'Handle the property if the target property is not overridden

                    If prop.IsSingleValued Then
                        If ourValue IsNot Nothing Then LDAP.Common.SetProp(Target, prop.TargetProp, ourValue, True)

                    Else
                        If prop.RenameWithPrefix OrElse prop.RenameWithSuffix Then
                            If ourValue IsNot Nothing Then

                                For i As Integer = 0 To ourValue.Length - 1
                                    ourValue(i) = prop.Prefix & ourValue(i) & prop.Suffix
                                Next

                            End If
                        End If
                        If ourValue IsNot Nothing Then LDAP.Common.SetProp(Target, prop.TargetProp, ourValue, True)
                    End If
                    DoPropSynch.Add(New Synch_PropertyStatus(prop, False, Nothing))

                End If

            Catch ex As Exception
                DoPropSynch.Add(New Synch_PropertyStatus(prop, True, ex))
                ' RefreshCache reloads the property cache and drops uncommitted changes, so a
                ' value that failed here is not left pending for a later commit.
                Target.RefreshCache()
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Logs the event.
    ''' </summary>
    ''' <param name="message">The message.</param>
    ''' <param name="LogInfo">The log info.</param>
    ''' <param name="AlreadyLoggedTOconsole">if set to <c>true</c> [already logged to console].</param>
    ''' <param name="IsError">if set to <c>true</c> [is error].</param>
    ''' <param name="Color">The color.</param>
    Public Shared Sub LogEvent(ByVal message As String, ByVal LogInfo As LogInfo, Optional ByVal AlreadyLoggedTOconsole As Boolean = False, Optional ByVal IsError As Boolean = False, Optional ByVal Color As ConsoleColor = ConsoleColor.Green)
        Dim sbuilder As New System.Text.StringBuilder
        Dim curDate As DateTime = DateTime.Now
        sbuilder.Append("[" & curDate.ToLongDateString() & " - " & curDate.ToLongTimeString & "]" & vbTab)
        sbuilder.Append(message)
        Try
            ' The two parts are joined with no separator, so LogLocation must end with one. A
            ' failed file write is ignored so logging never stops the caller.
            IO.File.AppendAllText(LogInfo.LogLocation & LogInfo.LogFileName, sbuilder.ToString & vbCrLf)
        Catch
        End Try
        ' The console colour stays as set here after the call returns.
        If IsError Then
            Console.ForegroundColor = ConsoleColor.Red
        Else
            Console.ForegroundColor = Color
        End If
        If Not AlreadyLoggedTOconsole Then Console.WriteLine(vbTab & message)
        sbuilder = Nothing
    End Sub

    Public Shared Function DoFindSynchObjectsInTarget(ByVal UseLinkAttribute As Boolean, ByVal LinkAttribute As iBase.LinkAttrib, ByVal TargetGC As DirectoryEntry, ByVal Options As Options) As Generic.Dictionary(Of String, String)
        If TargetGC IsNot Nothing Then
            Dim attribs(1) As String
            attribs(0) = "*"
            ' attribs fills the filter below. {0} is "*", which makes every clause a presence test
            ' on link attribute {1}, for example "(&(objectCategory=group)(attr=*))". A custom
            ' link attribute uses CustomLinkAttribute, otherwise the enum member name is used.
            attribs(1) = CStr(IIf(Options.LinkAttribute = iBase.LinkAttrib.Custom, Options.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), Options.LinkAttribute)))


            Dim LDAPPrimaryStringUsers As String = String.Format("(|(&(objectCategory=person)(objectClass=user)({1}={0}))(&(objectCategory=person)(objectClass=contact)({1}={0}))(&(objectCategory=group)({1}={0}))(&(objectCategory=publicFolder)({1}={0})))", attribs)
            Using DomainFinder As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(True, TargetGC, SearchScope.Subtree, LDAPPrimaryStringUsers, New String() {My.Resources.Strings.DistinguishedName, CStr(IIf(Options.LinkAttribute = iBase.LinkAttrib.Custom, Options.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), Options.LinkAttribute)))})
            If DomainFinder IsNot Nothing Then
                Using ourResultsGroups As SearchResultCollection = DomainFinder.FindAll
                ' No hits returns Nothing, while hits with no usable GUID return an empty
                ' dictionary, so callers must handle both.
                If ourResultsGroups.Count <> 0 Then
                    Dim ourSourceLinkAttributeGuids As New Generic.Dictionary(Of String, String)
                    For i As Integer = 0 To ourResultsGroups.Count - 1
                        Try
                            Dim LinkAttributeData As String = LDAP.Common.GetSRStringProp(ourResultsGroups.Item(i), CStr(IIf(Options.LinkAttribute = iBase.LinkAttrib.Custom, Options.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), Options.LinkAttribute))), vbCr, True)
                            ' Values that do not parse as a GUID throw here and are skipped by the
                            ' empty catch. The dictionary keeps the raw string, and when two
                            ' objects hold the same value the first distinguished name wins.
                            Dim SelectGuid As New Guid(LinkAttributeData)
                            If Not ourSourceLinkAttributeGuids.ContainsKey(LinkAttributeData) Then ourSourceLinkAttributeGuids.Add(LinkAttributeData, LDAP.Common.GetSRStringProp(ourResultsGroups.Item(i), My.Resources.Strings.DistinguishedName, vbCr, False))
                        Catch ex As Exception
                        End Try
                    Next
                    Return ourSourceLinkAttributeGuids
                Else
                    Return Nothing
                End If
                End Using
            Else
                Throw New Exception("The Search object could not be established")
            End If
            End Using
        Else
            Throw New ArgumentException("Arguments cannot be null or empty")
        End If
    End Function

    ''' <summary>
    ''' Add the required rights to the manager-of-group property
    ''' </summary>
    Public Shared Sub SetGroupManagerACLOnGroup(ByVal De As DirectoryEntry, ByVal Strustee As String)
        If De Is Nothing Then Throw New NotSupportedException("A valid directory Entry is required")
        If Strustee = "" Then Throw New NotSupportedException("A valid Trustee value must be provided")
        Dim sd As New ActiveDs.SecurityDescriptor
        Dim dacl As New ActiveDs.AccessControlList
        Dim ace As New ActiveDs.AccessControlEntry
        Dim NewAcl As New ActiveDs.AccessControlList
        Try
            sd = De.Properties("ntSecurityDescriptor").Value
            If sd IsNot Nothing Then
                'get our DACL for the security descriptor 
                NewAcl = sd.DiscretionaryAcl
                ace.Trustee = Strustee
                ace.AccessMask = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_WRITE_PROP
                ' With no ACE flags the entry applies to this object only and is not inherited by
                ' child objects.
                ace.AceFlags = 0
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
                ace.Flags = ActiveDs.ADS_FLAGTYPE_ENUM.ADS_FLAG_OBJECT_TYPE_PRESENT
                ' The object-type flag set above confines the write right to the property with
                ' this schema GUID, not every property of the group.
                ace.ObjectType = "{BF9679C0-0DE6-11D0-A285-00AA003049E2}"
                NewAcl.AddAce(ace)
                sd.DiscretionaryAcl = NewAcl
                ' The whole descriptor is written back and committed. Existing entries are kept
                ' because the new one is added to the DACL read from the object.
                De.Properties("ntSecurityDescriptor").Value = sd
                De.CommitChanges()
            Else
                Throw New Exception("Could not read the ntSecurityDescriptor from the group object in order to set the required manager rights.")
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Shared Function DoFindUserOnGuidIfMigrating(ByVal UseLinkAttribute As Boolean, ByVal LinkAttribute As iBase.LinkAttrib, ByVal SourceUser As DirectoryEntry, ByVal TargetGC As DirectoryEntry, ByVal Options As Options, ByVal TargetDirInfo As NetCredential) As Boolean
        Dim RetVal As Boolean = False
        Dim CheckResult As DirectoryEntry = Nothing
        ' With the link attribute off, no search runs and the result is always False.
        If UseLinkAttribute Then
            'check we havent accidentally migrated this already to prevent looping 
            LogEvent("Searching target for matching object with Migrating:" & SourceUser.Guid.ToString & " in " & CStr(IIf(Options.LinkAttribute = iBase.LinkAttrib.Custom, Options.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), Options.LinkAttribute))) & " to see if its actively migrating.", Options.LogInfo, False, False, ConsoleColor.Green)
            Try
                CheckResult = FindMatchBasedOnGUIDActive(TargetGC, SourceUser.Guid.ToString, LinkAttribute, TargetDirInfo, Options)
            Catch ex As Exception
                LogEvent("Error searching target for matching object with " & SourceUser.Guid.ToString & " in " & CStr(IIf(Options.LinkAttribute = iBase.LinkAttrib.Custom, Options.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), Options.LinkAttribute))) & My.Resources.Strings.stError & ex.ToString, Options.LogInfo, False, True, ConsoleColor.Green)
                ' A failed search returns True, so the object is skipped as if it were already
                ' migrating rather than processed twice.
                RetVal = True
                GoTo cleanup
            End Try
            If CheckResult IsNot Nothing Then
                LogEvent("Found actively migrating matching object based on Migrating:" & SourceUser.Guid.ToString & " in " & CStr(IIf(Options.LinkAttribute = iBase.LinkAttrib.Custom, Options.CustomLinkAttribute, [Enum].GetName(GetType(iBase.LinkAttrib), Options.LinkAttribute))) & " attribute. Matching user is: " & CheckResult.Path & ". This object will be skipped from any further processing", Options.LogInfo, False, False, ConsoleColor.Green)
                CheckResult.Dispose()
                RetVal = True
            Else
                RetVal = False
            End If


        End If
cleanup:
        Return RetVal

    End Function

#End Region

End Class
