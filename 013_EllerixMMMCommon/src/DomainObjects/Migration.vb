Namespace DomainObjects
    ''' <summary>
    ''' Holds one batch's migration choices as plain fields behind properties. It is marked
    ''' Serializable so ToSerializedString can turn the whole object into bytes, including the
    ''' nested ScriptOptions, LanguageSettings and ADEnvironment instances. A field added here keeps
    ''' that working only if its type is also serializable.
    ''' </summary>
    <Serializable()> _
    Public Class MigrationOptions
        ''' <summary>
        ''' Date is a value type and can never hold Nothing, so this separate flag records whether
        ''' _migrationStartTime holds a real value. Neither property updates the other, so a caller
        ''' that sets MigrationStartTime must also set MigrationStartTimeSet.
        ''' </summary>
        Private _MigrationStartTimeSet As Boolean = False
        Private _migrationStartTime As Date
        ''' <summary>
        ''' Starts True, the only Boolean in this class with a True default; every other flag starts
        ''' False.
        ''' </summary>
        Private _preserveExchangeDNonTargetObject As Boolean = True
        Private _installPerformanceCounter As Boolean
        Private _sourceRightsToTargetMailboxObject As Boolean
        Private _CreateAssociatedExternal As Boolean
        Private _CreateLinkedMailboxes As Boolean
        Private _MailboxCreateType As MailboxCreateType = MailboxCreateType.Normal
        ''' <summary>
        ''' The four script option objects are created by field initializers, so their getters
        ''' return an instance on a new object; they are empty only if a caller explicitly sets them
        ''' to Nothing.
        ''' </summary>
        Private _preMailboxScript As New ScriptOptions
        Private _postMailboxScript As New ScriptOptions
        Private _finalizationScript As New ScriptOptions
        Private _PreBatchScript As New ScriptOptions
        ''' <summary>
        ''' Has no initializer, so DefaultLanguage is Nothing until a caller sets it, unlike
        ''' LanguageMapping, which starts with a new LanguageSettings.
        ''' </summary>
        Private _defaultLanguage As System.Globalization.CultureInfo
        Private _languageMapping As New LanguageSettings
        Private _DisableSourceWindowsAccountPostMigration As Boolean
        Private _MigrateMailboxAccessRights As Boolean
        ''' <summary>
        ''' Typed as Object, so any value can be stored and no conversion happens on get or set;
        ''' readers must convert it themselves.
        ''' </summary>
        Private _UseExistingAssociatedExternalAccount As Object
        Private _AssociatedExternalAccountDomainInfo As New ADEnvironment
        Private _preserveTargetPrimaryEmailAddress As Boolean
        Private _migrateSendAsPermissions As Boolean
        Private _modifySourceLegacyDNWhenCoexisting As Boolean

        ''' <summary>
        ''' Turns this object into a string in two steps: the shared Serialize helper produces
        ''' bytes, and ByteArrayToString encodes them. FromSerializedString reverses the same pair
        ''' of helpers, so the two methods must change together.
        ''' </summary>
        Function ToSerializedString() As String
            Dim temp() As Byte = Serialize(Me)
            Return ByteArrayToString(temp)
        End Function

        ''' <summary>
        ''' Ignores the current instance's state and returns the object rebuilt from the string,
        ''' leaving this instance unchanged, so callers must keep the return value.
        ''' </summary>
        Function FromSerializedString(ByVal serializedData As String) As MigrationOptions
            Dim temp() As Byte = ConvertToByteArray((serializedData))
            Return DESerialize(temp)

        End Function

#Region "..Properties Block.."
        Property PreBatchScript() As ScriptOptions
            Get
                Return _PreBatchScript
            End Get
            Set(ByVal value As ScriptOptions)
                _PreBatchScript = value
            End Set
        End Property
        ''' <summary>
        ''' Exposed as CreateMailboxAsType, while the backing field is _MailboxCreateType. The
        ''' Normal default applies whenever a caller never sets it.
        ''' </summary>
        Property CreateMailboxAsType() As MailboxCreateType
            Get
                Return _MailboxCreateType
            End Get
            Set(ByVal value As MailboxCreateType)
                _MailboxCreateType = value
            End Set
        End Property
        Property PreserveTargetPrimaryEmailAddress() As Boolean
            Get
                Return _preserveTargetPrimaryEmailAddress
            End Get
            Set(ByVal value As Boolean)
                _preserveTargetPrimaryEmailAddress = value
            End Set
        End Property
        Property MigrateSendAsPermissions() As Boolean
            Get
                Return _migrateSendAsPermissions
            End Get
            Set(ByVal value As Boolean)
                _migrateSendAsPermissions = value
            End Set
        End Property
        Property MigrateMailboxAccessRights() As Boolean
            Get
                Return _MigrateMailboxAccessRights
            End Get
            Set(ByVal value As Boolean)
                _MigrateMailboxAccessRights = value
            End Set
        End Property
        Property MigrationStartTimeSet() As Boolean
            Get
                Return _MigrationStartTimeSet
            End Get
            Set(ByVal value As Boolean)
                _MigrationStartTimeSet = value
            End Set
        End Property
        Property CreateLinkedMailboxes() As Boolean
            Get
                Return _CreateLinkedMailboxes
            End Get
            Set(ByVal value As Boolean)
                _CreateLinkedMailboxes = value
            End Set
        End Property
        Property ModifySourceLegacyDNWhenCoexisting() As Boolean
            Get
                Return _modifySourceLegacyDNWhenCoexisting
            End Get
            Set(ByVal value As Boolean)
                _modifySourceLegacyDNWhenCoexisting = value
            End Set
        End Property
        ''' <summary>
        ''' The property CreateAssociatedMailboxes reads and writes _CreateAssociatedExternal, so a
        ''' search by one name will not find the other.
        ''' </summary>
        Property CreateAssociatedMailboxes() As Boolean
            Get
                Return _CreateAssociatedExternal
            End Get
            Set(ByVal value As Boolean)
                _CreateAssociatedExternal = value
            End Set
        End Property
        Property DisableSourceWindowsAccountPostMigration() As Boolean
            Get
                Return _DisableSourceWindowsAccountPostMigration
            End Get
            Set(ByVal value As Boolean)
                _DisableSourceWindowsAccountPostMigration = value
            End Set
        End Property
        Property MigrationStartTime() As Date
            Get
                Return _migrationStartTime
            End Get
            Set(ByVal value As Date)
                _migrationStartTime = value
            End Set
        End Property
        Property PreserveExchangeDNonTargetObject() As Boolean
            Get
                Return _preserveExchangeDNonTargetObject
            End Get
            Set(ByVal value As Boolean)
                _preserveExchangeDNonTargetObject = value
            End Set
        End Property
        Property InstallPerformanceCounter() As Boolean
            Get
                Return _installPerformanceCounter
            End Get
            Set(ByVal value As Boolean)
                _installPerformanceCounter = value
            End Set
        End Property
        ''' <summary>
        ''' AssignSourceWindowsAccountRighttoTarget is backed by _sourceRightsToTargetMailboxObject;
        ''' the names differ, so look the field up by this property.
        ''' </summary>
        Property AssignSourceWindowsAccountRighttoTarget() As Boolean
            Get
                Return _sourceRightsToTargetMailboxObject
            End Get
            Set(ByVal value As Boolean)
                _sourceRightsToTargetMailboxObject = value
            End Set
        End Property
        Property PreMailboxScript() As ScriptOptions
            Get
                Return _preMailboxScript
            End Get
            Set(ByVal value As ScriptOptions)
                _preMailboxScript = value
            End Set
        End Property
        Property PostMailboxScript() As ScriptOptions
            Get
                Return _postMailboxScript
            End Get
            Set(ByVal value As ScriptOptions)
                _postMailboxScript = value
            End Set
        End Property
        Property FinalizationScript() As ScriptOptions
            Get
                Return _finalizationScript
            End Get
            Set(ByVal value As ScriptOptions)
                _finalizationScript = value
            End Set
        End Property
        Property DefaultLanguage() As System.Globalization.CultureInfo
            Get
                Return _defaultLanguage
            End Get
            Set(ByVal value As System.Globalization.CultureInfo)
                _defaultLanguage = value
            End Set
        End Property
        Property UseExistingAssociatedExternalAccount() As Object
            Get
                Return _UseExistingAssociatedExternalAccount
            End Get
            Set(ByVal value As Object)
                _UseExistingAssociatedExternalAccount = value
            End Set
        End Property
        Property AssociatedExternalAccountDomainInfo() As ADEnvironment
            Get
                Return _AssociatedExternalAccountDomainInfo
            End Get
            Set(ByVal value As ADEnvironment)
                _AssociatedExternalAccountDomainInfo = value
            End Set
        End Property
        ''' <summary>
        ''' The setter creates a LanguageSettings when the field is Nothing, but the very next line
        ''' overwrites it with value. The stored result is therefore exactly what the caller passed,
        ''' Nothing included; only the field initializer gives a non-Nothing default.
        ''' </summary>
        Property LanguageMapping() As LanguageSettings
            Get
                Return _languageMapping
            End Get
            Set(ByVal value As LanguageSettings)
                If _languageMapping Is Nothing Then
                    _languageMapping = New LanguageSettings()
                End If
                _languageMapping = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Nested in MigrationOptions, so outside code names it MigrationOptions.MailboxCreateType.
        ''' Serialized options carry the member values 0 to 3, so renumbering members changes how
        ''' saved options read back.
        ''' </summary>
        <Serializable()> _
        Enum MailboxCreateType
            Normal = 0
            Room = 1
            SharedMailbox = 2
            Equipment = 3
        End Enum
    End Class

    ''' <summary>
    ''' Bundles five groups of wizard options. Each property creates a default instance on first
    ''' read, so reading any of them never returns Nothing, while the backing fields stay Nothing
    ''' until first read or set.
    ''' </summary>
    <Serializable()> _
    Public Class UISettings
        Private _UIdataMigrationOptions As DataMigrationOptions = Nothing
        Private _UItargetProperties As TargetProperties = Nothing
        Private _UImigrationOptions As MigrationOptions = Nothing
        Private _UIclientProfileProvision As ClientProfileProvisioning = Nothing
        ''' <summary>
        ''' Has no explicit "= Nothing" like the four fields above, but the default is Nothing
        ''' either way, so the lazy getter behaves the same.
        ''' </summary>
        Private _UIcoExistenceSettings As UICOExistence

        ''' <summary>
        ''' The first read creates and keeps a new DataMigrationOptions, so later reads return that
        ''' same instance and edits made through it persist. The setter's creation step is replaced
        ''' by the assignment right after it, so a set stores value as given. Setting Nothing only
        ''' means the next get builds a fresh default, losing earlier edits.
        ''' </summary>
        Property UIDataMigrationOptions() As DataMigrationOptions
            Get
                If _UIdataMigrationOptions Is Nothing Then
                    _UIdataMigrationOptions = New DataMigrationOptions()
                End If
                Return _UIdataMigrationOptions
            End Get
            Set(ByVal value As DataMigrationOptions)
                If _UIdataMigrationOptions Is Nothing Then
                    _UIdataMigrationOptions = New DataMigrationOptions()
                End If
                _UIdataMigrationOptions = value
            End Set
        End Property
        Property UITargetProperties() As TargetProperties
            Get
                If _UItargetProperties Is Nothing Then
                    _UItargetProperties = New TargetProperties()
                End If
                Return _UItargetProperties
            End Get
            Set(ByVal value As TargetProperties)
                If _UItargetProperties Is Nothing Then
                    _UItargetProperties = New TargetProperties()
                End If
                _UItargetProperties = value
            End Set
        End Property
        ''' <summary>
        ''' Follows the same lazy pattern. The MigrationOptions returned here is the instance a
        ''' serialized MigrationPackage carries inside its UISettings, so changes made through it
        ''' are saved with the package.
        ''' </summary>
        Property UIMigrationOptions() As MigrationOptions
            Get
                If _UImigrationOptions Is Nothing Then
                    _UImigrationOptions = New MigrationOptions
                End If
                Return _UImigrationOptions
            End Get
            Set(ByVal value As MigrationOptions)
                If _UImigrationOptions Is Nothing Then
                    _UImigrationOptions = New MigrationOptions()
                End If
                _UImigrationOptions = value
            End Set
        End Property
        Property UIClientProfileProvision() As ClientProfileProvisioning
            Get
                If _UIclientProfileProvision Is Nothing Then
                    _UIclientProfileProvision = New ClientProfileProvisioning()
                End If
                Return _UIclientProfileProvision
            End Get
            Set(ByVal value As ClientProfileProvisioning)

                If _UIclientProfileProvision Is Nothing Then

                    _UIclientProfileProvision = New ClientProfileProvisioning()
                End If
                _UIclientProfileProvision = value
            End Set
        End Property

        Property UICOExistenceSettings() As UICOExistence
            Get
                If _UIcoExistenceSettings Is Nothing Then
                    _UIcoExistenceSettings = New UICOExistence()

                End If
                Return _UIcoExistenceSettings
            End Get
            Set(ByVal value As UICOExistence)
                If _UIcoExistenceSettings Is Nothing Then
                    _UIcoExistenceSettings = New UICOExistence()
                End If
                _UIcoExistenceSettings = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Record for one service account, with public fields. It is the element type of
    ''' Office365.ServiceAccounts, where each UPN is collected for group membership.
    ''' </summary>
    <Serializable()> _
    Public Class EllerixOffice365ServiceAccount
        Public Username As String = String.Empty
        Public DispalyName As String = String.Empty
        Public UPN As String = String.Empty
        Public Guid As String = String.Empty
        Public Password As String

        ''' <summary>
        ''' The parameter names match the field names, so Me. is what makes each assignment target
        ''' the field rather than the parameter. DisplayName is stored in the field spelled
        ''' DispalyName.
        ''' </summary>
        Sub New(ByVal Username As String, ByVal DisplayName As String, ByVal UPN As String, ByVal Guid As String, ByVal Password As String)
            Me.Username = Username
            Me.UPN = UPN
            Me.DispalyName = DisplayName
            Me.Guid = Guid
            Me.Password = Password

        End Sub
        ''' <summary>
        ''' Resets the four text fields to String.Empty, which are already their initial values, but
        ''' leaves Password as Nothing. Code that reads Password on an account built this way must
        ''' allow for Nothing.
        ''' </summary>
        Sub New()
            Username = String.Empty
            DispalyName = String.Empty
            UPN = String.Empty
            Guid = String.Empty
        End Sub


    End Class
    ''' <summary>
    ''' Pairs the jump mailbox user with its autodiscover result. Both start as Nothing, which is
    ''' why Office365 checks each level before reading the user's UserPrincipalName.
    ''' </summary>
    <Serializable()> _
    Public Class JumpMailboxDetails
        Private _AutoDiscoverInfo As ExchangeAutoDiscover.Ellerix.Exchange.AutoDiscoverHelper.CASInfo = Nothing
        Private _JumpMailbox As Ellerix.MSOL.MsolUser = Nothing

        Property AutoDiscoverInfo() As ExchangeAutoDiscover.Ellerix.Exchange.AutoDiscoverHelper.CASInfo
            Get
                Return _AutoDiscoverInfo
            End Get
            Set(ByVal value As ExchangeAutoDiscover.Ellerix.Exchange.AutoDiscoverHelper.CASInfo)
                _AutoDiscoverInfo = value
            End Set
        End Property
        Property JumpMailbox() As Ellerix.MSOL.MsolUser
            Get
                Return _JumpMailbox
            End Get
            Set(ByVal value As Ellerix.MSOL.MsolUser)
                _JumpMailbox = value
            End Set
        End Property


    End Class
    ''' <summary>
    ''' Wraps a single Office365ExchangeGroup. Group stays Nothing until set, while Office365
    ''' creates the wrapper itself up front.
    ''' </summary>
    <Serializable()> _
    Public Class EllerixOffice365SecurityGroup
        Private _Group As Ellerix.MSOL.Office365ExchangeGroup = Nothing
        Property Group() As Ellerix.MSOL.Office365ExchangeGroup
            Get
                Return _Group
            End Get
            Set(ByVal value As Ellerix.MSOL.Office365ExchangeGroup)
                _Group = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Account data for one Office 365 side; MigrationPackage keeps one instance for the source and
    ''' one for the target. The password is held only in encrypted Base64 form: SetOffice365Password
    ''' encrypts it on the way in, and the read-only Office365Password decrypts it on the way out,
    ''' so there is no plain setter.
    ''' </summary>
    <Serializable()> _
Public Class Office365
        Private _Office365UserName As String = String.Empty
        ''' <summary>
        ''' Holds the Base64 ciphertext, never the plain password. Write it only through
        ''' SetOffice365Password so the getter can reverse it.
        ''' </summary>
        Private _Office365Password As String = String.Empty

        ''' <summary>
        ''' Created empty, so on a new object MaxServiceAccounts returns 0 and
        ''' GetListOFServiceAccountForGroupMembership returns Nothing.
        ''' </summary>
        Private _ServiceAccounts As New List(Of EllerixOffice365ServiceAccount)
        ''' <summary>
        ''' Created up front, so JumpMailbox is non-Nothing on a new object, though the user inside
        ''' it stays Nothing until assigned.
        ''' </summary>
        Private _JumpMailbox As New JumpMailboxDetails

        Private _Office365SecurityGroup As New EllerixOffice365SecurityGroup
        Private _DefaultOffice365UsageLocation As String = String.Empty
#Region "..Properties Block.."
        Property DefaultOffice365UsageLocation() As String
            Get
                Return _DefaultOffice365UsageLocation
            End Get
            Set(ByVal value As String)
                _DefaultOffice365UsageLocation = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the current number of entries in ServiceAccounts, not a limit: with three
        ''' accounts added it returns 3. It has no Nothing check, so if ServiceAccounts has been set
        ''' to Nothing, reading this throws a NullReferenceException.
        ''' </summary>
        ReadOnly Property MaxServiceAccounts() As Integer
            Get
                Return _ServiceAccounts.Count
            End Get
        End Property
        Property Office365SecurityGroup() As EllerixOffice365SecurityGroup
            Get
                Return _Office365SecurityGroup
            End Get
            Set(ByVal value As EllerixOffice365SecurityGroup)
                _Office365SecurityGroup = value
            End Set
        End Property
        Property JumpMailbox() As JumpMailboxDetails
            Get
                Return _JumpMailbox
            End Get
            Set(ByVal value As JumpMailboxDetails)
                _JumpMailbox = value
            End Set
        End Property


        ''' <summary>
        ''' Returns the live list rather than a copy, so callers add and remove accounts through it
        ''' directly. The setter also accepts Nothing.
        ''' </summary>
        Property ServiceAccounts() As List(Of EllerixOffice365ServiceAccount)
            Get
                Return _ServiceAccounts
            End Get
            Set(ByVal value As List(Of EllerixOffice365ServiceAccount))
                _ServiceAccounts = value
            End Set
        End Property
        ''' <summary>
        ''' Builds a new list on each read: every service account's UPN in list order, then the jump
        ''' mailbox's UserPrincipalName last when present. With no service accounts it returns
        ''' Nothing rather than an empty list, even if a jump mailbox exists.
        ''' </summary>
        ReadOnly Property GetListOFServiceAccountForGroupMembership() As List(Of String)
            Get
                ' Both early exits return Nothing, so callers cannot tell a missing list from an
                ' empty one and must test for Nothing before iterating.
                If _ServiceAccounts Is Nothing Then Return Nothing
                If _ServiceAccounts.Count = 0 Then Return Nothing
                Dim Result As New List(Of String)

                ' UPNs are added without filtering, so an empty UPN still adds an empty entry and
                ' duplicates stay. Example: accounts with UPNs U1 and U2 plus a jump mailbox UPN J
                ' give U1, U2, J in that order.
                For Each svcAcc As EllerixOffice365ServiceAccount In _ServiceAccounts
                    Result.Add(svcAcc.UPN)
                Next

                If Not JumpMailbox Is Nothing Then
                    If Not JumpMailbox.JumpMailbox Is Nothing Then
                        ' VB string comparison treats Nothing as equal to String.Empty, so this
                        ' single test skips the jump mailbox whether its UPN is Nothing or empty.
                        If JumpMailbox.JumpMailbox.UserPrincipalName <> String.Empty Then
                            Result.Add(JumpMailbox.JumpMailbox.UserPrincipalName)
                        End If
                    End If
                End If
                Return Result
            End Get
        End Property
        Property Office365UserName() As String
            Get
                Return _Office365UserName
            End Get
            Set(ByVal value As String)
                _Office365UserName = value
            End Set
        End Property
        ''' <summary>
        ''' Reverses SetOffice365Password: it loads the stored Base64, then decrypts it with the
        ''' same Rijndael provider and the same key constant. Any exception along the way, such as a
        ''' stored value that is not valid Base64 or was encrypted under a different key, is caught
        ''' and becomes String.Empty. Callers therefore cannot tell a failed decrypt from an empty
        ''' password.
        ''' </summary>
        ReadOnly Property Office365Password() As String
            Get
                Try
                    Dim sym1 As New Encryption.Symmetric(Encryption.Symmetric.Provider.Rijndael, True)
                    Dim salt As New Encryption.Data("My Password")
                    Dim enctype1 As New Encryption.Data
                    enctype1.Base64() = _Office365Password
                    Dim newenctype2 As Encryption.Data = sym1.Decrypt(enctype1, New Encryption.Data(EnumAndConstant.__))
                    Return newenctype2.ToString
                Catch ex As Exception

                    Return String.Empty
                End Try

            End Get
        End Property
        ''' <summary>
        ''' Encrypts the plain password with the Rijndael provider and the key from
        ''' EnumAndConstant.__, then stores the result as Base64. The provider, its second argument
        ''' and the key must stay identical to those in Office365Password, or stored passwords stop
        ''' decrypting.
        ''' </summary>
        Sub SetOffice365Password(ByVal Password As String)
            Dim sym As New Encryption.Symmetric(Encryption.Symmetric.Provider.Rijndael, True)
            Dim encdata As Encryption.Data = sym.Encrypt(New Encryption.Data(Password), New Encryption.Data(EnumAndConstant.__))
            _Office365Password = encdata.ToBase64
        End Sub


