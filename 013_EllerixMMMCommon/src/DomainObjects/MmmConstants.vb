Namespace DomainObjects

#Region "LanguageSettings Class (Serializable)"
    ''' <summary>
    ''' The Language Settings related to the Language File of SOS-Data Migrator.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class LanguageSettings
        Private _Inbox As String
        Private _SentItems As String
        Private _Outbox As String
        Private _Calendar As String
        Private _Contacts As String
        Private _Journal As String
        Private _Tasks As String
        Private _Drafts As String
        Private _DeletedItems As String
        Private _Notes As String
        ''' <summary>
        ''' Dim in a class body declares a Private field. The constructor writes it as _FilePath,
        ''' which is the same field because Visual Basic names are case-insensitive.
        ''' </summary>
        Dim _filePath As String

        Public Sub New(ByVal filePath As String)
            _FilePath = filePath
        End Sub

        ''' <summary>
        ''' With this constructor FilePath stays Nothing. It has to be set before
        ''' ReadTranslationFile is called, or that call throws.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Get or Set the property to hold the file path
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property FilePath() As String
            Get
                Return _filePath
            End Get
            Set(ByVal Value As String)
                _filePath = Value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set the property to hold the string equivalent of the Word Inbox in the Users language.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property Inbox() As String
            Get
                Return _Inbox
            End Get
            Set(ByVal Value As String)
                _Inbox = Value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set the property to hold the string equivalent of the Word SentItems in the Users language.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property SentItems() As String
            Get
                Return _SentItems
            End Get
            Set(ByVal Value As String)
                _SentItems = Value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set the property to hold the string equivalent of the Word Outbox in the Users language.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property Outbox() As String
            Get
                Return _Outbox
            End Get
            Set(ByVal Value As String)
                _Outbox = Value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set the property to hold the string equivalent of the Word Calendar in the Users language.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property Calendar() As String
            Get
                Return _Calendar
            End Get
            Set(ByVal Value As String)
                _Calendar = Value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set the property to hold the string equivalent of the Word Contacts in the Users language.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property Contacts() As String
            Get
                Return _Contacts
            End Get
            Set(ByVal Value As String)
                _Contacts = Value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set the property to hold the string equivalent of the Word Journal in the Users language.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property Journal() As String
            Get
                Return _Journal
            End Get
            Set(ByVal Value As String)
                _Journal = Value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set the property to hold the string equivalent of the Word Tasks in the Users language.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property Tasks() As String
            Get
                Return _Tasks
            End Get
            Set(ByVal Value As String)
                _Tasks = Value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set the property to hold the string equivalent of the Word Drafts in the Users language.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property Drafts() As String
            Get
                Return _Drafts
            End Get
            Set(ByVal Value As String)
                _Drafts = Value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set the property to hold the string equivalent of the Word Deleted Items in the Users language.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property DeletedItems() As String
            Get
                Return _DeletedItems
            End Get
            Set(ByVal Value As String)
                _DeletedItems = Value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set the property to hold the string equivalent of the Word Notes in the Users language.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property Notes() As String
            Get
                Return _Notes
            End Get
            Set(ByVal Value As String)
                _Notes = Value
            End Set
        End Property

        ''' <summary>
        ''' The main method (ReadTranslationFile) inside LanguageSettings class
        ''' The job of this is to read the file mentioned in FilePath
        ''' and store the translation given for each default Outlook folder.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ReadTranslationFile()
            Dim objReader As System.IO.StreamReader
            Dim strLine As String = String.Empty
            Dim strActual As String = String.Empty
            Dim strTranslation As String = String.Empty

            ' Nothing and an empty string are rejected before the file is opened. A path made only
            ' of spaces passes this check and fails when the file is opened.
            If _filePath Is Nothing OrElse _filePath.Equals("") Then
                Throw New Ellerix.MMMCommon.ExceptionHandling.MmmException(Ellerix.MMMCommon.ExceptionHandling.MmmException.NullReference.Format(Ellerix.MMMCommon.ExceptionHandling.MmmException.NullReference, "Translation file name "))
            End If

            Try
                objReader = System.IO.File.OpenText(_filePath)
                ' Peek returns -1 only at the end of the stream, so every line is read, blank ones
                ' included.
                Do While objReader.Peek <> -1
                    strLine = objReader.ReadLine
                    ' strActual and strTranslation are passed ByRef and are not reset before each
                    ' call, so their values carry over from one line to the next.
                    getActualAndTranslation(strLine, strActual, strTranslation)
                    ' Keys match regardless of case and surrounding spaces. The line "  sent items
                    ' = Gesendete Elemente " sets SentItems to "Gesendete Elemente". Lines with
                    ' any other key are ignored, and when a key appears twice the later line wins.
                    Select Case strActual.ToUpper.Trim
                        Case "INBOX"
                            ' A key with nothing after "=" sets its property to an empty string,
                            ' because this method does not reject blanks the way
                            ' VerifyTranslationFile does. A folder whose key is absent from the
                            ' file keeps its earlier value, which is Nothing on a new instance.
                            Inbox = strTranslation.Trim
                        Case "SENT ITEMS"
                            SentItems = strTranslation.Trim
                        Case "OUTBOX"
                            Outbox = strTranslation.Trim
                        Case "CALENDAR"
                            Calendar = strTranslation.Trim
                        Case "CONTACTS"
                            Contacts = strTranslation.Trim
                        Case "JOURNAL"
                            Journal = strTranslation.Trim
                        Case "TASKS"
                            Tasks = strTranslation.Trim
                        Case "DRAFTS"
                            Drafts = strTranslation.Trim
                        Case "DELETED ITEMS"
                            DeletedItems = strTranslation.Trim
                        Case "NOTES"
                            Notes = strTranslation.Trim
                    End Select
                Loop
                objReader.Close()
            Catch flnfex As System.IO.FileNotFoundException
                ' Only these three failures become an MmmException. Others reach the caller
                ' unchanged, such as DirectoryNotFoundException when a folder in the path does not
                ' exist.
                Throw New Ellerix.MMMCommon.ExceptionHandling.MmmException(Ellerix.MMMCommon.ExceptionHandling.MmmException.FileNotFound)
            Catch pthex As System.IO.PathTooLongException
                Throw New Ellerix.MMMCommon.ExceptionHandling.MmmException(Ellerix.MMMCommon.ExceptionHandling.MmmException.FilePathTooLong)
            Catch unAccex As System.UnauthorizedAccessException
                Throw New Ellerix.MMMCommon.ExceptionHandling.MmmException(Ellerix.MMMCommon.ExceptionHandling.MmmException.FileUnauthorizedAccess)
            End Try
        End Sub

        ''' <summary>
        ''' A Utility method for the 'ReadTranslation File' method to figure out the translation for a given Actual word of Outlook folder
        ''' </summary>
        ''' <param name="lineData">The whole line containing Actual Outlook folder names and corresponding translation/string equivalent</param>
        ''' <param name="actual">The current Outlook Folder</param>
        ''' <param name="trans">The String equivalent to corresponding Outlook folder</param>
        ''' <remarks></remarks>
        Private Sub getActualAndTranslation(ByVal lineData As String, ByRef actual As String, ByRef trans As String)
            ' An empty line clears both outputs, so the caller's Select matches no case for it.
            If lineData Is Nothing OrElse lineData = String.Empty Then
                actual = String.Empty
                trans = String.Empty
            ElseIf Not lineData.IndexOf("=") = -1 Then
                ' Splits at the first "=" only, so the translation may itself contain "=". For
                ' "Inbox=Posteingang=alt" the key is "Inbox" and the translation is
                ' "Posteingang=alt".
                actual = lineData.Substring(0, lineData.IndexOf("="))
                trans = lineData.Substring(lineData.IndexOf("=") + 1)
            End If
        End Sub

        ''' <summary>
        ''' Check if the string equivalent for each default Actual outlook folder is given
        ''' </summary>
        ''' <param name="fileName">Name of the Language file (as selected by user)</param>
        ''' <returns>True if all the folder's string equivalent is provided by user</returns>
        ''' <remarks>Calls the method, 'getActualAndTranslation(...)' as part of its processing</remarks>
        Public Function VerifyTranslationFile(ByVal fileName As String) As Boolean
            Dim objReader As System.IO.StreamReader = Nothing
            Dim strLine As String = String.Empty
            Dim strActual As String = String.Empty
            Dim strTranslation As String = String.Empty

            Try
                ' Reads the file named by the argument, not FilePath, and sets no folder property.
                ' ReadTranslationFile must still be called to load the names.
                objReader = System.IO.File.OpenText(fileName)
                Do While objReader.Peek <> -1
                    strLine = objReader.ReadLine
                    getActualAndTranslation(strLine, strActual, strTranslation)
                    Select Case strActual.ToUpper.Trim
                        Case "INBOX"
                            ' A known key followed by nothing but spaces, such as "Drafts=   ",
                            ' fails the whole file. The first such line ends the check and the
                            ' rest of the file is not read.
                            If strTranslation.Trim.Length = 0 Then Return False
                        Case "SENT ITEMS"
                            If strTranslation.Trim.Length = 0 Then Return False
                        Case "OUTBOX"
                            If strTranslation.Trim.Length = 0 Then Return False
                        Case "CALENDAR"
                            If strTranslation.Trim.Length = 0 Then Return False
                        Case "CONTACTS"
                            If strTranslation.Trim.Length = 0 Then Return False
                        Case "JOURNAL"
                            If strTranslation.Trim.Length = 0 Then Return False
                        Case "TASKS"
                            If strTranslation.Trim.Length = 0 Then Return False
                        Case "DRAFTS"
                            If strTranslation.Trim.Length = 0 Then Return False
                        Case "DELETED ITEMS"
                            If strTranslation.Trim.Length = 0 Then Return False
                        Case "NOTES"
                            If strTranslation.Trim.Length = 0 Then Return False
                    End Select
                Loop
                objReader.Close()
                ' True only means that no known key had a blank translation. A file that lacks
                ' some or all of the ten keys also returns True, as does an empty file or one
                ' holding only unknown keys.
                Return True
            Catch ex As Exception
                ' Every exception reaches the caller, including the one for a missing file. Unlike
                ' in ReadTranslationFile, none is turned into an MmmException.
                Throw ex
            Finally
                If objReader IsNot Nothing Then objReader.Close()
            End Try
        End Function
    End Class

