' Holds a tenant's company profile and directory-sync settings. An instance is built by converting
' a TypelessObject, which must be a ComplexType; PropsToFields fills the fields, and ToString
' renders a short text summary.
Imports Ellerix.Proxies
Imports System.Text

<Serializable()> _
Public Class MSOLCompanyInfo
    Public DisplayName As String
    Public PreferredLanguage As String
    Public Street As String

    Public City As String
    Public State As String
    Public PostalCode As String
    Public Country As String
    ''' <summary>
    ''' 2 Letter Code
    ''' </summary>
    Public CountryLetterCode As String

    Public TelephoneNumber As String
    ''' <summary>
    ''' Both notification lists start empty rather than Nothing.
    ''' </summary>
    Public MarketingNotificationEmails As New List(Of String)
    Public TechnicalNotificationEmails As New List(Of String)
    Public SelfServePasswordResetEnabled As Boolean
    Public UsersPermissionToCreateGroupsEnabled As Boolean
    Public UsersPermissionToCreateLOBAppsEnabled As Boolean
    Public UsersPermissionToReadOtherUsersEnabled As Boolean
    Public UsersPermissionToUserConsentToAppEnabled As Boolean
    Public DirectorySynchronizationEnabled As Boolean
    ''' <summary>
    ''' If nothing sets these dates, they keep the Date default of 1 January 0001.
    ''' </summary>
    Public LastDirSyncTime As Date
    Public LastPasswordSyncTime As Date
    Public PasswordSynchronizationEnabled As Boolean

    ''' <summary>
    ''' The output begins with a blank line and covers only a subset of the fields; the language,
    ''' country and notification lists are left out. A Nothing string concatenates as empty, so an
    ''' unset City prints "City: ".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As New StringBuilder
        s.AppendLine()
        s.AppendLine("DisplayName: " & DisplayName)
        s.AppendLine("Street: " & Street)
        s.AppendLine("City: " & City)
        s.AppendLine("State: " & State)
        s.AppendLine("PostalCode: " & PostalCode)
        s.AppendLine("TelephoneNumber: " & TelephoneNumber)
        s.AppendLine("")
        s.AppendLine("Directory Synchronization Enabled: " & DirectorySynchronizationEnabled.ToString())

        Return s.ToString()
    End Function

    ''' <summary>
    ''' Only a ComplexType is accepted, and the Return goes through the ComplexType operator below.
    ''' A Nothing argument fails the TypeOf test and then throws NullReferenceException at
    ''' GetType().
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As TypelessObject) As MSOLCompanyInfo
        If TypeOf (obj) Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType().Name & "' to MSOLCompanyInfo")
        End If
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ComplexType) As MSOLCompanyInfo
        Dim result As New MSOLCompanyInfo
        obj.PropsToFields(result)
        Return result
    End Operator

End Class
