Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions

Public Class Common
    ''' <summary>
    ''' Mailbox users are told apart from mail-enabled users by homeMdb here versus targetAddress in
    ''' the next filter. Both filters leave out objects whose cn starts with the listed
    ''' system-mailbox prefixes.
    ''' </summary>
    Public Const _MailboxEnabledUser = "(&(objectCategory=person)(objectClass=user)(mailnickname=*)(homeMdb=*)(!cn=SystemMailbox{*)(!cn=DiscoverySearchMailbox*)(!cn=FederatedEmail.*))"
    Public Const _MailEnabledUser = "(&(objectCategory=person)(objectClass=user)(mailnickname=*)(targetAddress=*)(!cn=SystemMailbox{*)(!cn=DiscoverySearchMailbox*)(!cn=FederatedEmail.*))"
    Public Const _MailEnabledContact = "(&(objectCategory=person)(objectClass=contact)(mailnickname=*)(targetAddress=*))"
    Public Const _MailEnabledGroup = "(&(objectCategory=group)(mailnickname=*))"
    Public Const _MailEnabledPublicFolder = "(&(objectCategory=publicFolder)(mailnickname=*))"
    ''' <summary>
    ''' The filters from here down are wrappers whose {0} receives a primary filter such as
    ''' _MailboxEnabledUser, so the result ANDs that filter with the extra terms. The
    ''' userAccountControl terms use the bitwise-AND matching rule OID to test flag bit 2.
    ''' </summary>
    Public Const _FilterHideFromAddresslistOnly = "(&{0}(!msExchHideFromAddressLists=TRUE))"
    Public Const _FilterNotUserisDisbaledOnly = "(&{0}(!userAccountControl:1.2.840.113556.1.4.803:=2))"
    Public Const _FilterBothHideFromaddressbookandNotUserisDisabled = "(&{0}(!msExchHideFromAddressLists=TRUE)(!userAccountControl:1.2.840.113556.1.4.803:=2))"
    Public Const _FilterOnlyDisabled = "(&{0}(userAccountControl:1.2.840.113556.1.4.803:=2))"
    Public Const _filterOnlyHiddenFromAB = "(&{0}(msExchHideFromAddressLists=TRUE))"
    Public Const _FilterBothOnlyDisabledandOnlyHiddenFromAB = "(&{0}(msExchHideFromAddressLists=TRUE)(userAccountControl:1.2.840.113556.1.4.803:=2))"
    Public Const _FilterOnlyHiddenfromABandNOTdisabled = "(&{0}(msExchHideFromAddressLists=TRUE)(!userAccountControl:1.2.840.113556.1.4.803:=2))"
    Public Const _FilterOnlyDisabledAndNOTHiddenfromAB = "(&{0}(!msExchHideFromAddressLists=TRUE)(userAccountControl:1.2.840.113556.1.4.803:=2))"

    Public Const _AppName = "CollaborationSuite"
    Public Const _AgreementDir = "Connection Agreements"
    Public Const SynchTable = "ObjectMatchTable"
    Public Const MaxSamAccountName = 20
    Public Const MaxGroupSamAccountName = 256
    Public Const MaxRDN = 64
    Public Const GroupMemberResultFileName = "GroupMemberResults.Data.xml"
    Public Shared ReadOnly Property ApplicationDisplayVersion As String
        Get
            ' Only the major and minor parts are used, for example "4.2". The registry key path
            ' includes this string, so settings are kept separately for each major.minor release.
            Return Diagnostics.Process.GetCurrentProcess.MainModule.FileVersionInfo.FileMajorPart & "." & Diagnostics.Process.GetCurrentProcess.MainModule.FileVersionInfo.FileMinorPart()
        End Get
    End Property

    Public Enum ContainerType
        None = 0
        OU = 1
        CN = 2
    End Enum

    Public Shared ReadOnly Property GetOEMStatus() As Boolean
        Get
            Try
                ' OEM mode is detected only by the presence of UI.Data.dll in the application
                ' folder. Any exception while checking counts as non-OEM.
                Return IO.File.Exists(My.Application.Info.DirectoryPath & "\UI.Data.dll")
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    Public Shared ReadOnly ApplicatioName As Object = "Ellerix Collaboration Suite"
    Public Shared ReadOnly ApplicationNameOEM As Object = "DalleVia Collaboration Suite"
    Public Shared ReadOnly strCompanyName As Object = "Ellerix"
    Public Shared ReadOnly strOEMName As Object = "DalleVia"
    ''' <summary>
    ''' Picks one of the two company strings above by the OEM flag. Callers pass GetOEMStatus so the
    ''' registry path matches the installed branding.
    ''' </summary>
    Public Shared ReadOnly Property CompnayName(IsOem As Boolean) As String
        Get
            If IsOem = False Then
                Return strCompanyName
            Else
                Return strOEMName
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ApplicationName(isOem As Boolean) As String
        Get
            If isOem = False Then
                Return ApplicatioName
            Else
                Return ApplicationNameOEM
            End If
        End Get
    End Property

    Public Shared GroupSynchEnabled As Boolean = True

    Public Shared ReadOnly Office365LinkAttributeUserDisplay As String = "EllerixSystemObject{f4790925-dd57-4a6c-8df0-ec5c7e72c4a0}"
    Public Shared ReadOnly Office365LinkAttributeUserName As String = "psaf4790925"
    Public Shared ReadOnly Office365ServiceAccountWarning As String = "(THIS IS A SYSTEM OBJECT - DO NOT DELETE)"

    ''' <summary>
    ''' Maps the four flag combinations to one of the wrapper templates, with PrimaryFilter
    ''' substituted for {0}. For example, DontShowDisabledUser=True with all other flags False
    ''' returns "(&amp;" + PrimaryFilter + "(!userAccountControl:...:=2))". When no flag is set, or
    ''' the combination is not listed (such as all four True), PrimaryFilter is returned unchanged.
    ''' </summary>
    Public Shared Function DoFilterString(PrimaryFilter As String, DontShowHiddenFromAB As Boolean, DontShowDisabledUser As Boolean, showOnlyHiddenfromAB As Boolean, showOnlyDisabledUsers As Boolean) As String
        If DontShowDisabledUser = False AndAlso DontShowHiddenFromAB = False AndAlso showOnlyDisabledUsers = False AndAlso showOnlyHiddenfromAB = False Then
            Return PrimaryFilter
        ElseIf DontShowDisabledUser = False AndAlso DontShowHiddenFromAB = True AndAlso showOnlyDisabledUsers = False AndAlso showOnlyHiddenfromAB = False Then
            Return String.Format(_FilterHideFromAddresslistOnly, PrimaryFilter)
        ElseIf DontShowDisabledUser = True AndAlso DontShowHiddenFromAB = False AndAlso showOnlyDisabledUsers = False AndAlso showOnlyHiddenfromAB = False Then
            Return String.Format(_FilterNotUserisDisbaledOnly, PrimaryFilter)
        ElseIf DontShowDisabledUser = True AndAlso DontShowHiddenFromAB = True AndAlso showOnlyDisabledUsers = False AndAlso showOnlyHiddenfromAB = False Then
            Return String.Format(_FilterBothHideFromaddressbookandNotUserisDisabled, PrimaryFilter)
        ElseIf DontShowDisabledUser = False AndAlso DontShowHiddenFromAB = False AndAlso showOnlyDisabledUsers = True AndAlso showOnlyHiddenfromAB = False Then
            Return String.Format(_FilterOnlyDisabled, PrimaryFilter)
        ElseIf DontShowDisabledUser = False AndAlso DontShowHiddenFromAB = False AndAlso showOnlyDisabledUsers = False AndAlso showOnlyHiddenfromAB = True Then
            Return String.Format(_filterOnlyHiddenFromAB, PrimaryFilter)
        ElseIf DontShowDisabledUser = False AndAlso DontShowHiddenFromAB = False AndAlso showOnlyDisabledUsers = True AndAlso showOnlyHiddenfromAB = True Then
            Return String.Format(_FilterBothOnlyDisabledandOnlyHiddenFromAB, PrimaryFilter)
        ElseIf DontShowDisabledUser = True AndAlso DontShowHiddenFromAB = False AndAlso showOnlyDisabledUsers = False AndAlso showOnlyHiddenfromAB = True Then
            Return String.Format(_FilterOnlyHiddenfromABandNOTdisabled, PrimaryFilter)
        ElseIf DontShowDisabledUser = False AndAlso DontShowHiddenFromAB = True AndAlso showOnlyDisabledUsers = True AndAlso showOnlyHiddenfromAB = False Then
            Return String.Format(_FilterOnlyDisabledAndNOTHiddenfromAB, PrimaryFilter)
        Else
            Return PrimaryFilter
        End If
    End Function
    Public Shared ReadOnly Property ConnectionAgreementDir() As String
        Get
            Dim datadir = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData.Replace(FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileVersion.ToString, "").Replace("\" & My.Application.Info.ProductName, "")
            ' _AppName equals the literal "CollaborationSuite" used in these paths, so the parent
            ' created below is the parent of the agreements folder.
            If IO.Directory.Exists(datadir & "CollaborationSuite\Connection Agreements") = False Then
                'create directory if doesn't exist
                If IO.Directory.Exists(datadir & _AppName) = False Then
                    Try
                        IO.Directory.CreateDirectory(datadir & _AppName)
                    Catch ex As Exception
                        ' Failing to create either folder makes the property return an empty
                        ' string rather than throw, so callers must check for String.Empty.
                        Return String.Empty
                    End Try
                End If
                If IO.Directory.Exists(datadir & "CollaborationSuite\Connection Agreements") = False Then
                    Try
                        IO.Directory.CreateDirectory(datadir & "CollaborationSuite\Connection Agreements")
                        Return datadir & "CollaborationSuite\Connection Agreements"

                    Catch ex As Exception
                        Return String.Empty
                    End Try
                End If
            Else
                Return datadir & "CollaborationSuite\Connection Agreements"

            End If

            ' Reached only when the agreements folder already exists at the second check, after
            ' the first check had not found it.
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' CreateSubKey opens the key, or creates it if missing, with read/write access. Any failure,
    ''' such as lacking rights under HKLM, returns Nothing instead of throwing.
    ''' </summary>
    Public Shared Function GetRegistrySettingsKey(ApplicationName As String, ApplicationVersion As String, CompanyName As String, Optional SettingName As String = "Control", Optional UseHKLM As Boolean = False, Optional RegistryLocation As String = "") As Microsoft.Win32.RegistryKey
        Dim regKey As Microsoft.Win32.RegistryKey = Nothing

        Try
            Dim strRegistryLocation As String = ""
            If RegistryLocation <> String.Empty Then
                strRegistryLocation = RegistryLocation
            Else
                ' Example without an override: "SOFTWARE\Ellerix\Ellerix Collaboration Suite
                ' 4.2\Control". A non-empty RegistryLocation replaces the whole path and ignores
                ' the name parts.
                strRegistryLocation = "SOFTWARE\" & CompanyName & "\" & ApplicationName & " " & ApplicationVersion & "\" & SettingName
            End If
            If UseHKLM Then
                regKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(strRegistryLocation, Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
            Else
                regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(strRegistryLocation, Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
            End If

        Catch ex As Exception
            Return Nothing
        End Try
        Return regKey
    End Function



    ''' <summary>
    ''' When RegistryLocation is empty, UseHKLM is not passed on, so the key is always opened under
    ''' HKCU. HKLM is honored only together with an explicit RegistryLocation.
    ''' </summary>
    Public Shared Function GetAppSettingContainerFromRegistry(Optional containerName As String = "Control", Optional UseHKLM As Boolean = False, Optional RegistryLocation As String = "") As Microsoft.Win32.RegistryKey
        If RegistryLocation = String.Empty Then
            Return GetRegistrySettingsKey(Common.ApplicationName(Common.GetOEMStatus), Common.ApplicationDisplayVersion, Common.CompnayName(Common.GetOEMStatus), containerName)
        Else
            Return GetRegistrySettingsKey(Common.ApplicationName(Common.GetOEMStatus), Common.ApplicationDisplayVersion, Common.CompnayName(Common.GetOEMStatus), containerName, UseHKLM, RegistryLocation)
        End If

    End Function

    ''' <summary>
    ''' Supplies the last-resort value when neither the registry nor the _default table has the
    ''' setting. A string array type gets an empty array, and a complex type stays Nothing.
    ''' </summary>
    Private Shared Function ReturnDefault(settingType As AppSettingType) As Object
        Dim ReturnValue As Object = Nothing

        Select Case settingType
            Case AppSettingType.LOGICALTYPE
                ReturnValue = False
            Case AppSettingType.NUMERICTYPE
                ReturnValue = 0
            Case AppSettingType.STRINGTYPE
                ReturnValue = String.Empty
            Case AppSettingType.COMPLEXTYPE
                ReturnValue = Nothing
            Case AppSettingType.STRINGARRAYTYPE
                Return New String() {}
        End Select
        Return ReturnValue
    End Function

    Public Enum AppSettingType
        NUMERICTYPE
        LOGICALTYPE
        STRINGTYPE
        COMPLEXTYPE
        STRINGARRAYTYPE
    End Enum

    ''' <summary>
    ''' Case-insensitive table of built-in defaults, filled on first use by RegisterDefaults.
    ''' </summary>
    Private Shared _default As Dictionary(Of String, Object) = Nothing

    ''' <summary>
    ''' If the key cannot be opened, regkey is Nothing and GetValue throws. The Catch then uses the
    ''' registered default, and Finally applies the type default. A missing value is returned as the
    ''' _default entry, or Nothing.
    ''' </summary>
    Public Shared Function ObtainAppSetting(settingName As String, settingType As AppSettingType, Optional settingContainer As String = "Control", Optional UseHKLM As Boolean = False, Optional RegistryLocation As String = "") As Object
        Dim returnvalue As Object = Nothing
        Try
            Using regkey As Microsoft.Win32.RegistryKey = Common.GetAppSettingContainerFromRegistry(settingContainer, UseHKLM, RegistryLocation)
                returnvalue = regkey.GetValue(settingName, GetDefault(settingName))
                ' A single string read for a complex setting is wrapped as a one-element string
                ' array, so callers can treat both stored forms alike.
                If settingType = AppSettingType.COMPLEXTYPE And TypeOf (returnvalue) Is String Then
                    returnvalue = New String() {returnvalue}
                End If
            End Using
        Catch ex As Exception
            returnvalue = GetDefault(settingName)
        Finally
            If returnvalue Is Nothing Then
                returnvalue = ReturnDefault(settingType)
            End If
            ' DWORD values come back as Integer, so logical settings stored that way are converted
            ' here. Zero becomes False and any other number becomes True.
            If settingType = AppSettingType.LOGICALTYPE And TypeOf (returnvalue) Is Integer Then
                returnvalue = Convert.ToBoolean(returnvalue)
            End If
        End Try
        Return returnvalue
    End Function
    ''' <summary>
    ''' Infers the kind of a setting from the .NET type of its stored value in the default "Control"
    ''' key under HKCU. A missing value or a multi-string value gives COMPLEXTYPE. Registered
    ''' defaults are consulted only when reading throws.
    ''' </summary>
    Public Shared Function ObtainAppSettingType(settingname As String) As AppSettingType
        Dim answer As Object
        Try
            Using regkey As Microsoft.Win32.RegistryKey = Common.GetRegistrySettingsKey(Common.ApplicationName(Common.GetOEMStatus), Common.ApplicationDisplayVersion, Common.CompnayName(Common.GetOEMStatus))
                answer = regkey.GetValue(settingname)
            End Using
        Catch ex As Exception
            answer = GetDefault(settingname)
        End Try
        If TypeOf (answer) Is String Then
            Return AppSettingType.STRINGTYPE
        ElseIf TypeOf (answer) Is Integer Then
            Return AppSettingType.NUMERICTYPE
        ElseIf TypeOf (answer) Is Boolean Then
            Return AppSettingType.LOGICALTYPE
        Else
            Return AppSettingType.COMPLEXTYPE
        End If
    End Function

    ''' <summary>
    ''' Writes to the "Control" container unless RegistryLocation replaces the whole path. The
    ''' stored registry kind follows the .NET type of defaultValue, so an Integer becomes a DWORD
    ''' and a string array becomes a multi-string.
    ''' </summary>
    Public Shared Sub PersistAppSetting(settingName As String, defaultValue As Object, Optional UseHKLM As Boolean = False, Optional RegistryLocation As String = "")
        Using regkey As Microsoft.Win32.RegistryKey = Common.GetRegistrySettingsKey(Common.ApplicationName(Common.GetOEMStatus), Common.ApplicationDisplayVersion, Common.CompnayName(Common.GetOEMStatus), UseHKLM:=UseHKLM, RegistryLocation:=RegistryLocation)
            regkey.SetValue(settingName, defaultValue)
        End Using
    End Sub

    ''' <summary>
    ''' UI settings live in a sibling "UI" subkey, so they are separate from the "Control" values
    ''' that ObtainAppSetting reads by default.
    ''' </summary>
    Public Shared Sub PersistUISetting(settingName As String, defaultValue As Object, Optional UseHKLM As Boolean = False)
        Using regkey As Microsoft.Win32.RegistryKey = Common.GetRegistrySettingsKey(Common.ApplicationName(Common.GetOEMStatus), Common.ApplicationDisplayVersion, Common.CompnayName(Common.GetOEMStatus), "UI", UseHKLM)
            regkey.SetValue(settingName, defaultValue)
        End Using
    End Sub

    Public Shared Sub RemoveUISetting(settingName As String, Optional UseHKLM As Boolean = False)
        Using regkey As Microsoft.Win32.RegistryKey = Common.GetRegistrySettingsKey(Common.ApplicationName(Common.GetOEMStatus), Common.ApplicationDisplayVersion, Common.CompnayName(Common.GetOEMStatus), "UI", UseHKLM)
            ' Passing False means that deleting a value that does not exist is silently ignored.
            regkey.DeleteValue(settingName, False)
        End Using
    End Sub

    Private Shared Function GetDefault(ByVal theString As String) As Object
        ' Triggers the lazy fill of the table. RegisterDefaults repeats the check under its lock,
        ' so concurrent first calls fill the table only once.
        If (_default Is Nothing) OrElse (_default.Count = 0) Then
            RegisterDefaults()
        End If

        If _default.ContainsKey(theString) Then
            Return _default(theString)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Synchronized on a shared method locks on the type, which serializes concurrent fills of
    ''' _default.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Private Shared Sub RegisterDefaults()
        If (_default Is Nothing) OrElse (_default.Count <= 0) Then
            _default = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

            _default.Add("NOREPAttributeName", "extensionAttribute11")
            _default.Add("NoRepAttributeValue", "NOREP")
            _default.Add("NewObjectWaitTimeInTotalSec", 30)
            _default.Add("PrefixSuffixGroupsSamAccountName", False)
            _default.Add("ForceSourceGC", "")
            _default.Add("UseAdServerSettingsEntireForest", True)
            _default.Add("DontSetUPNonNewObjects", False)
            _default.Add("ForceTargetVersionAs", String.Empty)
            _default.Add("CC_ADDelayBeforePowershell", 5)
            _default.Add("SendNotifications", False)
            _default.Add("SendNotificationsWithLOG", False)
            ' An empty array default matches the string-array shape that complex settings are
            ' normalized to in ObtainAppSetting.
            _default.Add("NotificationEmailList", New String() {})
            _default.Add("NewObjectWaitTimeInTotalSec2000or2003", 900)
            _default.Add("USNBasedSynchEnabled", True)
            _default.Add("OverrideTargetVersionString", "")
            _default.Add("Office365StillInBeta", True)
            _default.Add("ForceTargetPowershellHost", "")
        End If
    End Sub

    ''' <summary>
    ''' The ContainerType name doubles as the RDN prefix ("OU" or "CN") when DNs are rebuilt or
    ''' looked up.
    ''' </summary>
    Public Class DirContainer
        Sub New(ByVal Name As String, ByVal type As ContainerType)
            Me.name = Name
            Me.type = type
        End Sub
        Public name As String
        Public type As ContainerType
        Public Function GetSchemaClassNameForObjectType() As String
            Select Case type
                Case ContainerType.OU
                    Return "organizationalUnit"
                Case ContainerType.CN
                    Return "container"
                ' ContainerType.None also maps to an organizational unit.
                Case Else
                    Return "organizationalUnit"
            End Select
        End Function
    End Class

    Public Class ContainerDetails
        ''' <summary>
        ''' Entries are pushed leaf-side first, so the top of the stack is the container nearest the
        ''' domain root. A Nothing entry at the bottom marks the end for consumers.
        ''' </summary>
        Private _paths As Stack(Of DirContainer)

        ''' <summary>
        ''' This provides a list of the namecontexts of the given DN
        ''' Last entry = start of the DN (DC=xx..)
        ''' 1st entry --> end of the DN (OU=..) 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Paths As Stack(Of DirContainer)
            Get
                Return _paths
            End Get
        End Property

        ''' <summary>
        ''' Returns the containerstructure of the DN
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property GetCombinedPath As String
            Get
                If Paths Is Nothing Then
                    Return String.Empty
                ElseIf Paths.Count = 0 Then
                    Return String.Empty
                Else
                    Dim tmpCombinedString As String = String.Empty
                    ' Reverse enumerates from the bottom of the stack, so the Nothing sentinel is
                    ' skipped first and containers come out in DN order, leaf first. For example,
                    ' pushes of Sales then EU give "OU=Sales,OU=EU".
                    For Each item In Paths.Reverse
                        If item Is Nothing Then
                        Else
                            tmpCombinedString &= item.type.ToString() & "=" & item.name & ","

                        End If
                    Next
                    If tmpCombinedString.EndsWith(",") Then
                        tmpCombinedString = tmpCombinedString.Substring(0, tmpCombinedString.Length - 1)
                    End If
                    Return tmpCombinedString
                End If
            End Get
        End Property
        Public Sub AddContainer(ByVal Name As String, type As ContainerType)
            Paths.Push(New DirContainer(Name, type))
        End Sub
        Public Sub New()
            _paths = New Stack(Of DirContainer)
            ' The sentinel lets MakeDirectoryStructure stop at Peek without emptying the stack,
            ' and GetCombinedPath skips it.
            Paths.Push(Nothing)
        End Sub
    End Class

    ''' <summary>
    ''' Consumes the Containers stack: after the call, only the sentinel remains, so a
    ''' ContainerDetails can drive this only once. Each popped level is looked up under the current
    ''' entry and becomes the new current entry, which gives root-to-leaf creation. The deepest
    ''' container is returned.
    ''' </summary>
    Public Shared Function MakeDirectoryStructure(ByVal RootPath As System.DirectoryServices.DirectoryEntry, Containers As ContainerDetails) As System.DirectoryServices.DirectoryEntry
        Dim CurrentPath As System.DirectoryServices.DirectoryEntry = RootPath

        Do While Containers.Paths.Peek IsNot Nothing
            Dim ContainerLevel As DirContainer = Containers.Paths.Pop

            If ContainerLevel IsNot Nothing Then
                Try
                    ' Children.Find throws when the child is absent rather than returning Nothing,
                    ' so creation happens in the Catch block.
                    If CurrentPath.Children.Find(ContainerLevel.type.ToString & "=" & ContainerLevel.name) Is Nothing = False Then
                        CurrentPath = CurrentPath.Children.Find(ContainerLevel.type.ToString & "=" & ContainerLevel.name)
                    End If
                Catch ex As Exception
                    ' The missing-object case is recognized only by this exact message text. Any
                    ' other error is rethrown and stops the walk, leaving already-created levels
                    ' in place.
                    If ex.Message.Contains("There is no such object on the server.") Then
                        CurrentPath = CurrentPath.Children.Add(ContainerLevel.type.ToString & "=" & ContainerLevel.name, ContainerLevel.GetSchemaClassNameForObjectType)
                        ' The new entry is committed before descending, so the next level's Find
                        ' and Add operate on an existing parent.
                        CurrentPath.CommitChanges()
                    Else
                        Throw ex
                    End If
                End Try

            End If
        Loop

        Return CurrentPath
    End Function

    Public Shared Function GetContainerDetailsFromDN(DN As String) As ContainerDetails
        Dim ContainerDN = DN
        Dim Server As String = String.Empty
        Dim Port As String = String.Empty
        Dim connType As String = String.Empty

        ' The server, port and connection type outputs are not used here. ExtractDN throws on
        ' input that is not a DN, and that happens before the Try below.
        Dim connstring As String = Common.ExtractDN(ContainerDN, Server, Port, connType)


        ' Escaped commas inside values are swapped for this marker so that Split does not cut
        ' them, and the marker is turned back into "\," in each stored name. For example,
        ' "OU=Sales\, EMEA" stays one part.
        Dim stringescaper As String = "{!{~}!}"

        If connstring.Contains("\,") Then
            connstring = connstring.Replace("\,", stringescaper)
        End If
        Dim stringParts() As String = Nothing
        If connstring.Contains(",") Then
            stringParts = connstring.Split(",")
        End If
        Dim resultDetails As ContainerDetails = Nothing
        Try
            ' A DN with fewer than three comma-separated parts, or none at all, yields Nothing
            ' rather than an empty ContainerDetails.
            If stringParts Is Nothing = False AndAlso stringParts.Length > 2 Then
                Dim Counter As Integer = 0
                resultDetails = New ContainerDetails
                For Each pathpart As String In stringParts
                    ' Index 0 is skipped because it is the object's own RDN. Only the containers
                    ' above it are collected.
                    If Counter <> 0 AndAlso stringParts(Counter) Is Nothing = False Then
                        If stringParts(Counter).StartsWith("CN=", StringComparison.InvariantCultureIgnoreCase) = True Then
                            resultDetails.AddContainer(stringParts(Counter).Replace("CN=", "").Replace(stringescaper, "\,"), Common.ContainerType.CN)
                        ElseIf stringParts(Counter).StartsWith("OU=", StringComparison.InvariantCultureIgnoreCase) = True Then
                            resultDetails.AddContainer(stringParts(Counter).Replace("OU=", "").Replace(stringescaper, "\,"), Common.ContainerType.OU)
                        ElseIf stringParts(Counter).StartsWith("DC=", StringComparison.InvariantCultureIgnoreCase) = True Then
                            ' Collection stops at the first DC component, so the domain part of
                            ' the DN is never pushed. Parts with other prefixes are ignored. For
                            ' example, "CN=Item,OU=Sales,OU=EU,DC=corp,DC=local" pushes Sales and
                            ' then EU.
                            Exit For
                        End If
                    End If
                    Counter = Counter + 1
                Next
            End If

        Catch ex As Exception
            'do nothing, invalid containerdetail return null
            resultDetails = Nothing
        End Try
        Return resultDetails
    End Function

    Public Shared Function ExtractDN(inputStr As String, ByRef server As String, ByRef port As String, ByRef connectionType As String) As String
        Dim DN As String = ""
        Dim m As Match = Regex.Match(inputStr, "(?:^(?<ConnType>LDAP|GC)://(?:(?<server>[\w!@#$%^&()-_'{}.~]+?)(?::(?<port>\d+))?/)?)?(?<dn>(?:CN|OU|DC|O|STREET|L|ST|C|UID)=.+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If m.Success Then
            DN = m.Groups("dn").Value
            ' Each ByRef output is assigned only when its group matched, so callers see their own
            ' initial value when the part is absent. The connection type is upper-cased.
            If m.Groups("ConnType").Success Then connectionType = (m.Groups("ConnType").Value.ToUpper)
            If m.Groups("server").Success Then server = m.Groups("server").Value
            If m.Groups("port").Success Then port = m.Groups("port").Value
        Else
            ' Throwing here means that any input whose DN part does not start with one of the
            ' listed attribute types fails immediately, including in GetContainerDetailsFromDN.
            Throw New ArgumentException("ObjectDN parameter is invalid in ExtractADSPrefix")
        End If
        Return DN

    End Function

End Class 'Common
