Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class Logic

    Public Class ScriptDirectoryObejcts
        Public Source As DirectoryEntry
        Public target As DirectoryEntry

        Public Sub New()

        End Sub

        Public Sub New(SourceDE As DirectoryEntry, targetDe As DirectoryEntry)
            Source = SourceDE
            target = targetDe
        End Sub
    End Class


    ''' <summary>
    ''' Retrieves a collection of all Exchange Servers in a given Exchange Organization
    ''' </summary>
    ''' <param name="exOrgInfo">Exchange Organizational information</param>
    ''' <param name="domainController">Forest domain controller</param>
    ''' <param name="ldapPort">LDAP Port</param>
    ''' <param name="domain">Explicit domain</param>
    ''' <param name="userName">Explicit username</param>
    ''' <param name="password">Explicit password</param>
    ''' <returns>List of Exchange Servers or nothing</returns>
    Public Shared Function GetExchangeServers(exOrgInfo As EXOrgInfo, domainController As String, Optional ldapPort As Integer = 389, Optional domain As String = "", Optional userName As String = "", Optional password As String = "") As List(Of EXServerInfo)
        Dim exServerList As List(Of EXServerInfo) = Nothing
        Dim rootDSE As DirectoryEntry = Nothing
        'Create LDAP query by getting rootDSE.
        Dim ldapDN As String = "LDAP://" & domainController & ":" & ldapPort.ToString & "/" & exOrgInfo.DistinguishedName

        Try
            If domain = String.Empty And userName = String.Empty Then
                rootDSE = LDAP.Common.GetAdObject(ldapDN, "", "", "", False, False, Nothing)
            Else
                rootDSE = LDAP.Common.GetAdObject(ldapDN, domain, userName, password, False, False, Nothing)
            End If

            Dim strObjectGUID As String = rootDSE.Guid.ToString
        Catch ex As Exception
            Exit Function
        End Try


        Try
            Dim SearchObject As DirectorySearcher
            SearchObject = New DirectorySearcher(rootDSE)

            SearchObject.PropertiesToLoad.Add(My.Resources.Strings.DistinguishedName)
            SearchObject.PropertiesToLoad.Add(My.Resources.Strings.LegacyExchangeDN)
            SearchObject.PropertiesToLoad.Add(("name"))
            SearchObject.PropertiesToLoad.Add("serialNumber")
            SearchObject.PropertiesToLoad.Add("whenCreated")
            SearchObject.SearchScope = SearchScope.Subtree
            SearchObject.PageSize = 99
            SearchObject.ReferralChasing = ReferralChasingOption.External
            SearchObject.Filter = "(objectCategory=msExchExchangeServer)"
            Using SearchObject
            Using resultCollection As SearchResultCollection = SearchObject.FindAll
                If resultCollection IsNot Nothing Then
                    If resultCollection.Count = 0 Then

                    Else
                        exServerList = New List(Of EXServerInfo)

                        Dim sr As EXServerInfo = Nothing
                        For Each result As SearchResult In resultCollection
                            Try
                                sr = New EXServerInfo
                                sr.LDAPPath = result.Path
                                If result.Properties.Contains(My.Resources.Strings.DistinguishedName) Then
                                    sr.DistinguishedName = (result.Properties(My.Resources.Strings.DistinguishedName)(0))
                                End If

                                If result.Properties.Contains(My.Resources.Strings.LegacyExchangeDN) Then
                                    sr.LegacyExchangeDN = (result.Properties(My.Resources.Strings.LegacyExchangeDN)(0))
                                End If

                                If result.Properties.Contains("serialNumber") Then
                                    sr.VersionInformation = (result.Properties("serialNumber")(0))
                                End If

                                If result.Properties.Contains("name") Then
                                    sr.ServerName = (result.Properties("name")(0))
                                End If

                                If result.Properties.Contains("whenCreated") Then
                                    sr.Installed = (result.Properties("whenCreated")(0))
                                End If
                                sr.StorageGroups = GetExchangeStorageGroupsFromServer(sr, domainController, ldapPort, domain, userName, password)
                            Finally
                                If sr IsNot Nothing Then
                                    exServerList.Add(sr)
                                End If
                            End Try
                        Next
                        rootDSE.Close()
                    End If

                End If
            End Using
            End Using
        Catch ex As Exception
        Finally
            rootDSE.Close()
        End Try
        Return exServerList
    End Function

    Public Shared Function GetExchangeOperatingModeFromForest(oExOrgInfo As EXOrgInfo, domainController As String, Optional ldapPort As Integer = 389, Optional domain As String = "", Optional userName As String = "", Optional password As String = "") As iBase.ExchangeOperatingMode
        Dim _OpMode As iBase.ExchangeOperatingMode = iBase.ExchangeOperatingMode.ExchangeModeUnknown
        If domainController = String.Empty Then Return _OpMode
        If IsNothing(oExOrgInfo) Then Return _OpMode
        Dim adminGroups As ArrayList = Nothing
        adminGroups = GetExchangeAdministrativeGroups(oExOrgInfo, domainController, ldapPort, domain, userName, password)
        If Not IsNothing(adminGroups) Then
            For i As Integer = 0 To (adminGroups.Count - 1)
                Dim ag As EXAdminGroup = Nothing
                ag = CType(adminGroups(i), EXAdminGroup)
                Try
                    Dim ldapPath As String = "LDAP://" & domainController & ":" & ldapPort & "/" & ag.DistinguishedName
                    Dim exEntry As DirectoryEntry
                    If domain = String.Empty Or userName = String.Empty Then
                        exEntry = LDAP.Common.GetAdObject(ldapPath, "", "", "", False, False, Nothing)
                    Else
                        exEntry = LDAP.Common.GetAdObject(ldapPath, domain, userName, password, False, False, Nothing)
                    End If

                    Try
                    Dim strObjectGUID As String = exEntry.NativeGuid ' Get my own objects GUID
                    Dim opMode As Integer = CInt(exEntry.Properties("msExchAdminGroupMode").Value)
                    Select Case opMode
                        Case 0 'Native
                            _OpMode = iBase.ExchangeOperatingMode.ExchangeNativeMode
                        Case 1
                            _OpMode = iBase.ExchangeOperatingMode.ExchangePure55
                        Case 2
                            _OpMode = iBase.ExchangeOperatingMode.ExchangeMixedMode
                        Case Else
                            _OpMode = iBase.ExchangeOperatingMode.ExchangeModeUnknown
                    End Select
                    Finally
                        exEntry.Close()
                    End Try
                Catch ex As Exception
                End Try
            Next
        End If
        Return _OpMode
    End Function

    Public Shared Function GetExchangeAdministrativeGroups(exOrgInfo As EXOrgInfo, domainController As String, Optional ldapPort As Integer = 389, Optional domain As String = "", Optional userName As String = "", Optional password As String = "") As ArrayList
        Dim exServerList As ArrayList = Nothing
        Dim rootDSE As DirectoryEntry = Nothing
        'Create LDAP query by getting rootDSE.
        Dim ldapDN As String = "LDAP://" & domainController & ":" & ldapPort.ToString & "/" & exOrgInfo.DistinguishedName


        Try
            If domain = String.Empty And userName = String.Empty Then
                rootDSE = LDAP.Common.GetAdObject(ldapDN, "", "", "", False, False, Nothing)
            Else
                rootDSE = LDAP.Common.GetAdObject(ldapDN, domain, userName, password, False, False, Nothing)
            End If

            Dim strObjectGUID As String = rootDSE.Guid.ToString
        Catch ex As Exception
            Exit Function
        End Try


        Try
            Dim resultCollection As SearchResultCollection = Nothing
            Dim SearchObject As DirectorySearcher
            SearchObject = New DirectorySearcher(rootDSE)

            SearchObject.PropertiesToLoad.Add(My.Resources.Strings.DistinguishedName)
            SearchObject.PropertiesToLoad.Add(My.Resources.Strings.LegacyExchangeDN)
            SearchObject.PropertiesToLoad.Add(("name"))
            SearchObject.SearchScope = SearchScope.Subtree
            SearchObject.PageSize = 99
            SearchObject.ReferralChasing = ReferralChasingOption.External
            SearchObject.Filter = "(objectClass=msExchAdminGroup)"
            resultCollection = SearchObject.FindAll
            Using resultCollection
            If resultCollection IsNot Nothing Then
                exServerList = New ArrayList
                For Each sr As SearchResult In resultCollection
                    Dim exAG As New EXAdminGroup
                    exAG.DistinguishedName = (sr.Properties(My.Resources.Strings.DistinguishedName)(0).ToString)
                    If sr.Properties.Contains(My.Resources.Strings.LegacyExchangeDN) AndAlso sr.Properties(My.Resources.Strings.LegacyExchangeDN).Count > 0 Then
                        exAG.LegacyExchangeDN = (sr.Properties(My.Resources.Strings.LegacyExchangeDN)(0).ToString)
                    End If
                    If sr.Properties.Contains("name") AndAlso sr.Properties("name").Count > 0 Then
                        exAG.Name = (sr.Properties("name")(0).ToString)
                    End If
                    exServerList.Add(exAG)
                Next
                rootDSE.Close()
            End If
            End Using

        Catch ex As Exception

        Finally
            rootDSE.Close()
        End Try
        Return exServerList
    End Function

    Public Shared Function GetExchangeVersion(credentials As EllerixDomainController) As Integer
        If credentials Is Nothing Then Return 0
        Dim rootDSE As DirectoryEntry = Nothing
        Dim exchangeSchemaContainer As DirectoryEntry = Nothing
        Dim targetSchemaContainerForExchange As DirectoryEntry = Nothing

        Try

            Dim ConfigContainer As String = "CN=Microsoft Exchange,CN=Services,CN=Configuration"
            Dim MsExchSchemaContainer As String = "CN=ms-Exch-Schema-Version-Pt,CN=Schema,CN=Configuration"

            'Pull down the RootDSE
            rootDSE = LDAP.Common.GetAdObject("LDAP://" & credentials.DomainControllerName & ":" & credentials.LdapPort.ToString & "/RootDse", credentials.Domain, credentials.UserName, credentials.Password, False, False, Nothing)
            Dim targetFullPathToConfigComponents As String = String.Empty
            Dim targetFullPathToExchangeSchemaParent As String = String.Empty

            'Construct the full path to the configuration Container
            targetFullPathToConfigComponents = ConfigContainer + "," + rootDSE.Properties("rootDomainNamingContext").Value
            'Construct the full path to the schemaContainerForExchange

            targetFullPathToExchangeSchemaParent = MsExchSchemaContainer + "," + rootDSE.Properties("rootDomainNamingContext").Value

            rootDSE.Close()

            'Get the configuration container guid
            exchangeSchemaContainer = LDAP.Common.GetAdObject("LDAP://" & credentials.DomainControllerName & ":" & credentials.LdapPort.ToString & "/" & targetFullPathToConfigComponents, credentials.Domain, credentials.UserName, credentials.Password, False, False, Nothing)
            Dim exchangeSchemaContainerGuid As Object = exchangeSchemaContainer.Guid
            exchangeSchemaContainer.Close()
            'Connect to the SchemaContainerForExchange in Targer viz a Viz the Exchange Schema Version Parent Node
            targetSchemaContainerForExchange = LDAP.Common.GetAdObject("LDAP://" & credentials.DomainControllerName & ":" & credentials.LdapPort.ToString & "/" & targetFullPathToExchangeSchemaParent, credentials.Domain, credentials.UserName, credentials.Password, False, False, Nothing)
            Dim targetSchemaContainerForExchangeGuid As Object = targetSchemaContainerForExchange.Guid


            Dim schemaRangeUpper As Integer = CInt(targetSchemaContainerForExchange.Properties("rangeUpper").Value)
            targetSchemaContainerForExchange.Close()
            Return schemaRangeUpper

        Catch ex As COMException
            Return 0
        Catch ex As Exception
            Return 0
        Finally
            If rootDSE IsNot Nothing Then rootDSE.Dispose()
            If exchangeSchemaContainer IsNot Nothing Then exchangeSchemaContainer.Dispose()
            If targetSchemaContainerForExchange IsNot Nothing Then targetSchemaContainerForExchange.Dispose()
        End Try
    End Function

    Public Shared Function GetGlobalCatalogs(Optional ByVal forest As Forest = Nothing) As GlobalCatalogCollection
        Dim returnCollection As GlobalCatalogCollection = Nothing
        If forest Is Nothing Then
            forest = GetForest("", "", "", "")
            If forest Is Nothing Then
                Exit Function
            End If
        End If
        Try
            returnCollection = forest.GlobalCatalogs
        Catch ex As Exception
            returnCollection = Nothing
        End Try
        Return returnCollection
    End Function

    <Serializable()> _
    Public Class uSNSynchData
        Public dnsHostName As String
        Public HighestCommitedUSN As Long
        Public invocationID As Guid
        Public Sub New()
            dnsHostName = String.Empty
            HighestCommitedUSN = 0
            invocationID = New Guid

        End Sub

        Public Sub SerializeToFile(ByVal FileName As String)

            ' You can serialize an object into a file, a database, over the network, etc.
            ' In this case, a file is used.
            Dim fs As FileStream = Nothing

            ' Creates a binary formatter to write the serialized object in binary format.
            Try
                fs = New FileStream(FileName, FileMode.Create)

                Dim f As New BinaryFormatter

                f.Serialize(fs, Me)

            Catch ex As Exception
                Throw ex
            Finally
                If fs IsNot Nothing Then
                    fs.Close()
                End If
            End Try

        End Sub

        Public Shared Function DeSerializeFromFile(ByVal file As String) As uSNSynchData
            Dim reader As FileStream = Nothing

            Try

                reader = New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim f As New BinaryFormatter

                Return DirectCast(f.Deserialize(reader), uSNSynchData)


            Catch ex As Exception

                Throw ex

            Finally

                Try

                    reader.Close()

                Catch ex As Exception

                    ' Do nothing...

                End Try

            End Try
        End Function
    End Class

    Public Enum ScriptMode
        Precript = 1
        PostjobScript = 2
        PostScript = 3
    End Enum

    <Flags()> _
    Public Enum ADGroupType

        SecurityGroupUniversal = &H80000008
        BuiltInLocalSecurity = &H80000005
        DistributionGroupUniversal = 8	' Universal Distribution Group.
        SecurityGroupDomainLocal = &H80000004	' Domain Local Security Group.
        DistributionGroupDomainLocal = 4	' Domain Local Distribution Group.
        SecurityGroupGlobal = &H80000002	' Global Security Group.
        DistributionGroupGlobal = 2	' Global Distribution Group.

    End Enum

    Public Shared Function GetForest(Optional domainController As String = "", Optional domain As String = "", Optional userName As String = "", Optional password As String = "") As Forest
        Dim resultForest As Forest = Nothing
        Dim forestContext As DirectoryContext = Nothing
        If domainController <> "" Then
            If userName = String.Empty OrElse domain = String.Empty Then
                forestContext = New DirectoryContext(DirectoryContextType.DirectoryServer, domainController)

            Else
                forestContext = New DirectoryContext(DirectoryContextType.DirectoryServer, domainController, domain & "\" & userName, password)
            End If
        Else
            forestContext = New DirectoryContext(DirectoryContextType.Forest)
        End If
        Try

            resultForest = Forest.GetForest(forestContext)
        Catch ex As Exception

        End Try

        Return resultForest

    End Function


End Class

#Region "options class"
<Serializable()> _
Public Class options
    Public DeleteAndRecreate As Boolean = False
    Public UseUSNBasedObjectTracking As Boolean = False
    Public LogInfo As New Loginfo
    Public FailObjectifTargetExists As Boolean = True
    Public TreatMatchingObjectsAsMatch As Boolean = False
    Public TargetLocation As String = String.Empty
    Public TargetObjectType As iBase.ObjectType = iBase.ObjectType.MailEnabledUser ' default to a migrated User object
    Public DefaultReplaceChar As String = "_"
    Public OverrideDefaultMailstoreAssignment As Boolean = False
    Public OverrideMailstoreAssignment As String = String.Empty
    Public UseRecipientPolicys As Boolean = True
    Public EnableCoExistance As Boolean = False
    Public CoExistanceSMTPNameSpace As String = String.Empty
    Public SourceCreds As NetCredential = Nothing
    Public TargetCreds As NetCredential = Nothing
    Public SourceFilter As New Synch_Filter
    Public UseLinkAttribute As Boolean = True
    Public LinkAttribute As iBase.LinkAttrib = iBase.LinkAttrib.extensionAttribute3  ' default to EXA3
    Public CustomLinkAttribute As String = String.Empty
    Public UpdateSourceWithX500 As Boolean = False
    Public HasRun As Boolean = False ' is this Agreetment Object seen the light of day via the engine
    Public LastRun As Date
    Public TotalFailed As Integer = 0
    Public TotalCompleted As Integer = 0
    Public TotalSkippedAsAlreadyMigrated As Object = 0
    Public TotalProcessed As Integer = 0
    Public LastTotalRunTime As New TimeSpan ' time it tooks last time to run
    Public PreserveSourceObjectContainerNames As Boolean = False
    Public AgreementDescription As String = String.Empty
    Public IsGroupMode As Boolean = False
    Public GroupOptions As GroupProps = Nothing
    Public UserOptions As UserProps = Nothing
    Public IsWhatIfMode As Boolean = False
    Public PreScript As ScriptOptions = Nothing
    Public PostScript As ScriptOptions = Nothing
    Public FinalizationScript As ScriptOptions = Nothing
    Public AgreementFileSystemLocation As String = String.Empty
    Public IsOffice365BasedTarget As Boolean = False

    Public Sub SerializeToFile(ByVal FileName As String)

        ' You can serialize an object into a file, a database, over the network, etc.
        ' In this case, a file is used.
        Dim fs As FileStream = Nothing

        ' Creates a binary formatter to write the serialized object in binary format.
        Try
            fs = New FileStream(FileName, FileMode.Create)

            Dim f As New BinaryFormatter

            f.Serialize(fs, Me)

        Catch ex As Exception
            Throw ex
        Finally
            If fs IsNot Nothing Then
                fs.Close()
            End If
        End Try

    End Sub

    Public Shared Function DeSerializeFromFile(ByVal file As String) As options
        Dim reader As FileStream = Nothing

        Try

            reader = New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim f As New BinaryFormatter

            Return DirectCast(f.Deserialize(reader), options)


        Catch ex As Exception

            Throw ex

        Finally

            Try

                reader.Close()

            Catch ex As Exception

                ' Do nothing...

            End Try

        End Try
    End Function
End Class
<Serializable()> _
Public Class Loginfo
    Public LogLocation As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Staging Logs\"
    Public LogFileName As String = String.Empty
    Public LogLevel As iBase.LogLevel = iBase.LogLevel.Low
End Class

<Serializable()> _
Public Class GroupProps
    Public RenamewithPrefix As Boolean = False
    Public RenameWithSuffix As Boolean = False
    Public Prefix As String = String.Empty
    Public Suffix As String = String.Empty
    Public PreserveGroupManager As Boolean = False
    Public PreserveGroupRestrictions As Boolean = False
    Public PreserveGroupLimits As Boolean = False
    Public PrePostSamAccountNameAttribute As Boolean = True
    Public ProcessSourceGroupMemberDeletes As Boolean = False ' default should be OFF.
End Class

<Serializable()> _
Public Class UserProps
    Public RenamewithPrefix As Boolean = False
    Public RenameWithSuffix As Boolean = False
    Public Prefix As String = String.Empty
    Public Suffix As String = String.Empty
    Public PrePostSamAccountNameAttribute As Boolean = True
End Class
<Serializable()> _
Public Class ScriptOptions
    Private _runScript As Boolean
    Private _waitForScript As Boolean
    Private _scriptFile As String
    Private _scriptEngine As String
    Private _scriptParameters As String
    Private _scriptParameterCollection As ParametersCollection

    Public Property RunScript() As Boolean
        Get
            Return Me._runScript
        End Get
        Set(ByVal value As Boolean)
            Me._runScript = value
        End Set
    End Property

    Public Property WaitForScript() As Boolean
        Get
            Return Me._waitForScript
        End Get
        Set(ByVal value As Boolean)
            Me._waitForScript = value
        End Set
    End Property

    Public Property ScriptFile() As String
        Get
            Return Me._scriptFile
        End Get
        Set(ByVal value As String)
            Me._scriptFile = value
        End Set
    End Property

    Public Property ScriptEngine() As String
        Get
            Return Me._scriptEngine
        End Get
        Set(ByVal value As String)
            Me._scriptEngine = value
        End Set
    End Property

    Public Property ScriptParameters() As String
        Get
            Return Me._scriptParameters
        End Get
        Set(ByVal value As String)
            Me._scriptParameters = value
        End Set
    End Property

    Public Property ScriptParameterCollection() As ParametersCollection
        Get
            Return Me._scriptParameterCollection
        End Get
        Set(ByVal value As ParametersCollection)
            Me._scriptParameterCollection = value
        End Set
    End Property

End Class
<Serializable()> _
Public Class ParametersCollection
    Inherits CollectionBase

    Public Function Add(ByVal item As ScriptParameter) As Integer

        Return InnerList.Add(item)

    End Function

    Public Sub Insert(ByVal index As Integer, ByVal item As ScriptParameter)

        InnerList.Insert(index, item)

    End Sub

    Public Sub Remove(ByVal item As ScriptParameter)

        InnerList.Remove(item)

    End Sub

    Public Function Contains(ByVal item As ScriptParameter) As Boolean

        Return InnerList.Contains(item)

    End Function

    Public Function IndexOf(ByVal item As ScriptParameter) As Integer

        Return InnerList.IndexOf(item)

    End Function

    Public Sub CopyTo(ByVal array() As ScriptParameter, ByVal index As Integer)

        InnerList.CopyTo(array, index)

    End Sub

    Default Public Property Item(ByVal index As Integer) As ScriptParameter
        Get
            Return CType(InnerList(index), ScriptParameter)
        End Get
        Set(ByVal value As ScriptParameter)
            InnerList(index) = value
        End Set
    End Property
End Class

<Serializable()> _
Public Class ScriptParameter
    Private _Id As String
    Private _Name As String
    Private _Description As String
    Private _Enable As Boolean
    Private _ReplacementParameter As String
    Private _PropertyIndex As String
    Private _Prefix As String
    Private _Suffix As String
    Private _formattedId As String

    Public Property Id() As String
        Get
            Return Me._Id
        End Get
        Set(ByVal value As String)
            Me._Id = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            Me._Name = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me._Description
        End Get
        Set(ByVal value As String)
            Me._Description = value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return Me._Enable
        End Get
        Set(ByVal value As Boolean)
            Me._Enable = value
        End Set
    End Property

    Public Property ReplacementParameter() As Object
        Get
            Return Me._ReplacementParameter
        End Get
        Set(ByVal value As Object)
            Me._ReplacementParameter = value
        End Set
    End Property

    Public Property PropertyIndex() As String
        Get
            Return Me._PropertyIndex
        End Get
        Set(ByVal value As String)
            Me._PropertyIndex = value
        End Set
    End Property

    Public Property Prefix() As String
        Get
            Return Me._Prefix
        End Get
        Set(ByVal value As String)
            Me._Prefix = value
        End Set
    End Property

    Public Property Suffix() As String
        Get
            Return Me._Suffix
        End Get
        Set(ByVal value As String)
            Me._Suffix = value
        End Set
    End Property

    Public Property FormattedId() As String
        Get
            Return Me._formattedId
        End Get
        Set(ByVal value As String)
            Me._formattedId = value
        End Set
    End Property

End Class
#End Region
