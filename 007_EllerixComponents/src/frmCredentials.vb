' Shows a dialog that lists stored server credentials and lets the user add, edit, remove or pick
' one. ReloadCredentials loads the collection into the shared creds field and builds one list row
' per entry, keeping the entry object in the row's Tag so later edits and removals can reach it.
' Each add, edit or remove writes the change back through creds.Save. The list's selection decides
' which buttons are enabled, and the Selected properties read the first selected row, so they need
' at least one selected row.
Imports ComponentFactory.Krypton.Toolkit
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinListView
Imports System.Drawing
Public Class frmCredentials
#Region "Methods"

    ''' <summary>
    ''' Holds the collection from clsCredentials.Load, which every handler shares, so all changes
    ''' are saved through this one instance.
    ''' </summary>
    Dim creds As clsCredentials

    Sub New()
        InitializeComponent()
        grpMain.ValuesSecondary.Description = ""
        grpMain.ValuesSecondary.Heading = ""
        ReloadCredentials()
    End Sub

    Sub ReloadCredentials()
        lvCredentials.Items.Clear()
        creds = clsCredentials.Load()

        For Each c In creds
            ' Each row key is a fresh GUID string, so keys never collide even when two entries
            ' share a server. The server goes in the row's Value instead.
            Dim itm = lvCredentials.Items.Add(Guid.NewGuid.ToString)
            itm.Value = c.Server
            itm.SubItems("username").Value = c.Username
            itm.SubItems("password").Tag = c.Password 'Not exposed to the user within this form anyway, so keep as tag instead
            ' The password column shows only a flag: True when a password is stored, False when it
            ' is null or empty.
            itm.SubItems("password").Value = Not String.IsNullOrEmpty(c.Password)
            itm.SubItems("created").Value = c.DateCreated
            itm.Tag = c
        Next
    End Sub

    Protected Overrides Sub OnShown(e As System.EventArgs)
        ' Reloads on every show, so the list picks up changes saved since construction, which
        ' already loaded it once.
        ReloadCredentials()
        MyBase.OnShown(e)
    End Sub

    Private Sub btnNew_Click(sender As System.Object, e As System.EventArgs) Handles btnNew.Click
        Dim f As New frmNewCreds
        f.ShowSaveAndUse = False
        If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim itm = lvCredentials.Items.Add(Guid.NewGuid.ToString)
            ' The entry is added to creds before Save so it is written with the rest. The row
            ' below follows the same layout as ReloadCredentials.
            Dim c = creds.AddCredential(f.Username, f.Password, f.Server)
            itm.Tag = c
            itm.Value = c.Server
            itm.SubItems("username").Value = c.Username
            itm.SubItems("password").Tag = c.Password 'Not exposed to the user within this form anyway, so keep as tag instead
            itm.SubItems("password").Value = Not String.IsNullOrEmpty(c.Password)
            itm.SubItems("created").Value = c.DateCreated
            creds.Save()
        End If
        f = Nothing
    End Sub

    Private Sub lvCredentials_ItemDoubleClick(sender As Object, e As Infragistics.Win.UltraWinListView.ItemDoubleClickEventArgs) Handles lvCredentials.ItemDoubleClick
        ' A double-click acts like pressing Select, which sets the OK result.
        btnSelect.PerformClick()
    End Sub

    Private Sub lvCredentials_ItemSelectionChanged(sender As System.Object, e As Infragistics.Win.UltraWinListView.ItemSelectionChangedEventArgs) Handles lvCredentials.ItemSelectionChanged
        ' Edit, Remove and Select all read SelectedItems(0), so they are enabled only while a row
        ' is selected.
        If e.SelectedItems.Count = 0 Then
            btnRemove.Enabled = ButtonEnabled.[False]
            btnEdit.Enabled = ButtonEnabled.[False]
            btnSelect.Enabled = ButtonEnabled.[False]
        Else
            btnEdit.Enabled = ButtonEnabled.[True]
            btnRemove.Enabled = ButtonEnabled.[True]
            btnSelect.Enabled = ButtonEnabled.[True]
        End If
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnSelect_Click(sender As System.Object, e As System.EventArgs) Handles btnSelect.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Public ReadOnly Property SelectedUsername() As String
        Get
            Return Me.lvCredentials.SelectedItems(0).SubItems("username").Value
        End Get
    End Property

    Public ReadOnly Property SelectedPassword() As String
        Get
            Return Me.lvCredentials.SelectedItems(0).SubItems("password").Tag
        End Get
    End Property

    Public ReadOnly Property SelectedServer() As String
        Get
            Return lvCredentials.SelectedItems(0).Value
        End Get
    End Property

    Private Sub btnRemove_Click(sender As System.Object, e As System.EventArgs) Handles btnRemove.Click
        ' Removes the entry held in the row's Tag and saves before the row itself is removed,
        ' because the selection read here would be gone afterwards.
        creds.Remove(Me.lvCredentials.SelectedItems(0).Tag)
        creds.Save()

        Me.lvCredentials.Items.Remove(Me.lvCredentials.SelectedItems(0))
    End Sub

    Private Sub btnEdit_Click(sender As System.Object, e As System.EventArgs) Handles btnEdit.Click
        Dim f As New frmNewCreds
        f.Text = "Edit Credential"
        f.ConnectionEditor1.Username = Me.lvCredentials.SelectedItems(0).SubItems("username").Value
        f.ConnectionEditor1.Password = Me.lvCredentials.SelectedItems(0).SubItems("password").Tag
        f.ConnectionEditor1.Server = Me.lvCredentials.SelectedItems(0).Value
        If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me.lvCredentials.SelectedItems(0).SubItems("username").Value = f.Username
            Me.lvCredentials.SelectedItems(0).SubItems("password").Tag = f.Password
            Me.lvCredentials.SelectedItems(0).SubItems("password").Value = Not String.IsNullOrEmpty(f.Password)
            Me.lvCredentials.SelectedItems(0).Value = f.Server

            ' The Tag holds the same entry object that creds contains, so changing its fields
            ' changes the collection, and Save persists it. DateCreated is reset to the edit time.
            Dim cred = CType(Me.lvCredentials.SelectedItems(0).Tag, Connection)
            cred.Server = f.Server
            cred.Username = f.Username
            cred.Password = f.Password
            cred.DateCreated = Now

            creds.Save()
        End If
        f = Nothing
    End Sub

    Private Sub lvCredentials_ItemActivated(sender As Object, e As Infragistics.Win.UltraWinListView.ItemActivatedEventArgs) Handles lvCredentials.ItemActivated

    End Sub

#End Region

#Region "Events"

    Private Sub frmCredentials_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Once the form loads, sets both group captions to a single space.
        grpMain.ValuesSecondary.Description = " "
        grpMain.ValuesSecondary.Heading = " "
    End Sub

#End Region

End Class