#End Region


    End Class
    ''' <summary>
    ''' Top-level container for one migration batch: source and target environments, selections, UI
    ''' settings, Office 365 data and batch flags. It can be stored three ways through shared
    ''' helpers: as a string with ToSerializedString, in application settings with WriteToSettings,
    ''' or in a file with SaveToFile. FromSerializedString and LoadFromFile bring it back, and
    ''' CloseAllOpenDirObjects releases the directory objects the selections hold.
    ''' </summary>
    <Serializable()> _
    Public Class MigrationPackage
        ''' <summary>
        ''' Fixed at 6.5.4 by its initializer and read-only. PackageVersion, by contrast, starts as
        ''' Nothing and holds only what callers assign.
        ''' </summary>
        Private _PackageVersionConstantInternal As New Version(6, 5, 4)
        Private _PackageVersion As Version = Nothing
        Private _WorkstationGuid As Guid
        Private _BatchGUID As Guid
        Private _useDefaultSettingsOnEachLoad As Boolean

        ''' <summary>
        ''' Set once in Sub New from Date.UtcNow and exposed without a setter, so outside code
        ''' cannot change it after construction.
        ''' </summary>
        Private _DateCreatedUTC As Date
        Private _migrationType As MigrationType

        Private _SourceEnvironment As ADEnvironment = Nothing
        Private _TargetEnvironment As ADEnvironment = Nothing
        Private _MigrationSelections As MigrationSelections = Nothing
        Private _UISettings As UISettings = Nothing
        Private _UIsettingFilePath As String

        Private _CreatedBy As String
        Private _IsOem As Boolean = False
        Private _useBackgroundMigrator As Boolean
        Private _WizardHostDNPath As String = String.Empty

        Private _isDryRunMode As Boolean = False

        Private _ADLDSSettings As AD_LDSSettings = Nothing


        Private _BatchInCloud As Boolean = False
        ''' <summary>
        ''' BatchName and UserBatchName are separate strings, both starting as String.Empty; nothing
        ''' here derives one from the other.
        ''' </summary>
        Private _BatchName As String = String.Empty
        Private _UserBatchName As String = String.Empty
        Private _UserBatchDescription As String = String.Empty
        Private _ProvisionandPause As Boolean = False
        Private _ExchangeServersForLatencyTests As New List(Of String)

        Private _IsOffice365BasedTarget As Boolean = False
        Private _IsOffice365BasedSource As Boolean = False
        ''' <summary>
        ''' Both Office365 objects come from field initializers, which run before Sub New.
        ''' SourceOffice365Info and TargetOffice365Info are therefore non-Nothing on every new
        ''' package, whether or not IsOffice365BasedSource or IsOffice365BasedTarget is set.
        ''' </summary>
        Private _SourceOffice365Info As New Office365

        Private _TargetOffice365Info As New Office365
        ''' <summary>
        ''' Stays LegacyMode until a caller chooses another scenario.
        ''' </summary>
        Private _CurrentMigrationScenario As EnumAndConstant.MigrationScenario = EnumAndConstant.MigrationScenario.LegacyMode
        Private _IsExpress As Boolean = False

        Private _enableO365DirSyncAfterProvisioning As Boolean

        ''' <summary>
        ''' Walks every selection and releases up to three directory objects each: the source
        ''' directory object, the target directory object and the target coexistence object. Each
        ''' release has its own Try with an empty Catch, so a failure on one object neither stops
        ''' the others nor reaches the caller. References are not cleared afterwards, so the
        ''' selections still point at the disposed objects.
        ''' </summary>
        Sub CloseAllOpenDirObjects()
            If _MigrationSelections IsNot Nothing Then
                For Each currSel As MigrationSelection In _MigrationSelections

                    If currSel IsNot Nothing Then
                        If currSel.SourceRecipient.CurrentDirectoryObject IsNot Nothing Then
                            Try
                                ' Close runs before Dispose inside a single Try, so if Close
                                ' throws, Dispose for that same object is skipped.
                                currSel.SourceRecipient.CurrentDirectoryObject.Close()
                                currSel.SourceRecipient.CurrentDirectoryObject.Dispose()
                            Catch ex As Exception

                            End Try

                        End If
                        If currSel.TargetRecipient.CurrentDirectoryObject IsNot Nothing Then

                            Try
                                currSel.TargetRecipient.CurrentDirectoryObject.Close()
                                currSel.TargetRecipient.CurrentDirectoryObject.Dispose()
                            Catch ex As Exception

                            End Try


                        End If
                        If currSel.TargetRecipient.CurrentCoexistanceObject IsNot Nothing Then

                            Try
                                currSel.TargetRecipient.CurrentCoexistanceObject.Close()
                                currSel.TargetRecipient.CurrentCoexistanceObject.Dispose()
                            Catch ex As Exception

                            End Try


                        End If
                    End If
                Next
            End If

        End Sub
        ''' <summary>
        ''' Uses the same two helpers as MigrationOptions.ToSerializedString but over the whole
        ''' package graph, so every nested object must be serializable for this call to succeed.
        ''' </summary>
        Function ToSerializedString() As String
            Dim temp() As Byte = Serialize(Me)
            Return ByteArrayToString(temp)
        End Function
        ''' <summary>
        ''' Needs an instance to be called yet ignores that instance's state. The caller must keep
        ''' the returned package; LoadFromFile, by contrast, is Shared.
        ''' </summary>
        Function FromSerializedString(ByVal serializedData As String) As MigrationPackage
            Dim temp() As Byte = ConvertToByteArray((serializedData))
            Return DESerialize(temp)

        End Function

        ''' <summary>
        ''' Serializes the package into the migrationPackage application setting and saves the
        ''' settings immediately, so the stored copy reflects the state at this call only.
        ''' </summary>
        Sub WriteToSettings()

            My.Settings.migrationPackage = ToSerializedString()
            My.Settings.Save()

        End Sub

        ''' <summary>
        ''' Returns the stored string, not a package; pass it to FromSerializedString to rebuild the
        ''' object. Before any WriteToSettings, it returns whatever default the setting holds.
        ''' </summary>
        Function ReadFromSettings() As String
            Return My.Settings.migrationPackage

        End Function
        ''' <summary>
        ''' Writes this package to the given path through SerializeToFile; LoadFromFile is the
        ''' matching reader.
        ''' </summary>
        Sub SaveToFile(ByVal file As String)
            SerializeToFile(Me, file)
        End Sub
        ''' <summary>
        ''' Shared, so a package can be loaded without an existing instance. The result is whatever
        ''' DeSerializeFromFile returns for that path.
        ''' </summary>
        Shared Function LoadFromFile(ByVal file As String) As MigrationPackage
            Return DeSerializeFromFile(file)
        End Function