#End Region

#Region "ADEnvironment Class (Serializable)"
    ''' <summary>
    ''' Active Directory Environment settings which can be used to connect to an existing AD or create a new one.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class ADEnvironment
        ''' <summary>
        ''' Both start as Nothing, and nothing in this class checks them before they are handed out.
        ''' </summary>
        Private _domainController As EllerixDomainController = Nothing
        Private _ExchangeOrgInfo As EllerixADHelperClass.EllerixADHelper.EXOrgInfo = Nothing

        ''' <summary>
        ''' Passes the whole instance to HelperClass.Serialize, not a chosen set of properties.
        ''' FromSerializedString reads the result back.
        ''' </summary>
        Public Function ToSerializedString() As String
            Dim dataArray As Byte() = HelperClass.Serialize(Me)
            Return HelperClass.ByteArrayToString(dataArray)
        End Function

        ''' <summary>
        ''' Builds and returns a new ADEnvironment and leaves this instance unchanged, so the caller
        ''' must use the return value. The string has to come from ToSerializedString of this class;
        ''' data made from another settings class does not convert to the return type.
        ''' </summary>
        Public Function FromSerializedString(ByVal serializedData As String) As ADEnvironment
            Dim byteData As Byte() = HelperClass.ConvertToByteArray(serializedData)
            Return HelperClass.DESerialize(byteData)
        End Function

        Public Property ExchangeOrgInfo() As EllerixADHelperClass.EllerixADHelper.EXOrgInfo
            Get
                Return _ExchangeOrgInfo
            End Get
            Set(ByVal value As EllerixADHelperClass.EllerixADHelper.EXOrgInfo)
                _ExchangeOrgInfo = value
            End Set
        End Property

        ''' <summary>
        ''' Method to set or retrieve the domain Controller information.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DomainController() As EllerixDomainController
            Get
                Return _domainController
            End Get
            Set(ByVal oADInfo As EllerixDomainController)
                _domainController = oADInfo
            End Set
        End Property

        ''' <summary>
        ''' Auto-implemented, so it reads as Nothing until set, as does MapiPassword.
        ''' </summary>
        Public Property MapiAccount As String

        Public Property MapiPassword As String

    End Class
#End Region

#Region "ClientProfileProvisioning Class (Serializable)"
    ''' <summary>
    ''' Returns the settings for Client Profile Provisioning.
    ''' </summary>
    <Serializable()> _
    Public Class ClientProfileProvisioning
        Private _useEllerixProfileManager As Boolean
        Private _profileControlFileLocation As String
        Private _HidePMSplashScreen As Boolean
        Private _shutdownOutlookClient As Boolean
        Private _outlookToPopulateInfo As Boolean
        Private _outlookToUpdateReminderDB As Boolean

        ''' <summary>
        ''' A property with no access modifier is Public in a class. The same holds for the other
        ''' properties of this class.
        ''' </summary>
        Property UseEllerixProfileManager() As Boolean
            Get
                Return _useEllerixProfileManager
            End Get
            Set(ByVal value As Boolean)
                _useEllerixProfileManager = value
            End Set
        End Property

        Property ProfileControlFileLocation() As String
            Get
                Return _profileControlFileLocation
            End Get
            Set(ByVal value As String)
                _profileControlFileLocation = value
            End Set
        End Property

        Property HidePMSplashScreen() As Boolean
            Get
                Return _HidePMSplashScreen
            End Get
            Set(ByVal value As Boolean)
                _HidePMSplashScreen = value
            End Set
        End Property

        Property ShutdownOutlookClient() As Boolean
            Get
                Return _shutdownOutlookClient
            End Get
            Set(ByVal value As Boolean)
                _shutdownOutlookClient = value
            End Set
        End Property

        Property OutlookToPopulateInfo() As Boolean
            Get
                Return _outlookToPopulateInfo
            End Get
            Set(ByVal value As Boolean)
                _outlookToPopulateInfo = value
            End Set
        End Property

        Property OutlookToUpdateReminderDB() As Boolean
            Get
                Return _outlookToUpdateReminderDB
            End Get
            Set(ByVal value As Boolean)
                _outlookToUpdateReminderDB = value
            End Set
        End Property

        Public Function ToSerializedString() As String
            Dim dataArray As Byte() = HelperClass.Serialize(Me)
            Return HelperClass.ByteArrayToString(dataArray)
        End Function

        ''' <summary>
        ''' Returns a new object and leaves this instance unchanged. The string has to come from
        ''' ToSerializedString of this class.
        ''' </summary>
        Public Function FromSerializedString(ByVal serializedData As String) As ClientProfileProvisioning
            Dim byteData As Byte() = HelperClass.ConvertToByteArray(serializedData)
            Return HelperClass.DESerialize(byteData)
        End Function
    End Class
