' Wraps MAPI address-book entries in .NET objects that cache the display name, address type, email
' address, entry ID and display type. AddressEntriesClass is an ArrayList filled either from an
' ADRENTRY array or one entry at a time from mail users and distribution lists. AddressEntryClass
' reads properties with GetProps, falls back to a fixed five-tag request when the first read
' returns nothing, then passes the same array to InitClass and to the base property list.
' IsMailbox and IsMailSecurityGroup classify the entry on demand and cache a definite answer.
Imports System.Threading
Imports MAPI33
Imports MAPI33.Helpers

Namespace Ellerix.CommonClasses.Exchange
    Public Class AddressEntriesClass
        Inherits ArrayList

#Region "Constructors"
        ''' <summary>
        ''' The capacity is preset to the array length. Entries whose recipient type is missing, is
        ''' not an Int32, or is any value other than 6 or 8 are skipped, so Count can be smaller
        ''' than ADREntries.Length. For example, three entries with types 6, 1 and 8 give a Count of
        ''' 2.
        ''' </summary>
        Public Sub New(ByVal ADREntries() As ADRENTRY)
            MyBase.New(ADREntries.Length)
            Dim RecipType As MapiTypes.Value
            For Each Entry As ADRENTRY In ADREntries
                ' FindProp can return Nothing or another value type, so the TypeOf test guards the
                ' DirectCast below.
                RecipType = MAPI33.Helpers.Property.FindProp(Entry.PropVals, Tags.PR_RECIPIENT_TYPE)
                If TypeOf RecipType Is MapiTypes.MapiInt32 Then
                    If DirectCast(RecipType, MapiTypes.MapiInt32).Value = 6 Then
                        Add(New RecipientEntry(Entry.PropVals))
                    ElseIf DirectCast(RecipType, MapiTypes.MapiInt32).Value = 8 Then
                        Add(New RecipientEntry(Entry.PropVals))
                    End If
                End If
            Next
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub
#End Region

        ''' <summary>
        ''' Shadows hides ArrayList's Object indexer and makes it read-only. Each element is
        ''' converted to AddressEntryClass when it is read, so an item of another type added through
        ''' the base Add is only rejected here.
        ''' </summary>
        Default Public Shadows ReadOnly Property Item(ByVal Index As Integer) As AddressEntryClass
            Get
                Return MyBase.Item(Index)
            End Get
        End Property

        ''' <summary>
        ''' Returns the index that ArrayList.Add assigns to the new entry.
        ''' </summary>
        Public Overloads Function Add(ByVal MailUser As MAPI33.IMailUser, ByVal sess As Session) As Integer
            Return MyBase.Add(New RecipientEntry(MailUser, sess))
        End Function

        Public Overloads Function Add(ByVal DistList As IDistList, ByVal MapiSession As Session) As Integer
            Return MyBase.Add(New DistListEntry(DistList, MapiSession))
        End Function
    End Class

    Public MustInherit Class AddressEntryClass
        Inherits PropertiesClass
        Implements IDisposable

        ''' <summary>
        ''' Set only by the two constructors that wrap a live MAPI object, so Dispose does nothing
        ''' for entries built from a bare property array.
        ''' </summary>
        Private disposable As Boolean
        Private thatSession As Session

        Public Sub New(ByVal Props() As MapiTypes.Value)
            MyBase.New(False)
            InitClass(Props)
        End Sub

        ''' <summary>
        ''' The first GetProps call passes Nothing to ask for every property. DisposeOnError lets
        ''' the caller pass ownership of the IMailUser, so that it is released before the exception
        ''' is thrown.
        ''' </summary>
        Sub New(ByVal AddressEntry As MAPI33.IMailUser, ByVal sess As Session, Optional ByVal DisposeOnError As Boolean = False)
            MyBase.New(AddressEntry, sess)
            disposable = True
            Dim Props() As MapiTypes.Value
            Dim res As MAPI33.Error = AddressEntry.GetProps(Nothing, 0, Props)
            If Props Is Nothing Then
                'The GetProps method can fail on the first call, properties not yet calculated?
                Dim ProperyTagArray() As Tags = {Tags.PR_DISPLAY_NAME, Tags.PR_ADDRTYPE, Tags.PR_EMAIL_ADDRESS, Tags.PR_ENTRYID, Tags.PR_DISPLAY_TYPE}
                Dim rescounter As Integer = 0
                Do
                    res = AddressEntry.GetProps(ProperyTagArray, 0, Props)
                    ' Only this one error code is retried. rescounter limits the retries to four
                    ' sleeps of 250 ms. Success or any other result leaves the loop at once.
                    If res = CType(&H80040115UI, MAPI33.Error) AndAlso rescounter < 4 Then
                        System.Threading.Thread.Sleep(250) 'Again not another way to detect this?
                        rescounter = rescounter + 1
                        res = AddressEntry.GetProps(ProperyTagArray, 0, Props)
                        Continue Do
                    End If
                    Exit Do
                Loop
                If Props Is Nothing Then
                    ' The failing result is recorded in the session tracker before throwing. When
                    ' the first call already returned properties, the Else branch records that
                    ' call's result instead.
                    sess.CallResultsTracker.AddResult(res)
                    If DisposeOnError = True Then CType(AddressEntry, IDisposable).Dispose()
                    Throw New MapiException("Failed to get the properites of the IMailUser.", CUInt(res))
                End If
            Else
                sess.CallResultsTracker.AddResult(res)
            End If
            ' InitClass fills the cached fields, and SetPropListFromProps hands the same array to
            ' the base class, so both views describe one read.
            InitClass(Props)
            SetPropListFromProps(Props)
        End Sub

        Sub New(ByVal DistListEntry As IDistList, ByVal sess As Session, Optional ByVal DisposeOnError As Boolean = False)
            MyBase.New(DistListEntry, sess)
            disposable = True
            Dim Props() As MapiTypes.Value
            ' Unlike the mail-user path, this requests allTags, makes a single fallback attempt
            ' with no retry, and records nothing in CallResultsTracker. The exception text shows
            ' the code as eight hex digits.
            Dim res As MAPI33.Error = DistListEntry.GetProps(allTags.ToArray, 0, Props)
            If Props Is Nothing Then
                'The GetProps method can fail on the first call, properties not yet calculated?
                Dim ProperyTagArray() As Tags = {Tags.PR_DISPLAY_NAME, Tags.PR_ADDRTYPE, Tags.PR_EMAIL_ADDRESS, Tags.PR_ENTRYID, Tags.PR_DISPLAY_TYPE}
                res = DistListEntry.GetProps(ProperyTagArray, 0, Props)
                If Props Is Nothing Then
                    If DisposeOnError = True Then CType(DistListEntry, IDisposable).Dispose()
                    Throw New MapiException("Failed to get the properites of the IDistList.  Error: [0x" & CUInt(res).ToString("X8") & "] " & res.ToString, CUInt(res))
                End If
            End If
            InitClass(Props)
            SetPropListFromProps(Props)
            ' Set only after a successful read, so a failed construction never reaches this point.
            _isDistList = True
        End Sub

        ''' <summary>
        ''' Each field is taken from the array by tag, so a tag absent from a fallback read passes
        ''' Nothing into the Utility converters.
        ''' </summary>
        Private Sub InitClass(ByVal props() As MapiTypes.Value)
            _displayName = Utility.GetString(MAPI33.Helpers.Property.FindProp(props, Tags.PR_DISPLAY_NAME))
            _addressType = Utility.GetString(MAPI33.Helpers.Property.FindProp(props, Tags.PR_ADDRTYPE))
            _emailAddress = Utility.GetString(MAPI33.Helpers.Property.FindProp(props, Tags.PR_EMAIL_ADDRESS))
            _entryID = ENTRYID.Create(Utility.GetBinary(MAPI33.Helpers.Property.FindProp(props, Tags.PR_ENTRYID)))
            _displayType = Utility.GetInteger(MAPI33.Helpers.Property.FindProp(props, Tags.PR_DISPLAY_TYPE))
        End Sub

        ''' <summary>
        ''' Re-reads from any IMAPIProp using the same fallback but with no retry. The cached
        ''' _isMailbox and _isSecGroup values are not reset, so they keep their earlier answers.
        ''' </summary>
        Public Sub Refresh(ByVal addressEntry As MAPI33.IMAPIProp)
            Dim Props() As MapiTypes.Value
            Dim res As MAPI33.Error = addressEntry.GetProps(Nothing, 0, Props)
            If Props Is Nothing Then
                'The GetProps method can fail on the first call, properties not yet calculated?
                Dim ProperyTagArray() As Tags = {Tags.PR_DISPLAY_NAME, Tags.PR_ADDRTYPE, Tags.PR_EMAIL_ADDRESS, Tags.PR_ENTRYID, Tags.PR_DISPLAY_TYPE}
                res = addressEntry.GetProps(ProperyTagArray, 0, Props)
                If Props Is Nothing Then Throw New MapiException("Failed to get the properites of the IMailUser.", CUInt(res))
            End If
            InitClass(Props)
            SetPropListFromProps(Props)
        End Sub

        Private _isMailbox As Nullable(Of Boolean)
        ReadOnly Property IsMailbox() As Boolean
            Get
                ' Computed only when there is a live object and PR_DISPLAY_TYPE reads 0. Otherwise
                ' the field stays unset, so every later read returns False and checks again.
                If Not _isMailbox.HasValue AndAlso Not thatObject Is Nothing Then
                    Dim oTable As IMAPITable
                    Dim oTableObj As IUnknown
                    If Me(Int32Tags.PR_DISPLAY_TYPE, 0) = 0 Then
                        If PropertyExists(Tags.PR_DISPLAY_TYPE_EX) Then
                            Dim DisplayTypeEx As Int32 = Me(Int32Tags.PR_DISPLAY_TYPE_EX, 0)
                            ' Only the low byte of PR_DISPLAY_TYPE_EX counts. For example, &H100
                            ' masks to 0 and gives True.
                            If (DisplayTypeEx And &HFF) = 0 Then
                                _isMailbox = True
                            Else
                                _isMailbox = False
                            End If
                        Else
                            'no display type ex so check if has mailboxtable.
                            If thatObject.OpenProperty(CType(&H8006000DUI, MAPI33.Tags), IMAPITable.IID, 0, 0, oTableObj) = 0 Then
                                ' Both Using blocks release the opened table wrappers even if
                                ' GetRowCount throws.
                                Using oTableObj
                                    oTable = CType(oTableObj, IMAPITable)
                                    Using oTable
                                        Dim cn As Integer = 0
                                        oTable.GetRowCount(cn)
                                        _isMailbox = cn > 0
                                    End Using
                                End Using
                            Else
                                ' Returns False without caching, so the next read tries to open
                                ' the table again.
                                Return False
                            End If
                        End If
                    End If
                End If
                Return _isMailbox.GetValueOrDefault()
            End Get
        End Property

        Private _isSecGroup As Nullable(Of Boolean)
        ReadOnly Property IsMailSecurityGroup() As Boolean
            Get
                ' Decided only when there is a live object, PR_DISPLAY_TYPE reads 1 and
                ' PR_DISPLAY_TYPE_EX exists. In every other case the field stays unset, gives
                ' False and is checked again on the next read.
                If Not _isSecGroup.HasValue AndAlso Not thatObject Is Nothing Then
                    If Me(Int32Tags.PR_DISPLAY_TYPE, 0) = 1 Then
                        If PropertyExists(Tags.PR_DISPLAY_TYPE_EX) Then
                            Dim DisplayTypeEx As Int32 = Me(Int32Tags.PR_DISPLAY_TYPE_EX, 0)
                            ' Only the low byte is compared. For example, &H109 masks to 9 and
                            ' gives True.
                            If (DisplayTypeEx And &HFF) = 9 Then
                                _isSecGroup = True
                            Else
                                _isSecGroup = False
                            End If
                        End If
                    End If
                End If
                Return _isSecGroup.GetValueOrDefault()
            End Get
        End Property

        Private _displayType As Integer
        ReadOnly Property DisplayType() As Integer
            Get
                Return _displayType
            End Get
        End Property

        Private _addressType As String
        ReadOnly Property AddressType() As String
            Get
                Return _addressType
            End Get
        End Property


        Private _entryID As ENTRYID
        ReadOnly Property EntryID() As ENTRYID
            Get
                Return _entryID
            End Get
        End Property

        Private _emailAddress As String
        ReadOnly Property EmailAddress() As String
            Get
                Return _emailAddress
            End Get
        End Property

        Private _displayName As String
        ReadOnly Property DisplayName() As String
            Get
                Return _displayName
            End Get
        End Property

        Private _isDistList As Boolean
        ReadOnly Property IsDistList() As Boolean
            Get
                Return _isDistList
            End Get
        End Property

        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' Only entries that wrap a live object release it through DisposeObject.
            ' SuppressFinalize is called only in that case.
            If disposable Then
                DisposeObject()
                GC.SuppressFinalize(Me)
            End If
        End Sub
    End Class
End Namespace
