' Exposes the provider sections of one profile service as a collection and creates new ones. The
' service keeps five lists of provider GUIDs: address book, message store, transport, filtering
' hooks and extra IDs. Each list's name decides which ProviderTypes value a GUID gets when it is
' opened. AddNew appends a fresh GUID to one of these lists and stamps the new section with the
' service UID. The indexer, ProviderExists and the nested Enumerator only read the lists. Each
' provider is opened on demand as a ProfileProvider, which is a profile section keyed by that
' GUID.
Option Compare Text
Imports MAPI33.Tags
Namespace RegProfs
Public Class ProfileProviders
    Implements IEnumerable(Of ProfileProvider)
    ''' <summary>
    ''' The owning service; every lookup reads its GUID list properties afresh, so nothing is cached
    ''' here.
    ''' </summary>
    Private _svc As ProfileService
    Sub New(ByVal service As ProfileService)
        _svc = service
    End Sub
    Public ReadOnly Property Count As Integer
        Get
            ' Sums the five list lengths without removing duplicates, so a GUID listed under two
            ' types is counted twice.
            Return _svc.PR_AB_PROVIDERS.Length + _svc.PR_FILTERING_HOOKS.Length + _svc.PR_SERVICE_EXTRA_UIDS.Length + _svc.PR_STORE_PROVIDERS.Length + _svc.PR_TRANSPORT_PROVIDERS.Length
        End Get
    End Property

    Public Function ProviderExists(ByVal providerID As Guid) As Boolean
        ' The lists are searched only when this check on the service's profile passes; otherwise
        ' the result is False. If a search finds no match, the function reaches its end and
        ' returns the default False.
        If _svc.Profile(providerID) Then
            Dim temp = _svc(PR_AB_PROVIDERS)
            ' Lists that are missing or empty are skipped before they are converted to GUID
            ' arrays.
            If temp.Exists AndAlso temp.IsNullOrEmpty = False Then
                For Each r In temp.AsRegistryGuidArray
                    If r = providerID Then Return True
                Next
            End If
            temp = _svc(PR_FILTERING_HOOKS)
            If temp.Exists AndAlso temp.IsNullOrEmpty = False Then
                For Each r In temp.AsRegistryGuidArray
                    If r = providerID Then Return True
                Next
            End If
            temp = _svc(PR_SERVICE_EXTRA_UIDS)
            If temp.Exists AndAlso temp.IsNullOrEmpty = False Then
                For Each r In temp.AsRegistryGuidArray
                    If r = providerID Then Return True
                Next
            End If
            temp = _svc(PR_STORE_PROVIDERS)
            If temp.Exists AndAlso temp.IsNullOrEmpty = False Then
                For Each r In temp.AsRegistryGuidArray
                    If r = providerID Then Return True
                Next
            End If
            temp = _svc(PR_TRANSPORT_PROVIDERS)
            If temp.Exists AndAlso temp.IsNullOrEmpty = False Then
                For Each r In temp.AsRegistryGuidArray
                    If r = providerID Then Return True
                Next
            End If
        Else
            Return False
        End If
    End Function
    Public Function AddNew(ByVal Type As ProfileProvider.ProviderTypes) As ProfileProvider
        ' A fresh random GUID names the new section, so the duplicate checks below are not
        ' expected to find a match.
        Dim name As Guid = Guid.NewGuid
        ' Creates the section before the GUID is listed anywhere. An Unknown type therefore yields
        ' a section that is in no list but still gets the service UID at the end.
        Dim rtn As ProfileProvider = ProfileProvider.CreateOrOpen(_svc, name, Type)
        Select Case Type
            Case ProfileProvider.ProviderTypes.AddressBook
                Dim tmp() As Guid = _svc.PR_AB_PROVIDERS
                For Each t In tmp
                    ' If the GUID is already listed, the section is returned as is, and the list
                    ' writes and the service UID stamp below are skipped.
                    If t = name Then Return rtn
                Next
                ' Grows the copy by one. For example, 3 entries become indices 0 to 3, and the new
                ' GUID goes into index 3.
                ReDim Preserve tmp(0 To tmp.Length)
                tmp(tmp.Length - 1) = name
                ' The same array is written to three places in turn: the service, the Exchange
                ' global section if the service has one, and the profile's manifest section.
                _svc.PR_AB_PROVIDERS = tmp
                Dim ex = _svc.ExchangeGlobalSection
                If ex IsNot Nothing Then
                    ex.PR_AB_PROVIDERS = tmp
                End If
                _svc.Profile.ManifestSection.PR_AB_PROVIDERS = tmp
            Case ProfileProvider.ProviderTypes.ExtraIDs
                Dim tmp() As Guid = _svc.PR_SERVICE_EXTRA_UIDS
                For Each t In tmp
                    If t = name Then Return rtn
                Next
                ReDim Preserve tmp(0 To tmp.Length)
                tmp(tmp.Length - 1) = name
                _svc.PR_SERVICE_EXTRA_UIDS = tmp
                Dim ex = _svc.ExchangeGlobalSection
                If ex IsNot Nothing Then
                    ex.PR_SERVICE_EXTRA_UIDS = tmp
                End If
                _svc.Profile.ManifestSection.PR_SERVICE_EXTRA_UIDS = tmp
            Case ProfileProvider.ProviderTypes.FilteringHooks
                Dim tmp() As Guid = _svc.PR_FILTERING_HOOKS
                For Each t In tmp
                    If t = name Then Return rtn
                Next
                ReDim Preserve tmp(0 To tmp.Length)
                tmp(tmp.Length - 1) = name
                _svc.PR_FILTERING_HOOKS = tmp
                Dim ex = _svc.ExchangeGlobalSection
                If ex IsNot Nothing Then
                    ex.PR_FILTERING_HOOKS = tmp
                End If
                _svc.Profile.ManifestSection.PR_FILTERING_HOOKS = tmp
            Case ProfileProvider.ProviderTypes.MessageStore
                Dim tmp() As Guid = _svc.PR_STORE_PROVIDERS
                For Each t In tmp
                    If t = name Then Return rtn
                Next
                ReDim Preserve tmp(0 To tmp.Length)
                tmp(tmp.Length - 1) = name
                _svc.PR_STORE_PROVIDERS = tmp
                Dim ex = _svc.ExchangeGlobalSection
                If ex IsNot Nothing Then
                    ex.PR_STORE_PROVIDERS = tmp
                End If
                _svc.Profile.ManifestSection.PR_STORE_PROVIDERS = tmp
            Case ProfileProvider.ProviderTypes.Transport
                Dim tmp() As Guid = _svc.PR_TRANSPORT_PROVIDERS
                For Each t In tmp
                    If t = name Then Return rtn
                Next
                ReDim Preserve tmp(0 To tmp.Length)
                tmp(tmp.Length - 1) = name
                _svc.PR_TRANSPORT_PROVIDERS = tmp
                Dim ex = _svc.ExchangeGlobalSection
                If ex IsNot Nothing Then
                    ex.PR_TRANSPORT_PROVIDERS = tmp
                End If
                _svc.Profile.ManifestSection.PR_TRANSPORT_PROVIDERS = tmp
        End Select
        ' Links the provider back to its owning service by storing the service UID in registry
        ' byte form.
        rtn.Prop(PR_SERVICE_UID).Value = Utility.GuidToRegBytes(_svc.UID)
        Return rtn
    End Function
    Default Public ReadOnly Property Provider(ByVal name As Guid) As ProfileProvider
        Get
            ' Checks the lists in a fixed order: address book, store, transport, filtering hooks,
            ' then extra IDs. A GUID in more than one list is opened with the type of the first
            ' match. A GUID in no list returns Nothing rather than throwing.
            Dim comp As New List(Of Guid)
            comp.AddRange(_svc.PR_AB_PROVIDERS)
            If comp.Contains(name) Then Return ProfileProvider.Open(_svc, name, ProfileProvider.ProviderTypes.AddressBook)
            comp.Clear()
            comp.AddRange(_svc.PR_STORE_PROVIDERS)
            If comp.Contains(name) Then Return ProfileProvider.Open(_svc, name, ProfileProvider.ProviderTypes.MessageStore)
            comp.Clear()
            comp.AddRange(_svc.PR_TRANSPORT_PROVIDERS)
            If comp.Contains(name) Then Return ProfileProvider.Open(_svc, name, ProfileProvider.ProviderTypes.Transport)
            comp.Clear()
            comp.AddRange(_svc.PR_FILTERING_HOOKS)
            If comp.Contains(name) Then Return ProfileProvider.Open(_svc, name, ProfileProvider.ProviderTypes.FilteringHooks)
            comp.Clear()
            comp.AddRange(_svc.PR_SERVICE_EXTRA_UIDS)
            If comp.Contains(name) Then Return ProfileProvider.Open(_svc, name, ProfileProvider.ProviderTypes.ExtraIDs)
            comp.Clear()
            Return Nothing
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of ProfileProvider) Implements System.Collections.Generic.IEnumerable(Of ProfileProvider).GetEnumerator
        ' Each call builds a new enumerator holding its own snapshot of the service's lists.
        Return New Enumerator(_svc)
    End Function

    Private Function System_Collections_IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
    Private Class Enumerator
        Implements System.Collections.Generic.IEnumerator(Of ProfileProvider)

        Private _svc As ProfileService
        Sub New(ByVal service As ProfileService)
            _svc = service
            Initialize()
        End Sub
        ''' <summary>
        ''' Held as a boxed Object, so the arithmetic and comparisons on it are late-bound. It
        ''' starts at -1 so that the first MoveNext moves to index 0.
        ''' </summary>
        Private _currentIndex As Object = (-1)
        ''' <summary>
        ''' Sorted by GUID, so enumeration follows GUID order rather than list order. SortedList.Add
        ''' throws if the same GUID appears in two lists.
        ''' </summary>
        Private _Names As SortedList(Of Guid, ProfileProvider.ProviderTypes)
        ''' <summary>
        ''' Takes a snapshot of all five lists. Changes made to the service afterwards are not seen
        ''' until Reset runs.
        ''' </summary>
        Private Sub Initialize()
            _currentIndex = (-1)
            _Names = New SortedList(Of Guid, ProfileProvider.ProviderTypes)
            For Each s In _svc.PR_AB_PROVIDERS
                _Names.Add(s, ProfileProvider.ProviderTypes.AddressBook)
            Next
            For Each s In _svc.PR_STORE_PROVIDERS
                _Names.Add(s, ProfileProvider.ProviderTypes.MessageStore)
            Next
            For Each s In _svc.PR_TRANSPORT_PROVIDERS
                _Names.Add(s, ProfileProvider.ProviderTypes.Transport)
            Next
            For Each s In _svc.PR_FILTERING_HOOKS
                _Names.Add(s, ProfileProvider.ProviderTypes.FilteringHooks)
            Next
            For Each s In _svc.PR_SERVICE_EXTRA_UIDS
                _Names.Add(s, ProfileProvider.ProviderTypes.ExtraIDs)
            Next
        End Sub

        Public ReadOnly Property Current As ProfileProvider Implements System.Collections.Generic.IEnumerator(Of ProfileProvider).Current
            Get
                ' Opens a new ProfileProvider on every read. It is valid only after MoveNext has
                ' returned True, because index -1 or an index past the end is out of range for
                ' Keys.
                Return ProfileProvider.Open(_svc, _Names.Keys(_currentIndex), _Names(_Names.Keys(_currentIndex)))
            End Get
        End Property

        Private ReadOnly Property System_Collections_IEnumerator_Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            _currentIndex += 1
            ' Keeps returning False once the index passes the last key; the index goes on growing
            ' with each call.
            If _currentIndex >= _Names.Count Then
                Return False
            Else
                Return True
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Rebuilds the snapshot and puts the index back to -1, so any list changes made
            ' meanwhile show up.
            Me.Initialize()
        End Sub


        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The enumerator holds no resources, so disposing only sets the flag.
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Class
Public Class ProfileProvider
    Inherits ProfileSection
    ''' <summary>
    ''' Tells which of the service's five GUID lists a provider belongs to. Unknown is never
    ''' produced by the collection's lookups.
    ''' </summary>
    Public Enum ProviderTypes
        Unknown = 0
        AddressBook = 1
        MessageStore = 2
        Transport = 3
        FilteringHooks = 4
        ExtraIDs = 5
    End Enum


    ''' <summary>
    ''' Private, so instances come only from Open or CreateOrOpen, which differ only in the create
    ''' flag passed to ProfileSection.
    ''' </summary>
    Private Sub New(ByVal profile As Profile, ByVal name As Guid, ByVal create As Boolean, ByVal type As ProviderTypes)
        MyBase.New(profile, name, create)
        _providerType = type
        ' The section name doubles as the provider UID returned by PR_PROVIDER_UID.
        _name = name
    End Sub
    Private _providerType As ProviderTypes
    Private _name As Guid
    Public ReadOnly Property ProviderType As ProviderTypes
        Get
            Return _providerType
        End Get
    End Property

    Public Shared Function Open(ByVal profile As Profile, ByVal name As Guid, ByVal type As ProviderTypes) As ProfileProvider
        ' Passes create False, so the section is expected to exist already.
        Return New ProfileProvider(profile, name, False, type)
    End Function
    Public Shared Function CreateOrOpen(ByVal profile As Profile, ByVal name As Guid, ByVal type As ProviderTypes) As ProfileProvider
        ' Passes create True, which AddNew uses for a newly generated GUID.
        Return New ProfileProvider(profile, name, True, type)
    End Function
    Public ReadOnly Property PR_PROVIDER_UID As Guid
        Get
            Return _name
        End Get
    End Property
    Public Property PR_PROFILE_MAILBOX As String
        Get
            ' A missing property reads as an empty string instead of failing the conversion.
            If Not Prop(MAPI33.Tags.PR_PROFILE_MAILBOX).Exists Then
                Return ""
            Else
                Return CType(Prop(MAPI33.Tags.PR_PROFILE_MAILBOX), String)
            End If
        End Get
        Set(ByVal value As String)
            Prop(MAPI33.Tags.PR_PROFILE_MAILBOX).Value = value
        End Set
    End Property
    Public Property PR_RESOURCE_TYPE As Integer
        Get
            ' Unlike the mailbox property, there is no existence check before the conversion.
            Return CType(Prop(MAPI33.Tags.PR_RESOURCE_TYPE), Integer)
        End Get
        Set(ByVal value As Integer)
            Prop(MAPI33.Tags.PR_RESOURCE_TYPE).Value = value
        End Set
    End Property
    Public Property x662A001F As String
        Get
            ' Read and written by the raw tag value that the property is named after.
            Return CType(Prop(&H662A001F), String)
        End Get
        Set(ByVal value As String)
            Prop(&H662A001F).Value = value
        End Set
    End Property
    Public Property PR_PROVIDER_DISPLAY As String
        Get
            ' Reads the ANSI form of the tag but writes the Unicode form.
            Return CType(Prop(PR_PROVIDER_DISPLAY_A), String)
        End Get
        Set(ByVal value As String)
            Prop(PR_PROVIDER_DISPLAY_W).Value = value
        End Set
    End Property
    Public Property PR_PROVIDER_DLL_NAME As String
        Get
            ' Same split as the display name: it reads the ANSI tag and writes the Unicode tag.
            Return CType(Prop(PR_PROVIDER_DLL_NAME_A), String)
        End Get
        Set(ByVal value As String)
            Prop(PR_PROVIDER_DLL_NAME_W).Value = value
        End Set
    End Property
End Class

End Namespace
