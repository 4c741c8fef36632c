' Shared helpers for choosing and locating directory objects for migration.
' ValidateSourceSelections screens a selected source recipient for placeholder, dry-run, backup
' and already-migrated markers, and writes its reasons into a list the caller supplies.
' GetDnFromPath and SearchObjectFromDirectory convert between an LDAP path on a given domain
' controller and a distinguished name, or the DirectoryEntry that name refers to.
Imports System.Data.SqlClient
Imports System.ServiceProcess
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports System.DirectoryServices
Imports System.IO
Imports Infragistics.Win

Imports Ellerix.MMMCommon.Directory


Partial Public Class MigWizard
   
    ''' <summary>
    ''' Returns True when at least one rejection message was added to FailedValidation. The DN
    ''' marker checks exclude one another and are case-sensitive, so a DN containing "DRU_" gets
    ''' only the dry-run message and its SMTP address is never examined. Past the SMTP check, each
    ''' "IntraOrgPH" proxy address adds a message and the chain below can add one more, so a single
    ''' call may add several entries.
    ''' </summary>
    Public Shared Function ValidateSourceSelections(ByVal oADHelper As DomainObjects.MigrationSelection, ByVal FailedValidation As ArrayList) As Boolean
        Dim Validated As Boolean = False
        If oADHelper.SourceRecipient.DN.Contains("INTRAORG_") Then
            FailedValidation.Add("The following user, " & oADHelper.SourceRecipient.DisplayName & ", failed validation and cannot be selected for migration because it is a placeholder object.")
            Validated = True
        ElseIf oADHelper.SourceRecipient.DN.Contains("DRU_") Then
            FailedValidation.Add("The following user, " & oADHelper.SourceRecipient.DisplayName & ", failed validation and cannot be selected for migration because it is a Dry Run placeholder object.")
            Validated = True
        ElseIf oADHelper.SourceRecipient.DN.Contains("DRYRUNUSER_") Then
            FailedValidation.Add("The following user, " & oADHelper.SourceRecipient.DisplayName & ", failed validation and cannot be selected for migration because it is a Dry Run placeholder object.")
            Validated = True
        Else
            ' An empty primary SMTP address ends the checks here; the proxy-address and
            ' display-name tests run only when an address exists.
            If oADHelper.SourceRecipient.PrimarySmtp(True).Length = 0 Then
                FailedValidation.Add("The following user, " & oADHelper.SourceRecipient.DisplayName & ", failed validation and cannot be selected for migration because it does not have a primary SMTP address. Please correct and try again")
                Validated = True
            Else
                For Each addr As String In oADHelper.SourceRecipient.EmailAddresses
                    If addr.StartsWith("IntraOrgPH") Then
                        FailedValidation.Add("The following user, " & oADHelper.SourceRecipient.DisplayName & ", failed validation and cannot be selected for migration because it has already been migrated. If you would like to migrate this object again, please remove the INTRAORG placeholder Windows account and the IntraOrgPH address from the objects proxyaddresses and try again.")
                        Validated = True
                    End If
                Next
                If oADHelper.SourceRecipient.PrimarySmtp(True).Contains("HasBeenMigratedTo.") Then
                    FailedValidation.Add("The following user, " & oADHelper.SourceRecipient.DisplayName & ", failed validation and cannot be selected for migration because it has already been migrated. If you would like to migrate this object again, please reset all display attributes to their original values and try again.")
                    Validated = True
                ElseIf oADHelper.SourceRecipient.DisplayName.ToLower.Contains("migrated:") Then
                    FailedValidation.Add("The following user, " & oADHelper.SourceRecipient.DisplayName & ", failed validation and cannot be selected for migration because it has already been migrated. If you would like to migrate this object again, please reset all display attributes to their original values and try again.")
                    Validated = True
                ElseIf oADHelper.SourceRecipient.DisplayName.StartsWith("BRU_", StringComparison.InvariantCultureIgnoreCase) Or oADHelper.SourceRecipient.DN.StartsWith("CN=BKU_", StringComparison.InvariantCultureIgnoreCase) Then
                    FailedValidation.Add("The following user, " & oADHelper.SourceRecipient.DisplayName & ", failed validation and cannot be selected for migration because it's a backup mailbox for a user that has already been migrated. If you would like to migrate this object again, please reset all display attributes to their original values using the Ellerix Rollback Utility.")
                    Validated = True
                Else
                End If
            End If
        End If
        Return Validated
    End Function

   

    Public Shared Function GetDnFromPath(ByVal Path As String, ByVal Credentials As DomainObjects.EllerixDomainController) As String
        Try
            Return Path.Replace("LDAP://" & Credentials.DomainControllerName & ":" & Credentials.LdapPort & "/", "")
        Catch ex As Exception
            Return Path
        End Try

    End Function

   
    Public Shared Function SearchObjectFromDirectory(ByVal distinguishedName As String, ByVal oDomainCredentials As DomainObjects.ADEnvironment) As DirectoryEntry
        Try
            Dim DirectoryResult As SearchResult
            Dim LdapPath As String = "LDAP://" & oDomainCredentials.DomainController.DomainControllerName & ":" & oDomainCredentials.DomainController.LdapPort
            ' The search root is the server path with no DN, bound with the domain, user name and
            ' password from the credentials.
            Dim RootEntry As DirectoryEntry = Ellerix.MMMCommon.EllerixADHelperClass.EllerixADHelper.GetAdObject(LdapPath, oDomainCredentials.DomainController.Domain, oDomainCredentials.DomainController.UserName, oDomainCredentials.DomainController.Password, False, False, Nothing)
            Using DirectorySearcher As New DirectorySearcher()
                DirectorySearcher.SearchRoot = RootEntry
                DirectorySearcher.SearchScope = SearchScope.Subtree
                ' Escapes characters that are special in LDAP filters, backslash first so the
                ' backslashes added by later replacements are not doubled: "CN=Smith\, John"
                ' becomes "CN=Smith\5c, John". A Nothing input becomes an empty string.
                Dim escapedDn As String = If(distinguishedName, String.Empty).Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
                DirectorySearcher.Filter = "(&(objectclass=user)(distinguishedName=" + escapedDn + "))"
                ' Takes the first matching user; no match, and any exception while binding or
                ' searching, both yield Nothing.
                DirectoryResult = DirectorySearcher.FindOne()
                If Not DirectoryResult Is Nothing Then
                    Return DirectoryResult.GetDirectoryEntry()
                Else
                    Return Nothing
                End If
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

   

End Class