#Region "..Properties Block.."
        Property IsExpress() As Boolean
            Get
                Return _IsExpress
            End Get
            Set(ByVal value As Boolean)
                _IsExpress = value
            End Set
        End Property

        Property CurrentMigrationScenario() As EnumAndConstant.MigrationScenario
            Get
                Return _CurrentMigrationScenario
            End Get
            Set(ByVal value As EnumAndConstant.MigrationScenario)
                _CurrentMigrationScenario = value
            End Set
        End Property
        ReadOnly Property PackageVersionConstantInternal() As Version
            Get
                Return _PackageVersionConstantInternal
            End Get

        End Property
        Property PackageVersion() As Version
            Get
                Return _PackageVersion
            End Get
            Set(ByVal value As Version)
                _PackageVersion = value
            End Set
        End Property

        Property SourceOffice365Info() As Office365
            Get
                Return _SourceOffice365Info
            End Get
            Set(ByVal value As Office365)
                _SourceOffice365Info = value
            End Set
        End Property
        Property TargetOffice365Info() As Office365
            Get
                Return _TargetOffice365Info
            End Get
            Set(ByVal value As Office365)
                _TargetOffice365Info = value
            End Set
        End Property
        ''' <summary>
        ''' Returns the live list created by the field initializer, so callers add entries to it
        ''' directly.
        ''' </summary>
        Property ExchangeServersForLatencyTests() As List(Of String)
            Get
                Return _ExchangeServersForLatencyTests
            End Get
            Set(ByVal value As List(Of String))
                _ExchangeServersForLatencyTests = value
            End Set
        End Property

        Property EnableO365DirSyncAfterProvisioning() As Boolean
            Get
                Return _enableO365DirSyncAfterProvisioning
            End Get
            Set(ByVal value As Boolean)
                _enableO365DirSyncAfterProvisioning = value
            End Set
        End Property


        Property ProvisionandPause() As Boolean
            Get
                Return _ProvisionandPause
            End Get
            Set(ByVal value As Boolean)
                _ProvisionandPause = value
            End Set
        End Property

        Property IsOffice365BasedSource() As Boolean
            Get
                Return _IsOffice365BasedSource
            End Get
            Set(ByVal value As Boolean)
                _IsOffice365BasedSource = value
            End Set
        End Property

        Property IsOffice365BasedTarget() As Boolean
            Get
                Return _IsOffice365BasedTarget
            End Get
            Set(ByVal value As Boolean)
                _IsOffice365BasedTarget = value
            End Set
        End Property

        Property UserBatchDescription() As String
            Get
                Return _UserBatchDescription
            End Get
            Set(ByVal value As String)
                _UserBatchDescription = value
            End Set
        End Property

        Property UserBatchName() As String
            Get
                Return _UserBatchName
            End Get
            Set(ByVal value As String)
                _UserBatchName = value
            End Set
        End Property

        Property BatchName() As String
            Get
                Return _BatchName
            End Get
            Set(ByVal value As String)
                _BatchName = value
            End Set
        End Property


        Property BatchInCloud() As Boolean
            Get
                Return _BatchInCloud
            End Get
            Set(ByVal value As Boolean)
                _BatchInCloud = value
            End Set

        End Property




        Property BatchGUID() As Guid
            Get
                Return _BatchGUID
            End Get
            Set(ByVal value As Guid)
                _BatchGUID = value
            End Set
        End Property


        Property WorkstationGuid() As Guid
            Get
                Return _WorkstationGuid
            End Get
            Set(ByVal value As Guid)
                _WorkstationGuid = value
            End Set
        End Property

        Property ADLDSSettings() As AD_LDSSettings
            Get
                Return _ADLDSSettings
            End Get
            Set(ByVal value As AD_LDSSettings)
                _ADLDSSettings = value
            End Set
        End Property

        Property IsDryRunMode() As Boolean
            Get
                Return _isDryRunMode
            End Get
            Set(ByVal value As Boolean)
                _isDryRunMode = value
            End Set
        End Property

        Property WizardHostDNPath() As String
            Get
                Return _WizardHostDNPath
            End Get
            Set(ByVal value As String)
                _WizardHostDNPath = value
            End Set
        End Property
        Property IsOem() As Boolean
            Get
                Return _IsOem
            End Get
            Set(ByVal value As Boolean)
                _IsOem = value
            End Set
        End Property

        Property CreatedBy() As String
            Get
                Return _CreatedBy
            End Get
            Set(ByVal value As String)
                _CreatedBy = value
            End Set
        End Property
        ''' <summary>
        ''' Not lazy, unlike the getters inside UISettings: it returns Nothing if a caller set it to
        ''' Nothing, even though Sub New creates one.
        ''' </summary>
        Property UISettings() As UISettings
            Get
                Return _UISettings
            End Get
            Set(ByVal value As UISettings)
                _UISettings = value
            End Set

        End Property
        ReadOnly Property DateCreatedUTC() As Date
            Get
                Return _DateCreatedUTC

            End Get

        End Property
        Property MigrationType() As MigrationType
            Get
                Return _migrationType
            End Get
            Set(ByVal value As MigrationType)
                _migrationType = value
            End Set

        End Property
        Property UseBackgroundMigrator() As Boolean
            Get
                Return _useBackgroundMigrator
            End Get
            Set(ByVal value As Boolean)
                _useBackgroundMigrator = value
            End Set
        End Property
        Property SettingFilePath() As String
            Get
                Return _UIsettingFilePath
            End Get
            Set(ByVal value As String)
                _UIsettingFilePath = value
            End Set
        End Property
        Property UseDefaultSettingsOnEachLoad() As Boolean
            Get
                Return _useDefaultSettingsOnEachLoad
            End Get
            Set(ByVal value As Boolean)
                _useDefaultSettingsOnEachLoad = value
            End Set
        End Property


        Property SourceEnvironment() As ADEnvironment
            Get
                Return _SourceEnvironment
            End Get
            Set(ByVal value As ADEnvironment)
                _SourceEnvironment = value
            End Set
        End Property
        Property TargetEnvironment() As ADEnvironment
            Get
                Return _TargetEnvironment
            End Get
            Set(ByVal value As ADEnvironment)
                _TargetEnvironment = value
            End Set
        End Property
        ''' <summary>
        ''' Sub New fills this with an empty MigrationSelections for CloseAllOpenDirObjects to walk;
        ''' setting it to Nothing makes that method do nothing.
        ''' </summary>
        Property MigrationSelections() As MigrationSelections
            Get
                Return _MigrationSelections
            End Get
            Set(ByVal value As MigrationSelections)
                _MigrationSelections = value
            End Set

        End Property

        ''' <summary>
        ''' An auto-implemented property with no initializer, so it is 0 until set; Sub New does not
        ''' touch it.
        ''' </summary>
        Public Property OriginalBatchCount As Integer
        ''' <summary>
        ''' Creates fresh nested objects for the source and target environments, selections,
        ''' migration type, UI settings and AD LDS settings, so those properties start non-Nothing,
        ''' and stamps DateCreatedUTC. PackageVersion, CreatedBy and SettingFilePath are left as
        ''' Nothing.
        ''' </summary>
        Sub New()
            _SourceEnvironment = New ADEnvironment
            _TargetEnvironment = New ADEnvironment
            _MigrationSelections = New MigrationSelections
            ' The new MigrationType reports ExchangeVersion.None for both sides: the target
            ' through its initializer, and the source because an enum field defaults to 0, which
            ' is None.
            _migrationType = New MigrationType
            _UISettings = New UISettings
            _DateCreatedUTC = Date.UtcNow
            _ADLDSSettings = New AD_LDSSettings
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Records the source and target Exchange versions and whether the migration stays within one
    ''' organization, with its own string round trip through the shared serialization helpers.
    ''' </summary>
    <Serializable()> _