#End Region

#Region "UICOExistence Class"
    ''' <summary>
    ''' This class has details of what has been selected in the UI regarding Co-Existence and ADC.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
 Public Class UICOExistence

        ''' <summary>
        ''' To hold the boolean value indicating whether the entire solution is 'CoExistence'.
        ''' </summary>
        ''' <remarks></remarks>
        Private _coExistence As Boolean
        ''' <summary>
        ''' To hold an instance of the <see cref="ContactCreationOptions"/> class.
        ''' </summary>
        ''' <remarks></remarks>
        Private _contactCreationOptions As New ContactCreationOptions
        Private _HasADC As Boolean = False
        ''' <summary>
        ''' Defaults to True, unlike the other flags in this class, which start False.
        ''' </summary>
        Private _ClearADCAttributes As Boolean = True
        Private _UseLegacyContactModeForCoexistance As Boolean = False

        ''' <summary>
        ''' ContactCreationOptions has no string methods of its own. It is reached only as a field
        ''' of this instance.
        ''' </summary>
        Public Function ToSerializedString() As String
            Dim dataArray As Byte() = HelperClass.Serialize(Me)
            Return HelperClass.ByteArrayToString(dataArray)
        End Function

        ''' <summary>
        ''' Returns a new object and leaves this instance unchanged. The string has to come from
        ''' ToSerializedString of this class.
        ''' </summary>
        Public Function FromSerializedString(ByVal serializedData As String) As UICOExistence
            Dim byteData As Byte() = HelperClass.ConvertToByteArray(serializedData)
            Return HelperClass.DESerialize(byteData)
        End Function

        ''' <summary>
        ''' Getter and setter property for a boolean value indicating whether the legacy contact mode is used
        ''' for co-existence.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property UseLegacyContactModeForCoexistance() As Boolean
            Get
                Return _UseLegacyContactModeForCoexistance
            End Get
            Set(ByVal value As Boolean)
                _UseLegacyContactModeForCoexistance = value
            End Set
        End Property

        Public Property ClearADCAttributes() As Boolean
            Get
                Return _ClearADCAttributes
            End Get
            Set(ByVal value As Boolean)
                _ClearADCAttributes = value
            End Set
        End Property


        Public Property HasADC() As Boolean
            Get
                Return _HasADC
            End Get
            Set(ByVal value As Boolean)
                _HasADC = value
            End Set
        End Property

        ''' <summary>
        ''' Setter and Getter property for a boolean value indicating whether the entire solution is 'CoExistence' based.
        ''' </summary>
        ''' <value></value>
        ''' <returns>Boolean value indicating whether the migration mode of the solution is Co-Existence or Cutover.
        ''' True if it is Co-Existence and false if it is Cutover.</returns>
        ''' <remarks></remarks>
        Public Property IsCoexistence() As Boolean
            Get
                Return _coExistence
            End Get
            Set(ByVal value As Boolean)
                _coExistence = value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set the object of <see cref="ContactCreationOptions"/> to hold Contact creation related properties
        ''' to be used by the user mailbox migration, while running in the co-existence mode. 
        ''' </summary>
        ''' <value>An object of <see cref="ContactCreationOptions"/></value>
        ''' <returns>An object of <see cref="ContactCreationOptions"/></returns>
        ''' <remarks></remarks>
        Public Property ContactCreationOptions() As ContactCreationOptions
            Get
                Return _contactCreationOptions
            End Get
            Set(ByVal value As ContactCreationOptions)
                _contactCreationOptions = value
            End Set
        End Property
    End Class
