' Defines the schema this helper writes to an AD LDS directory: a list of attribute names, each
' tagged with a storage kind, plus builders that turn a DirectoryEntry into an attributeSchema or
' classSchema object. RegisterDefaultProps only records names and kinds in _AttributesToAdd and
' does not touch the directory. Each Make method fills an entry supplied by the caller, stamps it
' with an OID formatted from a running counter, commits it, and only then advances the counter.
' Because of that order, builders must run one at a time, and a failed commit leaves the counter
' where it was for the next attempt. Attribute builders share the LastIssuedAttributeID counter,
' while MakeObject uses LastIssuedClassID with the RootClassesOID pattern below.
Imports System.Security.Principal
Imports System.DirectoryServices
Imports System.Collections.Generic

Partial Public Class EllerixADHelperClass


    Partial Public Class EllerixADHelper

        Partial Class ADLds
            Implements IDisposable


            ''' <summary>
            ''' OID pattern for new classSchema objects. MakeObject fills the {0} placeholder with
            ''' LastIssuedClassID, so a counter value of 3 gives a governsID ending in ".1.1.3".
            ''' Each class needs a distinct value, because the directory rejects a second schema
            ''' object with the same OID.
            ''' </summary>
            Private Const RootClassesOID As String = "1.2.840.113556.1.8000.2554.38466.30957.40782.22668.17042.5064666.1.1.{0}"

            ''' <summary>
            ''' Records each attribute name with the AttributeType kind that decides which Make
            ''' method it needs. Nothing is created in the directory here, and the order of the Add
            ''' calls is the order in which the entries are placed into _AttributesToAdd.
            ''' </summary>
            Private Sub RegisterDefaultProps()
                'Register basic properties required for our migration logic

                'Proc migration Metrics
                _AttributesToAdd.Add("PS-SMTPEmail", AttributeType.SingleValuedStringProp)

                ' PS-TotalSourceItems is registered as a plain string, while its "After"
                ' counterpart and the target totals below use the numeric-string kind. Entries
                ' stored under the two kinds get different attribute syntaxes.
                _AttributesToAdd.Add("PS-TotalSourceItems", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-TotalSourceItemsAfter", AttributeType.SingleValuedStringNumericProp)

                _AttributesToAdd.Add("PS-TotalTargetItems", AttributeType.SingleValuedStringNumericProp)
                _AttributesToAdd.Add("PS-TotalTargetItemsAfter", AttributeType.SingleValuedStringNumericProp)


                _AttributesToAdd.Add("PS-TotalSize", AttributeType.SingleValuedStringNumericProp)

                _AttributesToAdd.Add("PS-ItemsMigrated", AttributeType.SingleValuedStringNumericProp)
                _AttributesToAdd.Add("PS-ItemsSkipped", AttributeType.SingleValuedStringNumericProp)

                _AttributesToAdd.Add("PS-BytesMigrated", AttributeType.SingleValuedStringNumericProp)

                _AttributesToAdd.Add("PS-MigrationDuration", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-MapiDuration", AttributeType.SingleValuedStringProp)

                _AttributesToAdd.Add("PS-KbitsSec", AttributeType.SingleValuedStringNumericProp)

                _AttributesToAdd.Add("PS-MessageSec", AttributeType.SingleValuedStringNumericProp)
                'Process Flags
                _AttributesToAdd.Add("PS-MigrationState", AttributeType.SingleValuedStringProp)

                _AttributesToAdd.Add("PS-DetailFilePath", AttributeType.SingleValuedStringProp)

                _AttributesToAdd.Add("PS-MigDurationTotalSec", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-MapiDurationTotalSec", AttributeType.SingleValuedStringProp)

                _AttributesToAdd.Add("PS-MaxBps", AttributeType.SingleValuedStringNumericProp)
                _AttributesToAdd.Add("PS-AVgBPs", AttributeType.SingleValuedStringNumericProp)

                ' The DatetimeAttribute kind corresponds to MakeDateTimeAttribute, which gives the
                ' attribute a GeneralizedTime syntax.
                _AttributesToAdd.Add("PS-MAPIWhenStarted", AttributeType.DatetimeAttribute)
                _AttributesToAdd.Add("PS-MAPIWhenCompleted", AttributeType.DatetimeAttribute)

                ' BooleanProp entries are recorded here, but no Make method in this file builds a
                ' Boolean syntax.
                _AttributesToAdd.Add("PS-IsBackFillPass", AttributeType.BooleanProp)

                'Proc Batch Info
                _AttributesToAdd.Add("PS-AssignedHost-BL", AttributeType.SingleValuedStringProp) ' this is a back link 

                ' The "-BL" entries around here are registered as single-valued strings, not DNs,
                ' so the directory stores their values as text and does not check them as
                ' references.
                _AttributesToAdd.Add("PS-BatchName", AttributeType.SingleValuedStringProp)

                'Proc Batch Metrics
                _AttributesToAdd.Add("PS-TotalUsers", AttributeType.LargeIntegerProp)

                'Proc Flags
                _AttributesToAdd.Add("PS-HasStarted", AttributeType.BooleanProp)
                _AttributesToAdd.Add("PS-HasCompleted", AttributeType.BooleanProp)

                _AttributesToAdd.Add("PS-WhenStarted", AttributeType.DatetimeAttribute)
                _AttributesToAdd.Add("PS-WhenCompleted", AttributeType.DatetimeAttribute)

                'proc Mail user account
                _AttributesToAdd.Add("PS-IsMatched", AttributeType.BooleanProp)
                _AttributesToAdd.Add("PS-IsMigrated", AttributeType.BooleanProp)
                _AttributesToAdd.Add("PS-IsBackFill", AttributeType.BooleanProp)
                _AttributesToAdd.Add("PS-IsDryRun", AttributeType.BooleanProp)
                _AttributesToAdd.Add("PS-HasMertics", AttributeType.BooleanProp)


                _AttributesToAdd.Add("PS-Batch-BL", AttributeType.SingleValuedStringProp)

                _AttributesToAdd.Add("PS-SourceOrg-BL", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-TargetOrg-BL", AttributeType.SingleValuedStringProp)

                _AttributesToAdd.Add("PS-SourceADEnvironment-BL", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-TargetADEnvironment-BL", AttributeType.SingleValuedStringProp)

                _AttributesToAdd.Add("PS-SourceUserGUID", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-TargetUserGUID", AttributeType.SingleValuedStringProp)

                _AttributesToAdd.Add("PS-SourceUserDistinguishedName", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-TargetUserDistinguishedName", AttributeType.SingleValuedStringProp)

                _AttributesToAdd.Add("PS-SourceUserDisplayName", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-TargetUserDisplayName", AttributeType.SingleValuedStringProp)
                ' proc and user sync
                _AttributesToAdd.Add("PS-IsFromSynchAgreement", AttributeType.BooleanProp)
                _AttributesToAdd.Add("PS-SynchAgreement", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-SynchAgreementHost-BL", AttributeType.SingleValuedStringProp)

                'Environment
                _AttributesToAdd.Add("PS-SourceServerName", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-TargetExchServerName", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-TargetMailboxStore", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-DomainControllerName", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-DomainNamingContext", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-DcOSVersion", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-ForestName", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-ForestMode", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-DomainName", AttributeType.SingleValuedStringProp)
                ' LargeIntegerProp entries correspond to MakeLargeIntegerAttribute, which always
                ' creates a single-valued 64-bit integer attribute.
                _AttributesToAdd.Add("PS-TotalDCs", AttributeType.LargeIntegerProp)


                _AttributesToAdd.Add("PS-HostName", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-HostFQDN", AttributeType.SingleValuedStringProp)
                ' MultiValuedStringProp entries correspond to MakeStringAttribute called with
                ' isSingleValued False, so the attribute can hold several IP strings.
                _AttributesToAdd.Add("PS-HostIP", AttributeType.MultiValuedStringProp)
                _AttributesToAdd.Add("PS-IsPaused", AttributeType.BooleanProp)
                _AttributesToAdd.Add("PS-IsLicensed", AttributeType.BooleanProp)
                _AttributesToAdd.Add("PS-IsActive", AttributeType.BooleanProp)
                _AttributesToAdd.Add("PS-RemotePauseRequested", AttributeType.BooleanProp)
                _AttributesToAdd.Add("PS-LicenseInfo", AttributeType.MultiValuedStringProp)
                _AttributesToAdd.Add("PS-SoftwareVersion", AttributeType.SingleValuedStringNumericProp)
                _AttributesToAdd.Add("PS-ActiveBatch", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-LastLoggedInUser", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-OSFullName", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-OSPlatform", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-OSVersion", AttributeType.SingleValuedStringProp)

                _AttributesToAdd.Add("PS-OSPhysicalMemory", AttributeType.SingleValuedStringNumericProp)
                _AttributesToAdd.Add("PS-MMMLicenseCount", AttributeType.LargeIntegerProp)
                _AttributesToAdd.Add("PS-OSLCID", AttributeType.LargeIntegerProp)

                ' MultiValuedCollectionofDNsProp corresponds to MakeDNBasedAttribute with
                ' isSingleValued False, which lets the directory store a list of distinguished
                ' names.
                _AttributesToAdd.Add("PS-CompletedBatches", AttributeType.MultiValuedCollectionofDNsProp)

                ' soft reg
                _AttributesToAdd.Add("PS-IsSynchHost", AttributeType.BooleanProp)
                _AttributesToAdd.Add("PS-SoftwareBinariesUNC", AttributeType.SingleValuedStringProp)

                ' default batch location
                _AttributesToAdd.Add("PS-BatchDirUNC", AttributeType.SingleValuedStringProp)


                ' machine reg
                _AttributesToAdd.Add("PS-HostCPUCount", AttributeType.LargeIntegerProp)
                _AttributesToAdd.Add("PS-HostCpuARCHITECTURE", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-HostCpuIDENTIFIER", AttributeType.SingleValuedStringProp)

                ' org sync agreement
                _AttributesToAdd.Add("PS-OrgGUID", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-OrgName", AttributeType.SingleValuedStringProp)

                ' license related
                _AttributesToAdd.Add("PS-Is55", AttributeType.BooleanProp)
                _AttributesToAdd.Add("PS-VersionCode", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-VersionString", AttributeType.SingleValuedStringProp)


                'mapping properites
                _AttributesToAdd.Add("PS-ExLegacyExchangeDN", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-DistinguishedName", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-ExtentionAttribute1", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-ExtentionAttribute2", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-ExtentionAttribute3", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-ExtentionAttribute4", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-ExtentionAttribute5", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-ExtentionAttribute6", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-ExtentionAttribute7", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-ExtentionAttribute8", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-ExtentionAttribute9", AttributeType.SingleValuedStringProp)
                _AttributesToAdd.Add("PS-ExtentionAttribute10", AttributeType.SingleValuedStringProp)
                ' From ExtentionAttribute11 onward the extension slots are multi-valued, while
                ' slots 1 to 10 above are single-valued.
                _AttributesToAdd.Add("PS-ExtentionAttribute11", AttributeType.MultiValuedStringProp)
                _AttributesToAdd.Add("PS-ExtentionAttribute12", AttributeType.MultiValuedStringProp)
                _AttributesToAdd.Add("PS-ExtentionAttribute13", AttributeType.MultiValuedStringProp)
                _AttributesToAdd.Add("PS-ExtentionAttribute14", AttributeType.MultiValuedStringProp)
                _AttributesToAdd.Add("PS-ExtentionAttribute15", AttributeType.MultiValuedStringProp)

                _AttributesToAdd.Add("PS-ExtendedSettings", AttributeType.MultiValuedStringProp)

                ' storage for serialized objects


                _AttributesToAdd.Add("PS-HasSerializedData", AttributeType.BooleanProp)
                _AttributesToAdd.Add("PS-SerializedDataType", AttributeType.SingleValuedStringProp)

                ' ObjectBinaryData corresponds to MakeBinaryAttribute, which creates a
                ' single-valued octet-string attribute able to hold raw serialized bytes.
                _AttributesToAdd.Add("PS-SerializedData", AttributeType.ObjectBinaryData)

            End Sub ' RegisterDefaultProps

            ''' <summary>
            ''' Builds a single-valued binary attributeSchema entry. The entry is only filled and
            ''' committed here, never replaced, so the caller's reference still points to the same
            ''' object afterward. Every property must be set before CommitChanges, because the
            ''' directory validates the whole schema object when it is written.
            ''' </summary>
            Private Sub MakeBinaryAttribute(ByRef ObjNewAttribute As DirectoryEntry, ByVal strAttributeName As String, _
                    ByVal strSchemaNamingContext As String)

                ' Marks the new schema object as writable in its naming context, just as every
                ' other builder in this file does.
                ObjNewAttribute.Properties("instanceType").Add(DS_INSTANCETYPE_NC_IS_WRITEABLE)

                ' The OID is taken from the current counter value before the commit. The counter
                ' moves on only after a successful write, so two builders running at once could
                ' receive the same ID.
                ObjNewAttribute.Properties("attributeID").Add(String.Format(RootAttributeOID, LastIssuedAttributeID))
                ObjNewAttribute.Properties("attributeSyntax").Add("2.5.5.10")
                ObjNewAttribute.Properties("isSingleValued").Add(True)
                ' Hides the attribute from the standard views of directory administration tools.
                ObjNewAttribute.Properties("showInAdvancedViewOnly").Add(True)

                ObjNewAttribute.Properties("adminDisplayName").Add(strAttributeName)
                ObjNewAttribute.Properties("adminDescription").Add(strAttributeName)

                ObjNewAttribute.Properties("oMSyntax").Add(4) 'OctectString

                ' A searchFlags value of 0 means the attribute is not indexed, so filters on it
                ' cannot use an index.
                ObjNewAttribute.Properties("searchFlags").Add(0)
                ' lDAPDisplayName, name, adminDisplayName and adminDescription all receive the
                ' same string. An empty or duplicate name therefore fails at the commit rather
                ' than here.
                ObjNewAttribute.Properties("lDAPDisplayName").Add(strAttributeName)

                ObjNewAttribute.Properties("name").Add(strAttributeName)

                ObjNewAttribute.Properties("systemOnly").Add(False)
                ObjNewAttribute.Properties("systemFlags").Add(16)
                ' The objectCategory value is built by prefixing the schema naming context passed
                ' in by the caller, so that string must be the schema container's DN.
                ObjNewAttribute.Properties("objectCategory").Add("CN=Attribute-Schema," & strSchemaNamingContext)
                ' If CommitChanges throws, IncrementLastIssuedAttributeID is skipped, and the next
                ' attempt reuses the same attribute ID.
                ObjNewAttribute.CommitChanges()
                IncrementLastIssuedAttributeID()

            End Sub 'MakeBinaryAttribute

            ''' <summary>
            ''' Builds an attribute whose values are distinguished names. Unlike the binary and
            ''' large-integer builders, it lets the caller choose whether the attribute is
            ''' single-valued or multi-valued.
            ''' </summary>
            Private Sub MakeDNBasedAttribute(ByRef ObjNewAttribute As DirectoryEntry, ByVal strAttributeName As String, _
                   ByVal strSchemaNamingContext As String, ByVal isSingleValued As Boolean)

                ObjNewAttribute.Properties("instanceType").Add(DS_INSTANCETYPE_NC_IS_WRITEABLE)
                ObjNewAttribute.Properties("attributeID").Add(String.Format(RootAttributeOID, LastIssuedAttributeID))
                ObjNewAttribute.Properties("attributeSyntax").Add("2.5.5.1")
                ObjNewAttribute.Properties("isSingleValued").Add(isSingleValued)
                ObjNewAttribute.Properties("showInAdvancedViewOnly").Add(True)

                ObjNewAttribute.Properties("adminDisplayName").Add(strAttributeName)
                ObjNewAttribute.Properties("adminDescription").Add(strAttributeName)
                ObjNewAttribute.Properties("oMSyntax").Add(127) 'ObjectDN , as per http://msdn.microsoft.com/en-us/library/ms682918(VS.85).aspx

                ObjNewAttribute.Properties("searchFlags").Add(0)
                ObjNewAttribute.Properties("lDAPDisplayName").Add(strAttributeName)
                ObjNewAttribute.Properties("name").Add(strAttributeName)

                ObjNewAttribute.Properties("systemOnly").Add(False)
                ObjNewAttribute.Properties("systemFlags").Add(16)
                ObjNewAttribute.Properties("objectCategory").Add("CN=Attribute-Schema," & strSchemaNamingContext)


                ' Any exception from the commit is passed on to the caller. When that happens
                ' the ID is not advanced.
                Try
                    ObjNewAttribute.CommitChanges()
                    IncrementLastIssuedAttributeID()


                Catch ex As Exception
                    ' A bare Throw rethrows the original exception and keeps its stack trace, so
                    ' the caller sees the exact directory error.
                    Throw
                End Try


            End Sub 'MakeDNBasedAttribute

            ''' <summary>
            ''' Builds a structural classSchema entry derived from top, with cn as its naming
            ''' attribute. The optional and mandatory attribute lists come from the caller. Any
            ''' attribute named in those lists must already exist in the schema, or the commit
            ''' fails. The attribute builders above therefore need to run before this method.
            ''' </summary>
            Private Sub MakeObject(ByRef objNewClass As DirectoryEntry, ByVal strClassName As String, _
             ByVal strSchemaNamingContext As String, ByVal systemMayContain As String(), ByVal systemMustContain As String())

                ' Add a class object

                objNewClass.Properties("instanceType").Add(DS_INSTANCETYPE_NC_IS_WRITEABLE)
                objNewClass.Properties("subClassOf").Add("top")
                objNewClass.Properties("governsID").Add(String.Format(RootClassesOID, LastIssuedClassID))
                ' rDNAttID cn means instances are named "CN=..." under their parent, which is why
                ' cn is also added as mandatory further down.
                objNewClass.Properties("rDNAttID").Add("cn")
                objNewClass.Properties("showInAdvancedViewOnly").Add(True)

                objNewClass.Properties("adminDisplayName").Add(strClassName)
                objNewClass.Properties("adminDescription").Add(strClassName)
                ' An objectClassCategory value of 1 makes the class structural, so objects can be
                ' created directly from it.
                objNewClass.Properties("objectClassCategory").Add(1)

                objNewClass.Properties("lDAPDisplayName").Add(strClassName)
                objNewClass.Properties("name").Add(strClassName)

                objNewClass.Properties("systemOnly").Add(False)

                ' Restricts where instances may be created. Their parent must belong to one of
                ' these eight classes, or the directory refuses to create the object.
                objNewClass.Properties("systemPossSuperiors").AddRange(New String() {"organizationalUnit", "domainDNS", "container", "configuration", "nTDSService", "organization", "server", "subnet"})

                ' A null array is skipped, and so are null or empty names inside it. For example,
                ' {"PS-BatchName", "", Nothing} adds only PS-BatchName.
                If Not systemMayContain Is Nothing Then

                    For Each att As String In systemMayContain
                        If Not String.IsNullOrEmpty(att) Then
                            objNewClass.Properties("systemMayContain").Add(att)
                        End If
                    Next

                End If

                ' cn is always added first. A caller that also passes "cn" in systemMustContain
                ' therefore adds it a second time.
                objNewClass.Properties("systemMustContain").Add("cn")
                If Not systemMustContain Is Nothing Then
                    For Each att As String In systemMustContain
                        If Not String.IsNullOrEmpty(att) Then
                            objNewClass.Properties("systemMustContain").Add(att)
                        End If
                    Next
                End If
                ' The SDDL default security descriptor grants full access to Domain Admins (DA)
                ' and Local System (SY), and grants Authenticated Users (AU) read property, list
                ' children, list object and read control. New instances receive this descriptor
                ' unless one is supplied when they are created.
                objNewClass.Properties("defaultSecurityDescriptor").Add("D:" & _
                "(A;;RPWPCRCCDCLCLORCWOWDSDDTSW;;;DA)" & _
                 "(A;;RPWPCRCCDCLCLORCWOWDSDDTSW;;;SY)" & _
                "(A;;RPLCLORC;;;AU)")
                objNewClass.Properties("systemFlags").Add(16)
                objNewClass.Properties("defaultHidingValue").Add(False)
                objNewClass.Properties("objectCategory").Add("CN=Class-Schema," & strSchemaNamingContext)
                ' Instances take the container category as their objectCategory, so a search on
                ' objectCategory=container matches them and a search on the class name's category
                ' does not.
                objNewClass.Properties("defaultObjectCategory").Add("CN=container" & "," & strSchemaNamingContext)

                ' The class counter advances only after the write succeeds. If the commit throws,
                ' the same governsID is used on the next call.
                objNewClass.CommitChanges()
                IncrementLastIssuedClassID()


            End Sub 'MakeObject 

            ''' <summary>
            ''' Builds an attribute that accepts only numeric-string values. Values with non-digit
            ''' characters are rejected by the directory when written, not when this schema entry is
            ''' created.
            ''' </summary>
            Private Sub MakeStringNumericAttribute(ByRef ObjNewAttribute As DirectoryEntry, ByVal strAttributeName As String, _
              ByVal strSchemaNamingContext As String, ByVal isSingleValued As Boolean)

                ObjNewAttribute.Properties("instanceType").Add(DS_INSTANCETYPE_NC_IS_WRITEABLE)
                ObjNewAttribute.Properties("attributeID").Add(String.Format(RootAttributeOID, LastIssuedAttributeID))
                ObjNewAttribute.Properties("attributeSyntax").Add("2.5.5.6")
                ObjNewAttribute.Properties("isSingleValued").Add(isSingleValued)
                ObjNewAttribute.Properties("showInAdvancedViewOnly").Add(True)

                ObjNewAttribute.Properties("adminDisplayName").Add(strAttributeName)
                ObjNewAttribute.Properties("adminDescription").Add(strAttributeName)
                ObjNewAttribute.Properties("oMSyntax").Add(18) 'NumericString

                ObjNewAttribute.Properties("searchFlags").Add(0)
                ObjNewAttribute.Properties("lDAPDisplayName").Add(strAttributeName)
                ObjNewAttribute.Properties("name").Add(strAttributeName)
                ObjNewAttribute.Properties("systemOnly").Add(False)
                ObjNewAttribute.Properties("systemFlags").Add(16)
                ObjNewAttribute.Properties("objectCategory").Add("CN=Attribute-Schema," & strSchemaNamingContext)

                ' As in the other builders, the attribute counter advances only after
                ' CommitChanges returns.
                ObjNewAttribute.CommitChanges()
                IncrementLastIssuedAttributeID()


            End Sub 'MakeStringNumericAttribute

            ''' <summary>
            ''' Builds a time-valued attribute. Its values are written and read in generalized-time
            ''' string form.
            ''' </summary>
            Private Sub MakeDateTimeAttribute(ByRef ObjNewAttribute As DirectoryEntry, ByVal strAttributeName As String, _
                    ByVal strSchemaNamingContext As String, ByVal isSingleValued As Boolean)

                ObjNewAttribute.Properties("instanceType").Add(DS_INSTANCETYPE_NC_IS_WRITEABLE)
                ObjNewAttribute.Properties("attributeID").Add(String.Format(RootAttributeOID, LastIssuedAttributeID))
                ObjNewAttribute.Properties("attributeSyntax").Add("2.5.5.11")
                ObjNewAttribute.Properties("isSingleValued").Add(isSingleValued)
                ObjNewAttribute.Properties("showInAdvancedViewOnly").Add(True)

                ObjNewAttribute.Properties("adminDisplayName").Add(strAttributeName)
                ObjNewAttribute.Properties("adminDescription").Add(strAttributeName)
                ObjNewAttribute.Properties("oMSyntax").Add(24) 'GeneralizedTime as per http://msdn.microsoft.com/en-us/library/ms682918(VS.85).aspx

                ObjNewAttribute.Properties("searchFlags").Add(0)
                ObjNewAttribute.Properties("lDAPDisplayName").Add(strAttributeName)
                ObjNewAttribute.Properties("name").Add(strAttributeName)
                ObjNewAttribute.Properties("systemOnly").Add(False)
                ObjNewAttribute.Properties("systemFlags").Add(16)
                ObjNewAttribute.Properties("objectCategory").Add("CN=Attribute-Schema," & strSchemaNamingContext)


                ObjNewAttribute.CommitChanges()
                IncrementLastIssuedAttributeID()


            End Sub 'MakeDateTimeAttribute

            ''' <summary>
            ''' Builds a Unicode string attribute, either single-valued or multi-valued. It is the
            ''' only builder here that sets an upper length bound.
            ''' </summary>
            Private Sub MakeStringAttribute(ByRef ObjNewAttribute As DirectoryEntry, ByVal strAttributeName As String, _
                    ByVal strSchemaNamingContext As String, ByVal isSingleValued As Boolean)

                ObjNewAttribute.Properties("instanceType").Add(DS_INSTANCETYPE_NC_IS_WRITEABLE)
                ObjNewAttribute.Properties("attributeID").Add(String.Format(RootAttributeOID, LastIssuedAttributeID))
                ObjNewAttribute.Properties("attributeSyntax").Add("2.5.5.12")
                ObjNewAttribute.Properties("isSingleValued").Add(isSingleValued)
                ' rangeUpper set to Integer.MaxValue, 2147483647, lifts the per-value length cap
                ' to the largest 32-bit value. Any practical limit then comes from the server
                ' rather than the schema.
                ObjNewAttribute.Properties("rangeUpper").Add(Integer.MaxValue)
                ObjNewAttribute.Properties("showInAdvancedViewOnly").Add(True)
                ObjNewAttribute.Properties("adminDisplayName").Add(strAttributeName)
                ObjNewAttribute.Properties("adminDescription").Add(strAttributeName)
                ObjNewAttribute.Properties("oMSyntax").Add(64) 'DirectoryString as per http://msdn.microsoft.com/en-us/library/ms682918(VS.85).aspx

                ObjNewAttribute.Properties("searchFlags").Add(0)
                ObjNewAttribute.Properties("lDAPDisplayName").Add(strAttributeName)
                ObjNewAttribute.Properties("name").Add(strAttributeName)
                ObjNewAttribute.Properties("systemOnly").Add(False)
                ObjNewAttribute.Properties("systemFlags").Add(16)
                ObjNewAttribute.Properties("objectCategory").Add("CN=Attribute-Schema," & strSchemaNamingContext)


                ObjNewAttribute.CommitChanges()
                IncrementLastIssuedAttributeID()


            End Sub 'MakeStringAttribute

            ''' <summary>
            ''' Builds a 64-bit integer attribute. Unlike most builders, it takes no isSingleValued
            ''' parameter and is always single-valued.
            ''' </summary>
            Private Sub MakeLargeIntegerAttribute(ByRef ObjNewAttribute As DirectoryEntry, ByVal strAttributeName As String, _
                    ByVal strSchemaNamingContext As String)


                ObjNewAttribute.Properties("instanceType").Add(DS_INSTANCETYPE_NC_IS_WRITEABLE)
                ObjNewAttribute.Properties("attributeID").Add(String.Format(RootAttributeOID, LastIssuedAttributeID))
                ObjNewAttribute.Properties("attributeSyntax").Add("2.5.5.16")
                ObjNewAttribute.Properties("isSingleValued").Add(True)
                ObjNewAttribute.Properties("showInAdvancedViewOnly").Add(True)

                ObjNewAttribute.Properties("adminDisplayName").Add(strAttributeName)
                ObjNewAttribute.Properties("adminDescription").Add(strAttributeName)
                ObjNewAttribute.Properties("oMSyntax").Add(65) 'LargeInteger 

                ObjNewAttribute.Properties("searchFlags").Add(0)
                ObjNewAttribute.Properties("lDAPDisplayName").Add(strAttributeName)
                ObjNewAttribute.Properties("name").Add(strAttributeName)
                ObjNewAttribute.Properties("systemOnly").Add(False)
                ObjNewAttribute.Properties("systemFlags").Add(16)
                ObjNewAttribute.Properties("objectCategory").Add("CN=Attribute-Schema," & strSchemaNamingContext)


                ' A failed commit leaves LastIssuedAttributeID unchanged, as with every attribute
                ' builder in this file.
                ObjNewAttribute.CommitChanges()
                IncrementLastIssuedAttributeID()


            End Sub 'MakeLargeIntegerAttribute

        End Class ' ADLds
    End Class ' EllerixADHelper

End Class ' EllerixADHelperClass
