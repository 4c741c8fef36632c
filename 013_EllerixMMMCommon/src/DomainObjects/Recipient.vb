Imports System
Imports Microsoft.VisualBasic
Imports System.Collections
Imports System.Collections.Generic
Imports ima.EllerixExceptionHandler
Imports System.Text.RegularExpressions
Imports System.DirectoryServices
Imports ExchangeAutoDiscover.Ellerix.Exchange.AutoDiscoverHelper
Imports System.ServiceProcess.ServiceController
Imports Ellerix.MSOL
Imports Ellerix.CommonClasses.SolutionSettingsManager


Namespace DomainObjects

#Region "Recipient Class"

    ''' <summary>
    ''' Binary serialization stores every field, so any field type added here must also be
    ''' serializable or be marked NonSerialized.
    ''' </summary>
    <Serializable()> _
    Public Class Recipient

#Region "Private members"
        ''' <summary>
        ''' The string fields that start as String.Empty have setters that ignore Nothing, so they
        ''' never hold Nothing. Description and the web and address fields take Nothing as given,
        ''' and the address fields start as Nothing.
        ''' </summary>
        Private _homeServer As String = String.Empty
        Private _hasDelegates As Boolean
        Private _delegates As ArrayList
        Private _department As String = String.Empty
        ''' <summary>
        ''' Holds the raw manager value exactly as assigned. The Manager setter passes it to the
        ''' directory helper as the lookup key, and ManagerDisplayName returns it when no display
        ''' name is known.
        ''' </summary>
        Private _manager As String = String.Empty
        ''' <summary>
        ''' Filled by a successful lookup in the Manager setter or by direct assignment. Its setter
        ''' accepts Nothing, which the ManagerDisplayName getter treats the same as an empty string.
        ''' </summary>
        Private _ManagerDisplayName As String = String.Empty
        Private _DN As String = String.Empty
        Private _SamAccountName As String = String.Empty
        ''' <summary>
        ''' The stored value may keep a leading type prefix such as "SMTP:". The PrimarySmtp getter
        ''' (when asked), ParsedSMTPforSourceMods and ParsedSMTP each strip that prefix on read and
        ''' leave the field unchanged.
        ''' </summary>
        Private _PrimarySmtp As String = String.Empty
        Private _sourcePath As String = String.Empty
        Private _sourceMailStore As String = String.Empty
        Private _sourceMailStoreDN As String = String.Empty
        Private _sourceStorageGroup As String = String.Empty
        Private _legacyExchangeDN As String = String.Empty
        Private _sourceServerName As String = String.Empty
        ''' <summary>
        ''' Starts at -1, a value no real size takes, until a size is assigned.
        ''' </summary>
        Private _mailboxSize As Long = -1
        ''' <summary>
        ''' SourceMSOLUser, SourceMailboxUser and IsSourceOffice365based are set independently. The
        ''' flag is not derived from whether either object is present.
        ''' </summary>
        Private _SourceMSOLUser As MsolUser = Nothing
        Private _SourceMailboxUser As Office365Mailbox = Nothing
        Private _IsSourceOffice365Based As Boolean = False

        Private _displayName As String = String.Empty

        Private _firstName As String = String.Empty
        Private _lastName As String = String.Empty
        Private _office As String = String.Empty
        Private _description As String = String.Empty

        Private _emails As ArrayList

        Private _webPage As String
        Private _street As String
        Private _POBox As String
        Private _city As String
        Private _region As String
        Private _zipCode As String
        Private _country As String


        Private _userCanNotChangePassword As Boolean = False
        Private _passwordNeverExpires As Boolean
        Private _userMustChangePasswordOnNextLogon As Boolean
        Private _userAccountControl As Integer

        Private _allowLoginToTerminalServer As Boolean
        Private _enableRemoteControl As Boolean
        Private _requireUserPermissions As Boolean

        Private _EmailAddresses As ArrayList

        Private _IS55Recipient As Boolean = False

        ''' <summary>
        ''' Stays Nothing until AdditionalProperties is first read. If the instance is serialized
        ''' before that, Nothing is stored, and the getter creates a fresh dictionary after
        ''' deserialization.
        ''' </summary>
        Private _additionalProperties As Dictionary(Of String, Object)

        ''' <summary>
        ''' Read-only, so callers cannot replace the dictionary. They can only add, change or remove
        ''' entries in the one instance this recipient owns.
        ''' </summary>
        Public ReadOnly Property AdditionalProperties As Dictionary(Of String, Object)
            Get
                ' The dictionary is created on first use with case-insensitive keys, so "Title"
                ' and "TITLE" name the same entry.
                If _additionalProperties Is Nothing Then
                    _additionalProperties = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                End If
                Return _additionalProperties
            End Get
        End Property

        Private _useROHForExchange As Boolean
        ''' <summary>
        ''' A plain flag with no link to ROHSettings. Nothing here checks that settings are present
        ''' when the flag is True.
        ''' </summary>
        Public Property UseROHForExchange As Boolean
            Get
                Return _useROHForExchange
            End Get
            Set(ByVal value As Boolean)
                _useROHForExchange = value
            End Set
        End Property

        Private _rohSettings As String
        Public Property ROHSettings As String
            Get
                Return _rohSettings
            End Get
            Set(ByVal value As String)
                _rohSettings = value
            End Set
        End Property

#End Region
        Public Property Is55Recipient() As Boolean
            Get
                Return _IS55Recipient
            End Get
            Set(ByVal value As Boolean)
                _IS55Recipient = value
            End Set
        End Property
#Region "User Management Public Properties"

        ''' <summary>
        ''' Stored as a plain integer. The password flag properties are separate fields and are not
        ''' derived from or written back to this value.
        ''' </summary>
        Public Property UserAccountControl() As Integer
            Get
                Return _userAccountControl
            End Get
            Set(ByVal value As Integer)
                _userAccountControl = value
            End Set
        End Property

#End Region

#Region "Public Properties"
        Public Property SourceMailStore() As String
            Get
                Return _sourceMailStore
            End Get
            Set(ByVal value As String)
                _sourceMailStore = value
            End Set
        End Property

        Public Property SourceMSOLUser As MsolUser
            Get
                Return _SourceMSOLUser
            End Get
            Set(value As MsolUser)
                _SourceMSOLUser = value
            End Set
        End Property

        Public Property SourceMailboxUser() As Office365Mailbox
            Get
                Return _SourceMailboxUser
            End Get
            Set(ByVal value As Office365Mailbox)
                _SourceMailboxUser = value
            End Set
        End Property

        Public Property IsSourceOffice365based As Boolean
            Get
                Return _IsSourceOffice365Based
            End Get
            Set(ByVal value As Boolean)
                _IsSourceOffice365Based = value
            End Set
        End Property

        Public Property SourceMailStoreDN() As String
            Get
                Return _sourceMailStoreDN
            End Get
            Set(ByVal value As String)
                _sourceMailStoreDN = value
            End Set
        End Property

        Public Property LegacyExchangeDN() As String
            Get
                Return _legacyExchangeDN
            End Get
            Set(ByVal value As String)
                _legacyExchangeDN = value
            End Set
        End Property

        ''' <summary>
        ''' The setter accepts any Long, negatives included. Assigning -1 puts the recipient back
        ''' into the unassigned state that callers can test for.
        ''' </summary>
        Public Property MailboxSize() As Long
            Get
                Return _mailboxSize
            End Get
            Set(ByVal value As Long)
                _mailboxSize = value
            End Set
        End Property

        ''' <summary>
        ''' Computed from HomeServer on every read and never cached, so it follows later changes to
        ''' HomeServer. There is no setter.
        ''' </summary>
        Public ReadOnly Property SourceServerName() As String
            Get
                Try
                    Dim pos As Integer = 0
                    ' Keeps the text after the last "CN=", matched in any case, so
                    ' "/o=Org/ou=Site/cn=Servers/cn=EX01" gives "EX01". Without a "CN=", the home
                    ' server value is returned unchanged. HomeServer is never Nothing, because its
                    ' setter ignores Nothing and it starts empty.
                    pos = HomeServer.ToUpper().LastIndexOf("CN=")
                    ' A trailing "CN=" yields an empty string. For example, "/o=Org/cn=" gives pos
                    ' 7, and Substring(10) returns "".
                    If pos >= 0 Then
                        Return HomeServer.Substring(pos + 3)
                    Else
                        Return HomeServer
                    End If
                Catch ex As Exception
                    ' Any failure in the parsing returns the raw home server value, so reading
                    ' this property does not throw.
                    Return HomeServer
                End Try
            End Get
        End Property


        Public Property SourceStorageGroup() As String
            Get
                Return _sourceStorageGroup
            End Get
            Set(ByVal value As String)
                _sourceStorageGroup = value
            End Set
        End Property

        Public Property SourcePath() As String
            Get
                Return _sourcePath
            End Get
            Set(ByVal value As String)
                _sourcePath = value
            End Set
        End Property

        Public Property PrimarySmtp(Optional ByVal RemoveTypeSpecifier As Boolean = False) As String
            Get
                If (RemoveTypeSpecifier = True) Then
                    Return Regex.Replace(_PrimarySmtp, "^smtp:", "", RegexOptions.IgnoreCase)
                Else
                    Return _PrimarySmtp
                End If
            End Get
            Set(ByVal value As String)
                ' An assignment that passes an argument, as in PrimarySmtp(True) = x, stores x the
                ' same way. Assigning Nothing keeps the current address instead of clearing it.
                If value IsNot Nothing Then
                    _PrimarySmtp = value
                End If
            End Set
        End Property



        Public ReadOnly Property ParsedSMTPforSourceMods() As String
            Get
                If (Not String.IsNullOrEmpty(_PrimarySmtp)) Then
                    Dim ParsedSMTP As String = String.Empty
                    ParsedSMTP = Regex.Replace(_PrimarySmtp, "^smtp:", String.Empty, RegexOptions.IgnoreCase)
                    ' String.Replace changes every "@", not just the first, so "a@b@c" becomes
                    ' "a-at-b-at-c".
                    ParsedSMTP = ParsedSMTP.Replace("@", "-at-")
                    Return ParsedSMTP
                Else
                    Return String.Empty
                End If
            End Get
        End Property
        Public ReadOnly Property ParsedSMTP() As List(Of String)
            Get
                ' In Visual Basic, comparing Nothing with String.Empty using <> gives False, so
                ' the first test alone already excludes Nothing. The field cannot hold Nothing
                ' anyway, because its setter ignores it.
                If _PrimarySmtp <> String.Empty AndAlso _PrimarySmtp IsNot Nothing Then
                    'value is similar to this SMTP:GroupWise.user1@example.com. SMTP before @ is not required for our porpuse. 
                    Dim ParsedValue As New List(Of String)()
                    ' Splitting on every "@" means an address such as "a@b@c" yields three parts.
                    ' Only the first two are used, giving ["a", "b"], and "c" is dropped.
                    Dim smtpParts As String() = _PrimarySmtp.Split(New Char() {"@"c})
                    ' The prefix is stripped from the local part only, because the prefix always
                    ' comes before the "@".
                    ParsedValue.Add(Regex.Replace(smtpParts(0), "^smtp:", String.Empty, RegexOptions.IgnoreCase))
                    If smtpParts.Length > 1 Then
                        ParsedValue.Add(smtpParts(1))
                    Else
                        ParsedValue.Add(String.Empty)
                    End If
                    Return ParsedValue
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public Property SamAccountName() As String
            Get
                Return _SamAccountName
            End Get
            Set(ByVal value As String)
                If value IsNot Nothing Then
                    _SamAccountName = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' As with the other setters that ignore Nothing, assigning Nothing leaves the old value in
        ''' place. To clear the property, assign String.Empty.
        ''' </summary>
        Public Property DisplayName() As String
            Get
                Return _displayName
            End Get
            Set(ByVal value As String)
                If value IsNot Nothing Then
                    _displayName = value
                End If
            End Set
        End Property

        Public Property FirstName() As String
            Get
                Return _firstName
            End Get
            Set(ByVal value As String)
                If value IsNot Nothing Then
                    _firstName = value
                End If
            End Set
        End Property

        Public Property LastName() As String
            Get
                Return _lastName
            End Get
            Set(ByVal value As String)
                If value IsNot Nothing Then
                    _lastName = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' SourceServerName is derived from this value on each read, so changing it here also
        ''' changes the server name reported there.
        ''' </summary>
        Public Property HomeServer() As String
            Get
                Return _homeServer
            End Get
            Set(ByVal value As String)
                If value IsNot Nothing Then
                    _homeServer = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Kept independently of Delegates, and nothing here ties the flag to the list's count.
        ''' </summary>
        Public Property HasDelegates() As Boolean
            Get
                Return _hasDelegates
            End Get

            Set(ByVal value As Boolean)
                _hasDelegates = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored list itself, not a copy. Changes made through the returned
        ''' reference alter this recipient's delegates. The ArrayList accepts items of any type.
        ''' </summary>
        Public Property Delegates() As ArrayList
            Get
                Return _delegates
            End Get
            Set(ByVal value As ArrayList)
                _delegates = value
            End Set
        End Property
        Public Property Department() As String
            Get
                Return _department
            End Get
            Set(ByVal value As String)
                If value IsNot Nothing Then
                    _department = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Setting a non-empty value performs directory access synchronously on the caller's
        ''' thread. Binary deserialization writes the fields directly and does not run this setter,
        ''' so a deserialized recipient keeps its stored display name without a new lookup.
        ''' </summary>
        Public Property Manager() As String
            Get
                Return _manager
            End Get
            Set(ByVal value As String)
                ' Every non-empty value runs a directory lookup for the manager. If the lookup
                ' fails or finds no display name, the error is discarded and the earlier display
                ' name is kept. An empty value clears the manager but leaves any earlier display
                ' name in place.
                If value IsNot Nothing Then
                    _manager = value
                    ' Only the non-empty check gates the lookup. Assigning the same non-empty
                    ' value again repeats the directory query.
                    If _manager <> String.Empty Then
                        Dim adError As Exception = Nothing
                        ' Using disposes the returned DirectoryEntry once the display name has
                        ' been read. When the helper returns Nothing, the Using block ends without
                        ' calling Dispose and without error.
                        Using managerAdobject As DirectoryEntry = EllerixADHelperClass.EllerixADHelper.GetAdObject(_manager, "", "", "", False, False, adError)
                            If managerAdobject IsNot Nothing Then
                                Dim managerDisplayName As String = EllerixADHelperClass.GetStringProp(managerAdobject, "displayName", vbCr)
                                ' An empty result leaves the earlier display name in place, so a
                                ' display name from a previous manager can survive a failed lookup
                                ' for a new one.
                                If managerDisplayName <> "" Then
                                    _ManagerDisplayName = managerDisplayName
                                End If
                            End If
                        End Using
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Reads fall back to the raw manager value. For example, with manager
        ''' "CN=User1,OU=Staff,DC=example,DC=com" and no display name, the getter returns that whole
        ''' string. Assigning Nothing or "" through the setter brings back this fallback, because
        ''' Visual Basic's = treats Nothing as equal to String.Empty.
        ''' </summary>
        Public Property ManagerDisplayName() As String
            Get
                ' Falls back to the raw manager value when no display name has been found or set.
                If _ManagerDisplayName = String.Empty Then
                    Return _manager
                Else
                    Return _ManagerDisplayName
                End If
            End Get
            Set(ByVal value As String)
                _ManagerDisplayName = value
            End Set
        End Property

        Public Property Office() As String
            Get
                Return _office
            End Get
            Set(ByVal value As String)
                If value IsNot Nothing Then
                    _office = value
                End If
            End Set
        End Property

        Public Property DN() As String
            Get
                Return _DN
            End Get
            Set(ByVal value As String)
                If value IsNot Nothing Then
                    _DN = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unlike the other text properties that start empty, this setter stores Nothing, so
        ''' Description can become Nothing after an assignment.
        ''' </summary>
        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                _description = value
            End Set
        End Property


        Public Property WebPage() As String
            Get
                Return _webPage
            End Get
            Set(ByVal value As String)
                _webPage = value
            End Set
        End Property

        Public Property Street() As String
            Get
                Return _street
            End Get
            Set(ByVal value As String)
                _street = value
            End Set
        End Property
        Public Property POBox() As String
            Get
                Return _POBox
            End Get
            Set(ByVal value As String)
                _POBox = value
            End Set
        End Property
        Public Property City() As String
            Get
                Return _city
            End Get
            Set(ByVal value As String)
                _city = value
            End Set
        End Property
        Public Property Region() As String
            Get
                Return _region
            End Get
            Set(ByVal value As String)
                _region = value
            End Set
        End Property
        Public Property ZipCode() As String
            Get
                Return _zipCode
            End Get
            Set(ByVal value As String)
                _zipCode = value
            End Set
        End Property
        Public Property Country() As String
            Get
                Return _country
            End Get
            Set(ByVal value As String)
                _country = value
            End Set
        End Property

        ''' <summary>
        ''' The explicit False matches the language default that the other Boolean flags already
        ''' get. None of these flags is combined with UserAccountControl here.
        ''' </summary>
        Public Property UserCanNotChangePassword() As Boolean
            Get
                Return _userCanNotChangePassword
            End Get
            Set(ByVal value As Boolean)
                _userCanNotChangePassword = value
            End Set
        End Property

        Public Property PasswordNeverExpires() As Boolean
            Get
                Return _passwordNeverExpires
            End Get
            Set(ByVal value As Boolean)
                _passwordNeverExpires = value
            End Set
        End Property

        Public Property UserMustChangePasswordOnNextLogon() As Boolean
            Get
                Return _userMustChangePasswordOnNextLogon
            End Get
            Set(ByVal value As Boolean)
                _userMustChangePasswordOnNextLogon = value
            End Set
        End Property
        Public Property AllowLoginToTerminalServer() As Boolean
            Get
                Return _allowLoginToTerminalServer
            End Get
            Set(ByVal value As Boolean)
                _allowLoginToTerminalServer = value
            End Set
        End Property
        Public Property EnableRemoteControl() As Boolean
            Get
                Return _enableRemoteControl
            End Get
            Set(ByVal value As Boolean)
                _enableRemoteControl = value
            End Set
        End Property
        Public Property RequireUserPermissions() As Boolean
            Get
                Return _requireUserPermissions
            End Get
            Set(ByVal value As Boolean)
                _requireUserPermissions = value
            End Set
        End Property

        ''' <summary>
        ''' Like Delegates, the getter returns the live list and not a copy. Nothing here keeps
        ''' PrimarySmtp in this list or in step with it.
        ''' </summary>
        Public Property EmailAddresses() As ArrayList
            Get
                Return _EmailAddresses
            End Get
            Set(ByVal value As ArrayList)
                _EmailAddresses = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Delegates and EmailAddresses start as empty lists, but their setters accept Nothing, so
        ''' callers that replace them may still see Nothing.
        ''' </summary>
        Public Sub New()
            ' The constructor creates both lists so new instances can be added to at once. The
            ' additional-properties dictionary is left for lazy creation by its getter.
            _delegates = New ArrayList()
            _EmailAddresses = New ArrayList()
        End Sub

    End Class

#End Region

End Namespace