#End Region

#Region "ContactCreationOptions Class (Serializable)"
    ''' <summary>
    ''' The options used to create contacts while running in the co-existence mode.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class ContactCreationOptions
        ''' <summary>
        ''' Created together with the instance, so SmtpNamespaceOption is not Nothing unless a
        ''' caller assigns Nothing.
        ''' </summary>
        Private _smtpNamespaceOptions As New SmtpNamespaceOptions
        ''' <summary>
        ''' Starts as an empty string rather than Nothing, and the setter keeps it from ever
        ''' becoming Nothing.
        ''' </summary>
        Private _contactLocationInSource As String = String.Empty
        Private _deliverMailtoSourceAndTarget As Boolean = False
        Private _hideContactFromAddressBook As Boolean = False
        Private _addContactToDistribution As Boolean = False
        Private _sameLocationAsSource As Boolean = False

        ''' <summary>
        ''' Get or Set the location of the contact in the source. A value of Nothing is ignored.
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property ContactLocationInSource() As String
            Get
                Return _contactLocationInSource
            End Get
            Set(ByVal value As String)
                ' Assigning Nothing is ignored, so this value is never Nothing. Assign
                ' String.Empty to clear it.
                If value IsNot Nothing Then _contactLocationInSource = value
            End Set
        End Property

        Public Property DeliverMailtoSourceAndTarget() As Boolean
            Get
                Return _deliverMailtoSourceAndTarget
            End Get
            Set(ByVal value As Boolean)
                _deliverMailtoSourceAndTarget = value
            End Set
        End Property

        Public Property HideContactFromAddressBook() As Boolean
            Get
                Return _hideContactFromAddressBook
            End Get
            Set(ByVal value As Boolean)
                _hideContactFromAddressBook = value
            End Set
        End Property

        Public Property AddContactToDistribution() As Boolean
            Get
                Return _addContactToDistribution
            End Get
            Set(ByVal value As Boolean)
                _addContactToDistribution = value
            End Set
        End Property

        Public Property SameLocationAsSource() As Boolean
            Get
                Return _sameLocationAsSource
            End Get
            Set(ByVal value As Boolean)
                _sameLocationAsSource = value
            End Set
        End Property

        Public Property SmtpNamespaceOption() As SmtpNamespaceOptions
            Get
                Return _smtpNamespaceOptions
            End Get
            Set(ByVal value As SmtpNamespaceOptions)
                _smtpNamespaceOptions = value
            End Set
        End Property
    End Class
