' Plain serializable records describing an Exchange organization and the group members being moved
' between a source and a target directory. ResolvedMemberDetails and MemberResult carry one member
' each: first as a source object found in the directory, then as the outcome of handling it.
' EXOrgInfo is the root of a tree of EXServerInfo, EXStorageGroup and EXStore lists, and each of
' those lists starts as Nothing until filled. EXServerInfo works out a server's Exchange release
' only by matching text in its VersionInformation string.
Imports System.Text.RegularExpressions


<Serializable()>
Public Class ResolvedMemberDetails
  Public CN As String 'string
  Public SourceUserGUID As Guid 'bin

  Public ObjectClass As String ' string
  Public displayName As String ' string
  Public Mail As String 'string
  Public SamAccountName As String 'string
  Public Excluded As Boolean = False ' done this way for backward compatibility, needed for linq
  Public SourceUserDN As String = System.String.Empty
  ''' <summary>
  ''' Every field is set from its argument, so the SourceUserDN and Excluded initializers only
  ''' matter for instances that do not come through this constructor.
  ''' </summary>
  Public Sub New(CN As String, SourceUserDN As String, sourceGUID As Guid, objClass As String, displayName As String, mail As String, SamAccountName As String, Excluded As Boolean)
    Me.CN = CN
    Me.SourceUserGUID = sourceGUID
    Me.SourceUserDN = SourceUserDN
    Me.ObjectClass = objClass
    Me.displayName = displayName
    Me.Mail = mail
    Me.SamAccountName = SamAccountName
    Me.Excluded = Excluded
  End Sub
End Class
'Cols: SourceGuid, TargetGuid, SourceDN, TargetDN, DisplayName 	  
<Serializable()>
Public Class GroupInfo
  Public Property DisplayName As String
  Public Property SourceGuid As Guid
  Public Property TargetGuid As Guid
  Public Property SourceDN As String
  Public Property TargetDN As String
End Class

<Serializable()>
Public Class MemberResult
  Public Property Member As String = System.String.Empty
  ''' <summary>
  ''' Each result starts as Failed with an empty reason, so an instance built with the parameterless
  ''' constructor reads as a failure until Status is set.
  ''' </summary>
  Public Property Status As MemberResultStatus = MemberResultStatus.Failed
  Public Property MemberType As Membertype = Membertype.NormalMember
  Public Property FailedReason As String = System.String.Empty
  Public Property DisplayName As String
  Public Property Mail As String
  Public Property SamAccountName As String
  ''' <summary>
  ''' The argument order differs from the property order: the member type comes before the status,
  ''' and the reason comes after it.
  ''' </summary>
  Public Sub New(Member As String, Type As Membertype, status As MemberResultStatus, Reason As String, displayName As String, mail As String, SamAccountName As String)
    Me.Member = Member
    Me.Status = status
    Me.FailedReason = Reason
    Me.MemberType = Type
    Me.DisplayName = displayName
    Me.Mail = mail
    Me.SamAccountName = SamAccountName
  End Sub
  Public Sub New()
  End Sub
End Class

<Serializable()>
Public Class EXAdminGroup
  Public Property LegacyExchangeDN As String
  Public Property DistinguishedName As String
  Public Property Name As String
End Class

<Serializable()>
Public Class EXOrgInfo
  Public Property LegacyExchangeDN As String
  Public Property DistinguishedName As String
  Public Property Name As String
  Public Property OrgGUID As String
  Public Property WhenCreated As String
  Public Property WhenChanged As String
  Public Property ExchangeVersionCode As Integer
  ''' <summary>
  ''' When IsTarget is True and the "ForceTargetVersionAs" setting in "Control" is non-empty, the
  ''' getter returns that setting and ignores the stored value. Setting the property always writes
  ''' the stored value, even when the getter would not return it.
  ''' </summary>
  Public Property ExchangeVersionString(Optional IsTarget As Boolean = False) As String
    Get
      If IsTarget AndAlso Common.ObtainAppSetting("ForceTargetVersionAs", Common.AppSettingType.STRINGTYPE, "Control") <> String.Empty Then
        Return Common.ObtainAppSetting("ForceTargetVersionAs", Common.AppSettingType.STRINGTYPE, "Control")
      End If
      Return _exchangeVersionString
    End Get
    Set(value As String)
      _exchangeVersionString = value
    End Set
  End Property
  Private _exchangeVersionString As String
  ''' <summary>
  ''' The version found in the forest. Setting it also sets ExchangeVersionString to its year
  ''' ("2010" for Exchange2010), the form the callers compare.
  ''' </summary>
  Public Property ExchangeVersion As iBase.Exchange
    Get
      Return _exchangeVersion
    End Get
    Set(value As iBase.Exchange)
      _exchangeVersion = value
      ' The link only runs one way. Assigning ExchangeVersionString afterwards replaces this
      ' derived year, but assigning ExchangeVersion never reads it back.
      _exchangeVersionString = value.ToString.Replace("Exchange", "")
    End Set
  End Property
  Private _exchangeVersion As iBase.Exchange
  Public Property ExchangeFunctionalMode As String
  Public Property ExchangeConfigLocation As String
  Public Property DefaultGlobalAddressList As String
  Public Property AllUsersAddressList As String
  Public Property AllGroupsAddressList As String
  Public Property PublicFoldersAddressList As String
  Public Property AllContactsAddressList As String
  Public Property mailboxes_vlv As String
  Public Property allcontacts_vlv As String
  Public Property allmailboxes_vlv As String
  Public Property allrecipients_vlv As String
  Public Property allgroups_vlv As String
  ''' <summary>
  ''' Nothing rather than an empty list, so callers must create the list before adding servers.
  ''' </summary>
  Public Property ExchangeServers As List(Of EXServerInfo) = Nothing
  Public Property NewObjectLegDNSeed As String = String.Empty
  Public Property ExchangePowerShell As Object = Nothing
  Public Property Creds As NetCredential = Nothing
  Public Property EllerixDC As EllerixDomainController = Nothing
