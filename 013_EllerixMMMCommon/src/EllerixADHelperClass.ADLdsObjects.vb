Imports System.Net
Imports System.IO
Imports System.Net.Sockets
Imports System.ServiceProcess
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.DirectoryServices
Imports Ellerix.MMMCommon.DomainObjects
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Reflection

Partial Public Class EllerixADHelperClass

    Partial Public Class EllerixADHelper
        ''' <summary>
        ''' This class handles settings and the creation of the settings for ADLDS.
        ''' </summary>
        ''' <remarks>
        ''' If this class grows beyond creating the AD LDS Env, then perhaps we should create a nested class for handling the creation of ADLDS env and settings
        ''' </remarks>
        Partial Public Class ADLds : Implements IDisposable
            'OID range for ADLDS schema extensions
            Private Const RootAttributeOID As String = "1.2.840.113556.1.8000.2554.38466.30957.40782.22668.17042.5064666.1.2.{0}"

            'Containers \ Objects used with creating the ADLDS environment
            Private Const MigConsolesContainerName As String = "CN=Migration Consoles"
            ''' <summary>
            ''' These names are RDNs under the application partition root and are also passed as
            ''' ContainerPath. Renaming one leaves objects stored under the old name unreachable.
            ''' </summary>
            Private Const ExchangeOrgsContainerName As String = "CN=Exchange Organizations"
            Private Const MigrationSelectionsContainerName As String = "CN=Migration Selections"
            Private Const MigrationBatchesContainerName As String = "CN=Migration Batches"
            Private Const MigrationStatsContainerName As String = "CN=Migration Statistics"
            ''' <summary>
            ''' Both the connection info and the enable flag are written under this key.
            ''' </summary>
            Private Const RegistrySaveToLocation As String = "SOFTWARE\Ellerix\ADLDSConnectionInfo"

            ''' <summary>
            ''' Writes a single-valued Boolean schema attribute onto an entry the caller created.
            ''' adminDisplayName, lDAPDisplayName and name all take the same string.
            ''' </summary>
            Private Sub MakeBooleanAttribute(ByRef ObjNewAttribute As DirectoryEntry, ByVal strAttributeName As String, ByVal strSchemaNamingContext As String)
                ObjNewAttribute.Properties("instanceType").Add(DS_INSTANCETYPE_NC_IS_WRITEABLE)
                ' The OID's last arc is the current LastIssuedAttributeID; for example, 7 fills
                ' {0} with 7. Two attributes made with the same counter value would get the same
                ' attributeID.
                ObjNewAttribute.Properties("attributeID").Add(String.Format(RootAttributeOID, LastIssuedAttributeID))
                ObjNewAttribute.Properties("attributeSyntax").Add("2.5.5.8")
                ObjNewAttribute.Properties("isSingleValued").Add(True)
                ObjNewAttribute.Properties("showInAdvancedViewOnly").Add(True)
                ObjNewAttribute.Properties("adminDisplayName").Add(strAttributeName)
                ObjNewAttribute.Properties("adminDescription").Add(strAttributeName)
                ObjNewAttribute.Properties("oMSyntax").Add(1)
                ObjNewAttribute.Properties("searchFlags").Add(0)
                ObjNewAttribute.Properties("lDAPDisplayName").Add(strAttributeName)
                ObjNewAttribute.Properties("name").Add(strAttributeName)
                ObjNewAttribute.Properties("systemOnly").Add(False)
                ObjNewAttribute.Properties("systemFlags").Add(16)
                ObjNewAttribute.Properties("objectCategory").Add("CN=Attribute-Schema," & strSchemaNamingContext)
                ObjNewAttribute.CommitChanges()

                ' The counter moves only after CommitChanges succeeds. If the commit throws, the
                ' next attribute reuses the same ID.
                IncrementLastIssuedAttributeID()
            End Sub

            'Schema extensions objects
            Private Sub IncrementLastIssuedAttributeID()
                LastIssuedAttributeID += 1
            End Sub
            Private Sub IncrementLastIssuedClassID()
                LastIssuedClassID += 1
            End Sub

            ''' <summary>
            ''' Builds an OID of seven decimal arcs taken from a fresh GUID, placed under the fixed
            ''' root below. It returns an Object holding the string, because there is no As clause.
            ''' </summary>
            Private Function GenerateOID()
                'Generate a new GUID
                On Error Resume Next
                Dim strOID As New Object
                Dim strOIDRoot As New Object
                Dim strOIDSegment1 As New Object
                Dim strOIDSegment2 As New Object
                Dim strOIDSegment3 As New Object
                Dim strOIDSegment4 As New Object
                Dim strOIDSegment5 As New Object
                Dim strOIDSegment6 As New Object
                Dim strOIDSegment7 As New Object
                Dim strOIDSegment1Hex As New Object
                Dim strOIDSegment2Hex As New Object
                Dim strOIDSegment3Hex As New Object
                Dim strOIDSegment4Hex As New Object
                Dim strOIDSegment5Hex As New Object
                Dim strOIDSegment6Hex As New Object
                Dim strOIDSegment7Hex As New Object

                'Create a new Globally Unique ID
                strOID = System.Guid.NewGuid.ToString.Replace("-", "")
                ' Error suppression covers only the GUID creation. From here on, a failed CLng
                ' conversion throws to the caller.
                On Error GoTo 0

                'Break out the pieces of the OID needed by the ElleRix RangeOID - 1.2.840.113556.1.8000.2554
                'for this reason we are only using the last 6 segments of the GUID
                strOIDRoot = "1.2.840.113556.1.8000.2554"
                ' Mid is 1-based and works on the 32 hex digits left after removing the dashes.
                ' These segments take digits 2-5, 6-9, 11-14, 16-19 and 21-24; digits 1, 10, 15,
                ' 20 and 25 are never used.
                strOIDSegment1 = Trim(Mid(strOID, 2, 4))
                strOIDSegment2 = Trim(Mid(strOID, 6, 4))
                strOIDSegment3 = Trim(Mid(strOID, 11, 4))
                strOIDSegment4 = Trim(Mid(strOID, 16, 4))
                strOIDSegment5 = Trim(Mid(strOID, 21, 4))
                strOIDSegment6 = Trim(Mid(strOID, 26, 6))
                ' Only 32 digits exist, so starting at digit 32 yields a single hex digit (0-15),
                ' not six.
                strOIDSegment7 = Trim(Mid(strOID, 32, 6))


                'Convert to decimal to shorten the numbers so we don't hit the OID Base 14 character length
                strOIDSegment1Hex = CLng("&H" & strOIDSegment1)
                ' Each hex segment becomes a decimal arc. A 4-digit segment gives 0-65535 (for
                ' example "ffff" becomes 65535), and the 6-digit segment gives 0-16777215.
                strOIDSegment2Hex = CLng("&H" & strOIDSegment2)
                strOIDSegment3Hex = CLng("&H" & strOIDSegment3)
                strOIDSegment4Hex = CLng("&H" & strOIDSegment4)
                strOIDSegment5Hex = CLng("&H" & strOIDSegment5)
                strOIDSegment6Hex = CLng("&H" & strOIDSegment6)
                strOIDSegment7Hex = CLng("&H" & strOIDSegment7)

                'The new OID will look like:  1.2.840.113556.1.8000.2554.13534.41468.9488.17017.62373.24393.23044
                Return strOIDRoot & "." & strOIDSegment1Hex & "." & strOIDSegment2Hex & "." & strOIDSegment3Hex & "." & strOIDSegment4Hex & "." & strOIDSegment5Hex & "." & strOIDSegment6Hex & "." & strOIDSegment7Hex
            End Function

            ''' <summary>
            ''' Updates the selection object in the ADLDS
            ''' </summary>
            ''' <remarks></remarks>
            Public Function UpdateMigrationSelection(ByVal ci As AD_LDSSettings, ByVal sel As MigrationSelection, ByVal MigPack As MigrationPackage, Optional ByVal IsSynchObject As Boolean = False, Optional ByVal SynchHostDN As String = "", Optional ByVal SynchAgreementName As String = "") As String
                Dim Me_DN As String
                If ci Is Nothing Then Throw New NullReferenceException("The ADLDS Connection info is null")
                ' GetApplicationRoot returns Nothing when the partition is missing. The selection
                ' is then neither found nor created.
                Dim MigSel_BaseLevelContainer As DirectoryEntry = GetApplicationRoot(ci.ADLDSConnectionInfo, MigrationSelectionsContainerName)
                Dim MigSelDirectoryEntry As DirectoryEntry = Nothing
                Dim MigSelSourceID As String = String.Empty
                Me_DN = String.Empty

                ' The source GUID names the object only when one exists and the source is not
                ' Exchange 5.5. Either way the name comes from the source recipient, so a repeated
                ' call updates the same object instead of adding another.
                If sel.SourceRecipient.AdditionalProperties.ContainsKey("GUID") AndAlso Not MigPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange55 Then
                    MigSelSourceID = sel.SourceRecipient.AdditionalProperties.Item("GUID").ToString()
                Else
                    ' A legacy DN contains '=' signs. They are escaped so the value stays a single
                    ' CN component, e.g. "/o=Org/cn=Recipients" becomes "/o\=Org/cn\=Recipients".
                    MigSelSourceID = sel.SourceRecipient.LegacyExchangeDN.Replace("=", "\=")
                End If

                If Not MigSel_BaseLevelContainer Is Nothing Then
                    'locate a container for this item
                    If TestForObject(MigSel_BaseLevelContainer, "CN=" & MigSelSourceID) Then
                        MigSelDirectoryEntry = MigSel_BaseLevelContainer.Children.Find("CN=" & MigSelSourceID)
                    Else
                        'add the selection object to the environment
                        MigSelDirectoryEntry = MigSel_BaseLevelContainer.Children.Add("CN=" & MigSelSourceID, "PS-MigrationSelection")
                        ' A new selection is committed right away, so it exists before its
                        ' attributes are set. A second CommitChanges below saves the attributes.
                        MigSelDirectoryEntry.CommitChanges()
                    End If

                End If

                If Not MigSelDirectoryEntry Is Nothing Then
                    'Update/set object properites
                    SetProp(MigSelDirectoryEntry, "PS-IsMatched", sel.Matched, False)
                    ' Every update resets PS-IsMigrated to False, including updates to an existing
                    ' selection.
                    SetProp(MigSelDirectoryEntry, "PS-IsMigrated", False, False)

                    'Set DN objects for defining the Source and Target AD Environments, Exchange Org and ADLDS Console host DN objects
                    SetProp(MigSelDirectoryEntry, "PS-SourceOrg-BL", ci.ADLDS_SourceORGDN(False), False)
                    SetProp(MigSelDirectoryEntry, "PS-TargetOrg-BL", ci.ADLDS_TargetOrgDN(False), False)
                    SetProp(MigSelDirectoryEntry, "PS-SourceADEnvironment-BL", ci.ADLDS_SourceADDn(False), False)
                    SetProp(MigSelDirectoryEntry, "PS-TargetADEnvironment-BL", ci.ADLDS_TargetADDn(False), False)

                    SetProp(MigSelDirectoryEntry, "PS-IsFromSynchAgreement", IsSynchObject, False)

                    SetProp(MigSelDirectoryEntry, "PS-IsBackFill", MigPack.UseBackgroundMigrator, False)
                    SetProp(MigSelDirectoryEntry, "PS-IsDryRun", MigPack.IsDryRunMode, False)

                    SetProp(MigSelDirectoryEntry, "PS-HasMertics", False, False)

                    ' The batch link is written only when ci.ADLDS_BatchDN(False) is non-empty, so an existing
                    ' PS-Batch-BL is otherwise left as it was.
                    If Not String.IsNullOrEmpty(ci.ADLDS_BatchDN(False)) Then
                        SetProp(MigSelDirectoryEntry, "PS-Batch-BL", ci.ADLDS_BatchDN(False), False)
                    End If

                    ' The type name lets a later reader deserialize PS-SerializedData into a
                    ' MigrationPackage.
                    SetProp(MigSelDirectoryEntry, "PS-SerializedDataType", GetType(MigrationPackage).ToString, False)
                    SetProp(MigSelDirectoryEntry, "PS-SerializedData", HelperClass.Serialize(MigPack), False)
                    SetProp(MigSelDirectoryEntry, "PS-HasSerializedData", True, False)

                    If Not String.IsNullOrEmpty(sel.SourceRecipient.DisplayName) Then
                        SetProp(MigSelDirectoryEntry, "PS-SourceUserDisplayName", sel.SourceRecipient.DisplayName, False)
                    End If

                    If Not String.IsNullOrEmpty(sel.SourceRecipient.DN) Then
                        SetProp(MigSelDirectoryEntry, "PS-SourceUserDistinguishedName", sel.SourceRecipient.DN, False)
                    End If

                    ' Unlike the naming rule above, the source GUID is stored whenever one exists,
                    ' including for Exchange 5.5 sources.
                    If sel.SourceRecipient.AdditionalProperties.ContainsKey("GUID") Then
                        SetProp(MigSelDirectoryEntry, "PS-SourceUserGUID", sel.SourceRecipient.AdditionalProperties.Item("GUID").ToString(), False)
                    End If

                    If IsSynchObject Then
                        If Not String.IsNullOrEmpty(SynchAgreementName) Then
                            SetProp(MigSelDirectoryEntry, "PS-SynchAgreement", SynchAgreementName, False)
                        End If
                        If Not String.IsNullOrEmpty(SynchHostDN) Then
                            SetProp(MigSelDirectoryEntry, "PS-SynchAgreementHost-BL", SynchHostDN, False)
                        End If
                    End If

                    ' Target details are written only for matched selections. For unmatched ones,
                    ' any target values already on the object are left untouched.
                    If sel.Matched Then
                        If sel.TargetRecipient.AdditionalProperties.ContainsKey("GUID") Then
                            SetProp(MigSelDirectoryEntry, "PS-TargetUserGUID", sel.TargetRecipient.AdditionalProperties.Item("GUID").ToString(), False)
                        End If

                        If Not String.IsNullOrEmpty(sel.TargetRecipient.TargetDisplayName) Then
                            SetProp(MigSelDirectoryEntry, "PS-TargetUserDisplayName", sel.TargetRecipient.TargetDisplayName, False)
                        End If

                        If Not String.IsNullOrEmpty(sel.TargetRecipient.TargetDN) Then
                            SetProp(MigSelDirectoryEntry, "PS-TargetUserDistinguishedName", sel.TargetRecipient.TargetDN, False)
                        End If
                    End If

                    If Not String.IsNullOrEmpty(sel.SourceRecipient.SourceServerName) Then
                        SetProp(MigSelDirectoryEntry, "PS-SourceServerName", sel.SourceRecipient.SourceServerName, False)
                    End If


                    ' VB string equality treats Nothing as equal to String.Empty, so a Nothing
                    ' TargetServerName also takes this branch and falls back to the reprovision
                    ' server name. The Else branch is reached only with a non-empty name.
                    If sel.TargetRecipient.TargetServerName = String.Empty Then
                        If Not String.IsNullOrEmpty(sel.TargetRecipient.TargetReprovisionServerName) Then
                            SetProp(MigSelDirectoryEntry, "PS-TargetExchServerName", sel.TargetRecipient.TargetReprovisionServerName, False)
                        End If
                    Else
                        If Not String.IsNullOrEmpty(sel.TargetRecipient.TargetServerName) Then
                            SetProp(MigSelDirectoryEntry, "PS-TargetExchServerName", sel.TargetRecipient.TargetServerName, False)
                        End If
                    End If


                    If Not String.IsNullOrEmpty(sel.TargetRecipient.TargetMailStore) Then
                        SetProp(MigSelDirectoryEntry, "PS-TargetMailboxStore", sel.TargetRecipient.TargetMailStore, False)
                    End If

                    'get the DN
                    Me_DN = MigSelDirectoryEntry.Properties("distinguishedName").Value.ToString()
                    MigSelDirectoryEntry.CommitChanges()
                    MigSelDirectoryEntry.Close()
                    MigSelDirectoryEntry.Dispose()
                End If

                'dispose of resources
                If Not MigSel_BaseLevelContainer Is Nothing Then
                    MigSel_BaseLevelContainer.Close()
                    MigSel_BaseLevelContainer.Dispose()
                End If
                Return Me_DN
            End Function
            ''' <summary>
            ''' Updates the values/attributes with the information from the ldaps object
            ''' </summary>
            ''' <param name="Ci">The ADLDS_Connection Info</param>
            ''' <param name="ExOrg">Values pulled from the exchange organization</param>
            ''' <param name="ADLDS_ExOrgDN">the DN of this object that the function will set for other object </param>
            ''' <param name="ADLDS_ADDN">the DN of this object that the function will set for other object </param>
            ''' <param name="DC">The DC object to make these changes against</param>
            ''' <remarks></remarks>
            Public Sub UpdateExchangeOrgObject(ByVal Ci As ADLDSInfo, ByVal ExOrg As EXOrgInfo, ByVal DC As EllerixDomainController, ByRef ADLDS_ExOrgDN As String, ByRef ADLDS_ADDN As String)
                If Ci Is Nothing Then Throw New NullReferenceException("The ADLDS Connection info is null")

                'get the root container for this app in ADLDS
                Dim ADLDS_Root As DirectoryEntry = GetApplicationRoot(Ci, ExchangeOrgsContainerName)
                If ADLDS_Root Is Nothing Then Exit Sub
                Dim ADLDS_OrgContainer As DirectoryEntry = Nothing
                Dim orgIdentifierName As String = String.Empty

                'Determine the name of the org container: use the OrgGUID if there is one, else use the LegacyExchangeDN
                If ExOrg.OrgGUID <> String.Empty Then
                    orgIdentifierName = ExOrg.OrgGUID
                    ' Replace removes every "o=" in the value, not only a leading one.
                    If orgIdentifierName.Contains("o=") Then
                        orgIdentifierName = orgIdentifierName.Replace("o=", "")
                    End If
                Else
                    orgIdentifierName = ExOrg.LegacyExchangeDN
                End If


                'Create a container for this Org object to be stored within
                If Not ADLDS_Root Is Nothing Then
                    'locate a container for this item
                    If TestForObject(ADLDS_Root, "CN=" & orgIdentifierName) Then
                        ADLDS_OrgContainer = ADLDS_Root.Children.Find("CN=" & orgIdentifierName)
                    Else
                        'add the container for the exchange org to the root
                        ADLDS_OrgContainer = ADLDS_Root.Children.Add("CN=" & orgIdentifierName, "Container")
                        ADLDS_OrgContainer.CommitChanges()
                    End If
                End If

                Dim ADLDS_ExOrg As DirectoryEntry = Nothing
                If Not ADLDS_OrgContainer Is Nothing Then
                    'locate the exchange org object within the container
                    If TestForObject(ADLDS_OrgContainer, "CN=" & ExOrg.Name) Then
                        ADLDS_ExOrg = ADLDS_OrgContainer.Children.Find("CN=" & ExOrg.Name)
                    Else
                        'add the exchange org object to the container
                        ADLDS_ExOrg = ADLDS_OrgContainer.Children.Add("CN=" & ExOrg.Name, "PS-ExchangeOrg")
                    End If
                End If

                Dim ADLDS_AD As DirectoryEntry = Nothing
                Dim objADContainerName As String = String.Empty

                'Determine the name of the AD environment, if 5.5 or there is no dc.info object then use the DC hostname as the name of the object in AD, else use the AD name in the dc.info object
                If ExOrg.ExchangeVersionString.Contains("5.5") OrElse DC.DcInfo Is Nothing Then
                    objADContainerName = DC.DomainControllerFQDN
                Else
                    objADContainerName = DC.DcInfo.DCMemberofDomain
                End If

                ' The org object and the AD environment object are siblings inside the same
                ' per-organization container.
                If Not ADLDS_OrgContainer Is Nothing Then
                    'locate a container for this item
                    If TestForObject(ADLDS_OrgContainer, "CN=" & objADContainerName) Then
                        ADLDS_AD = ADLDS_OrgContainer.Children.Find("CN=" & objADContainerName)
                    Else
                        'add the AD object to the contaier
                        ADLDS_AD = ADLDS_OrgContainer.Children.Add("CN=" & objADContainerName, "PS-ADEnvironment")
                    End If
                End If

                'Add/Update the values to the object
                SetProp(ADLDS_ExOrg, "PS-OrgGUID", orgIdentifierName, False)
                SetProp(ADLDS_ExOrg, "PS-OrgName", ExOrg.Name, False)
                SetProp(ADLDS_ExOrg, "PS-VersionCode", ExOrg.ExchangeVersionCode, False)
                SetProp(ADLDS_ExOrg, "PS-VersionString", ExOrg.ExchangeVersionString, False)
                ' Both branches write PS-Is55, so a value left from an earlier import is always
                ' overwritten.
                If ExOrg.ExchangeVersionString.Contains("5.5") Then
                    SetProp(ADLDS_ExOrg, "PS-Is55", True, False)
                Else
                    SetProp(ADLDS_ExOrg, "PS-Is55", False, False)
                End If

                'Store the imported objects serialized so it can be used on another computer\user\run of this software.
                SetProp(ADLDS_ExOrg, "PS-SerializedDataType", GetType(EllerixADHelper.EXOrgInfo).ToString, False)
                SetProp(ADLDS_ExOrg, "PS-SerializedData", HelperClass.Serialize(ExOrg), False)
                SetProp(ADLDS_ExOrg, "PS-HasSerializedData", True, False)

                If ExOrg.LegacyExchangeDN <> String.Empty Then
                    SetProp(ADLDS_ExOrg, "PS-ExLegacyExchangeDN", ExOrg.LegacyExchangeDN, False)
                End If

                If ExOrg.DistinguishedName <> String.Empty Then
                    SetProp(ADLDS_ExOrg, "PS-DistinguishedName", ExOrg.DistinguishedName, False)
                End If


                ADLDS_ExOrg.CommitChanges()
                'get the DN
                ADLDS_ExOrgDN = ADLDS_ExOrg.Properties("distinguishedName").Value
                'dispose of resources
                ADLDS_ExOrg.Close()
                ADLDS_ExOrg.Dispose()

                'set the values for the AD in ADLDS object
                SetProp(ADLDS_AD, "PS-DomainControllerName", DC.DomainControllerName, False)
                SetProp(ADLDS_AD, "PS-DomainNamingContext", DC.DomainNamingContext, False)
                ' These four attributes keep their earlier values when DcInfo is Nothing.
                If Not DC.DcInfo Is Nothing Then
                    SetProp(ADLDS_AD, "PS-ForestName", DC.DcInfo.ForestName, False)
                    SetProp(ADLDS_AD, "PS-ForestMode", DC.DcInfo.ForestMode, False)
                    SetProp(ADLDS_AD, "PS-DomainName", DC.DcInfo.DCMemberofDomain, False)
                    SetProp(ADLDS_AD, "PS-TotalDCs", DC.DcInfo.TotalDCs, False)
                End If

                'Store the imported objects serialized so it can be used on another computer\user\run of this software.
                SetProp(ADLDS_AD, "PS-SerializedData", HelperClass.Serialize(DC), False)
                SetProp(ADLDS_AD, "PS-HasSerializedData", True, False)
                SetProp(ADLDS_AD, "PS-SerializedDataType", GetType(EllerixDomainController).ToString, False)

                ADLDS_AD.CommitChanges()
                'get the DN
                ADLDS_ADDN = ADLDS_AD.Properties("distinguishedName").Value
                'dispose of resources
                ADLDS_AD.Close()
                ADLDS_AD.Dispose()

                'Dispose object(s)
                ADLDS_OrgContainer.Close()
                ADLDS_OrgContainer.Dispose()
                ADLDS_Root.Close()
                ADLDS_Root.Dispose()
            End Sub

            Public Function MakeBatchObject(ByVal ci As AD_LDSSettings, ByVal Name As String, ByVal totalUsers As Integer) As String
                Dim me_DN As String
                If ci Is Nothing Then Throw New NullReferenceException("The ADLDS Connection info is null")
                Dim Batch_BaseLevelContainer As DirectoryEntry = GetApplicationRoot(ci.ADLDSConnectionInfo, MigrationBatchesContainerName)
                Dim BatchDirectoryEntry As DirectoryEntry = Nothing

                ' Every call adds a new batch named by a fresh GUID, so repeated calls with the
                ' same Name make separate batches. This requires the batches container to exist;
                ' when GetApplicationRoot returns Nothing, Children.Add throws.
                BatchDirectoryEntry = Batch_BaseLevelContainer.Children.Add("CN=" & Guid.NewGuid().ToString, "PS-MigrationBatch")
                ' The batch is committed before its attributes are set, and the second
                ' CommitChanges below saves them.
                BatchDirectoryEntry.CommitChanges()

                SetProp(BatchDirectoryEntry, "PS-BatchName", Name, False)
                SetProp(BatchDirectoryEntry, "PS-TotalUsers", totalUsers, False)
                SetProp(BatchDirectoryEntry, "PS-AssignedHost-BL", ci.ADLDS_ConsoleDN(False), False)
                SetProp(BatchDirectoryEntry, "PS-TargetOrg-BL", ci.ADLDS_TargetOrgDN(False), False)
                SetProp(BatchDirectoryEntry, "PS-SourceOrg-BL", ci.ADLDS_SourceORGDN(False), False)
                SetProp(BatchDirectoryEntry, "PS-SourceADEnvironment-BL", ci.ADLDS_SourceADDn(False), False)
                SetProp(BatchDirectoryEntry, "PS-TargetADEnvironment-BL", ci.ADLDS_TargetADDn(False), False)

                'get the DN
                me_DN = BatchDirectoryEntry.Properties("distinguishedName").Value.ToString()
                BatchDirectoryEntry.CommitChanges()
                BatchDirectoryEntry.Close()
                BatchDirectoryEntry.Dispose()
                'dispose of resources
                Batch_BaseLevelContainer.Close()
                Batch_BaseLevelContainer.Dispose()
                Return me_DN
            End Function
            ''' <summary>
            ''' Updates the console\Host\Client object's attributes in ADLDS
            ''' </summary>
            ''' <param name="Ci">THe adlds connection information</param>
            ''' <param name="Version">The version that hte software is running</param>
            ''' <param name="IsLicensed">Is the tool licensed or running in demo mode</param>
            ''' <param name="LicenseInfo">String object returned from the activation process</param>
            ''' <remarks></remarks>
            Public Sub UpdateConsoleObject(ByVal Ci As ADLDSInfo, ByVal Version As String, ByVal IsLicensed As Boolean, ByVal LicenseInfo() As String, ByVal BatchPath As String, ByVal MMMLicenseCount As Integer, ByRef ADLDS_ConsoleDN As String)
                If Ci Is Nothing Then Throw New NullReferenceException("The ADLDS Connection info is null")
                'get the root container for this app in ADLDS
                Dim ADLDS_Root As DirectoryEntry = GetApplicationRoot(Ci, MigConsolesContainerName)
                Dim ADLDS_HostObject As DirectoryEntry = Nothing

                'Locate or create the object for this host
                If Not ADLDS_Root Is Nothing Then
                    'locate a container for this item
                    If TestForObject(ADLDS_Root, "CN=" & My.Computer.Name) Then
                        ADLDS_HostObject = ADLDS_Root.Children.Find("CN=" & My.Computer.Name)
                    Else
                        'add the console host object to the container
                        ADLDS_HostObject = ADLDS_Root.Children.Add("CN=" & My.Computer.Name, "PS-ConsoleHost")
                    End If
                End If

                ' When the partition or host object is not available, nothing is written and
                ' ADLDS_ConsoleDN keeps its incoming value.
                If Not ADLDS_HostObject Is Nothing Then
                    Try
                    'This should stay set because its an exchange 2000 limitation of 20 characters for certain fields
                    'if we apply this limitation and the name has more than 20 character (not the norm in NetBos), then trim the extra characters
                    SetProp(ADLDS_HostObject, "PS-HostName", My.Computer.Name, True)
                    SetProp(ADLDS_HostObject, "PS-LastLoggedInUser", My.User.Name, False)
                    SetProp(ADLDS_HostObject, "PS-MMMLicenseCount", MMMLicenseCount, False)

                    'host information
                    SetProp(ADLDS_HostObject, "PS-OSFullName", My.Computer.Info.OSFullName, False)
                    SetProp(ADLDS_HostObject, "PS-OSPlatform", My.Computer.Info.OSPlatform, False)
                    SetProp(ADLDS_HostObject, "PS-OSVersion", My.Computer.Info.OSVersion, False)
                    SetProp(ADLDS_HostObject, "PS-OSPhysicalMemory", My.Computer.Info.TotalPhysicalMemory.ToString, False)
                    SetProp(ADLDS_HostObject, "PS-OSLCID", My.Computer.Info.InstalledUICulture.LCID, False)

                    'Check and set the software version and licensing information
                    SetProp(ADLDS_HostObject, "PS-SoftwareVersion", Version, False)
                    SetProp(ADLDS_HostObject, "PS-IsLicensed", IsLicensed, False)
                    SetProp(ADLDS_HostObject, "PS-LicenseInfo", LicenseInfo, False)

                    'store the UNCpath to the software location so other application can find it if they want
                    Dim pathToSoftware As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName)
                    ' Turns a local drive path into its administrative share, e.g. "C:\Tools\MMM"
                    ' on host PC1 becomes "\\PC1\C$\Tools\MMM". It assumes a "X:\" prefix; a path
                    ' shorter than three characters throws.
                    pathToSoftware = "\\" & My.Computer.Name & "\" & pathToSoftware.Substring(0, 1) & "$\" & pathToSoftware.Substring(3)
                    SetProp(ADLDS_HostObject, "PS-SoftwareBinariesUNC", pathToSoftware, False)

                    'Set the batch directory information
                    pathToSoftware = BatchPath
                    ' BatchPath follows the same drive-letter rule. An empty BatchPath throws at
                    ' Substring, before anything is committed.
                    pathToSoftware = "\\" & My.Computer.Name & "\" & pathToSoftware.Substring(0, 1) & "$\" & pathToSoftware.Substring(3)
                    SetProp(ADLDS_HostObject, "PS-BatchDirUNC", pathToSoftware, False)


                    'Look up the host entry using the NetBIOS name
                    Dim ipInfo As System.Net.IPHostEntry = Nothing

                    ' A name that cannot be resolved makes GetHostEntry throw. The method then
                    ' exits before CommitChanges, so none of this call's values are saved.
                    ipInfo = System.Net.Dns.GetHostEntry(My.Computer.Name)
                    If Not ipInfo Is Nothing Then
                        SetProp(ADLDS_HostObject, "PS-HostFQDN", ipInfo.HostName, False)


                        'Parse out the IP addresses, tagged with their address family
                        Dim hostIPs As New List(Of String)
                        For Each ip As System.Net.IPAddress In ipInfo.AddressList
                            If ip.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                                hostIPs.Add("IPv4:" & ip.ToString)
                            ElseIf ip.AddressFamily = Sockets.AddressFamily.InterNetworkV6 Then
                                hostIPs.Add("IPv6:" & ip.ToString)
                            End If
                        Next

                        SetProp(ADLDS_HostObject, "PS-HostIP", hostIPs.ToArray, False)
                    End If

                    Dim HostsCpuCount As Integer
                    Dim HostsCpuARCHITECTURE As String
                    Dim HostsCpuIDENTIFIER As String

                    HostsCpuCount = Environment.ProcessorCount
                    SetProp(ADLDS_HostObject, "PS-HostCPUCount", HostsCpuCount, False)

                    Try
                        ' GetEnvironmentVariable returns Nothing when the variable is unset, and
                        ' the attribute is then skipped. Any exception is swallowed so that CPU
                        ' details never block the update.
                        HostsCpuARCHITECTURE = Environment.GetEnvironmentVariable("PROCESSOR_ARCHITECTURE")
                        If Not HostsCpuARCHITECTURE Is Nothing Then
                            SetProp(ADLDS_HostObject, "PS-HostCpuARCHITECTURE", HostsCpuARCHITECTURE, False)
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        HostsCpuIDENTIFIER = Environment.GetEnvironmentVariable("PROCESSOR_IDENTIFIER")
                        If Not HostsCpuIDENTIFIER Is Nothing Then
                            SetProp(ADLDS_HostObject, "PS-HostCpuIDENTIFIER", HostsCpuIDENTIFIER, False)
                        End If
                    Catch ex As Exception
                    End Try

                    ' A new host object is created by this single commit, together with every
                    ' attribute set above.
                    ADLDS_HostObject.CommitChanges()
                    'get the DN
                    ADLDS_ConsoleDN = ADLDS_HostObject.Properties("distinguishedName").Value
                    Finally
                    'dispose of resources
                    ADLDS_HostObject.Close()
                    ADLDS_HostObject.Dispose()
                    ADLDS_Root.Close()
                    ADLDS_Root.Dispose()
                    End Try
                End If
            End Sub
            ''' <summary>
            ''' Builds out the base containers where the settings\objects are stored within the ADLDS instance
            ''' </summary>
            ''' <remarks></remarks>
            Public Sub BuildContainerStructure(ByVal Ci As ADLDSInfo)
                If Ci Is Nothing Then Throw New NullReferenceException("The ADLDS Connection info is null")
                BuildContainerStructure(Ci.ServerName, Ci.Port, Ci.ApplicationName, Ci.Domain, Ci.UserName, Ci.Password)
            End Sub
            ''' <summary>
            ''' This can be rerun safely: each base container is added only if it is missing. It
            ''' throws when the application partition itself does not exist.
            ''' </summary>
            Public Sub BuildContainerStructure(ByVal ServerName As String, ByVal Port As Integer, ByVal Name As String, ByVal domain As String, ByVal Username As String, ByVal Password As String)
                Dim appRoot As DirectoryEntry = GetApplicationRoot(ServerName, Port, Name, domain, Username, Password)

                If Not appRoot Is Nothing Then
                    Dim newContainer As DirectoryEntry = Nothing

                    'making the base container for migration consoles
                    If Not TestForObject(appRoot, MigConsolesContainerName) Then
                        newContainer = appRoot.Children.Add(MigConsolesContainerName, "container")
                        If Not newContainer Is Nothing Then
                            newContainer.CommitChanges()
                            newContainer.Close()
                            newContainer.Dispose()
                        End If
                    End If

                    'making the container for exchange organization objects
                    If Not TestForObject(appRoot, ExchangeOrgsContainerName) Then
                        newContainer = appRoot.Children.Add(ExchangeOrgsContainerName, "container")
                        If Not newContainer Is Nothing Then
                            newContainer.CommitChanges()
                            newContainer.Close()
                            newContainer.Dispose()
                        End If
                    End If

                    'making the base container for MigrationSelectionsContainerName
                    If Not TestForObject(appRoot, MigrationSelectionsContainerName) Then
                        newContainer = appRoot.Children.Add(MigrationSelectionsContainerName, "container")
                        If Not newContainer Is Nothing Then
                            newContainer.CommitChanges()
                            newContainer.Close()
                            newContainer.Dispose()
                        End If
                    End If

                    'making the base container for MigrationBatchesContainerName
                    If Not TestForObject(appRoot, MigrationBatchesContainerName) Then
                        newContainer = appRoot.Children.Add(MigrationBatchesContainerName, "container")
                        If Not newContainer Is Nothing Then
                            newContainer.CommitChanges()
                            newContainer.Close()
                            newContainer.Dispose()
                        End If
                    End If

                    'making the base container for MigrationStatsContainerName
                    If Not TestForObject(appRoot, MigrationStatsContainerName) Then
                        newContainer = appRoot.Children.Add(MigrationStatsContainerName, "container")
                        If Not newContainer Is Nothing Then
                            newContainer.CommitChanges()
                            newContainer.Close()
                            newContainer.Dispose()
                        End If
                    End If
                    appRoot.Close()
                    appRoot.Dispose()

                Else
                    Throw New Exception("Could not locate the application partition.")
                End If
            End Sub

            ''' <summary>
            ''' Gets the root of the application object\application partition in the adlds instance
            ''' </summary>
            ''' <param name="Ci">ADLDS Connection info object</param>
            ''' <returns>Directory entry for the application partion in adlds</returns>
            ''' <remarks></remarks>
            Public Function GetApplicationRoot(ByVal Ci As ADLDSInfo, Optional ByVal ContainerPath As String = "") As DirectoryEntry
                'test arguments
                If Ci Is Nothing Then Return Nothing
                Return GetApplicationRoot(Ci.ServerName, Ci.Port, Ci.ApplicationName, Ci.Domain, Ci.UserName, Ci.Password, ContainerPath)
            End Function
            Public Function GetApplicationRoot(ByVal ServerName As String, ByVal Port As Integer, ByVal Name As String, ByVal domain As String, ByVal Username As String, ByVal Password As String, Optional ByVal ContainerPath As String = "") As DirectoryEntry
                If DoesApplicationContainerExist(ServerName, Port, Name, domain, Username, Password) Then
                    If ContainerPath <> String.Empty Then
                        Return GetAdObject("LDAP://" & ServerName & ":" & Port.ToString & "/" & ContainerPath & ",dc=" & Name & ",dc=Application", domain, Username, Password, False, False, Nothing)
                    Else
                        Return GetAdObject("LDAP://" & ServerName & ":" & Port.ToString & "/dc=" & Name & ",dc=Application", domain, Username, Password, False, False, Nothing)
                    End If
                Else
                    Return Nothing
                End If
            End Function
            ''' <summary>
            ''' Tests to determine if a AD object is already located within a specified directory location
            ''' </summary>
            ''' <param name="Location">location to search for the objects</param>
            ''' <param name="Name">Name of the object(s) to locate</param>
            ''' <returns></returns>
            ''' <remarks>If called improperly returns false</remarks>
            Private Function TestForObject(ByVal Location As DirectoryEntry, ByVal Name As String) As Boolean
                ' DirectoryEntries.Find throws when the child does not exist, so "not found"
                ' normally arrives through the Catch. Name must be a full RDN such as "CN=x".
                Try
                    Dim found As DirectoryEntry = Location.Children.Find(Name)
                    If found Is Nothing Then
                        Return False
                    End If
                    found.Dispose()
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End Function
            ''' <summary>
            ''' Builds the application partition with a domainDNS class object
            ''' </summary>
            ''' <remarks></remarks>
            Public Sub BuildApplicationContainer(ByVal ServerName As String, ByVal Port As Integer, ByVal Name As String, ByVal domain As String, ByVal Username As String, ByVal Password As String)
                ' Returns early when the partition already exists, so repeated calls do not fail
                ' on a duplicate.
                If DoesApplicationContainerExist(ServerName, Port, Name, domain, Username, Password) Then
                    Exit Sub
                End If

                ' FastBind skips reading the object's class on bind.
                Dim appRoot As New DirectoryEntry("LDAP://" & ServerName & ":" & Port.ToString & "/DC=Application", Username, Password, AuthenticationTypes.Secure Or AuthenticationTypes.FastBind Or AuthenticationTypes.Delegation)
                Dim ApplicationContainer As DirectoryEntry
                ApplicationContainer = appRoot.Children.Add("DC=" & Name, "domainDNS")


                ' instanceType 5 marks the new domainDNS object as a writable naming-context head,
                ' which is what makes it an application partition rather than a plain child.
                ApplicationContainer.Properties("instanceType").Value = 5
                ApplicationContainer.Properties("description").Value = Name
                ApplicationContainer.CommitChanges()
                ApplicationContainer.Close()
                ApplicationContainer.Dispose()
                appRoot.CommitChanges()
                appRoot.Close()
                appRoot.Dispose()
            End Sub

            ''' <summary>
            ''' Saves the AD LDS connection information object to the registry and in memory
            ''' </summary>
            ''' <param name="IsEnabled">Determines if the ADLDS settings object should be used to connect to the ADLDS environment</param>
            ''' <remarks>Called once a user has selected to use adlds for migration</remarks>
            Public Overloads Sub SaveEnableStatus(ByVal IsEnabled As Boolean)
                'write to the registry 
                HelperClass.PersistAppSetting("UseADLSD", IsEnabled, True, RegistrySaveToLocation)
            End Sub
            ''' <summary>
            ''' IsEnabled defaults to False, so saving connection info without passing it also turns
            ''' the flag off.
            ''' </summary>
            Public Overloads Sub SaveADLDSConnectInfo(ByVal ServerName As String, ByVal Port As Integer, ByVal domain As String, ByVal Username As String, ByVal Password As String, Optional ByVal IsEnabled As Boolean = False)

                Dim ci As New ADLDSInfo
                ci.Enabled = IsEnabled
                ci.Domain = domain
                ci.Password = Password
                ci.Port = Port
                ci.ServerName = ServerName
                ci.UserName = Username

                'write to the registry 
                HelperClass.PersistAppSetting("ADLDS_ConnectionInfo", HelperClass.Serialize(ci), True, RegistrySaveToLocation)
                HelperClass.PersistAppSetting("UseADLSD", IsEnabled, True, RegistrySaveToLocation)
            End Sub
        End Class
    End Class
End Class