#End Region

#Region "DataMigrationOptions Class (Serializable)"
    ''' <summary>
    ''' This class has properties for Data Migration options i.e., what to migrate during the mailbox transfer.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class DataMigrationOptions
        Private _migrateMailboxFoldersAndData As Boolean
        Private _migrateMailboxRules As Boolean
        Private _migrateAndTranslateMailboxDelegates As Boolean
        Private _migrateAndTranslateSendOnBehalfRights As Boolean
        Private _DoNotMigrateOverMsgSize As Boolean
        ''' <summary>
        ''' Stored as given with no range check. It is independent of DoNotMigrateOverMsgSize, so
        ''' setting one does not change the other.
        ''' </summary>
        Private _restrictedMessagesSize As Long
        Private _DoNotMigrateMsgOverDays As Boolean
        ''' <summary>
        ''' Stored as given with no range check and independent of DoNotMigrateMsgOverDays. Unlike
        ''' the size limit it is an Integer, not a Long.
        ''' </summary>
        Private _restrictedMessagesLifeDays As Integer
        Private _disconnectAndReprovisionMailbox As Boolean


        Public Function ToSerializedString() As String
            Dim dataArray As Byte() = HelperClass.Serialize(Me)
            Return HelperClass.ByteArrayToString(dataArray)
        End Function

        ''' <summary>
        ''' Returns a new object and leaves this instance unchanged. The string has to come from
        ''' ToSerializedString of this class.
        ''' </summary>
        Public Function FromSerializedString(ByVal serializedData As String) As DataMigrationOptions
            Dim byteData As Byte() = HelperClass.ConvertToByteArray(serializedData)
            Return HelperClass.DESerialize(byteData)
        End Function

        Public Property MigrateMailboxFoldersAndData() As Boolean
            Get
                Return _migrateMailboxFoldersAndData
            End Get
            Set(ByVal value As Boolean)
                _migrateMailboxFoldersAndData = value
            End Set
        End Property


        Public Property MigrateMailboxRules() As Boolean
            Get
                Return _migrateMailboxRules
            End Get
            Set(ByVal value As Boolean)
                _migrateMailboxRules = value
            End Set
        End Property

        Public Property MigrateAndTranslateMailboxDelegates() As Boolean
            Get
                Return _migrateAndTranslateMailboxDelegates
            End Get
            Set(ByVal value As Boolean)
                _migrateAndTranslateMailboxDelegates = value
            End Set
        End Property


        Public Property MigrateAndTranslateSendOnBehalfRights() As Boolean
            Get
                Return _migrateAndTranslateSendOnBehalfRights
            End Get
            Set(ByVal value As Boolean)
                _migrateAndTranslateSendOnBehalfRights = value
            End Set
        End Property

        Public Property DoNotMigrateMsgOverDays() As Boolean
            Get
                Return _DoNotMigrateMsgOverDays
            End Get
            Set(ByVal value As Boolean)
                _DoNotMigrateMsgOverDays = value
            End Set
        End Property


        Public Property RestrictedMessagesSize() As Long
            Get
                Return _restrictedMessagesSize
            End Get
            Set(ByVal value As Long)
                _restrictedMessagesSize = value
            End Set
        End Property

        Public Property DoNotMigrateOverMsgSize() As Boolean
            Get
                Return _DoNotMigrateOverMsgSize
            End Get
            Set(ByVal value As Boolean)
                _DoNotMigrateOverMsgSize = value
            End Set
        End Property

        Public Property RestrictedMessagesLifeDays() As Integer
            Get
                Return _restrictedMessagesLifeDays
            End Get
            Set(ByVal value As Integer)
                _restrictedMessagesLifeDays = value
            End Set
        End Property

        Public Property DisconnectAndReprovisionMailbox() As Boolean
            Get
                Return _disconnectAndReprovisionMailbox
            End Get
            Set(ByVal value As Boolean)
                _disconnectAndReprovisionMailbox = value
            End Set
        End Property
    End Class
