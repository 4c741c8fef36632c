' Lists the direct children of one Active Directory container and records a descriptor object for
' each one in a hashtable keyed by ADsPath. GetChildEntries binds to the container, using the
' credentials in an ADBrowserAuthPackage when one is given. It runs a paged one-level search whose
' LDAP filter depends on the browse mode, then filters the results by allowed object classes and
' excluded names. When no allowed-class list is supplied, it walks the entry's Children collection
' instead. Results build up across calls in a table that callers read through Children. A
' top-level iObject class has the same fields as the nested one but is a separate type.
Imports System.DirectoryServices
Imports Infragistics.Win.UltraWinTree
Imports Ellerix.Migration.Staging.LDAP

''' <summary>
''' Each call rebinds the entry field and closes it before returning, while _htChildren keeps every
''' descriptor added by earlier calls on the same instance.
''' </summary>
Public Class ADHelper

    ''' <summary>
    ''' InnerClass containing Object properties
    ''' </summary>
    Public Class iObject

        Public ObjectPath As String = String.Empty
        Public ObjectName As String = String.Empty
        Public ObjectClass As String = String.Empty
        Public HomeServer As String = String.Empty
        ''' <summary>
        ''' Delegates stays Nothing unless a caller assigns it; only EmailAddresses gets a list in
        ''' the constructor.
        ''' </summary>
        Public HasDelegates As Boolean
        Public Delegates As ArrayList

        Public EmailAddresses As ArrayList


        Public Department As String = String.Empty
        Public Manager As String = String.Empty
        Public DN As String = String.Empty
        Public SamAccountName As String = String.Empty
        Public PrimarySMTP As String = String.Empty
        ''' <summary>
        ''' SourceMailboxDN starts as Nothing, unlike the other string fields, which start empty.
        ''' </summary>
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


        ''' <summary>
        ''' Contains properties for everyobject discovered in AD.
        ''' </summary>
        Sub New()
            ' Creating the list here lets callers Add addresses without first checking for
            ' Nothing.
            Me.EmailAddresses = New ArrayList()

        End Sub

    End Class


    ''' <summary>
    ''' Keys are ADsPath strings and values are ADHelper.iObject instances.
    ''' </summary>
    Private _htChildren As New Hashtable
    Private entry As DirectoryEntry


    ''' <summary>
    ''' Fills the shared table with the children of adspath. Connection, search and enumeration
    ''' failures are rethrown after the searcher, results and entry are released.
    ''' </summary>
    Public Sub GetChildEntries(ByVal adspath As String, ByVal allowedObjects As ArrayList, ByVal AuthPackage As ADBrowserAuthPackage, ByVal alexceptions As ArrayList, ByVal Mode As AdBrowser.AllowedObjectTypes)

        ' A Nothing path compares equal to String.Empty in VB, so both cases return here and leave
        ' the table unchanged.
        If adspath Is Nothing Or adspath = String.Empty Then
            Return
        End If

        Try
            If (adspath.Length > 0) Then
                If Not AuthPackage Is Nothing Then

                    entry = Common.GetAdObject(adspath, AuthPackage.Domain, AuthPackage.UserName, AuthPackage.Password, False, False, Nothing)

                Else
                    entry = Common.GetAdObject(adspath, "", "", "", False, False, Nothing)
                End If
            Else
                entry = New DirectoryEntry()
            End If
        Catch e As System.Exception
            ' Any failure while binding reaches the caller as this single generic message.
            Throw New System.Exception("An error occurred trying to connect. Please make sure your server, user name, domain, and password are correct and try again.")
        End Try

        Dim selector As DirectorySearcher = New DirectorySearcher()
        Dim srcCollection As SearchResultCollection = Nothing


        With selector
            .SearchRoot = entry
            ' OneLevel returns only the immediate children, not the container itself or anything
            ' deeper.
            .SearchScope = DirectoryServices.SearchScope.OneLevel
            ' Results are fetched from the server 100 at a time, up to 5000 in total.
            .PageSize = 100
            .SizeLimit = 5000
            ' Mail-enabled mode keeps users that have both mailnickname and msExchHomeServerName
            ' set. All-users mode keeps every person/user object. Any other mode keeps only
            ' navigable nodes: containers, builtin, organizational units and domainDNS.
            If Mode = AdBrowser.AllowedObjectTypes.OnlyMailEnabledUsers Then
                .Filter = "(|(&(objectCategory=person)(objectClass=user)(mailnickname=*)(msExchHomeServerName=*))(&(objectCategory=container)(name=*))(&(objectCategory=builtin)(name=*))(&(objectClass=organizationalUnit)(name=*))(&(objectCategory=domainDNS)(name=*)))"
            ElseIf Mode = AdBrowser.AllowedObjectTypes.OnlyAllUsers Then
                .Filter = "(|(&(objectCategory=person)(objectClass=user))(&(objectCategory=container)(name=*))(&(objectCategory=builtin)(name=*))(&(objectClass=organizationalUnit)(name=*))(&(objectCategory=domainDNS)(name=*)))"
            Else
                .Filter = "(|(&(objectCategory=container)(name=*))(&(objectCategory=builtin)(name=*))(&(objectClass=organizationalUnit)(name=*))(&(objectCategory=domainDNS)(name=*)))"
            End If
            ' Only these attributes come back with each result, so any other property read from a
            ' SearchResult below would be missing.
            .PropertiesToLoad.Add("name")
            .PropertiesToLoad.Add("displayName")
            .PropertiesToLoad.Add("msExchHomeServerName")
            .PropertiesToLoad.Add("mailNickName")
            .PropertiesToLoad.Add("objectClass")

            .Sort = New SortOption("displayName", DirectoryServices.SortDirection.Ascending)
            Try
                ' If the search fails, the searcher and entry are released before the original
                ' exception is rethrown.
                srcCollection = .FindAll()
            Catch
                selector.Dispose()
                If Not (entry Is Nothing) Then
                    entry.Close()
                End If
                Throw
            End Try

        End With

        Try
            ' With a non-empty allowed list, the filtered search results are used; with Nothing or
            ' an empty list, the Else branch enumerates entry.Children and ignores Mode and
            ' alexceptions.
            If Not (allowedObjects Is Nothing) AndAlso Not allowedObjects.Count = 0 And Not srcCollection Is Nothing Then
                ' The container's own class must be allowed and its name not excluded, or nothing
                ' is added. DirectoryEntry.Name carries the naming prefix (for example
                ' "CN=Users"), whereas the check on the next lines uses the bare name attribute
                ' ("Users").
                If allowedObjects.Contains(entry.SchemaClassName) AndAlso Not alexceptions.Contains(entry.Name) Then
                    For Each sr As SearchResult In srcCollection
                        ' The last objectClass value is the most specific class. For a user, the
                        ' values top, person, organizationalPerson, user yield "user".
                        If allowedObjects.Contains(sr.Properties("objectClass")(sr.Properties("objectClass").Count - 1)) AndAlso Not alexceptions.Contains(sr.Properties("name")(0)) Then
                            Dim obj As New ADHelper.iObject
                            With obj
                                .ObjectClass = sr.Properties("objectClass")(sr.Properties("objectClass").Count - 1)
                                If sr.Properties.Contains("name") Then
                                    .ObjectName = sr.Properties("name")(0)
                                End If
                                .ObjectPath = sr.Path
                                If .ObjectClass = "user" Then
                                    ' msExchHomeServerName is loaded in every mode but copied only
                                    ' in mail-enabled mode.
                                    If Mode = AdBrowser.AllowedObjectTypes.OnlyMailEnabledUsers Then
                                        If sr.Properties.Contains("msExchHomeServerName") Then
                                            .HomeServer = sr.Properties("msExchHomeServerName")(0)
                                        End If
                                    End If
                                    If sr.Properties.Contains("mailNickName") Then
                                        .mailNickName = sr.Properties("mailNickName")(0)
                                    End If
                                    If sr.Properties.Contains("displayName") Then
                                        .DisplayName = sr.Properties("displayName")(0)
                                    End If

                                End If

                                ' A user whose nickname begins with "MIG$", such as "MIG$jdoe", is
                                ' not added, while objects of every other class are.
                                If .ObjectClass = "user" And Not .mailNickName.StartsWith("MIG$") Then
                                    ' Hashtable.Add throws on a path already present; the Catch
                                    ' below then passes the error on to the caller. The table is
                                    ' never cleared, so a second call for the same container hits
                                    ' this.
                                    _htChildren.Add(sr.Path, obj)
                                ElseIf .ObjectClass <> "user" Then
                                    _htChildren.Add(sr.Path, obj)
                                End If

                            End With

                        End If
                    Next
                End If
            Else
                ' This path has no class, mode, exception or size filtering and adds every child
                ' the entry enumerates.
                For Each child As DirectoryEntry In entry.Children
                    Dim obj As New ADHelper.iObject
                    With obj
                        .ObjectClass = child.SchemaClassName
                        .ObjectName = Common.GetStringProp(child, "name", vbCr)
                        .ObjectPath = child.Path
                    End With
                    _htChildren.Add(child.Path, obj)
                Next
            End If
        Catch ex As System.Exception
            ' Releases what the method holds, then rethrows the original exception unchanged.
            If Not (srcCollection Is Nothing) Then
                srcCollection.Dispose()
            End If
            selector.Dispose()
            If Not (entry Is Nothing) Then
                entry.Close()
            End If
            Throw
        End Try

        ' Cleanup errors here are swallowed so a completed listing still reaches the caller.
        Try
            If Not (srcCollection Is Nothing) Then
                srcCollection.Dispose()
            End If
            selector.Dispose()
        Catch ex As System.Exception
        End Try

        ' The stored descriptors hold only strings, so they stay usable after the entry is closed.
        Try
            If Not (entry Is Nothing) Then
                entry.Close()
            End If
        Catch ex As System.Exception
        End Try

    End Sub

    Public ReadOnly Property Children() As Hashtable
        Get
            ' Returns the live table rather than a copy, so callers see later additions and can
            ' change its contents.
            Return _htChildren
        End Get
    End Property