Public Class MigrationType
        ''' <summary>
        ''' The numbers have gaps and do not follow release order; for example, Exchange55 is 4
        ''' while Exchange2003 is 2. Compare members by name rather than ordering them by value.
        ''' None is 0, the value an unset field takes.
        ''' </summary>
        Enum ExchangeVersion
            Exchange2000 = 1
            Exchange2003 = 2
            Exchange2007 = 3
            Exchange55 = 4
            Exchange2010 = 5
            Exchange2013 = 15
            Office365 = 16
            Exchange2016 = 17
            Exchange2019 = 18
            None = 0
        End Enum


#Region "..Properties Block.."

        Private _sourceExchangeVersion As ExchangeVersion
        Private _targetExchangeVersion As ExchangeVersion = ExchangeVersion.None
        Private _intraOrgMigration As Boolean

        Function ToSerializedString() As String
            Dim temp() As Byte = Serialize(Me)
            Return ByteArrayToString(temp)
        End Function

        Function FromSerializedString(ByVal serializedData As String) As MigrationType
            Dim temp() As Byte = ConvertToByteArray((serializedData))
            Return DESerialize(temp)

        End Function
        ''' <summary>
        ''' GuidSwapDone picks which side to test: True checks the source version and False checks
        ''' the target version. Only Exchange2010 and Exchange2013 count, so Exchange2016,
        ''' Exchange2019, Office365 and None all give False. Example: GuidSwapDone False with target
        ''' Exchange2013 returns True, while GuidSwapDone True with source Exchange2007 returns
        ''' False whatever the target is.
        ''' </summary>
        Public ReadOnly Property IsExchange2010OrHigherTarget(GuidSwapDone As Boolean) As Boolean
            Get

                If GuidSwapDone = True Then
                    If SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2010 OrElse _
                        SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2013 Then
                        Return True
                    Else
                        Return False
                    End If

                Else
                    ' Reads the target through the property on one side of OrElse and through the
                    ' field on the other; both return the same value.
                    If TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2010 OrElse _
                    Me._targetExchangeVersion = MigrationType.ExchangeVersion.Exchange2013 Then
                        Return True
                    Else
                        Return False
                    End If
                End If

            End Get

        End Property

        Public Property SourceExchangeVersion() As ExchangeVersion
            Get
                Return _sourceExchangeVersion
            End Get
            Set(ByVal value As ExchangeVersion)
                _sourceExchangeVersion = value
            End Set
        End Property

        Public Property TargetExchangeVersion() As ExchangeVersion
            Get
                Return _targetExchangeVersion
            End Get
            Set(ByVal value As ExchangeVersion)

                _targetExchangeVersion = value

            End Set
        End Property
        Public Property IntraOrgMigration() As Boolean
            Get
                Return _intraOrgMigration
            End Get
            Set(ByVal value As Boolean)
                _intraOrgMigration = value
            End Set


        End Property
