' Holds the settings for one directory search: the root DN, the scope, a search type or custom
' filter, the attributes to load and four flags for hidden or disabled accounts. The filter text
' is not stored ready-made. Each read of ResolvedProductionFilter rebuilds it from the current
' settings, first picking the base filter and then, except for wizard calls, passing it through
' Common.DoFilterString with the four flags. Instances are marked Serializable, so all fields,
' including the last resolved filter, go into serialized output.
Imports System.DirectoryServices

<Serializable()> Public Class Synch_Filter

#Region " Variables "

    ' Goes in Global
    Private _SearchRootdn As String = String.Empty
    Private _SearchScope As System.DirectoryServices.SearchScope = System.DirectoryServices.SearchScope.Subtree
    Private _SearchType As iBase.FilterSearchType = iBase.FilterSearchType.MailboxEnabledUser
    Private _CustomFilter As String = String.Empty
    Private _ResolvedProductionFilter As String = String.Empty
    ''' <summary>
    ''' Filled with seven attribute names by the constructor; the setter replaces the whole list,
    ''' and nothing stops it from being set to Nothing.
    ''' </summary>
    Private _Props As List(Of String) = Nothing

    ' Advanced Options
    Private _ExcludeHiddenFromAddressBook As Boolean = False
    ''' <summary>
    ''' These four flags are read only when the filter is resolved outside the wizard; they are
    ''' handed to Common.DoFilterString in declaration order as exclude-hidden, exclude-disabled,
    ''' only-hidden, only-disabled.
    ''' </summary>
    Private _ExcludeDisabledWindowsAccounts As Boolean = False
    Private _OnlyDisabledWindowsAccount As Boolean = False
    Private _OnlyHiddenFromAB As Boolean = False

#End Region ' Variables

#Region " Properties "

    Public Property OnlyHiddenFromAB() As Boolean
        Get
            Return _OnlyHiddenFromAB
        End Get
        Set(ByVal value As Boolean)
            _OnlyHiddenFromAB = value
        End Set
    End Property

    Public Property OnlyDisabledWindowsAccount() As Boolean
        Get
            Return _OnlyDisabledWindowsAccount
        End Get
        Set(ByVal value As Boolean)
            _OnlyDisabledWindowsAccount = value
        End Set
    End Property


    Public Property ExcludeDisabledWindowsAccounts() As Boolean
        Get
            Return _ExcludeDisabledWindowsAccounts
        End Get
        Set(ByVal value As Boolean)
            _ExcludeDisabledWindowsAccounts = value
        End Set
    End Property

    Public Property ExcludeHiddenFromAddressBook() As Boolean
        Get
            Return _ExcludeHiddenFromAddressBook
        End Get
        Set(ByVal value As Boolean)
            _ExcludeHiddenFromAddressBook = value
        End Set
    End Property

    Public Property PropertiesToLoad() As List(Of String)
        Get
            Return _Props
        End Get
        Set(ByVal value As List(Of String))
            _Props = value
        End Set
    End Property

    ''' <summary>
    ''' Reading this has a side effect: it recomputes and overwrites the cached field every time, so
    ''' later changes to any setting show up on the next read. With CallingFromWizard True, the four
    ''' flags are skipped.
    ''' </summary>
    Public ReadOnly Property ResolvedProductionFilter(Optional ByVal CallingFromWizard As Boolean = False) As String
        Get
            ResolveSearchString(CallingFromWizard)

            Return _ResolvedProductionFilter
        End Get
    End Property

    Public Property SearchRootDN() As String
        Get
            Return _SearchRootdn
        End Get
        Set(ByVal value As String)
            _SearchRootdn = value
        End Set
    End Property

    Public Property SearchScope() As System.DirectoryServices.SearchScope
        Get
            Return _SearchScope
        End Get
        Set(ByVal value As System.DirectoryServices.SearchScope)
            _SearchScope = value
        End Set
    End Property

    Public Property SearchType() As iBase.FilterSearchType
        Get
            Return _SearchType
        End Get
        Set(ByVal value As iBase.FilterSearchType)
            _SearchType = value
        End Set
    End Property

    Public Property CustomFilter() As String
        Get
            Return _CustomFilter
        End Get
        Set(ByVal value As String)
            _CustomFilter = value
        End Set
    End Property

#End Region ' Properties

#Region " Methods "

    Public Sub New()

        ' Set Properties to Load
        _Props = New List(Of String)

        ' Two entries come from resource strings and five are literal attribute names.
        _Props.AddRange({My.Resources.Strings.Cn, "objectGUID", My.Resources.Strings.DistinguishedName, "MailNickname", "info", "extensionAttribute11", "sAMAccountName"})
    End Sub

    Private Sub ResolveSearchString(Optional ByVal CallingfromWizard As Boolean = False)

        ' A Custom search uses the custom text as is, which stays empty if CustomFilter was never
        ' set.
        If _SearchType = iBase.FilterSearchType.Custom Then

            _ResolvedProductionFilter = _CustomFilter
        Else
            _ResolvedProductionFilter = GetSearchString(_SearchType)
        End If

        ' The base filter must be chosen before this step, since DoFilterString works on the
        ' chosen text.
        If CallingfromWizard = False Then
            _ResolvedProductionFilter = Common.DoFilterString(_ResolvedProductionFilter, _ExcludeHiddenFromAddressBook, _ExcludeDisabledWindowsAccounts, _OnlyHiddenFromAB, _OnlyDisabledWindowsAccount)
        End If


    End Sub

#End Region ' Methods
End Class