End Class

<Serializable()> _
Public Class ADBrowserAuthPackage
    Public ServerName As String
    ''' <summary>
    ''' 389 is the standard LDAP port, kept unless a constructor sets another value.
    ''' </summary>
    Public Port As Integer = 389
    Public authenticationType As AuthenticationTypes
    Public UserName As String
    Public Domain As String
    Public Password As String

    ''' <summary>
    ''' Reads each field by the name it was stored under, so those names must match what was written
    ''' to the SerializationInfo.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

        Me.ServerName = info.GetString("ServerName")
        Me.Port = info.GetInt32("Port")
        Me.authenticationType = CType(info.GetValue("authenticationType", GetType(AuthenticationTypes)), AuthenticationTypes)
        Me.UserName = info.GetString("UserName")
        Me.Domain = info.GetString("Domain")
        Me.Password = info.GetString("Password")


    End Sub

    Public Sub New()
        ' The parameterless constructor defaults to Secure authentication and leaves the other
        ' fields for the caller to set.
        Me.authenticationType = AuthenticationTypes.Secure
    End Sub

    Sub New(ByVal serverName As String, ByVal port As Integer, ByVal authenticationType As AuthenticationTypes, ByVal userName As String, ByVal domain As String, ByVal password As String)

        Me.ServerName = serverName
        Me.Port = port
        Me.authenticationType = authenticationType
        Me.UserName = userName
        ' VB names are case-insensitive, so UserName here is the userName parameter; a Nothing
        ' value throws on Contains. "CORP\jdoe" gives Domain "CORP" and UserName "jdoe" and
        ' ignores the domain argument. "a\b\c" keeps only "a" and "b".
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
''' Has the same fields as ADHelper.iObject but is a distinct type; GetChildEntries creates only the
''' nested one.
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


    ''' <summary>
    ''' Contains properties for everyobject discovered in AD.
    ''' </summary>
    Sub New()
        ' As in the nested class, the list is created up front so callers can add addresses right
        ' away.
        Me.EmailAddresses = New ArrayList()

    End Sub

End Class
