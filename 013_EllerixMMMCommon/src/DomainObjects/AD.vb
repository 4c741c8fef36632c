' Keeps migration selections in an ArrayList subclass and indexes them in a side Hashtable by each
' selection's source recipient DN, so lookups and duplicate checks by DN need no scan. The index
' is updated only by the overridden indexer setter, Remove, Add, both AddRange overloads and
' Clear, so other mutations must go through these to keep list and Hashtable in step. The
' selections are turned into Infragistics list view items for several screens, some filtered by
' migration state or by the Matched flag. The remaining classes are plain serializable option
' holders for scripts, size and storage limits, SMTP naming and unified messaging.
' TargetProperties can round-trip itself through a string using HelperClass serialization.
Imports Microsoft.Win32
Namespace DomainObjects
    ''' <summary>
    ''' Members take their key from value.SourceRecipient.DN, read late-bound on Object, so every
    ''' element must expose that member or the call fails at run time.
    ''' </summary>
    <Serializable()> _
    Public Class MigrationSelections
        Inherits ArrayList
        ''' <summary>
        ''' Maps a source DN to the same selection object that is held in the list, so a DN lookup
        ''' returns that instance rather than a copy.
        ''' </summary>
        Private _KeyPair As New Hashtable

        ''' <summary>
        ''' The setter moves the DN key along with the element. Example: with [A(dn1), B(dn2)],
        ''' setting Item(0) = C(dn3) drops key dn1, leaves the list as [C, B] and adds dn3 pointing
        ''' to C.
        ''' </summary>
        Public Overrides Property Item(ByVal index As Integer) As Object
            Get
                Return MyBase.Item(index)
            End Get
            Set(ByVal Value As Object)
                ' The old element's DN is read before it is overwritten. A bad index throws here,
                ' before either the Hashtable or the list has changed.
                _KeyPair.Remove(MyBase.Item(index).sourcerecipient.dn)
                MyBase.Item(index) = Value
                _KeyPair(Value.sourcerecipient.dn) = Value

            End Set
        End Property

        ''' <summary>
        ''' The getter returns Nothing for a DN that is not in the index instead of throwing.
        ''' </summary>
        Public Overloads Property Item(ByVal DN As String) As Object
            Get
                If _KeyPair.ContainsKey(DN) Then
                    Return _KeyPair(DN)
                End If
                Return Nothing
            End Get
            Set(ByVal Value As Object)
                MyBase.Add(Value)
            End Set
        End Property


        ''' <summary>
        ''' A Nothing argument is ignored. When the DN is indexed, the removed object is the
        ''' instance stored under that DN, which may differ from obj if two objects share a DN.
        ''' Otherwise the base ArrayList removes by equality. Example: the list holds A(dn1) and
        ''' Remove(A2 with dn1) is called; A is removed and key dn1 is dropped.
        ''' </summary>
        Public Overrides Sub Remove(ByVal obj As Object)

            If obj Is Nothing Then Exit Sub
            If _KeyPair.ContainsKey(obj.sourcerecipient.dn) Then
                MyBase.Remove(_KeyPair(obj.sourcerecipient.dn))
                _KeyPair.Remove(obj.sourcerecipient.dn)
            Else


                ' This branch is reached only for objects whose DN is not in the index; the
                ' Hashtable is left unchanged.
                MyBase.Remove(obj)
            End If


        End Sub

        ''' <summary>
        ''' Tests by ArrayList equality, not by DN, so a different object with an indexed DN is not
        ''' reported unless Equals says so. Use ContainsSourceRecipientBySourceDN for a DN test.
        ''' </summary>
        Public Overrides Function Contains(ByVal item As Object) As Boolean
            Return MyBase.Contains(item)
        End Function

        ''' <summary>
        ''' Delegates with RemoveAndReplace set to False, so any item whose DN is already present is
        ''' skipped and the existing entry stays.
        ''' </summary>
        Public Overloads Overrides Sub AddRange(ByVal c As System.Collections.ICollection)

            Try
                AddRange(c, False)
            Catch ex As Exception

                Throw ex

            End Try

        End Sub
        ''' <summary>
        ''' Copies the collection into a typed MigrationSelection array, which fails before any
        ''' change if an element is of another type. Each new DN is indexed and queued. An existing
        ''' DN is either skipped, or, when RemoveAndReplace is True, its old entry is removed and
        ''' the new item queued. Queued items are appended at the end in one call. Example: list
        ''' [A(dn1)] and c = [A2(dn1), B(dn2)] gives [A, B] with False and [A2, B] with True.
        ''' </summary>
        Public Overloads Sub AddRange(ByVal c As System.Collections.ICollection, ByVal RemoveAndReplace As Boolean)
            ' Collects the items accepted in this call, both for the single base AddRange and so
            ' the catch block knows which keys to undo.
            Dim _arrlist As New ArrayList
            Try


                Dim items() As MigrationSelection
                items = CType(Array.CreateInstance(GetType(MigrationSelection), c.Count), MigrationSelection())
                c.CopyTo(items, 0)

                For ii As Integer = 0 To items.GetLength(0) - 1
                    Dim item As MigrationSelection = items(ii)

                    If Not _KeyPair.ContainsKey(item.SourceRecipient.DN) Then
                        _arrlist.Add(item)
                        _KeyPair.Add(item.SourceRecipient.DN, item)
                    Else
                        If RemoveAndReplace Then
                            ' Removing first takes the old instance out of both list and index;
                            ' Hashtable.Add below would throw on a key that is still present.
                            Me.Remove(item)
                            _arrlist.Add(item)
                            _KeyPair.Add(item.SourceRecipient.DN, item)
                        End If
                    End If
                Next
                ' New items reach the base list only after the whole loop has succeeded, so on a
                ' failure inside the loop none of them is left in the list.
                MyBase.AddRange(_arrlist.ToArray())

            Catch ex As Exception
                ' Undoes only the keys added during this call, so the index again matches the
                ' items actually in the list before the exception is rethrown.
                For Each added As MigrationSelection In _arrlist
                    _KeyPair.Remove(added.SourceRecipient.DN)
                Next
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Both stores are cleared so no DN key can outlive its element.
        ''' </summary>
        Public Overrides Sub Clear()
            _KeyPair.Clear()
            MyBase.Clear()

        End Sub

        ''' <summary>
        ''' Adding a DN that is already indexed adds nothing and returns the position of the stored
        ''' entry. Example: with [A(dn1), B(dn2)], Add(C with dn2) returns 1 and Count stays 2. A
        ''' new DN is keyed first, and then its new index from MyBase.Add is returned.
        ''' </summary>
        Public Overrides Function Add(ByVal value As Object) As Integer

            If _KeyPair.ContainsKey(value.sourcerecipient.dn) Then
                Return MyBase.IndexOf(_KeyPair(value.sourcerecipient.dn))
            Else
                _KeyPair.Add(value.sourcerecipient.dn, value)
                Return MyBase.Add(value)
            End If


        End Function

        ''' <summary>
        ''' Builds one item per selection in list order. The text is the display name, the subitems
        ''' come from DoPackageView, the Key is the source DN and the Tag holds the selection so a
        ''' chosen row can be mapped back. The image is applied only when one is passed.
        ''' </summary>
        Public Function GetListViewItems_PackageView(ByVal Image As Object) As System.Array

            Dim _arrlist As New ArrayList

            ' The typed loop variable casts each element, so any element that is not a
            ' MigrationSelection throws here.
            For Each _obj As MigrationSelection In Me

                Dim items() As Infragistics.Win.UltraWinListView.UltraListViewSubItem
                items = CType(_obj.DoPackageView(), Infragistics.Win.UltraWinListView.UltraListViewSubItem())

                Dim newitem As New Infragistics.Win.UltraWinListView.UltraListViewItem(_obj.SourceRecipient.DisplayName, items)
                newitem.Key = _obj.SourceRecipient.DN
                newitem.Tag = _obj
                If Not Image Is Nothing Then
                    newitem.Appearance.Image = Image
                End If

                _arrlist.Add(newitem)

            Next
            ' ToArray with a type returns an UltraListViewItem array inside System.Array, ready
            ' for callers that need a typed array. An empty list yields an empty array.
            GetListViewItems_PackageView = _arrlist.ToArray(GetType(Infragistics.Win.UltraWinListView.UltraListViewItem))
            _arrlist.Clear()

        End Function
        ''' <summary>
        ''' Builds the same shape of items as the package view, with subitems from DoPendingView,
        ''' but includes only selections whose current migration state passes the filter below.
        ''' </summary>
        Public Function GetListViewItems_PendingView(ByVal Image As Object) As System.Array

            Dim _arrlist As New ArrayList

            For Each _obj As MigrationSelection In Me
                ' Only selections still queued (NotMigrated) or in the MigrationFailed_WithRollBack state are listed.
                If _obj.MigratedState.CurrentState = EnumAndConstant.MigrationState.NotMigrated OrElse _obj.MigratedState.CurrentState = EnumAndConstant.MigrationState.MigrationFailed_WithRollBack Then
                    Dim items() As Infragistics.Win.UltraWinListView.UltraListViewSubItem
                    items = CType(_obj.DoPendingView(), Infragistics.Win.UltraWinListView.UltraListViewSubItem())

                    Dim newitem As New Infragistics.Win.UltraWinListView.UltraListViewItem(_obj.SourceRecipient.DisplayName, items)
                    newitem.Key = _obj.SourceRecipient.DN
                    newitem.Tag = _obj
                    If Not Image Is Nothing Then
                        newitem.Appearance.Image = Image
                    End If

                    _arrlist.Add(newitem)
                End If
            Next
            GetListViewItems_PendingView = _arrlist.ToArray(GetType(Infragistics.Win.UltraWinListView.UltraListViewItem))
            _arrlist.Clear()

        End Function

        ''' <summary>
        ''' Builds items from DoMailStoreAssignmentView without setting a Key. Even when an image is
        ''' passed, it is shown only for selections whose mailbox merge state is Merge or
        ''' Reprovision.
        ''' </summary>
        Public Function GetListViewItems_TargetSelections(ByVal Image As Object) As System.Array

            Dim newListViewItems As New System.Collections.ArrayList

            For Each _objSelection As MigrationSelection In Me
                Dim items() As Infragistics.Win.UltraWinListView.UltraListViewSubItem
                items = CType(_objSelection.DoMailStoreAssignmentView(), Infragistics.Win.UltraWinListView.UltraListViewSubItem())

                Dim newitem As New Infragistics.Win.UltraWinListView.UltraListViewItem(_objSelection.SourceRecipient.DisplayName, items)
                newitem.Tag = _objSelection
                If Not Image Is Nothing Then
                    ' Compares by enum member name via Enum.GetName. A value with no defined name
                    ' gives Nothing, matches neither string, and the item gets no image.
                    If [Enum].GetName(GetType(EnumAndConstant.MailboxState), _objSelection.MailboxMergeState) = "Merge" Or [Enum].GetName(GetType(EnumAndConstant.MailboxState), _objSelection.MailboxMergeState) = "Reprovision" Then
                        newitem.Appearance.Image = Image
                    End If
                End If

                newListViewItems.Add(newitem)
            Next

            GetListViewItems_TargetSelections = newListViewItems.ToArray(GetType(Infragistics.Win.UltraWinListView.UltraListViewItem))
            newListViewItems.Clear()
        End Function

        ''' <summary>
        ''' Builds one item per selection from DoSourceRecipView, with the selection in Tag and no
        ''' Key or image.
        ''' </summary>
        Public Function GetListViewItems_SourceSelections() As System.Array
            Dim newListViewItems As New System.Collections.ArrayList
            For Each _objSelection As MigrationSelection In Me
                Dim items() As Infragistics.Win.UltraWinListView.UltraListViewSubItem
                items = CType(_objSelection.DoSourceRecipView(), Infragistics.Win.UltraWinListView.UltraListViewSubItem())
                Dim newitem As New Infragistics.Win.UltraWinListView.UltraListViewItem(_objSelection.SourceRecipient.DisplayName, items)
                newitem.Tag = _objSelection
                newListViewItems.Add(newitem)
            Next
            GetListViewItems_SourceSelections = newListViewItems.ToArray(GetType(Infragistics.Win.UltraWinListView.UltraListViewItem))
            newListViewItems.Clear()
        End Function

        ''' <summary>
        ''' Only selections with Matched set are listed; GetListViewItems_UnMathcedView takes the
        ''' rest, so together the two views cover every element exactly once.
        ''' </summary>
        Public Function GetListViewItems_MatchedView() As System.Array

            Dim _arrlist As New ArrayList
            For Each _objSelection As MigrationSelection In Me
                If _objSelection.Matched Then
                    Dim items() As Infragistics.Win.UltraWinListView.UltraListViewSubItem
                    items = CType(_objSelection.DoMatchedView(), Infragistics.Win.UltraWinListView.UltraListViewSubItem())
                    Dim newitem As New Infragistics.Win.UltraWinListView.UltraListViewItem(_objSelection.SourceRecipient.DisplayName, items)
                    newitem.Tag = _objSelection

                    _arrlist.Add(newitem)
                End If

            Next
            GetListViewItems_MatchedView = _arrlist.ToArray(GetType(Infragistics.Win.UltraWinListView.UltraListViewItem))
            _arrlist.Clear()

        End Function

        ''' <summary>
        ''' The counterpart of the matched view: subitems come from DoUnmatchedView and only
        ''' selections with Matched False are listed.
        ''' </summary>
        Public Function GetListViewItems_UnMathcedView() As System.Array

            Dim _arrlist As New ArrayList
            For Each _objSelection As MigrationSelection In Me
                If Not _objSelection.Matched Then
                    Dim items() As Infragistics.Win.UltraWinListView.UltraListViewSubItem
                    items = CType(_objSelection.DoUnmatchedView(), Infragistics.Win.UltraWinListView.UltraListViewSubItem())
                    Dim newitem As New Infragistics.Win.UltraWinListView.UltraListViewItem(_objSelection.SourceRecipient.DisplayName, items)
                    newitem.Tag = _objSelection

                    _arrlist.Add(newitem)
                End If

            Next
            GetListViewItems_UnMathcedView = _arrlist.ToArray(GetType(Infragistics.Win.UltraWinListView.UltraListViewItem))
            _arrlist.Clear()
        End Function

        ''' <summary>
        ''' Scans from index 0 and returns the first position whose
        ''' TargetRecipient.TargetDN.Contains(targetDN) is true, or -1 when none is. It does not use
        ''' the DN index, which holds source DNs only.
        ''' </summary>
        Public ReadOnly Property FindRecipientByTargetDNFromList(ByVal targetDN As Object) As Integer
            Get
                Dim ii As Integer
                For ii = 0 To MyBase.Count - 1
                    Dim slocation As MigrationSelection
                    slocation = MyBase.Item(ii)
                    If slocation.TargetRecipient.TargetDN.Contains(targetDN) Then
                        Return ii
                    End If
                Next
                Return -1
            End Get
        End Property
        ''' <summary>
        ''' Looks up by source DN through the index and returns Nothing when the DN is absent.
        ''' </summary>
        Public ReadOnly Property GetRecipientBySourceDN(ByVal SourceDN As String) As MigrationSelection
            Get
                If _KeyPair.ContainsKey(SourceDN) Then
                    Return CType(_KeyPair(SourceDN), MigrationSelection)
                End If
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Uses the same index lookup as GetRecipientBySourceDN but reports only whether the key is
        ''' present.
        ''' </summary>
        Public ReadOnly Property ContainsSourceRecipientBySourceDN(ByVal SourceDN As String) As Boolean
            Get
                If _KeyPair.ContainsKey(SourceDN) Then
                    Return True
                End If
                Return False
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Holds script settings with no validation. The Booleans start False and the strings and
    ''' parameter collection start as Nothing until they are assigned.
    ''' </summary>
    <Serializable()> _
      Public Class ScriptOptions
        Private _runScript As Boolean
        Private _waitForScript As Boolean
        Private _scriptFile As String
        Private _scriptEngine As String
        Private _scriptParameters As String
        ''' <summary>
        ''' Starts as Nothing, so code that reads ScriptParameterCollection must assign it or check
        ''' for Nothing first.
        ''' </summary>
        Private _scriptParameterCollection As ParametersCollection

        Public Sub New()

            MyBase.New()
        End Sub

#Region "Properties"
        Public Property RunScript() As Boolean
            Get
                Return _runScript
            End Get
            Set(ByVal Value As Boolean)
                _runScript = Value
            End Set
        End Property

        Public Property WaitForScript() As Boolean
            Get
                Return _waitForScript
            End Get
            Set(ByVal Value As Boolean)
                _waitForScript = Value
            End Set
        End Property

        Public Property ScriptFile() As String
            Get
                Return _scriptFile
            End Get
            Set(ByVal Value As String)
                _scriptFile = Value
            End Set
        End Property

        Public Property ScriptEngine() As String
            Get
                Return _scriptEngine
            End Get
            Set(ByVal Value As String)
                _scriptEngine = Value
            End Set
        End Property

        Public Property ScriptParameters() As String
            Get
                Return _scriptParameters
            End Get
            Set(ByVal Value As String)
                _scriptParameters = Value
            End Set
        End Property

        Public Property ScriptParameterCollection() As ParametersCollection
            Get
                Return _scriptParameterCollection
            End Get
            Set(ByVal Value As ParametersCollection)
                _scriptParameterCollection = Value
            End Set
        End Property

#End Region
    End Class

    ''' <summary>
    ''' Describes one script parameter as plain settable values; nothing here links Id, FormattedId,
    ''' Prefix and Suffix, so any formatting is left to the caller.
    ''' </summary>
    <Serializable()> _
      Public Class ScriptParameter
        Private _Id As String
        Private _Name As String
        Private _Description As String
        Private _Enable As Boolean
        Private _ReplacementParameter As String
        Private _PropertyIndex As String
        Private _Prefix As String
        Private _Suffix As String
        Private _formattedId As String

        Public Sub New()

            MyBase.New()
        End Sub

#Region "Properties"
        Public Property Id() As String
            Get
                Return _Id
            End Get
            Set(ByVal Value As String)
                _Id = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal Value As String)
                _Name = Value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal Value As String)
                _Description = Value
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return _Enable
            End Get
            Set(ByVal Value As Boolean)
                _Enable = Value
            End Set
        End Property

        ''' <summary>
        ''' The property is typed Object but the field is a String, so an assigned value is
        ''' converted to String on set, and a value with no String conversion throws.
        ''' </summary>
        Public Property ReplacementParameter() As Object
            Get
                Return _ReplacementParameter
            End Get
            Set(ByVal Value As Object)
                _ReplacementParameter = Value
            End Set
        End Property

        Public Property PropertyIndex() As String
            Get
                Return _PropertyIndex
            End Get
            Set(ByVal Value As String)
                _PropertyIndex = Value
            End Set
        End Property

        Public Property Prefix() As String
            Get
                Return _Prefix
            End Get
            Set(ByVal Value As String)
                _Prefix = Value
            End Set
        End Property

        Public Property Suffix() As String
            Get
                Return _Suffix
            End Get
            Set(ByVal Value As String)
                _Suffix = Value
            End Set
        End Property

        Public Property FormattedId() As String
            Get
                Return _formattedId
            End Get
            Set(ByVal Value As String)
                _formattedId = Value
            End Set
        End Property
#End Region
    End Class

    ''' <summary>
    ''' Pairs a UI choice with a maximum value. Both keep their type defaults, the enum's zero value
    ''' and 0.0, until set.
    ''' </summary>
    <Serializable()> _
    Public Class SizeLimit
        Private _UISetting As UISizeLimitOption
        Private _maximum As Double

        Public Sub New()
            MyBase.New() 'no settings
        End Sub

#Region "Properties"
        Public Property UISetting() As UISizeLimitOption
            Get
                Return _UISetting
            End Get
            Set(ByVal Value As UISizeLimitOption)
                _UISetting = Value
            End Set
        End Property

        Public Property Maximum() As Double
            Get
                Return _maximum
            End Get
            Set(ByVal Value As Double)
                _maximum = Value
            End Set
        End Property

#End Region
    End Class


    ''' <summary>
    ''' Holds address-naming choices. Every Boolean starts False and the namespace starts as an
    ''' empty string.
    ''' </summary>
    <Serializable()> _
    Public Class SmtpNamespaceOptions

        Private _smtpNamespace As String = String.Empty
        Private _sameAsSource As Boolean = False
        Private _SourceAlias As Boolean = False
        Private _useTargetSamAccountName As Boolean = False
        Private _generateNewGuid As Boolean = False
        Private _addTargetAddressAsSecondaryEmail As Boolean = False


        Public Property SmtpNamespace() As String
            Get
                Return _smtpNamespace
            End Get
            Set(ByVal Value As String)
                ' A Nothing assignment is ignored, so SmtpNamespace never returns Nothing.
                ' Example: after setting it to Nothing, it still returns its previous value, or an
                ' empty string if it was never set.
                If Value IsNot Nothing Then
                    _smtpNamespace = Value
                End If
            End Set
        End Property

        Public Property SameAsSource() As Boolean
            Get
                Return _sameAsSource
            End Get
            Set(ByVal Value As Boolean)
                _sameAsSource = Value
            End Set
        End Property
        Public Property SourceAlias() As Boolean
            Get
                Return _SourceAlias
            End Get
            Set(ByVal Value As Boolean)
                _SourceAlias = Value
            End Set
        End Property
        Public Property UseTargetSamAccountName() As Boolean
            Get
                Return _useTargetSamAccountName
            End Get
            Set(ByVal Value As Boolean)
                _useTargetSamAccountName = Value
            End Set
        End Property
        Public Property GenerateNewGuid() As Boolean
            Get
                Return _generateNewGuid
            End Get
            Set(ByVal Value As Boolean)
                _generateNewGuid = Value
            End Set
        End Property
        Public Property AddTargetAddressAsSecondaryEmail() As Boolean
            Get
                Return _addTargetAddressAsSecondaryEmail
            End Get
            Set(ByVal Value As Boolean)
                _addTargetAddressAsSecondaryEmail = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Each restriction is a Boolean flag paired with a Double threshold. Nothing checks that a
    ''' threshold is set when its flag is on, or that the thresholds are in any order.
    ''' </summary>
    <Serializable()> _
    Public Class StorageLimit

        Private _UISetting As UISizeLimitOption
        Private _issueWarning As Boolean
        Private _issueWarningAtKB As Double
        Private _prohibitSend As Boolean
        Private _prohibitSendAtKB As Double
        Private _prohibitSendAndReceive As Boolean
        Private _prohibitSendAndReceiveAtKB As Double

        Public Sub New()

        End Sub
#Region "Properties"
        Public Property UISetting() As UISizeLimitOption
            Get
                Return _UISetting
            End Get
            Set(ByVal Value As UISizeLimitOption)
                _UISetting = Value
            End Set
        End Property

        Public Property IssueWarning() As Boolean
            Get
                Return _issueWarning
            End Get
            Set(ByVal Value As Boolean)
                _issueWarning = Value
            End Set
        End Property

        Public Property IssueWarningAtKB() As Double
            Get
                Return _issueWarningAtKB
            End Get
            Set(ByVal Value As Double)
                _issueWarningAtKB = Value
            End Set
        End Property

        Public Property ProhibitSend() As Boolean
            Get
                Return _prohibitSend
            End Get
            Set(ByVal Value As Boolean)
                _prohibitSend = Value
            End Set
        End Property

        Public Property ProhibitSendAtKB() As Double
            Get
                Return _prohibitSendAtKB
            End Get
            Set(ByVal Value As Double)
                _prohibitSendAtKB = Value
            End Set
        End Property

        Public Property ProhibitSendAndReceive() As Boolean
            Get
                Return _prohibitSendAndReceive
            End Get
            Set(ByVal Value As Boolean)
                _prohibitSendAndReceive = Value
            End Set
        End Property

        Public Property ProhibitSendAndReceiveAtKB() As Double
            Get
                Return _prohibitSendAndReceiveAtKB
            End Get
            Set(ByVal Value As Double)
                _prohibitSendAndReceiveAtKB = Value
            End Set
        End Property
#End Region
    End Class

    ''' <summary>
    ''' Both settings objects are created with the instance, so they are not Nothing unless a caller
    ''' assigns Nothing.
    ''' </summary>
    <Serializable()> _
    Public Class TargetProperties

        Private _activeDirectorySettings As New ActiveDirectoryProperties
        Private _exchangeSettings As New ExchangeSettings
        Public Sub New()
            MyBase.New() 'no settings
        End Sub
        ''' <summary>
        ''' Serializes this object, including both settings objects, to bytes with
        ''' HelperClass.Serialize and then turns the bytes into a string with
        ''' HelperClass.ByteArrayToString.
        ''' </summary>
        Public Function ToSerializedString() As String
            Dim asString As String
            Dim asByte() As Byte
            asByte = HelperClass.Serialize(Me)
            asString = HelperClass.ByteArrayToString(asByte)
            ToSerializedString = asString
        End Function
        ''' <summary>
        ''' Reverses ToSerializedString and returns a new deserialized instance. The instance it is
        ''' called on is not changed, so callers must use the return value.
        ''' </summary>
        Public Function FromSerializedString(ByVal serializedData As String) _
                                    As TargetProperties
            Dim asByteArr() As Byte
            asByteArr = HelperClass.ConvertToByteArray(serializedData)
            Return CType(HelperClass.DESerialize(asByteArr), _
                           TargetProperties)
        End Function
        Public Property ActiveDirectorySettings() As ActiveDirectoryProperties
            Get
                Return _activeDirectorySettings
            End Get
            Set(ByVal Value As ActiveDirectoryProperties)
                _activeDirectorySettings = Value
            End Set
        End Property

        Public Property ExchangeSettings() As ExchangeSettings
            Get
                Return _exchangeSettings
            End Get
            Set(ByVal Value As ExchangeSettings)
                _exchangeSettings = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds unified messaging options with no cross-checks; for example, nothing prevents both
    ''' DisableMigratedUsersForUM and EnableMigratedUsersForUM from being True.
    ''' </summary>
    <Serializable()> _
    Public Class UMOptions
        Private _disableMigratedUsersForUM As Boolean
        Private _enableMigratedUsersForUM As Boolean
        Private _assignMailboxExtensions As Boolean
        Private _usePhoneValueFromSourceBusinessField As Boolean
        Private _usePhoneValueFromTargetBusinessField As Boolean
        Private _baseNumbersForExtensions As Integer
        Private _logAssignedExtensions As Boolean
        Private _UMMailboxPolicy As String
        ''' <summary>
        ''' Because the class is marked Serializable, this helper policy object is serialized along
        ''' with the plain option fields.
        ''' </summary>
        Private _UMMailboxPolicyObject As EllerixADHelperClass.EllerixADHelper.ExUMmBxPolicy
        Private _GenerateMailboxExtensions As Boolean

        Public Sub New()

            MyBase.New()
        End Sub

