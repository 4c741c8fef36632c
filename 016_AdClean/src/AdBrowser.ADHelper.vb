Imports System.DirectoryServices
#Region "MSSFT ADHelper"
Public Class ADHelper
    ''' <summary>
    ''' Record for one listed object. This code fills only ObjectClass, ObjectName, ObjectPath,
    ''' HomeServer, mailNickName and DisplayName; the other fields keep their defaults, and
    ''' Delegates and SourceMailboxDN stay Nothing.
    ''' </summary>
    Public Class iObject
        Public ObjectPath As String = String.Empty
        Public ObjectName As String = String.Empty
        Public ObjectClass As String = String.Empty
        Public HomeServer As String = String.Empty
        Public HasDelegates As Boolean
        Public Delegates As ArrayList
        Public EmailAddresses As ArrayList
        Public Department As String = String.Empty
        Public Manager As String = String.Empty
        Public DN As String = String.Empty
        Public SamAccountName As String = String.Empty
        Public PrimarySMTP As String = String.Empty
        Public SourceMailboxDN As String
        Public LegacyExchangeDN As String = String.Empty
        Public mailNickName As String = String.Empty
        Public DisplayName As String = String.Empty
        Public FirstName As String = String.Empty
        Public LastName As String = String.Empty
        Public Office As String = String.Empty
        Public Description As String = String.Empty
        Public WebPage As String = String.Empty
        Public Street As String = String.Empty
        Public POBox As String = String.Empty
        Public City As String = String.Empty
        Public State As String = String.Empty
        Public ZipCode As String = String.Empty
        Public Country As String = String.Empty
        Public UserCanNotChangePassword As Boolean
        Public PasswordNeverExpires As Boolean
        Public UserMustChangePasswordOnNextLogon As Boolean
        Public UserAccountControl As Integer
        Public AllowLoginToTerminalServer As Boolean
        Public EnableRemoteControl As Boolean
        Public RequireUserPermissions As Boolean

        Public HasFilled As Boolean = False
        Public Sub New()
            EmailAddresses = New ArrayList
        End Sub
    End Class
    ''' <summary>
    ''' Entries accumulate across calls and are never cleared here, so a second call on the same
    ''' instance adds to the first listing, and one for a container already listed fails.
    ''' </summary>
    Private _htChildren As New Hashtable
    ''' <summary>
    ''' Bound container shared by the bind, search and enumeration steps; it is closed on every exit
    ''' path after binding.
    ''' </summary>
    Dim entry As DirectoryEntry
    Public Sub GetChildEntries(ByVal adspath As String, allowedObjects As ArrayList, AuthPackage As ADBrowserAuthPackage, alexceptions As ArrayList, Mode As AdBrowser.AllowedObjectTypes)
        ' An empty path returns at once and leaves Children unchanged.
        If adspath Is Nothing Or adspath = String.Empty Then Exit Sub
        Try
            If adspath.Length > 0 Then
                If Not AuthPackage Is Nothing Then
                    Me.entry = Ellerix.Migration.Staging.LDAP.Common.GetAdObject(adspath, AuthPackage.Domain, AuthPackage.UserName, AuthPackage.Password, False, False, Nothing)
                Else
                    Me.entry = Ellerix.Migration.Staging.LDAP.Common.GetAdObject(adspath, "", "", "", False, False, Nothing)
                End If

            Else
                entry = New DirectoryEntry
            End If
        Catch ex As Exception
            ' Any bind failure is replaced by this generic message without the original exception
            ' as inner exception, so the real cause is not passed on.
            Throw New Exception("An error occurred trying to connect. Please make sure your server, user name, domain, and password are correct and try again.")
        End Try

        Dim theseresults As SearchResultCollection = Nothing
        Dim TheSearcher As New DirectorySearcher

        With TheSearcher
            .SearchRoot = entry
            ' OneLevel returns only direct children, not the whole subtree. PageSize 100 makes the
            ' server answer in pages of 100. SizeLimit stops results at 5000.
            .SearchScope = SearchScope.OneLevel
            .PageSize = 100
            .SizeLimit = 5000
            ' Containers, builtin, OUs and domainDNS objects match in every mode. Mail-enabled
            ' mode adds users that have both mailnickname and msExchHomeServerName set, all-users
            ' mode adds every user, and any other mode lists containers only.
            If Mode = AdBrowser.AllowedObjectTypes.OnlyMailEnabledUsers Then
                .Filter = "(|(&(objectCategory=person)(objectClass=user)(mailnickname=*)(msExchHomeServerName=*))(&(objectCategory=container)(name=*))(&(objectCategory=builtin)(name=*))(&(objectClass=organizationalUnit)(name=*))(&(objectCategory=domainDNS)(name=*)))"
            ElseIf Mode = AdBrowser.AllowedObjectTypes.OnlyAllUsers Then
                .Filter = "(|(&(objectCategory=person)(objectClass=user))(&(objectCategory=container)(name=*))(&(objectCategory=builtin)(name=*))(&(objectClass=organizationalUnit)(name=*))(&(objectCategory=domainDNS)(name=*)))"
            Else
                .Filter = "(|(&(objectCategory=container)(name=*))(&(objectCategory=builtin)(name=*))(&(objectClass=organizationalUnit)(name=*))(&(objectCategory=domainDNS)(name=*)))"
            End If

            .PropertiesToLoad.Add("name")
            .PropertiesToLoad.Add("displayName")
            .PropertiesToLoad.Add("msExchHomeServerName")
            .PropertiesToLoad.Add("mailNickName")
            .PropertiesToLoad.Add("objectClass")
            .Sort = New SortOption("displayName", SortDirection.Ascending)
            Try
                ' On a failed search the entry is closed and the searcher disposed before the
                ' exception is rethrown.
                theseresults = .FindAll
            Catch
                If Not Me.entry Is Nothing Then entry.Close()
                TheSearcher.Dispose()
                Throw
            End Try
        End With
        TheSearcher.Dispose()
        TheSearcher = Nothing

        Try
            ' The filtered path runs only when allowedObjects has items; otherwise control falls
            ' to the Children enumeration below.
            If Not allowedObjects Is Nothing AndAlso allowedObjects.Count <> 0 And Not theseresults Is Nothing Then
                ' If the container's own class is not allowed or its name is an exception, nothing
                ' is added and the method still succeeds with an unchanged listing.
                If allowedObjects.Contains(entry.SchemaClassName) AndAlso Not alexceptions.Contains(entry.Name) Then
                    For Each res As SearchResult In theseresults
                        ' The last objectClass value is taken as the object's class, because AD
                        ' returns the class chain from most general to most specific. For example,
                        ' top, person, organizationalPerson, user gives "user". The exceptions
                        ' list is matched against the plain name.
                        If allowedObjects.Contains(res.Properties("objectClass").Item(res.Properties("objectClass").Count - 1)) AndAlso Not alexceptions.Contains(res.Properties("name").Item(0)) Then
                            Dim iAdd As New iObject
                            With iAdd
                                .ObjectClass = res.Properties("objectClass").Item(res.Properties("objectClass").Count - 1)
                                If res.Properties.Contains("name") Then .ObjectName = res.Properties("name").Item(0)
                                .ObjectPath = res.Path
                                If .ObjectClass = "user" Then
                                    ' HomeServer is read only in mail-enabled mode, even though
                                    ' the attribute is loaded in every mode.
                                    If Mode = AdBrowser.AllowedObjectTypes.OnlyMailEnabledUsers Then
                                        If res.Properties.Contains("msExchHomeServerName") Then .HomeServer = res.Properties("msExchHomeServerName").Item(0)
                                    End If
                                    If res.Properties.Contains("mailNickName") Then .mailNickName = res.Properties("mailNickName").Item(0)
                                    If res.Properties.Contains("displayName") Then .DisplayName = res.Properties("displayName").Item(0)
                                End If
                                ' A user with mailNickName "MIG$jdoe" is skipped, while "jdoe" is
                                ' added. A user without the attribute keeps the empty default and
                                ' is added. Non-user objects always go through the branch below.
                                If .ObjectClass = "user" And Not .mailNickName.StartsWith("MIG$") Then
                                    'Only add mailboxes to the list if it does not start with MIG$
                                    _htChildren.Add(res.Path, iAdd)
                                ElseIf .ObjectClass <> "user" Then
                                    _htChildren.Add(res.Path, iAdd)
                                End If
                            End With
                        End If
                    Next
                End If
            Else
                ' Unfiltered fallback: it ignores Mode and alexceptions and lists every child with
                ' only its class, name and path.
                For Each adobjectchild As DirectoryEntry In entry.Children
                    Dim iAdd As New iObject
                    With iAdd
                        .ObjectClass = adobjectchild.SchemaClassName
                        .ObjectName = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(adobjectchild, "name", vbCr)
                        .ObjectPath = adobjectchild.Path
                        _htChildren.Add(adobjectchild.Path, iAdd)
                    End With
                Next
            End If
        Catch ex As Exception
            ' Duplicate keys from Hashtable.Add and errors reading result properties end here; the
            ' results and the entry are released before the rethrow.
            If Not theseresults Is Nothing Then theseresults.Dispose()
            If Not Me.entry Is Nothing Then entry.Close()
            Throw
        End Try

        If Not theseresults Is Nothing Then theseresults.Dispose()

        ' Errors from closing are swallowed so that a completed listing is not lost to a cleanup
        ' failure.
        Try
            If Not Me.entry Is Nothing Then
                entry.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the live hashtable itself, so changes a caller makes to it show in later reads and
    ''' calls on this instance.
    ''' </summary>
    Public ReadOnly Property Children As Hashtable
        Get
            Return _htChildren
        End Get
    End Property
End Class
''' <summary>
''' Connection settings for binding. The protected constructor restores each field from
''' SerializationInfo by these exact names and types, so any writer of that data must use the same
''' names.
''' </summary>
<Serializable()> _
Public Class ADBrowserAuthPackage
    Public ServerName As String
    ''' <summary>
    ''' 389 is the standard LDAP port. The parameterless constructor keeps it, and the other
    ''' constructors overwrite it.
    ''' </summary>
    Public Port As Integer = 389
    Public authenticationType As AuthenticationTypes
    Public UserName As String
    Public Domain As String
    Public Password As String
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ServerName = info.GetString("ServerName")
        Port = info.GetInt32("Port")
        authenticationType = info.GetValue("authenticationType", GetType(AuthenticationTypes))
        UserName = info.GetString("UserName")
        Domain = info.GetString("Domain")
        Password = info.GetString("Password")
    End Sub
    Public Sub New()
        ' Defaults to Secure binding. The parameterized constructor takes the type from the caller
        ' instead.
        authenticationType = AuthenticationTypes.Secure
    End Sub
    Public Sub New(ByVal serverName As String, ByVal port As Integer, ByVal authenticationType As AuthenticationTypes, ByVal userName As String, ByVal domain As String, ByVal password As String)
        Me.ServerName = serverName
        Me.Port = port
        Me.authenticationType = authenticationType
        Me.UserName = userName
        ' Names are case-insensitive in VB, so UserName here is the userName argument. For
        ' "CORP\jdoe", Domain becomes "CORP" and UserName becomes "jdoe", and the domain argument
        ' is ignored. For "a\b\c", only "a" and "b" are kept.
        If UserName.Contains("\") Then
            Me.Domain = UserName.Split("\")(0)
            Me.UserName = UserName.Split("\")(1)
        Else
            Me.Domain = domain
        End If
        Me.Password = password
    End Sub
End Class
''' <summary>
''' Same fields as ADHelper.iObject. Inside ADHelper, New iObject resolves to the nested class, so
''' the values in Children are of that type, not this one.
''' </summary>
Public Class iObject
    Public ObjectPath As String = String.Empty
    Public ObjectName As String = String.Empty
    Public ObjectClass As String = String.Empty
    Public HomeServer As String = String.Empty
    Public HasDelegates As Boolean
    Public Delegates As ArrayList
    Public EmailAddresses As ArrayList
    Public Department As String = String.Empty
    Public Manager As String = String.Empty
    Public DN As String = String.Empty
    Public SamAccountName As String = String.Empty
    Public PrimarySMTP As String = String.Empty
    Public SourceMailboxDN As String
    Public LegacyExchangeDN As String = String.Empty
    Public mailNickName As String = String.Empty
    Public DisplayName As String = String.Empty
    Public FirstName As String = String.Empty
    Public LastName As String = String.Empty
    Public Office As String = String.Empty
    Public Description As String = String.Empty
    Public WebPage As String = String.Empty
    Public Street As String = String.Empty
    Public POBox As String = String.Empty
    Public City As String = String.Empty
    Public State As String = String.Empty
    Public ZipCode As String = String.Empty
    Public Country As String = String.Empty
    Public UserCanNotChangePassword As Boolean
    Public PasswordNeverExpires As Boolean
    Public UserMustChangePasswordOnNextLogon As Boolean
    Public UserAccountControl As Integer
    Public AllowLoginToTerminalServer As Boolean
    Public EnableRemoteControl As Boolean
    Public RequireUserPermissions As Boolean

    Public HasFilled As Boolean = False
    Public Sub New()
        EmailAddresses = New ArrayList
    End Sub
End Class
#End Region
