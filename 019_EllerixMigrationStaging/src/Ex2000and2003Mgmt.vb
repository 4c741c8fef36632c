' Mail-enables existing directory objects for Exchange 2000 and 2003 by writing Exchange
' attributes straight onto a DirectoryEntry. The public methods go through SetProp, which stages a
' value in the entry's property cache and commits only when asked to. They write targetaddress
' without saving and then mailNickName with a save, so one CommitChanges stores both. For users,
' DisableUserAccount first sets the disable flag in userAccountControl and commits it on its own.
Imports System
Imports System.DirectoryServices
Public Class Ex2000and2003Mgmt

    Private Const ADS_ACEFLAG_INHERIT_ACE As Integer = &H2
    Private Const ADS_RIGHT_DS_CREATE_CHILD As Integer = &H1
    Private Const ADS_ACETYPE_ACCESS_ALLOWED As Integer = &H0
    Private Const ADS_ACETYPE_ACCESS_DENIED As Integer = &H1
    Private Const ADS_ACETYPE_SYSTEM_AUDIT As Integer = &H2
    Private Const ADS_ACETYPE_ACCESS_ALLOWED_OBJECT As Integer = &H5
    Private Const ADS_ACETYPE_ACCESS_DENIED_OBJECT As Integer = &H6
    Private Const ADS_ACETYPE_SYSTEM_AUDIT_OBJECT As Integer = &H7
    Private Const ADS_ACETYPE_SYSTEM_ALARM_OBJECT As Integer = &H8
    Private Const cWMINameSpace As String = "root/MicrosoftExchangeV2"
    Private Const cWMIInstance As String = "Exchange_DSAccessDC"
    Private DisableOWA As String = "HTTP§0§1§§§§§§"
    Private EnableOWA As String = "HTTP§1§1§§§§§§"
    Private DisableOWA2007 As String = "OWA§0"
    Private EnableOWA2007 As String = "OWA§1"
    Private DisableMapi2007 As String = "MAPI§0§§§§§§§"

    Private DisableMaPI As String = "MAPI§0§0§§§§§§"
    Private EnableMaPI As String = "MAPI§1§0§§§§§§"
    Private EnableMaPI2007 As String = "MAPI§1§§§§§§§"
    Private Const ADS_ACEFLAG_INHERITED_ACE As Integer = &H10
    Private Const ADS_UF_ACCOUNTDISABLE As Integer = &H2

    Public Sub MailEnableExistingPre2007Contact(ByVal De As DirectoryEntry, ByVal UserAlias As String, ByVal ForwardingAddress As String)
        ' An address already starting with SMTP in any letter case is kept; otherwise the prefix
        ' is added, so someone becomes SMTP:someone.
        SetProp(De, "targetaddress", IIf(ForwardingAddress.StartsWith("SMTP", StringComparison.InvariantCultureIgnoreCase), ForwardingAddress, "SMTP:" & ForwardingAddress), False)
        ' If UserAlias is empty, SetProp returns without committing, leaving the targetaddress
        ' change staged but unsaved.
        SetProp(De, "mailNickName", UserAlias, True)
    End Sub

    Public Sub MailEnabledExistingPre2007Group(ByVal de As DirectoryEntry, ByVal UserAlias As String)

        SetProp(de, "mailNickName", UserAlias, True)
    End Sub

    Public Sub MailEnableExistingPre2007User(ByVal De As DirectoryEntry, ByVal UserAlias As String, ByVal ForwardingAddress As String)
        If Not IsAccountDisabled(De) Then
            ' Commits on its own before the mail attributes are written; its Boolean result is not
            ' checked, so the later steps run either way.
            DisableUserAccount(De, False)
        End If
        SetProp(De, "targetaddress", IIf(ForwardingAddress.StartsWith("SMTP", StringComparison.InvariantCultureIgnoreCase), ForwardingAddress, "SMTP:" & ForwardingAddress), False)
        SetProp(De, "mailNickName", UserAlias, True)
    End Sub

    Private Sub SetProp(ByVal De As DirectoryEntry, ByVal PropertyName As String, ByVal Value As Object, Optional ByVal Save As Boolean = False)
        'Paremeter Verification
        If De Is Nothing OrElse Value Is Nothing OrElse PropertyName = String.Empty OrElse (TypeOf Value Is String AndAlso Value = String.Empty) Then Exit Sub

        Try
            ' Reloads only this attribute before writing; a failed reload is ignored.
            De.RefreshCache(New String() {PropertyName})
        Catch ex As Exception

        End Try

        Try
            De.Properties(PropertyName).Value = Value
            If Save Then De.CommitChanges()
        Catch ex As Exception
            Try
                ' Drops staged, uncommitted changes from the cache so the entry does not keep the
                ' failed value, then passes the exception on.
                De.RefreshCache()
            Catch ex1 As Exception
            End Try
            Throw ex
        End Try
    End Sub

    Public Function IsAccountDisabled(ByVal DE As DirectoryEntry) As Boolean
        ' Tests bit &H2 of userAccountControl: 514 (&H202) gives 2 and counts as disabled, while
        ' 512 gives 0.
        If (DE.Properties("userAccountControl").Value And ADS_UF_ACCOUNTDISABLE) = ADS_UF_ACCOUNTDISABLE Then
            'Account is disabled
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' DontDisable False sets the disable bit and True clears it, for example 512 Xor 2 = 514 and
    ''' 514 And Not 2 = 512. It commits even when the bit already matched; on failure it refreshes
    ''' the cache and returns False.
    ''' </summary>
    Public Function DisableUserAccount(ByVal De As DirectoryEntry, ByVal DontDisable As Boolean) As Boolean
        Dim Val As Object
        Try
            Val = De.Properties("userAccountControl").Value
            If (Val And ADS_UF_ACCOUNTDISABLE) <> ADS_UF_ACCOUNTDISABLE Then
                If Not DontDisable Then De.Properties("userAccountControl").Value = Val Xor ADS_UF_ACCOUNTDISABLE
            Else
                If DontDisable Then De.Properties("userAccountControl").Value = Val And Not ADS_UF_ACCOUNTDISABLE
            End If
            De.CommitChanges()
            DisableUserAccount = True
        Catch ex As Exception
            Try
                De.RefreshCache()
            Catch
            End Try
            DisableUserAccount = False
        End Try
    End Function

End Class