#End Region

#Region "ExchangeGeneralProperties Class (Serializable)"
    ''' <summary>
    ''' The General (Exchange Administrative center and target servers) settings required for SOS-DataMigrator
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
Public Class ExchangeGeneralProperties

        ''' <summary>
        ''' These options need to be applied on Mailbox when Transfer of data executes.
        ''' Also to be applied to newly provisioned Mailbox
        ''' </summary>
        ''' <remarks></remarks>
        Private _exchApplyLanguageToBatch As Boolean

        Private _exch2013UseLanguageMappingFile As Boolean
        ''' <summary>
        ''' The three size limits and StorageLimits are created together with the instance, so their
        ''' getters do not return Nothing unless a caller assigns it.
        ''' </summary>
        Private _sendingMessageSizeLimit As New SizeLimit
        Private _receivingMessageSizeLimit As New SizeLimit
        Private _recipientLimit As New SizeLimit
        Private _storageLimits As New StorageLimit
        ''' <summary>
        ''' These UIOptionsSet fields, and the ones declared further down, are never initialised.
        ''' Each reads as the default value of UIOptionsSet until it is set.
        ''' </summary>
        Private _hideFromExchangeAddressList As UIOptionsSet
        Private _downgradeHighPriorityMailBound As UIOptionsSet
        Private _SetOWAAccess As UIOptionsSet
        Private _exchSelectedBatchLanguage As String
        Private _exch2013LanguageMappingFile As String

        ''' <summary>
        ''' Get or set a string indicating the batch language to be used to Migrate Mailbox or to provision new ID's
        ''' </summary>
        ''' <value>Language name as string</value>
        ''' <returns>Language name as string</returns>
        ''' <remarks></remarks>
        Public Property ExchSelectedBatchLanguage() As String
            Get
                Return _exchSelectedBatchLanguage
            End Get
            Set(ByVal value As String)
                _exchSelectedBatchLanguage = value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set a boolean value to indicate whether Batch Language Configuration is needed as part of the runSOS-Dataset
        ''' </summary>
        ''' <value>True or False</value>
        ''' <returns>True or False</returns>
        ''' <remarks></remarks>
        Public Property ExchApplyLanguageToBatch() As Boolean
            Get
                Return _exchApplyLanguageToBatch
            End Get
            Set(ByVal value As Boolean)
                _exchApplyLanguageToBatch = value
            End Set
        End Property

        Public Property Exch2013UseLanguageMappingFile() As Boolean
            Get
                Return _exch2013UseLanguageMappingFile
            End Get
            Set(ByVal value As Boolean)
                _exch2013UseLanguageMappingFile = value
            End Set
        End Property

        ''' <summary>
        ''' No check is made that the file exists or that Exch2013UseLanguageMappingFile is True.
        ''' The two are stored independently.
        ''' </summary>
        Public Property Exch2013LanguageMappingFile() As String
            Get
                Return _exch2013LanguageMappingFile
            End Get
            Set(ByVal value As String)
                _exch2013LanguageMappingFile = value
            End Set
        End Property

        ''' <summary>
        ''' From here on each field is declared next to the property it backs rather than with the
        ''' fields above.
        ''' </summary>
        Private _setOAAccess As UIOptionsSet

        ''' <summary>
        ''' The access set on a configured outlook anywhere.
        ''' </summary>
        ''' <value>One of the choices in <see cref="UIOptionsSet "/> enumeration</value>
        ''' <returns>One of the choices in <see cref="UIOptionsSet "/> enumeration</returns>
        ''' <remarks></remarks>
        Public Property SetOutlookAnywhere() As UIOptionsSet
            Get
                Return _setOAAccess
            End Get
            Set(ByVal value As UIOptionsSet)
                _setOAAccess = value
            End Set
        End Property


        ''' <summary>
        ''' This field backs SetEASAccess even though its name differs from the property's.
        ''' </summary>
        Private _setEWS As UIOptionsSet

        ''' <summary>
        ''' Gets or sets Exchange Web Services access.
        ''' </summary>
        ''' <value>One of the choices in <see cref="UIOptionsSet"/> enumeration. </value>
        ''' <returns>One of the choices in <see cref="UIOptionsSet"/> enumeration.</returns>
        ''' <remarks></remarks>
        Public Property SetEASAccess() As UIOptionsSet
            Get
                Return _setEWS
            End Get
            Set(ByVal value As UIOptionsSet)
                _setEWS = value
            End Set
        End Property

        Private _setMapiAccess As UIOptionsSet
        ''' <summary>
        ''' Gets or sets the access to MAPI.
        ''' </summary>
        ''' <value>One of the choices in <see cref="UIOptionsSet"/> enumeration.</value>
        ''' <returns>One of the choices in <see cref="UIOptionsSet"/> enumeration.</returns>
        ''' <remarks></remarks>
        Public Property SetMapiAccess() As UIOptionsSet
            Get
                Return _setMapiAccess
            End Get
            Set(ByVal value As UIOptionsSet)
                _setMapiAccess = value
            End Set
        End Property

        Private _setIMAP4Access As UIOptionsSet
        ''' <summary>
        ''' Gets or sets the IMAP4 Access.
        ''' </summary>
        ''' <value>One of the choices in <see cref="UIOptionsSet"/> enumeration.</value>
        ''' <returns>One of the choices in <see cref="UIOptionsSet"/> enumeration.</returns>
        ''' <remarks></remarks>
        Public Property SetIMAP4Access() As UIOptionsSet
            Get
                Return _setIMAP4Access
            End Get
            Set(ByVal value As UIOptionsSet)
                _setIMAP4Access = value
            End Set
        End Property

        Private _setPop3Access As UIOptionsSet
        ''' <summary>
        ''' Gets or sets Pop3 access.
        ''' </summary>
        ''' <value>One of the choices in <see cref="UIOptionsSet"/> enumeration.</value>
        ''' <returns>One of the choices in <see cref="UIOptionsSet"/> enumeration.</returns>
        ''' <remarks></remarks>
        Public Property SetPOP3Access() As UIOptionsSet
            Get
                Return _setPop3Access
            End Get
            Set(ByVal value As UIOptionsSet)
                _setPop3Access = value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set the value indicating whether Outlook Web Access will be set to work or not.
        ''' </summary>
        ''' <value><see cref="UIOptionsSet"/> enumeration.</value>
        ''' <returns><see cref="UIOptionsSet"/> enumeration.</returns>
        ''' <remarks></remarks>
        Public Property SetOWAAccess() As UIOptionsSet
            Get
                Return _SetOWAAccess
            End Get
            Set(ByVal value As UIOptionsSet)
                _SetOWAAccess = value
            End Set
        End Property


        ''' <summary>
        ''' Get or Set the value for Sending Message Size limit that needs to be used while provisioning ID
        ''' </summary>
        ''' <value>A structure <see cref="SizeLimit"/></value>
        ''' <returns>A structure <see cref="SizeLimit"/></returns>
        ''' <remarks></remarks>
        Public Property SendingMessageSizeLimit() As SizeLimit
            Get
                Return _sendingMessageSizeLimit
            End Get
            Set(ByVal value As SizeLimit)
                _sendingMessageSizeLimit = value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set the value for Receiving Message Size limit that needs to be used while provisioning ID
        ''' </summary>
        ''' <value>A structure <see cref="SizeLimit"/></value>
        ''' <returns>A structure <see cref="SizeLimit"/> </returns>
        ''' <remarks></remarks>
        Public Property ReceivingMessageSizeLimit() As SizeLimit
            Get
                Return _receivingMessageSizeLimit
            End Get
            Set(ByVal value As SizeLimit)
                _receivingMessageSizeLimit = value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set the value for Recipient Limit that needs to be used while provisioning ID
        ''' </summary>
        ''' <value>A structure <see cref="SizeLimit"/></value>
        ''' <returns>A structure <see cref="SizeLimit"/>  </returns>
        ''' <remarks></remarks>
        Public Property RecipientLimit() As SizeLimit
            Get
                Return _recipientLimit
            End Get
            Set(ByVal value As SizeLimit)
                _recipientLimit = value
            End Set
        End Property

        ''' <summary>
        ''' Get or Set a structure <see cref="StorageLimit"/> to supply the Mailbox Size limits set in EAC.
        ''' </summary>
        ''' <value>A structure <see cref="StorageLimit"/></value>
        ''' <returns>A structure <see cref="StorageLimit"/></returns>
        ''' <remarks></remarks>
        Public Property StorageLimits() As StorageLimit
            Get
                Return _storageLimits
            End Get
            Set(ByVal value As StorageLimit)
                _storageLimits = value
            End Set
        End Property


        ''' <summary>
        ''' Obtain whether the HideFromExchange Address list is selected or not in Admin Center
        ''' </summary>
        ''' <value>An enumeration choice of <see cref="UIOptionsSet"/></value>
        ''' <returns>An enumeration choice of <see cref="UIOptionsSet"/></returns>
        ''' <remarks></remarks>
        Public Property HideFromExchangeAddressList() As UIOptionsSet
            Get
                Return _hideFromExchangeAddressList
            End Get
            Set(ByVal value As UIOptionsSet)
                _hideFromExchangeAddressList = value
            End Set
        End Property

        ''' <summary>
        ''' Obtain whether the Downgrade High Priority Mail Bound is selected or not in Admin Center
        ''' </summary>
        ''' <value>An enumeration choice of <see cref="UIOptionsSet"/></value>
        ''' <returns>An enumeration choice of <see cref="UIOptionsSet"/></returns>
        ''' <remarks></remarks>
        Public Property DowngradeHighPriorityMailBound() As UIOptionsSet
            Get
                Return _downgradeHighPriorityMailBound
            End Get
            Set(ByVal value As UIOptionsSet)
                _downgradeHighPriorityMailBound = value
            End Set
        End Property

    End Class