#End Region

    End Class
    ''' <summary>
    ''' MRM options held as independent flags plus a policy, given both as a name string and as a
    ''' policy object.
    ''' </summary>
    <Serializable()> _
    Public Class Mrm

#Region "..Properties Block.."
        Private _migrateAccountSettingsBelowFromSource As Boolean
        ''' <summary>
        ''' Disable and Enable are stored separately, and nothing here stops both from being True at
        ''' once, so code that reads them must decide which one wins.
        ''' </summary>
        Private _disableMrmForAllRecipients As Boolean
        Private _enableMrmForAllRecipients As Boolean
        ''' <summary>
        ''' The policy name and MrMPolicyObject are not kept in step; setting one leaves the other
        ''' unchanged.
        ''' </summary>
        Private _MrmPolicy As String
        Private _MrmPolicyObject As EllerixADHelperClass.EllerixADHelper.ExMgmtPolicy
        Property MrMPolicyObject() As EllerixADHelperClass.EllerixADHelper.ExMgmtPolicy
            Get
                Return _MrmPolicyObject
            End Get
            Set(ByVal value As EllerixADHelperClass.EllerixADHelper.ExMgmtPolicy)
                _MrmPolicyObject = value
            End Set


        End Property
        Property MigrateAccountSettingsBelowFromSource() As Boolean
            Get
                Return _migrateAccountSettingsBelowFromSource
            End Get
            Set(ByVal value As Boolean)
                _migrateAccountSettingsBelowFromSource = value
            End Set

        End Property

        Property DisableMrmForAllRecipients() As Boolean
            Get
                Return _disableMrmForAllRecipients
            End Get
            Set(ByVal value As Boolean)
                _disableMrmForAllRecipients = value
            End Set


        End Property


        Property EnableMrmForAllRecipients() As Boolean
            Get
                Return _enableMrmForAllRecipients
            End Get
            Set(ByVal value As Boolean)
                _enableMrmForAllRecipients = value
            End Set
        End Property


        Property MrmPolicy() As String
            Get
                Return _MrmPolicy
            End Get
            Set(ByVal value As String)
                _MrmPolicy = value
            End Set


        End Property

#End Region

    End Class

End Namespace