End Class

<Serializable()> _
Public Class EXServerInfo
  Public Property StorageGroups As List(Of EXStorageGroup)

  Public Property LDAPPath As String
  Public Property ServerName As String
  Public Property LegacyExchangeDN As String
  Public Property DistinguishedName As String
  Public Property VersionInformation As String
  Public Property Installed As String
  Private _IsOem As Boolean = False

  ''' <summary>
  ''' Each check is a case-insensitive regex match on VersionInformation, which must be set first,
  ''' because Regex.IsMatch throws ArgumentNullException on a Nothing input.
  ''' </summary>
  Public Function ServerIs2000() As Boolean
    For Each v As String In {"Version 6.0"}
      If Regex.IsMatch(VersionInformation, v, RegexOptions.IgnoreCase) Then
        Return True
      End If
    Next
    Return False
  End Function
  Public Function ServerIs2003() As Boolean
    For Each v As String In {"Version 6.5"}
      If Regex.IsMatch(VersionInformation, v, RegexOptions.IgnoreCase) Then
        Return True
      End If
    Next
    Return False
  End Function

  Public Function ServerIs2007() As Boolean
    For Each v As String In {"Version 8."}
      If Regex.IsMatch(VersionInformation, v, RegexOptions.IgnoreCase) Then
        Return True
      End If
    Next
    Return False
  End Function
  ''' <summary>
  ''' Version 14.3.18
  ''' </summary>
  Public Function ServerIs2010() As Boolean
    For Each v As String In {"Version 14."}
      If Regex.IsMatch(VersionInformation, v, RegexOptions.IgnoreCase) Then
        Return True
      End If
    Next
    Return False
  End Function
  Public Function ServerIs2013() As Boolean
    ' The escaped dot makes the minor number decide between 2013, 2016 and 2019. For example,
    ' "Version 15.1 (Build 2507.6)" makes ServerIs2016 True while ServerIs2013 and ServerIs2019
    ' stay False.
    For Each v As String In {"Version 15\.0"}
      If Regex.IsMatch(VersionInformation, v, RegexOptions.IgnoreCase) Then
        Return True
      End If
    Next
    Return False
  End Function
  Public Function ServerIs2016() As Boolean
    For Each v As String In {"Version 15\.1"}
      If Regex.IsMatch(VersionInformation, v, RegexOptions.IgnoreCase) Then
        Return True
      End If
    Next
    Return False
  End Function
  Public Function ServerIs2019() As Boolean
    For Each v As String In {"Version 15\.2"}
      If Regex.IsMatch(VersionInformation, v, RegexOptions.IgnoreCase) Then
        Return True
      End If
    Next
    Return False
  End Function
  ''' <summary>
  ''' A new server has no storage-group list, so StorageGroups must be assigned a list before use.
  ''' </summary>
  Public Sub New()
    Me._IsOem = False
    Me.StorageGroups = Nothing
    Me._IsOem = False
  End Sub
End Class

<Serializable()> _
Public Class EXStorageGroup
  Public Property StorageGroupName As String
  Public Property StorageGroupDN As String
  ''' <summary>
  ''' The value is stored as a Boolean behind a String property. Assigning it goes through Visual
  ''' Basic's String-to-Boolean conversion, so "True", "false" or "1" are accepted, and other text
  ''' throws InvalidCastException. Reading it returns "True" or "False", not the text that was
  ''' assigned.
  ''' </summary>
  Public Property StorageGroupCircularLoggingEnabled As String
    Get
      Return Me._StorageGroupCircularLoggingEnabled
    End Get
    Set(value As String)
      Me._StorageGroupCircularLoggingEnabled = value
    End Set
  End Property
  Private _StorageGroupCircularLoggingEnabled As Boolean
  Public Property StorageGroupInstalled As String
  ''' <summary>
  ''' Starts as Nothing like the server list above; stores must be added to a list created by the
  ''' caller.
  ''' </summary>
  Public Property MailStores As List(Of EXStore) = Nothing
  Public Property Is2010 As Boolean = False
  Public Property ExServerName As String = String.Empty
  Public Property ExServerDN As String = String.Empty
  Public Property ExServerLegacyExchangeDN As String = String.Empty
  Public Sub New()

  End Sub
End Class

<Serializable()> _
Public Class EXStore 'Mailbox or Public Folder Store
  ''' <summary>
  ''' Quota limits are in kilobytes, and 0 stays in place when no limit has been read.
  ''' </summary>
  Public Property IssueWarningLimitKB As Integer = 0
  Public Property ProhibitSendLimitKB As Integer = 0
  Public Property ProhibitSendAndReceiveLimitKB As Integer = 0
  'Ex2010 uses msexchowningserver
  '2000/3/7 uses msexchhomeservername
  Public Property msExchHomeServerName As String 'LegacyDN
  Public Property HomeMTA As String 'LegacyDN
  Public Property LegacyExchangeDN As String
  Public Property DistinguishedName As String
  Public Property Name As String
  Public Property Installed As String
  Private _DatabaseOffline As Boolean
  ''' <summary>
  ''' Same String-over-Boolean conversion as the circular-logging flag: assigned text must convert
  ''' to a Boolean, and reads come back as "True" or "False".
  ''' </summary>
  Public Property DatabaseOffline() As String
    Get
      Return Me._DatabaseOffline
    End Get
    Set(value As String)
      Me._DatabaseOffline = value
    End Set
  End Property

End Class