#End Region

#Region "Exchange2007Properties Class (Serializable)"

    ''' <summary>
    ''' This class is for holding Exchange 2007 specific option properties.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class Exchange2007Properties

        ''' <summary>
        ''' It holds the boolean value indicating whether Exchange Out-of-office replies are enabled or not.
        ''' </summary>
        ''' <remarks></remarks>
        Private _externalOutOfOfficeMessagesAllowed As Boolean

        ''' <summary>
        ''' The three option objects are created together with the instance, so the getters do not
        ''' return Nothing unless a caller assigns it.
        ''' </summary>
        Private _umOptions As New UMOptions

        Private _activeSyncOptions As New ActiveSyncOptions

        Private _MrmOptions As New Mrm

        ''' <summary>
        ''' Getter and setter property for a boolean value indicating whether Exchange Out-of-office replies are enabled.
        ''' </summary>
        ''' <value>Returns true if the Out-Of-Office messages are enabled.</value>
        ''' <returns>True or false.</returns>
        ''' <remarks></remarks>
        Public Property ExternalOutOfOfficeMessagesAllowed() As Boolean
            Get
                Return _externalOutOfOfficeMessagesAllowed
            End Get
            Set(ByVal value As Boolean)
                _externalOutOfOfficeMessagesAllowed = value
            End Set
        End Property

        ''' <summary>
        ''' Getter and Setter property for the <see cref="UMOptions"/> class
        ''' </summary>
        ''' <value>Collection of Exchange UM Options as available in <see cref="UMOptions"/> Class</value>
        ''' <returns>Collection of Exchange UM Options as available in <see cref="UMOptions"/> Class</returns>
        ''' <remarks></remarks>
        Public Property ExchangeUMOptions() As UMOptions
            Get
                Return _umOptions
            End Get
            Set(ByVal value As UMOptions)
                _umOptions = value
            End Set
        End Property

        ''' <summary>
        ''' Getter and Setter property for the <see cref="ActiveSyncOptions"/> class
        ''' </summary>
        ''' <value>Collection of ActiveSync Options as available in <see cref="ActiveSyncOptions"/> Class</value>
        ''' <returns>Collection of ActiveSync Options as available in <see cref="ActiveSyncOptions"/> Class</returns>
        ''' <remarks></remarks>
        Public Property ExchangeActiveSyncOptions() As ActiveSyncOptions
            Get
                Return _activeSyncOptions
            End Get
            Set(ByVal value As ActiveSyncOptions)
                _activeSyncOptions = value
            End Set
        End Property

        ''' <summary>
        ''' Getter and Setter property for the <see cref="Mrm"/> options
        ''' </summary>
        ''' <value>An object of <see cref="Mrm"/></value>
        ''' <returns>An object of <see cref="Mrm"/></returns>
        ''' <remarks></remarks>
        Public Property MrmOptions() As Mrm
            Get
                Return _MrmOptions
            End Get
            Set(ByVal value As Mrm)
                _MrmOptions = value
            End Set
        End Property
    End Class
