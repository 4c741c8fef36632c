' Adds attribute and class definitions to an LDAP directory schema, driven by the queued entries
' in _AttributesToAdd and _ClassesToAdd. UpdateSchema is the entry point. It loads the last issued
' attribute and class IDs from a fixed container in the configuration partition, then creates any
' missing attributes and forces a schema cache reload. It then creates any missing classes,
' reloads again, and writes the two IDs back. registerClasses and the Make…Object methods fill
' _ClassesToAdd with each class name and its may-contain and must-contain lists, and
' DoClassObjects only sees what has been queued when it runs. Names already in the schema are
' skipped, so a rerun only adds what is missing.
Imports System.Runtime.InteropServices
Imports System.DirectoryServices
Imports System.IO
Imports System.xml
Imports System.Data.OleDb

Partial Public Class EllerixADHelperClass

    Partial Public Class EllerixADHelper

        Partial Public Class ADLds
            Implements IDisposable


            ''' <summary>
            ''' Walks _AttributesToAdd and creates an attributeSchema child under Schema for each
            ''' name that is not yet present, handing the new entry to a Make…Attribute helper
            ''' chosen by the queued AttributeType. Path is the schema location string, passed
            ''' through to every helper unchanged.
            ''' </summary>
            Private Sub DoAttributes(ByVal Schema As DirectoryEntry, ByVal Path As String)
                'If Not Attributes Exist in Schema, Add them
                For Each de As KeyValuePair(Of String, AttributeType) In _AttributesToAdd
                    ' Reset for each entry, so the result of one lookup never carries over to the
                    ' next attribute.
                    Dim exists As Boolean = False
                    Try
                        ' DirectoryEntries.Find throws when no child with that RDN exists, so the
                        ' Catch is the normal "not found" path rather than an error path. Any
                        ' other failure of the lookup is treated the same way, and the attribute
                        ' is then added.
                        If Schema.Children.Find("cn=" & de.Key) IsNot Nothing Then
                            exists = True
                        End If
                    Catch ex As Exception
                        exists = False
                    End Try

                    If Not exists Then
                        ' Children.Add only builds the entry locally with the RDN "cn=<name>" and
                        ' object class attributeSchema. It reaches the directory only when the
                        ' chosen helper below commits it.
                        Dim newAttr As System.DirectoryServices.DirectoryEntry = Schema.Children.Add("cn=" & de.Key, "attributeSchema")

                        ' The trailing Boolean pairs with the kind: SingleValuedStringProp and
                        ' SingleValuedStringNumericProp pass True, while MultiValuedStringProp and
                        ' MultiValuedCollectionofDNsProp pass False. AttributeType values not
                        ' listed here get no Make call.
                        Select Case de.Value
                            Case AttributeType.DatetimeAttribute
                                MakeDateTimeAttribute(newAttr, de.Key, Path, True)
                            Case AttributeType.SingleValuedStringProp
                                MakeStringAttribute(newAttr, de.Key, Path, True)
                            Case AttributeType.MultiValuedStringProp
                                MakeStringAttribute(newAttr, de.Key, Path, False)
                            Case AttributeType.BooleanProp
                                MakeBooleanAttribute(newAttr, de.Key, Path)
                            Case AttributeType.SingleValuedStringNumericProp
                                MakeStringNumericAttribute(newAttr, de.Key, Path, True)

                            Case AttributeType.LargeIntegerProp
                                MakeLargeIntegerAttribute(newAttr, de.Key, Path)

                            Case AttributeType.MultiValuedCollectionofDNsProp
                                MakeDNBasedAttribute(newAttr, de.Key, Path, False)
                            Case AttributeType.ObjectBinaryData
                                MakeBinaryAttribute(newAttr, de.Key, Path)


                        End Select
                    End If

                Next
            End Sub
            ''' <summary>
            ''' Same existence check as DoAttributes, applied to _ClassesToAdd, creating a
            ''' classSchema entry for each missing class name. A class that already exists is
            ''' skipped whole, so names added later to its lists do not reach a directory where that
            ''' class is already defined.
            ''' </summary>
            Private Sub DoClassObjects(ByVal schema As DirectoryEntry, ByVal path As String)

                ' Each value maps ClassPropertyType to an array of attribute names. The
                ' dictionaries built by the Make…Object methods hold at most one array per key.
                For Each de As KeyValuePair(Of String, Dictionary(Of ClassPropertyType, String())) In _ClassesToAdd
                    Dim exists As Boolean = False
                    Try
                        If schema.Children.Find("cn=" & de.Key) IsNot Nothing Then
                            exists = True
                        End If
                    Catch ex As Exception
                        ' A Find that throws, including the ordinary not-found case, leaves exists
                        ' False, so the class gets created.
                        exists = False
                    End Try

                    If Not exists Then


                        Dim newClass As System.DirectoryServices.DirectoryEntry = schema.Children.Add("cn=" & de.Key, "classSchema")
                        ' Both lists start as Nothing. A class queued with only a MayContain
                        ' entry, like every class here except PS-ConsoleHost, reaches MakeObject
                        ' with must_have still Nothing.
                        Dim may_have() As String = Nothing
                        Dim must_have() As String = Nothing
                        ' Keys other than MayContain and MustContain are ignored.
                        For Each att As KeyValuePair(Of ClassPropertyType, String()) In de.Value
                            If att.Key = ClassPropertyType.MayContain Then
                                may_have = att.Value
                            End If
                            If att.Key = ClassPropertyType.MustContain Then
                                must_have = att.Value
                            End If
                        Next

                        ' newClass, its name, the schema path and the two lists all go to
                        ' MakeObject. At this point the attributes named in the lists have already
                        ' been created by DoAttributes and loaded by the first schemaUpdateNow in
                        ' UpdateSchema.
                        MakeObject(newClass, de.Key, path, may_have, must_have)
                    End If
                Next

            End Sub
            Public Sub UpdateSchema(ByVal ServerName As String, ByVal Port As Integer, ByVal domain As String, ByVal Username As String, ByVal Password As String)
                'Get Last Schema ID Attribute ID and ClassID
                Dim configs As String = "LDAP://" & ServerName & ":" & Port.ToString & "/" & GetConfigLocation(ServerName, Port, domain, Username, Password)
                ' Bind to the configuration partition; the fixed-name container that stores the
                ' issued IDs lives directly under it.
                Dim configObject As System.DirectoryServices.DirectoryEntry = EllerixADHelper.GetAdObject(configs, domain, Username, Password, False, False, Nothing)
                Dim schemasNC As System.DirectoryServices.DirectoryEntry = Nothing
                Dim schema As DirectoryEntry = Nothing
                Dim rootDSE As DirectoryEntry = Nothing
                Try
                ' The inner Try only covers the lookup. The outer Try pairs with the Finally that
                ' releases the bound entries on every exit, including exceptions from the schema
                ' work.
                Try
                    ' Find throws when the container is absent, for example on the first run
                    ' against a server. Keeping Nothing there later selects the branch that
                    ' creates the container.
                    schemasNC = configObject.Children.Find("CN={99E94CB4-AA47-417E-9502-0CC044725602}")
                Catch ex As Exception
                    schemasNC = Nothing
                End Try
                If schemasNC IsNot Nothing Then
                    If schemasNC.Properties.Contains("url") Then
                        ' The url values are requested as one string with a carriage return as the
                        ' delimiter and then split on it. Values are parsed only when the result
                        ' contains that delimiter; otherwise the two IDs are left as they were.
                        Dim nc_info As String = GetStringProp(schemasNC, "url", ControlChars.Cr)
                        If nc_info.Contains(ControlChars.Cr) Then
                            ' Each part is expected to look like "Name|number". Entries with
                            ' another prefix or without a pipe are ignored.
                            Dim infos As String() = nc_info.Split(ControlChars.Cr)

                            For Each al As String In infos
                                If al.StartsWith("LastIssuedAttributeID") Then
                                    If al.Contains("|") Then
                                        ' For example, "LastIssuedAttributeID|42" splits into
                                        ' "LastIssuedAttributeID" and "42", giving 42. A
                                        ' non-numeric second part makes Int32.Parse throw, which
                                        ' leaves the method through the Finally before any schema
                                        ' change.
                                        LastIssuedAttributeID = Int32.Parse(al.Split("|"c)(1))
                                    End If
                                End If
                                If al.StartsWith("LastIssuedClassID") Then
                                    If al.Contains("|") Then
                                        LastIssuedClassID = Int32.Parse(al.Split("|"c)(1))
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If

                ' The schema location is passed to DoAttributes and DoClassObjects together with
                ' the bound entry, so the helpers receive the same path string used here.
                Dim schemas As String = GetSchemaLocation(ServerName, Port, domain, Username, Password)
                schema = EllerixADHelper.GetAdObject("LDAP://" & ServerName & ":" & Port.ToString & "/" & schemas, domain, Username, Password, False, False, Nothing)
                DoAttributes(schema, schemas)

                rootDSE = EllerixADHelper.GetAdObject("LDAP://" & ServerName & ":" & Port.ToString & "/RootDSE", domain, Username, Password, False, False, Nothing)
                ' Writing schemaUpdateNow on RootDSE makes the server reload its schema cache. It
                ' has to happen between the two passes so the attributes just created are known
                ' when class definitions that list them are committed.
                rootDSE.Properties("schemaUpdateNow").Value = 1
                rootDSE.CommitChanges()

                ' Classes are created only after attributes and the reload; reversing this order
                ' would make classes reference attributes the server has not loaded.
                DoClassObjects(schema, schemas)
                ' The second reload makes the new classes usable for object creation right after
                ' this method returns.
                rootDSE.Properties("schemaUpdateNow").Value = 1
                rootDSE.CommitChanges()

                'Update the Last Issued IDs
                If schemasNC IsNot Nothing Then
                    ' Clear followed by AddRange replaces every existing value with exactly two
                    ' entries, in the same "Name|number" format that the parsing loop above reads
                    ' back.
                    schemasNC.Properties("url").Clear()
                    schemasNC.Properties("url").AddRange(New Object() {"LastIssuedAttributeID|" & CStr(LastIssuedAttributeID), "LastIssuedClassID|" & CStr(LastIssuedClassID)})
                    schemasNC.CommitChanges()
                Else
                    ' First run: the container is created under the configuration partition with
                    ' the same fixed name used in the lookup, so the next call finds it and
                    ' resumes from the stored IDs.
                    schemasNC = configObject.Children.Add("CN={99E94CB4-AA47-417E-9502-0CC044725602}", "container")
                    schemasNC.Properties("url").AddRange(New Object() {"LastIssuedAttributeID|" & CStr(LastIssuedAttributeID), "LastIssuedClassID|" & CStr(LastIssuedClassID)})
                    schemasNC.Properties("adminDescription").Add("This object is required by the Ellerix Migration Suite for Exchange - Do not remove or modify")
                    schemasNC.CommitChanges()
                End If
                Finally
                ' Each entry is released in its own Try, so a failure on one, such as rootDSE
                ' still being Nothing after an early exception, does not keep the others from
                ' being closed.
                Try
                    rootDSE.Close()
                    rootDSE.Dispose()
                Catch ex As Exception

                End Try
                Try
                    configObject.Close()
                    configObject.Dispose()
                Catch ex As Exception

                End Try
                ' schemasNC can still be Nothing here if an earlier step failed; the Catch below ignores that.
                Try
                    schemasNC.Close()
                    schemasNC.Dispose()
                Catch ex As Exception

                End Try
                ' schema stays Nothing if binding failed before it was assigned; the swallowed
                ' exception covers that case just as for the other entries.
                Try
                    schema.Close()
                    schema.Dispose()
                Catch ex As Exception

                End Try
                End Try
            End Sub
            ''' <summary>
            ''' Queues the six class definitions into _ClassesToAdd. Dictionary.Add throws on a
            ''' duplicate key, so a second call without first clearing _ClassesToAdd fails at the
            ''' first class name.
            ''' </summary>
            Private Sub registerClasses()
                'Register needed classes
                MakePSConsoleObject()
                MakeExchangeOrgObject()
                MakeADEnvironmentObject()
                MakeMigrationSelectionObject()
                MakeMigrationBatchObject()
                MakeMigrationStatsObject()

            End Sub

            ''' <summary>
            ''' Queues PS-ExchangeOrg with may-contain attributes only.
            ''' </summary>
            Private Sub MakeExchangeOrgObject()
                Dim may_have As New Dictionary(Of ClassPropertyType, String())

                ' A VB array bound of 25 gives 26 slots, 0 to 25. Adding an attribute means
                ' raising the bound and filling the new index, because assigning past it throws,
                ' and a raised bound left unfilled passes a Nothing element to MakeObject.
                Dim do_maycontain(25) As String
                ' Slots 0 to 18 are the same shared block of serialized-data, extension and
                ' settings attributes that starts every class list in this file.
                do_maycontain(0) = "PS-SerializedData"
                do_maycontain(1) = "PS-SerializedDataType"
                do_maycontain(2) = "PS-HasSerializedData"
                do_maycontain(3) = "PS-ExtentionAttribute1"
                do_maycontain(4) = "PS-ExtentionAttribute2"
                do_maycontain(5) = "PS-ExtentionAttribute3"
                do_maycontain(6) = "PS-ExtentionAttribute4"
                do_maycontain(7) = "PS-ExtentionAttribute5"
                do_maycontain(8) = "PS-ExtentionAttribute6"
                do_maycontain(9) = "PS-ExtentionAttribute7"
                do_maycontain(10) = "PS-ExtentionAttribute8"
                do_maycontain(11) = "PS-ExtentionAttribute9"
                do_maycontain(12) = "PS-ExtentionAttribute10"
                do_maycontain(13) = "PS-ExtentionAttribute11"
                do_maycontain(14) = "PS-ExtentionAttribute12"
                do_maycontain(15) = "PS-ExtentionAttribute13"
                do_maycontain(16) = "PS-ExtentionAttribute14"
                do_maycontain(17) = "PS-ExtentionAttribute15"
                do_maycontain(18) = "PS-ExtendedSettings"
                do_maycontain(19) = "PS-OrgGUID"
                do_maycontain(20) = "PS-OrgName"
                do_maycontain(21) = "PS-Is55"
                do_maycontain(22) = "PS-VersionCode"
                do_maycontain(23) = "PS-VersionString"
                do_maycontain(24) = "PS-ExLegacyExchangeDN"
                do_maycontain(25) = "PS-DistinguishedName"




                ' Only a MayContain key is set, so MakeObject gets Nothing for this class's
                ' must-contain list.
                may_have.Add(ClassPropertyType.MayContain, do_maycontain)
                ' The key becomes the class's cn in DoClassObjects.
                _ClassesToAdd.Add("PS-ExchangeOrg", may_have)
            End Sub
            ''' <summary>
            ''' Queues PS-ConsoleHost, the only class here with a must-contain attribute.
            ''' </summary>
            Private Sub MakePSConsoleObject()
                Dim may_have As New Dictionary(Of ClassPropertyType, String())

                ' Bound 41 gives 42 slots: the shared 19 plus 23 host and session attributes.
                Dim do_maycontain(41) As String
                do_maycontain(0) = "PS-SerializedData"
                do_maycontain(1) = "PS-SerializedDataType"
                do_maycontain(2) = "PS-HasSerializedData"
                do_maycontain(3) = "PS-ExtentionAttribute1"
                do_maycontain(4) = "PS-ExtentionAttribute2"
                do_maycontain(5) = "PS-ExtentionAttribute3"
                do_maycontain(6) = "PS-ExtentionAttribute4"
                do_maycontain(7) = "PS-ExtentionAttribute5"
                do_maycontain(8) = "PS-ExtentionAttribute6"
                do_maycontain(9) = "PS-ExtentionAttribute7"
                do_maycontain(10) = "PS-ExtentionAttribute8"
                do_maycontain(11) = "PS-ExtentionAttribute9"
                do_maycontain(12) = "PS-ExtentionAttribute10"
                do_maycontain(13) = "PS-ExtentionAttribute11"
                do_maycontain(14) = "PS-ExtentionAttribute12"
                do_maycontain(15) = "PS-ExtentionAttribute13"
                do_maycontain(16) = "PS-ExtentionAttribute14"
                do_maycontain(17) = "PS-ExtentionAttribute15"
                do_maycontain(18) = "PS-ExtendedSettings"
                do_maycontain(19) = "PS-HostFQDN"
                do_maycontain(20) = "PS-HostIP"
                do_maycontain(21) = "PS-IsPaused"
                do_maycontain(22) = "PS-IsLicensed"
                do_maycontain(23) = "PS-LicenseInfo"
                do_maycontain(24) = "PS-SoftwareVersion"
                do_maycontain(25) = "PS-ActiveBatch"
                do_maycontain(26) = "PS-LastLoggedInUser"
                do_maycontain(27) = "PS-OSFullName"
                do_maycontain(28) = "PS-OSPlatform"
                do_maycontain(29) = "PS-OSVersion"
                do_maycontain(30) = "PS-OSPhysicalMemory"
                do_maycontain(31) = "PS-OSLCID"
                do_maycontain(32) = "PS-IsActive"
                do_maycontain(33) = "PS-CompletedBatches"
                do_maycontain(34) = "PS-RemotePauseRequested"
                do_maycontain(35) = "PS-IsSynchHost"
                do_maycontain(36) = "PS-SoftwareBinariesUNC"
                do_maycontain(37) = "PS-BatchDirUNC"
                do_maycontain(38) = "PS-MMMLicenseCount"

                do_maycontain(39) = "PS-HostCPUCount"
                do_maycontain(40) = "PS-HostCpuARCHITECTURE"
                do_maycontain(41) = "PS-HostCpuIDENTIFIER"

                ' One-slot array; PS-HostName is required on every object of this class, unlike
                ' all other names in this file, which are optional.
                Dim do_mustcontain(0) As String
                do_mustcontain(0) = "PS-HostName"

                may_have.Add(ClassPropertyType.MayContain, do_maycontain)
                ' Both keys are set, so DoClassObjects assigns both may_have and must_have for
                ' this class.
                may_have.Add(ClassPropertyType.MustContain, do_mustcontain)
                _ClassesToAdd.Add("PS-ConsoleHost", may_have)
            End Sub
            ''' <summary>
            ''' Queues PS-ADEnvironment, again may-contain only, with the shared block followed by
            ''' domain and forest details in slots 19 to 25.
            ''' </summary>
            Private Sub MakeADEnvironmentObject()
                Dim may_have As New Dictionary(Of ClassPropertyType, String())

                Dim do_maycontain(25) As String
                do_maycontain(0) = "PS-SerializedData"
                do_maycontain(1) = "PS-SerializedDataType"
                do_maycontain(2) = "PS-HasSerializedData"
                do_maycontain(3) = "PS-ExtentionAttribute1"
                do_maycontain(4) = "PS-ExtentionAttribute2"
                do_maycontain(5) = "PS-ExtentionAttribute3"
                do_maycontain(6) = "PS-ExtentionAttribute4"
                do_maycontain(7) = "PS-ExtentionAttribute5"
                do_maycontain(8) = "PS-ExtentionAttribute6"
                do_maycontain(9) = "PS-ExtentionAttribute7"
                do_maycontain(10) = "PS-ExtentionAttribute8"
                do_maycontain(11) = "PS-ExtentionAttribute9"
                do_maycontain(12) = "PS-ExtentionAttribute10"
                do_maycontain(13) = "PS-ExtentionAttribute11"
                do_maycontain(14) = "PS-ExtentionAttribute12"
                do_maycontain(15) = "PS-ExtentionAttribute13"
                do_maycontain(16) = "PS-ExtentionAttribute14"
                do_maycontain(17) = "PS-ExtentionAttribute15"
                do_maycontain(18) = "PS-ExtendedSettings"

                do_maycontain(19) = "PS-DomainControllerName"
                do_maycontain(20) = "PS-DomainNamingContext"
                do_maycontain(21) = "PS-DcOSVersion"
                do_maycontain(22) = "PS-ForestName"
                do_maycontain(23) = "PS-ForestMode"
                do_maycontain(24) = "PS-DomainName"
                do_maycontain(25) = "PS-TotalDCs"


                may_have.Add(ClassPropertyType.MayContain, do_maycontain)
                _ClassesToAdd.Add("PS-ADEnvironment", may_have)
            End Sub
            ''' <summary>
            ''' Queues PS-MigrationSelection with 44 optional attributes, bound 43.
            ''' </summary>
            Private Sub MakeMigrationSelectionObject()
                Dim may_have As New Dictionary(Of ClassPropertyType, String())

                ' Slots 19 onward add matching state, source and target identities,
                ' synchronization and timing attributes after the shared block.
                Dim do_maycontain(43) As String
                do_maycontain(0) = "PS-SerializedData"
                do_maycontain(1) = "PS-SerializedDataType"
                do_maycontain(2) = "PS-HasSerializedData"
                do_maycontain(3) = "PS-ExtentionAttribute1"
                do_maycontain(4) = "PS-ExtentionAttribute2"
                do_maycontain(5) = "PS-ExtentionAttribute3"
                do_maycontain(6) = "PS-ExtentionAttribute4"
                do_maycontain(7) = "PS-ExtentionAttribute5"
                do_maycontain(8) = "PS-ExtentionAttribute6"
                do_maycontain(9) = "PS-ExtentionAttribute7"
                do_maycontain(10) = "PS-ExtentionAttribute8"
                do_maycontain(11) = "PS-ExtentionAttribute9"
                do_maycontain(12) = "PS-ExtentionAttribute10"
                do_maycontain(13) = "PS-ExtentionAttribute11"
                do_maycontain(14) = "PS-ExtentionAttribute12"
                do_maycontain(15) = "PS-ExtentionAttribute13"
                do_maycontain(16) = "PS-ExtentionAttribute14"
                do_maycontain(17) = "PS-ExtentionAttribute15"
                do_maycontain(18) = "PS-ExtendedSettings"
                do_maycontain(19) = "PS-IsMatched"
                do_maycontain(20) = "PS-IsMigrated"
                do_maycontain(21) = "PS-SourceOrg-BL"
                do_maycontain(22) = "PS-TargetOrg-BL"
                do_maycontain(23) = "PS-SourceADEnvironment-BL"
                do_maycontain(24) = "PS-TargetADEnvironment-BL"
                do_maycontain(25) = "PS-SourceUserGUID"
                do_maycontain(26) = "PS-TargetUserGUID"
                do_maycontain(27) = "PS-SourceUserDistinguishedName"
                do_maycontain(28) = "PS-TargetUserDistinguishedName"
                do_maycontain(29) = "PS-SourceUserDisplayName"
                do_maycontain(30) = "PS-TargetUserDisplayName"
                do_maycontain(31) = "PS-IsFromSynchAgreement"
                do_maycontain(32) = "PS-SynchAgreement"
                do_maycontain(33) = "PS-SynchAgreementHost-BL"
                do_maycontain(34) = "PS-IsBackFill"
                do_maycontain(35) = "PS-IsDryRun"
                do_maycontain(36) = "PS-HasMertics"
                do_maycontain(37) = "PS-Batch-BL"
                do_maycontain(38) = "PS-SourceServerName"
                do_maycontain(39) = "PS-TargetExchServerName"
                do_maycontain(40) = "PS-TargetMailboxStore"
                do_maycontain(41) = "PS-HasStarted"
                do_maycontain(42) = "PS-WhenStarted"
                do_maycontain(43) = "PS-WhenCompleted"


                may_have.Add(ClassPropertyType.MayContain, do_maycontain)
                _ClassesToAdd.Add("PS-MigrationSelection", may_have)
            End Sub
            ''' <summary>
            ''' Queues PS-MigrationBatch with 31 optional attributes, bound 30.
            ''' </summary>
            Private Sub MakeMigrationBatchObject()
                Dim may_have As New Dictionary(Of ClassPropertyType, String())

                Dim do_maycontain(30) As String
                do_maycontain(0) = "PS-SerializedData"
                do_maycontain(1) = "PS-SerializedDataType"
                do_maycontain(2) = "PS-HasSerializedData"
                do_maycontain(3) = "PS-ExtentionAttribute1"
                do_maycontain(4) = "PS-ExtentionAttribute2"
                do_maycontain(5) = "PS-ExtentionAttribute3"
                do_maycontain(6) = "PS-ExtentionAttribute4"
                do_maycontain(7) = "PS-ExtentionAttribute5"
                do_maycontain(8) = "PS-ExtentionAttribute6"
                do_maycontain(9) = "PS-ExtentionAttribute7"
                do_maycontain(10) = "PS-ExtentionAttribute8"
                do_maycontain(11) = "PS-ExtentionAttribute9"
                do_maycontain(12) = "PS-ExtentionAttribute10"
                do_maycontain(13) = "PS-ExtentionAttribute11"
                do_maycontain(14) = "PS-ExtentionAttribute12"
                do_maycontain(15) = "PS-ExtentionAttribute13"
                do_maycontain(16) = "PS-ExtentionAttribute14"
                do_maycontain(17) = "PS-ExtentionAttribute15"
                do_maycontain(18) = "PS-ExtendedSettings"
                do_maycontain(19) = "PS-AssignedHost-BL"
                do_maycontain(20) = "PS-BatchName"
                do_maycontain(21) = "PS-TotalUsers"
                do_maycontain(22) = "PS-TargetOrg-BL"
                do_maycontain(23) = "PS-SourceOrg-BL"
                do_maycontain(24) = "PS-SourceADEnvironment-BL"
                do_maycontain(25) = "PS-TargetADEnvironment-BL"
                ' member is the only name in these lists without the PS- prefix; every other name
                ' matches the prefixed style of the rest of this file.
                do_maycontain(26) = "member"
                do_maycontain(27) = "PS-HasStarted"
                do_maycontain(28) = "PS-HasCompleted"
                do_maycontain(29) = "PS-WhenStarted"
                do_maycontain(30) = "PS-WhenCompleted"

                may_have.Add(ClassPropertyType.MayContain, do_maycontain)
                _ClassesToAdd.Add("PS-MigrationBatch", may_have)
            End Sub
            ''' <summary>
            ''' Queues PS-MigrationStat, the largest list: 58 optional attributes, bound 57.
            ''' </summary>
            Private Sub MakeMigrationStatsObject()
                Dim may_have As New Dictionary(Of ClassPropertyType, String())

                ' Slots 19 to 49 hold counters, durations, rates and state; slots 50 to 57 repeat
                ' source and target identifiers that PS-MigrationSelection also lists.
                Dim do_maycontain(57) As String
                do_maycontain(0) = "PS-SerializedData"
                do_maycontain(1) = "PS-SerializedDataType"
                do_maycontain(2) = "PS-HasSerializedData"
                do_maycontain(3) = "PS-ExtentionAttribute1"
                do_maycontain(4) = "PS-ExtentionAttribute2"
                do_maycontain(5) = "PS-ExtentionAttribute3"
                do_maycontain(6) = "PS-ExtentionAttribute4"
                do_maycontain(7) = "PS-ExtentionAttribute5"
                do_maycontain(8) = "PS-ExtentionAttribute6"
                do_maycontain(9) = "PS-ExtentionAttribute7"
                do_maycontain(10) = "PS-ExtentionAttribute8"
                do_maycontain(11) = "PS-ExtentionAttribute9"
                do_maycontain(12) = "PS-ExtentionAttribute10"
                do_maycontain(13) = "PS-ExtentionAttribute11"
                do_maycontain(14) = "PS-ExtentionAttribute12"
                do_maycontain(15) = "PS-ExtentionAttribute13"
                do_maycontain(16) = "PS-ExtentionAttribute14"
                do_maycontain(17) = "PS-ExtentionAttribute15"
                do_maycontain(18) = "PS-ExtendedSettings"
                do_maycontain(19) = "PS-SMTPEmail"
                do_maycontain(20) = "PS-TotalSourceItems"
                do_maycontain(21) = "PS-TotalSourceItemsAfter"
                do_maycontain(22) = "PS-TotalTargetItems"
                do_maycontain(23) = "PS-TotalTargetItemsAfter"
                do_maycontain(24) = "PS-TotalSize"
                do_maycontain(25) = "PS-ItemsMigrated"
                do_maycontain(26) = "PS-ItemsSkipped"
                do_maycontain(27) = "PS-BytesMigrated"
                do_maycontain(28) = "PS-MigrationDuration"
                do_maycontain(29) = "PS-MapiDuration"
                do_maycontain(30) = "PS-KbitsSec"
                do_maycontain(31) = "PS-MessageSec"
                do_maycontain(32) = "PS-MigrationState"
                do_maycontain(33) = "PS-DetailFilePath"
                do_maycontain(34) = "PS-MigDurationTotalSec"
                do_maycontain(35) = "PS-MapiDurationTotalSec"
                do_maycontain(36) = "PS-MaxBps"
                do_maycontain(37) = "PS-AVgBPs"
                do_maycontain(38) = "PS-MAPIWhenStarted"
                do_maycontain(39) = "PS-MAPIWhenCompleted"
                do_maycontain(40) = "PS-IsBackFillPass"
                do_maycontain(41) = "PS-SourceUserDisplayName"
                do_maycontain(42) = "PS-WhenStarted"
                do_maycontain(43) = "PS-WhenCompleted"
                do_maycontain(44) = "PS-Batch-BL"
                do_maycontain(45) = "PS-IsBackFill"
                do_maycontain(46) = "PS-IsDryRun"
                do_maycontain(47) = "PS-SourceServerName"
                do_maycontain(48) = "PS-TargetExchServerName"
                do_maycontain(49) = "PS-TargetMailboxStore"
                do_maycontain(50) = "PS-SourceOrg-BL"
                do_maycontain(51) = "PS-TargetOrg-BL"
                do_maycontain(52) = "PS-SourceADEnvironment-BL"
                do_maycontain(53) = "PS-TargetADEnvironment-BL"
                do_maycontain(54) = "PS-SourceUserGUID"
                do_maycontain(55) = "PS-TargetUserGUID"
                do_maycontain(56) = "PS-SourceUserDistinguishedName"
                do_maycontain(57) = "PS-TargetUserDistinguishedName"


                may_have.Add(ClassPropertyType.MayContain, do_maycontain)
                ' The class name is PS-MigrationStat, without the trailing s of the method name,
                ' and that name is what DoClassObjects looks up and creates.
                _ClassesToAdd.Add("PS-MigrationStat", may_have)
            End Sub

        End Class
    End Class
End Class