#Region "Properties"
        Public Property UMMailboxPolicyObject() As EllerixADHelperClass.EllerixADHelper.ExUMmBxPolicy
            Get
                Return _UMMailboxPolicyObject
            End Get
            Set(ByVal Value As EllerixADHelperClass.EllerixADHelper.ExUMmBxPolicy)
                _UMMailboxPolicyObject = Value
            End Set
        End Property

        Public Property DisableMigratedUsersForUM() As Boolean
            Get
                Return _disableMigratedUsersForUM
            End Get
            Set(ByVal Value As Boolean)
                _disableMigratedUsersForUM = Value
            End Set
        End Property

        Public Property EnableMigratedUsersForUM() As Boolean
            Get
                Return _enableMigratedUsersForUM
            End Get
            Set(ByVal Value As Boolean)
                _enableMigratedUsersForUM = Value
            End Set
        End Property

        Public Property AssignMailboxExtensions() As Boolean
            Get
                Return _assignMailboxExtensions
            End Get
            Set(ByVal Value As Boolean)
                _assignMailboxExtensions = Value
            End Set
        End Property

        Public Property UsePhoneValueFromSourceBusinessField() As Boolean
            Get
                Return _usePhoneValueFromSourceBusinessField
            End Get
            Set(ByVal Value As Boolean)
                _usePhoneValueFromSourceBusinessField = Value
            End Set
        End Property

        'Option to generate mailbox extensions instead of assigning them
        Public Property GenerateMailboxExtensions() As Boolean
            Get
                Return _GenerateMailboxExtensions
            End Get
            Set(ByVal Value As Boolean)
                _GenerateMailboxExtensions = Value
            End Set
        End Property

        Public Property UsePhoneValueFromTargetBusinessField() As Boolean
            Get
                Return _usePhoneValueFromTargetBusinessField
            End Get
            Set(ByVal Value As Boolean)
                _usePhoneValueFromTargetBusinessField = Value
            End Set
        End Property

        ''' <summary>
        ''' An Integer with no range check, which starts at 0 until assigned.
        ''' </summary>
        Public Property BaseNumbersForExtensions() As Integer
            Get
                Return _baseNumbersForExtensions
            End Get
            Set(ByVal Value As Integer)
                _baseNumbersForExtensions = Value
            End Set
        End Property

        Public Property LogAssignedExtensions() As Boolean
            Get
                Return _logAssignedExtensions
            End Get
            Set(ByVal Value As Boolean)
                _logAssignedExtensions = Value
            End Set
        End Property

        Public Property UMMailboxPolicy() As String
            Get
                Return _UMMailboxPolicy
            End Get
            Set(ByVal Value As String)
                _UMMailboxPolicy = Value
            End Set
        End Property
#End Region
    End Class


End Namespace
