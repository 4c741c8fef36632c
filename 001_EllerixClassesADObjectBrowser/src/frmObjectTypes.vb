' Presents a dialog of check boxes, one per directory object type or search option, and turns the
' checked ones into an LDAP search filter. AvailableTypes picks which built-in rows exist,
' EnabledTypes picks which of them start checked, and CustomTypes adds rows with caller-supplied
' filters. Each of these setters, and each list change, runs UpdateList, which rebuilds the rows
' in panelMain and then resizes the form through SetSize. Each row keeps its filter fragment in
' Values.ExtraText, and rows whose text starts with "Option:" act as restrictions rather than
' types. After OK, callers read FilterString for the filter and ToString for a readable summary.
Imports System.Text
Imports ComponentFactory.Krypton.Toolkit
Public Class frmObjectTypes

    ''' <summary>
    ''' Default rows start on and custom rows start off. Neither setter rebuilds the rows, so a
    ''' change shows only at the next UpdateList, which runs when AvailableTypes or EnabledTypes is
    ''' set or CustomTypes is edited.
    ''' </summary>
    Private _useCustomTypes As Boolean, _useDefaultTypes As Boolean = True


    Public Property UseCustomTypes() As Boolean
        Get
            Return _useCustomTypes
        End Get
        Set(ByVal value As Boolean)
            _useCustomTypes = value
        End Set
    End Property

    Public Property UseDefaultTypes() As Boolean
        Get
            Return _useDefaultTypes
        End Get
        Set(ByVal value As Boolean)
            _useDefaultTypes = value
        End Set
    End Property

    ''' <summary>
    ''' One caller-defined row: Name becomes the check box text, Filter its filter fragment and
    ''' Enabled its initial checked state. The fields are public and changing them raises no event,
    ''' so an existing row keeps its old values until something else causes a rebuild. The row's
    ''' checked state is never copied back into Enabled.
    ''' </summary>
    Public Class CustomType
        Public Sub New(ByVal name As String, ByVal filter As String, ByVal enabled As Boolean)
            Me.Name = name
            Me.Filter = filter
            Me.Enabled = enabled
        End Sub
        Public Name As String
        Public Filter As String
        Public Enabled As Boolean
    End Class

    ''' <summary>
    ''' List wrapper that raises ListChanged after every mutation so the form can rebuild its rows;
    ''' reads pass straight through to innerList.
    ''' </summary>
    Private Class CustomTypeList
        Implements IList(Of CustomType)

        Public Event ListChanged()
        Private innerList As New List(Of CustomType)

        ''' <summary>
        ''' Each mutating member raises ListChanged only after innerList has changed, so the handler
        ''' rebuilds from the new contents.
        ''' </summary>
        Public Sub Add(ByVal item As CustomType) Implements ICollection(Of CustomType).Add
            innerList.Add(item)
            RaiseEvent ListChanged()
        End Sub

        Public Sub Clear() Implements System.Collections.Generic.ICollection(Of CustomType).Clear
            innerList.Clear()
            RaiseEvent ListChanged()
        End Sub

        Public Function Contains(ByVal item As CustomType) As Boolean Implements System.Collections.Generic.ICollection(Of CustomType).Contains
            Return innerList.Contains(item)
        End Function

        Public Sub CopyTo(ByVal array() As CustomType, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of CustomType).CopyTo
            innerList.CopyTo(array, arrayIndex)
        End Sub

        Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of CustomType).Count
            Get
                Return innerList.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of CustomType).IsReadOnly
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' ListChanged is raised even when the item was not found and nothing was removed, which
        ''' still causes a full rebuild.
        ''' </summary>
        Public Function Remove(ByVal item As CustomType) As Boolean Implements System.Collections.Generic.ICollection(Of CustomType).Remove
            Dim success As Boolean = innerList.Remove(item)
            RaiseEvent ListChanged()
            Return success
        End Function

        Private Function GetEnumerator1() As System.Collections.Generic.IEnumerator(Of CustomType) Implements System.Collections.Generic.IEnumerable(Of CustomType).GetEnumerator
            Return innerList.GetEnumerator()
        End Function

        Public Function IndexOf(ByVal item As CustomType) As Integer Implements System.Collections.Generic.IList(Of CustomType).IndexOf
            Return innerList.IndexOf(item)
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal item As CustomType) Implements System.Collections.Generic.IList(Of CustomType).Insert
            innerList.Insert(index, item)
            RaiseEvent ListChanged()
        End Sub

        Public Default Property Item(ByVal index As Integer) As CustomType Implements System.Collections.Generic.IList(Of CustomType).Item
            Get
                Return innerList(index)
            End Get
            Set(ByVal value As CustomType)
                ' Replacing an entry by index counts as a change and rebuilds the rows too.
                innerList(index) = value
                RaiseEvent ListChanged()
            End Set
        End Property

        Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.Generic.IList(Of CustomType).RemoveAt
            innerList.RemoveAt(index)
            RaiseEvent ListChanged()
        End Sub

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return innerList.GetEnumerator
        End Function
    End Class

    ''' <summary>
    ''' WithEvents lets _customTypes_ListChanged handle every mutation. Callers reach the list only
    ''' through CustomTypes, so each Add, Insert, Remove or Clear they make rebuilds the panel.
    ''' </summary>
    Dim WithEvents _customTypes As New CustomTypeList
    Public ReadOnly Property CustomTypes() As IList(Of CustomType)
        Get
            Return _customTypes
        End Get
    End Property
    ''' <summary>
    ''' Values up to 512 name object types, which FilterString ORs together. Values from &amp;H10000
    ''' up name the "Option:" rows, which restrict those types instead. Combine values with Or.
    ''' AllTypes is zero, so it cannot be tested with And; UpdateList treats it as leaving the
    ''' current rows alone.
    ''' </summary>
    <Flags()> _
    Public Enum DefaultType
        AllTypes = 0
        Users = 1
        Groups = 2
        Contacts = 4
        MailUsers = 8
        MailboxUsers = 16
        Computers = 32
        Servers = 64
        MailboxesEx55 = 128
        CustomRecipientsEx55 = 256
        DistributionListEx55 = 512
        ALT_HiddenFromExchangeAddrBooks55 = &H10000
        ALT_UnHiddenFromExchangeAddrBooks55 = &H20000
        ALT_HiddenFromExchangeAddrBooks = &H40000
        ALT_UnHiddenFromExchangeAddrBooks = &H80000
        ALT_DisabledUsers = &H100000
        ALT_EnabledUsers = &H200000
    End Enum
    ''' <summary>
    ''' Stays AllTypes (zero) until AvailableTypes is set.
    ''' </summary>
    Private _defaultTypes As DefaultType

    ''' <summary>
    ''' Setting this rebuilds the rows at once. The checked state of each row comes from whatever
    ''' EnabledTypes holds at that moment.
    ''' </summary>
    Public Property AvailableTypes() As DefaultType
        Get
            Return _defaultTypes
        End Get
        Set(ByVal value As DefaultType)
            _defaultTypes = value
            UpdateList()
        End Set
    End Property

    Private _enabledTypes As DefaultType
    ''' <summary>
    ''' Only flags also present in AvailableTypes have a row to check; other set flags are ignored.
    ''' Both setters rebuild, so the final rows reflect both values whichever one is set first.
    ''' </summary>
    Public Property EnabledTypes() As DefaultType
        Get
            Return _enabledTypes
        End Get
        Set(ByVal value As DefaultType)
            _enabledTypes = value
            UpdateList()
        End Set
    End Property
    ''' <summary>
    ''' Checked type rows are ORed, and option rows plus additionalFilter are ANDed with that OR
    ''' group. The custom filter is added as a separate OR branch. Example with Groups and one
    ''' option "(x)" checked: the builder holds "(|(objectClass=Group)", the insert gives
    ''' "(|(&amp;(|(objectClass=Group)", and the appends end at
    ''' "(|(&amp;(|(objectClass=Group))(x)))".
    ''' </summary>
    Public ReadOnly Property FilterString(Optional ByVal additionalFilter As String = "") As String
        Get
            Dim sOptionFilter As New StringBuilder
            ' Build the filter
            Dim filter As New StringBuilder("(|")
            ' Every control in panelMain is cast to KryptonCheckBox here, so the panel must hold
            ' only such rows.
            For Each sel As KryptonCheckBox In panelMain.Controls
                If sel.Checked = True Then
                    If sel.Text.StartsWith("Option:") = True Then
                        sOptionFilter.Append(sel.Values.ExtraText)
                    Else
                        filter.Append(sel.Values.ExtraText)
                    End If
                End If
            Next
            If Not String.IsNullOrEmpty(additionalFilter) Then
                ' A missing parenthesis is added on either side, so "cn=a*" becomes "(cn=a*)". The
                ' result joins the option fragments and is therefore ANDed like them.
                If Not additionalFilter.StartsWith("(") Then
                    additionalFilter = "(" & additionalFilter
                End If
                If Not additionalFilter.EndsWith(")") Then
                    additionalFilter &= ")"
                End If
                sOptionFilter.Append(additionalFilter)
            End If
            If sOptionFilter.Length > 0 Then
                ' Index 2 is just after the opening "(|". The type fragments end up in a nested
                ' OR, which the next line closes and ANDs with the options.
                filter = filter.Insert(2, "(&(|")
                filter.Append(")").Append(sOptionFilter.ToString).Append(")")
            End If
            ' Custom type?
            If chkCustom.Checked = True AndAlso txtCustomFilter.TextLength <> 0 Then
                ' The custom filter sits outside the AND, so options do not restrict it. It is
                ' read whenever chkCustom is checked, whether or not the custom group is shown.
                filter.Append("(" & txtCustomFilter.Text & ")")
            End If
            filter.Append(")")
            ' Length 3 means only "(|)" was built: no type, option, additional or custom filter.
            ' Every object is then matched instead. With an option checked but no type, the length
            ' is larger and the nested form is returned.
            If filter.Length = 3 Then
                Return "(objectclass=*)"
            Else
                Return filter.ToString
            End If
        End Get
    End Property
    ''' <summary>
    ''' Decides whether the custom filter group is shown and whether its height is reserved; the
    ''' setter resizes the form at once.
    ''' </summary>
    Private _allowCustomType As Boolean
    Public Property AllowCustomType() As Boolean
        Get
            Return _allowCustomType
        End Get
        Set(ByVal value As Boolean)
            _allowCustomType = value
            SetSize()
        End Set
    End Property
    ''' <summary>
    ''' Lists the checked rows in panel order, for example "Users, Groups, Custom". Cutting two
    ''' characters drops the trailing ", ", and an empty selection gives an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim reVal As New Text.StringBuilder
        For Each box As KryptonCheckBox In panelMain.Controls
            If box.Checked = True Then
                reVal.Append(box.Text).Append(", ")
            End If
        Next
        If chkCustom.Checked = True AndAlso txtCustomFilter.TextLength <> 0 Then
            reVal.Append("Custom, ")
        End If
        If reVal.Length > 2 Then
            reVal.Length -= 2
        End If
        Return reVal.ToString
    End Function

    ''' <summary>
    ''' Height is the sum of the check box rows, plus 70 for the rest of the form, plus 51 when the
    ''' custom group is allowed. Three 20-pixel rows with the group allowed give 60 + 70 + 51 = 181.
    ''' </summary>
    Private Sub SetSize()
        Dim iSize As Integer = 0
        For Each cntrl As Control In panelMain.Controls
            If TypeOf cntrl Is KryptonCheckBox Then
                iSize += cntrl.Height
            End If
        Next
        Me.Height = iSize + 70 + If(Me.AllowCustomType, 51, 0)
    End Sub
    ''' <summary>
    ''' Rebuilds panelMain from the current settings and resizes the form. With UseDefaultTypes off,
    ''' every row is removed. With AvailableTypes at zero, the existing rows are kept as they are.
    ''' Otherwise the rows are removed and one is created for each available flag, checked when
    ''' EnabledTypes has the same flag. Custom rows are then replaced in every case.
    ''' </summary>
    Private Sub UpdateList()
        If Me.UseDefaultTypes = False Then
            Do While panelMain.Controls.Count <> 0
                Dim cntrl As Control = panelMain.Controls(0)
                ' Clearing Parent takes the control out of panelMain.Controls, so Count drops and
                ' the loop ends.
                cntrl.Parent = Nothing
                cntrl.Dispose()
            Loop
        ElseIf _defaultTypes <> DefaultType.AllTypes Then
            Do While panelMain.Controls.Count <> 0
                Dim cntrl As Control = panelMain.Controls(0)
                cntrl.Parent = Nothing
                cntrl.Dispose()
            Loop
            ' Every block below follows one pattern: Text is what the user sees, ExtraText holds
            ' the fragment FilterString reads, and Checked is set only after the row is in the
            ' panel.
            If (_defaultTypes And DefaultType.Users) = DefaultType.Users Then
                Dim sel As New KryptonCheckBox() With {.Text = "Users", .Visible = True}
                sel.Values.ExtraText = "(&(objectClass=User)(!objectclass=computer))"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                Me.panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.Users) = DefaultType.Users)
            End If

            If (_defaultTypes And DefaultType.ALT_HiddenFromExchangeAddrBooks55) = DefaultType.ALT_HiddenFromExchangeAddrBooks55 Then
                ' Text starting with "Option:" marks the row as a restriction for FilterString and
                ' btnOK_Click. The Exchange 5.5 hide options and the later ones share labels but
                ' test different attributes.
                Dim sel As New KryptonCheckBox() With {.Text = "Option: Hide from Address Books = TRUE", .Visible = True}
                sel.Values.ExtraText = "(Hide-From-Address-Book=TRUE)"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.ALT_HiddenFromExchangeAddrBooks55) = DefaultType.ALT_HiddenFromExchangeAddrBooks55)
            End If

            If (_defaultTypes And DefaultType.ALT_UnHiddenFromExchangeAddrBooks55) = DefaultType.ALT_UnHiddenFromExchangeAddrBooks55 Then
                Dim sel As New KryptonCheckBox() With {.Text = "Option: Hide from Address Books = FALSE", .Visible = True}
                sel.Values.ExtraText = "(!Hide-From-Address-Book=TRUE)"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.ALT_UnHiddenFromExchangeAddrBooks55) = DefaultType.ALT_UnHiddenFromExchangeAddrBooks55)
            End If

            If (_defaultTypes And DefaultType.ALT_HiddenFromExchangeAddrBooks) = DefaultType.ALT_HiddenFromExchangeAddrBooks Then
                Dim sel As New KryptonCheckBox() With {.Text = "Option: Hide from Address Books = TRUE", .Visible = True}
                sel.Values.ExtraText = "(msExchHideFromAddressLists=TRUE)"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.ALT_HiddenFromExchangeAddrBooks) = DefaultType.ALT_HiddenFromExchangeAddrBooks)
            End If

            If (_defaultTypes And DefaultType.ALT_UnHiddenFromExchangeAddrBooks) = DefaultType.ALT_UnHiddenFromExchangeAddrBooks Then
                Dim sel As New KryptonCheckBox() With {.Text = "Option: Hide from Address Books = FALSE", .Visible = True}
                sel.Values.ExtraText = "(!msExchHideFromAddressLists=TRUE)"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.ALT_UnHiddenFromExchangeAddrBooks) = DefaultType.ALT_UnHiddenFromExchangeAddrBooks)
            End If

            If (_defaultTypes And DefaultType.ALT_EnabledUsers) = DefaultType.ALT_EnabledUsers Then
                Dim sel As New KryptonCheckBox() With {.Text = "Option: User account is enabled", .Visible = True}
                ' The OID is the LDAP bitwise-AND matching rule. This row matches entries without
                ' the 2 bit of userAccountControl, and the disabled row below matches entries with
                ' it.
                sel.Values.ExtraText = "(!userAccountControl:1.2.840.113556.1.4.803:=2)"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.ALT_EnabledUsers) = DefaultType.ALT_EnabledUsers)
            End If
            If (_defaultTypes And DefaultType.ALT_DisabledUsers) = DefaultType.ALT_DisabledUsers Then
                Dim sel As New KryptonCheckBox() With {.Text = "Option: User account is disabled", .Visible = True}
                sel.Values.ExtraText = "(userAccountControl:1.2.840.113556.1.4.803:=2)"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.ALT_DisabledUsers) = DefaultType.ALT_DisabledUsers)
            End If

            If (_defaultTypes And DefaultType.MailboxesEx55) = DefaultType.MailboxesEx55 Then
                Dim sel As New KryptonCheckBox() With {.Text = "Exchange 5.5 Mailboxes", .Visible = True}
                sel.Values.ExtraText = "(&(objectclass=organizationalPerson)(!Is-Deleted=TRUE))"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.MailboxesEx55) = DefaultType.MailboxesEx55)
            End If
            If (_defaultTypes And DefaultType.DistributionListEx55) = DefaultType.DistributionListEx55 Then
                Dim sel As New KryptonCheckBox() With {.Text = "Exchange 5.5 Distribution Lists", .Visible = True}
                sel.Values.ExtraText = "(&(objectclass=groupOfNames)(!Is-Deleted=TRUE))"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.DistributionListEx55) = DefaultType.DistributionListEx55)
            End If
            If (_defaultTypes And DefaultType.CustomRecipientsEx55) = DefaultType.CustomRecipientsEx55 Then
                Dim sel As New KryptonCheckBox() With {.Text = "Exchange 5.5 Custom Recips", .Visible = True}
                sel.Values.ExtraText = "(&(objectclass=Remote-Address)(!Is-Deleted=TRUE))"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.CustomRecipientsEx55) = DefaultType.CustomRecipientsEx55)
            End If
            If (_defaultTypes And DefaultType.Contacts) = DefaultType.Contacts Then
                Dim sel As New KryptonCheckBox() With {.Text = "Contacts", .Visible = True}
                sel.Values.ExtraText = "(&(objectClass=Contact)(legacyExchangeDN=*)(mailNickName=*)(targetaddress=*))"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.Contacts) = DefaultType.Contacts)
            End If
            If (_defaultTypes And DefaultType.Groups) = DefaultType.Groups Then
                Dim sel As New KryptonCheckBox() With {.Text = "Groups", .Visible = True}
                sel.Values.ExtraText = "(objectClass=Group)"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.Groups) = DefaultType.Groups)
            End If
            If (_defaultTypes And DefaultType.MailUsers) = DefaultType.MailUsers Then
                Dim sel As New KryptonCheckBox() With {.Text = "Mail Users", .Visible = True}
                sel.Values.ExtraText = "(&(objectClass=User)(legacyExchangeDN=*)(mailNickName=*))"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.MailUsers) = DefaultType.MailUsers)
            End If
            If (_defaultTypes And DefaultType.MailboxUsers) = DefaultType.MailboxUsers Then
                Dim sel As New KryptonCheckBox() With {.Text = "Mailbox Users", .Visible = True}
                sel.Values.ExtraText = "(&(objectClass=User)(msexchhomeservername=*)(mailNickName=*)(!cn=SystemMailbox*))"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.MailboxUsers) = DefaultType.MailboxUsers)
            End If
            If (_defaultTypes And DefaultType.Computers) = DefaultType.Computers Then
                Dim sel As New KryptonCheckBox() With {.Text = "Computers", .Visible = True}
                sel.Values.ExtraText = "(objectClass=Computer)"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.Computers) = DefaultType.Computers)
            End If
            If (_defaultTypes And DefaultType.Servers) = DefaultType.Servers Then
                Dim sel As New KryptonCheckBox() With {.Text = "Servers", .Visible = True}
                sel.Values.ExtraText = "(objectClass=Server)"
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                sel.Checked = ((_enabledTypes And DefaultType.Servers) = DefaultType.Servers)
            End If
        End If
        ' Rows built from custom types by an earlier rebuild are removed before adding them again.
        For i As Integer = panelMain.Controls.Count - 1 To 0 Step -1
            ' Walking from the last index down keeps the remaining indices valid while rows are
            ' detached.
            Dim oldCntrl As Control = panelMain.Controls(i)
            ' Only custom rows carry a CustomType in Tag; built-in rows leave Tag unset.
            If TypeOf oldCntrl.Tag Is CustomType Then
                oldCntrl.Parent = Nothing
                oldCntrl.Dispose()
            End If
        Next
        If Me.UseCustomTypes = True AndAlso _customTypes.Count <> 0 Then
            For Each custom As CustomType In _customTypes
                ' The Tag links the row to its CustomType so the next rebuild can find and remove
                ' it.
                Dim sel As New KryptonCheckBox() With {.Text = custom.Name, .Tag = custom}
                sel.Values.ExtraText = custom.Filter
                sel.StateCommon.LongText.Color1 = Color.Gray
                sel.StateCommon.LongText.Font = New Font("Arial", 7)
                sel.Dock = DockStyle.Top
                panelMain.Controls.Add(sel)
                ' Custom rows come after the built-in ones and take their initial checked state
                ' from Enabled.
                sel.Checked = custom.Enabled
            Next
        End If
        ' Resizing runs last, once the row count is final.
        SetSize()
    End Sub

    ''' <summary>
    ''' Every mutation of the custom list rebuilds all rows, so adding entries one at a time
    ''' rebuilds once per entry.
    ''' </summary>
    Private Sub _customTypes_ListChanged() Handles _customTypes.ListChanged
        UpdateList()
    End Sub

    Private Sub chkCustom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCustom.CheckedChanged
        ' The text box is editable only while the custom option is checked.
        txtCustomFilter.Enabled = chkCustom.Checked
    End Sub

    ''' <summary>
    ''' At construction AvailableTypes is zero, so UpdateList keeps the designer's rows and only
    ''' sizes the form. Setting AllowCustomType afterwards resizes again without the custom group's
    ''' 51 pixels.
    ''' </summary>
    Public Sub New()

        InitializeComponent()
        UpdateList()
        AllowCustomType = False
    End Sub


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' OK is refused in two cases: the custom option is allowed and checked but its filter is
        ' empty, or no checked row lacks the "Option:" prefix. A custom filter alone does not pass
        ' the second check.
        If AllowCustomType = True AndAlso chkCustom.Checked = True AndAlso txtCustomFilter.TextLength = 0 Then
            KryptonMessageBox.Show("No filter was supplied for the custom type", "Filter Empty", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            For Each entry As KryptonCheckBox In panelMain.Controls
                If entry.Checked AndAlso entry.Text.StartsWith("Option:") = False Then
                    ' The first checked type row is enough; the form hides with DialogResult OK
                    ' and the search stops.
                    Me.Hide()
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Exit Sub
                End If
            Next
            KryptonMessageBox.Show("At least one non-option type must be selected.", "No type selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The result is set before hiding, so the caller can tell a cancel from an accepted
        ' selection.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub


    Private Sub frmObjectTypes_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Shown is raised only the first time the form is displayed, so the group's visibility
        ' follows AllowCustomType as it was then.
        grpCustom.Visible = _allowCustomType
    End Sub

End Class