#End Region

#Region "ExchangeSettings Class (Serializable)"

    ''' <summary>
    ''' The Settings related to Exchange Server mailbox and its parameters that are provisioned as part of Migration solution.
    ''' This class includes the General Settings and Settings specific to individual versions of Exchange.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class ExchangeSettings

        ''' <summary>
        ''' Both parts are created together with the instance. The setters accept Nothing, after
        ''' which the getters return Nothing.
        ''' </summary>
        Private _generalSettings As New ExchangeGeneralProperties

        Private _exchange2007RelatedProperties As New Exchange2007Properties

        ''' <summary>
        ''' Getter and setter property providing access to instance of class <see cref="ExchangeGeneralProperties"/>
        ''' </summary>
        ''' <value>Instance of class <see cref="ExchangeGeneralProperties"/></value>
        ''' <returns>Instance of class <see cref="ExchangeGeneralProperties"/></returns>
        ''' <remarks></remarks>
        Public Property GeneralSettings() As ExchangeGeneralProperties
            Get
                Return _generalSettings
            End Get
            Set(ByVal value As ExchangeGeneralProperties)
                _generalSettings = value
            End Set
        End Property

        ''' <summary>
        ''' Getter and setter property providing access to instance of class <see cref="Exchange2007Properties"/>
        ''' </summary>
        ''' <value></value>
        ''' <returns>Instance of class <see cref="Exchange2007Properties"/></returns>
        ''' <remarks></remarks>
        Public Property Exchange2007RelatedProperties() As Exchange2007Properties
            Get
                Return _exchange2007RelatedProperties
            End Get
            Set(ByVal value As Exchange2007Properties)
                _exchange2007RelatedProperties = value
            End Set
        End Property
    End Class
#End Region

End Namespace
