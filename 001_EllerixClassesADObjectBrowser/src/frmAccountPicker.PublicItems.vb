' Drives the account-picker dialog. Callers configure it through a ClassItems object, the user
' then browses the directory tree and grid, and the chosen grid rows are turned back into
' directory entries. SelectedEntries matches the Guid stored in each selected row's Tag against
' the results of the form's search object and collects their ADS paths. SelectedEntryCollection
' keeps only those path strings and builds a new DirectoryEntry, with the current credentials and
' binding flags, each time one is read. The handlers here share the form's _contentsLoading and
' _cancelSubcontainerLoad flags, the _creds and _types fields, and the _loadedObjectTypes cache
' with LoadContents. ShowDialog must not be called until a root has been set.
Imports System.ComponentModel
Imports System.DirectoryServices
Imports Infragistics.Win.UltraWinTree
Imports Ellerix.Classes.ADObjectBrowser.frmAccountPicker
Imports Ellerix.Components
Imports Ellerix.Controls
Imports System.Text.RegularExpressions
Imports Ellerix.Migration.Staging
Imports ComponentFactory.Krypton.Toolkit

Partial Public Class frmAccountPicker
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

#Region "Fields"

#End Region

    ''' <summary>
    ''' Replaces the grid contents with objects read from a text file that the user chooses. If the
    ''' file dialog is cancelled, the existing rows stay, but the status count is still refreshed
    ''' and the progress bar hidden. OK is left disabled until btnOK_MouseEnter sees a selected row.
    ''' </summary>
    Private Sub btnLoadFromFile_Click(sender As Object, e As EventArgs) Handles btnLoadFromFile.Click
        'Get the path to the file
        Using file As New OpenFileDialog
            file.CheckFileExists = True
            file.Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
            file.FilterIndex = 0
            file.Multiselect = False
            file.Title = "Select a text file to use"
            file.AutoUpgradeEnabled = True
            If file.ShowDialog = DialogResult.OK Then
                ' Rows and the loaded-type cache are cleared before reading, so the file replaces
                ' the current view instead of adding to it.
                dsMain.Rows.Clear()
                _loadedObjectTypes.Clear()
                progressImport.Value = 0
                progressImport.Show()
                Using input As System.IO.StreamReader = IO.File.OpenText(file.FileName)
                    LoadFromStream(input, TriState.UseDefault)
                End Using
            End If
        End Using

        statMain.Text = "Total objects: " & dsMain.Rows.Count
        progressImport.Hide()
        btnOK.Enabled = False
    End Sub

    ''' <summary>
    ''' The grid is reloaded because changing how groups are treated changes which objects count as
    ''' children of the current location.
    ''' </summary>
    Private Sub chkGroupsAsContainers_CheckedChanged(sender As Object, e As EventArgs) Handles chkGroupsAsContainers.CheckedChanged
        'Update the ADTree
        Me.AdTree.TreatGroupsAsContainers = Me.chkGroupsAsContainers.Checked
        'Update the grid (by re-loading current location)
        LoadContents(False, "", "", TriState.UseDefault)
    End Sub

    ''' <summary>
    ''' Assigning Credentials runs the ClassItems setter, which rebinds the root with the new user
    ''' and reloads the grid. Cancelling the dialog leaves the current credentials unchanged.
    ''' </summary>
    Private Sub btnConnectAs_Click(sender As Object, e As EventArgs) Handles btnConnectAs.Click
        Dim dlg As New frmConnectAs
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            'Create a new DirectoryEntry with the specified credentials
            Me._theseClassItems.Credentials = New Net.NetworkCredential(dlg.Username, dlg.Password)
        End If
        dlg.Close()
        dlg.Dispose()
        dlg = Nothing
    End Sub

    ''' <summary>
    ''' A snapshot of one search result: its distinguished name, a copy of its properties, and the
    ''' root entry used to rebuild a live DirectoryEntry on demand.
    ''' </summary>
    Public Class SelectedItem

        Public distinguishedName As String
        Public ItemProperties As New Properties
        Private _root As DirectoryEntry

        Friend Sub New(ByVal dn As String, ByVal props As ResultPropertyCollection, ByVal rootEntry As DirectoryEntry)
            Me.distinguishedName = dn

            Me._root = rootEntry

            'The AD properties are copied into our collection
            For Each pr As String In props.PropertyNames
                ' Keys are lowercased, so callers must look up lowercase names. Two property names
                ' that differ only in case would make Dictionary.Add throw.
                Me.ItemProperties.Add1(pr.ToLower, props(pr))
            Next
        End Sub

        ''' <summary>
        ''' A dictionary wrapper over _data. Most interface members are Private, so callers reach
        ''' them only through an IDictionary cast. Inside this assembly, entries are added through
        ''' Add1.
        ''' </summary>
        Public Class Properties
            Implements IDictionary(Of String, Object)

            Private _data As New Dictionary(Of String, Object)

            Private Sub Add(ByVal item As KeyValuePair(Of String, Object)) Implements ICollection(Of KeyValuePair(Of String, Object)).Add
                Me._data.Add(item.Key, item.Value)
            End Sub

            Private Sub Clear() Implements ICollection(Of KeyValuePair(Of String, Object)).Clear
                Me._data.Clear()
            End Sub

            Private Function Contains(ByVal item As KeyValuePair(Of String, Object)) As Boolean Implements ICollection(Of KeyValuePair(Of String, Object)).Contains
                ' Only the key is compared; the pair's value is ignored.
                Return Me._data.ContainsKey(item.Key)
            End Function

            Private Sub CopyTo(ByVal array() As KeyValuePair(Of String, Object), ByVal arrayIndex As Integer) Implements ICollection(Of KeyValuePair(Of String, Object)).CopyTo

            End Sub

            Public ReadOnly Property Count As Integer Implements ICollection(Of KeyValuePair(Of String, Object)).Count
                Get
                    Return Me._data.Count
                End Get
            End Property

            Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of KeyValuePair(Of String, Object)).IsReadOnly
                Get
                    Return True
                End Get
            End Property

            Private Function Remove(ByVal item As KeyValuePair(Of String, Object)) As Boolean Implements ICollection(Of KeyValuePair(Of String, Object)).Remove
                Return Me._data.Remove(item.Key)
            End Function

            Friend Sub Add1(ByVal key As String, ByVal value As Object)
                Me._data.Add(key, value)
            End Sub

            Private Sub Add0(ByVal key As String, ByVal value As Object) Implements IDictionary(Of String, Object).Add
                Add1(key, value)
            End Sub

            Public Function ContainsKey(ByVal key As String) As Boolean Implements IDictionary(Of String, Object).ContainsKey
                Return Me._data.ContainsKey(key)
            End Function

            Public Property Item(ByVal key As String) As Object Implements IDictionary(Of String, Object).Item
                Get
                    Return Me._data(key)
                End Get
                Set(ByVal value As Object)
                    Me._data(key) = value
                End Set
            End Property

            Public ReadOnly Property Keys As System.Collections.Generic.ICollection(Of String) Implements IDictionary(Of String, Object).Keys
                Get
                    Return Me._data.Keys
                End Get
            End Property

            Private Function Remove(ByVal key As String) As Boolean Implements IDictionary(Of String, Object).Remove
                Me._data.Remove(key)
            End Function

            Public Function TryGetValue(ByVal key As String, ByRef value As Object) As Boolean Implements IDictionary(Of String, Object).TryGetValue
                Return Me._data.TryGetValue(key, value)
            End Function

            Public ReadOnly Property Values As System.Collections.Generic.ICollection(Of Object) Implements IDictionary(Of String, Object).Values
                Get
                    Return Me._data.Values
                End Get
            End Property

            Private Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of System.Collections.Generic.KeyValuePair(Of String, Object)) Implements System.Collections.Generic.IEnumerable(Of System.Collections.Generic.KeyValuePair(Of String, Object)).GetEnumerator
                ' The cast succeeds because Dictionary's struct enumerator implements
                ' IEnumerator(Of KeyValuePair). It is boxed on the way out.
                Return DirectCast(Me._data.GetEnumerator, IEnumerator(Of KeyValuePair(Of String, Object)))
            End Function

            Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
                Return Me._data.GetEnumerator
            End Function

        End Class

        ''' <summary>
        ''' A new entry is built on every read from the stored root and DN. Nothing is cached
        ''' between reads.
        ''' </summary>
        Public ReadOnly Property Entry As System.DirectoryServices.DirectoryEntry
            Get
                'Return the DirectoryEntry
                Return CloneDirEntry(Me._root, Me.distinguishedName)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Holds ADS path strings only and creates a DirectoryEntry each time an item is indexed or
    ''' enumerated. Inside this assembly the list grows only through the Friend Add. The interface's
    ''' Add, Insert, Remove, Clear and item setter leave the list unchanged.
    ''' </summary>
    Public Class SelectedEntryCollection
        Implements IList(Of DirectoryEntry)

        Private _creds As System.Net.NetworkCredential
        Private _paths As List(Of String)

        Public Sub New(ByVal Creds As System.Net.NetworkCredential)
            Me._creds = Creds

            Me._paths = New List(Of String)
        End Sub


        Friend Sub Add(ByVal ADSPath As String)
            Me._paths.Add(ADSPath)
        End Sub

        Private Sub Add0(ByVal item As System.DirectoryServices.DirectoryEntry) Implements System.Collections.Generic.ICollection(Of System.DirectoryServices.DirectoryEntry).Add
            'Do nothing
        End Sub

        Friend Sub Clear()
            'Do nothing
        End Sub

        Private Sub Clear0() Implements System.Collections.Generic.ICollection(Of System.DirectoryServices.DirectoryEntry).Clear
            Clear()
        End Sub

        Private Function Contains(ByVal item As System.DirectoryServices.DirectoryEntry) As Boolean Implements System.Collections.Generic.ICollection(Of System.DirectoryServices.DirectoryEntry).Contains
            'Never contains
            Return False
        End Function

        Private Sub CopyTo(ByVal array() As System.DirectoryServices.DirectoryEntry, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of System.DirectoryServices.DirectoryEntry).CopyTo
            'Do nothing
        End Sub

        Public ReadOnly Property Count As Integer Implements System.Collections.Generic.ICollection(Of System.DirectoryServices.DirectoryEntry).Count
            Get
                Return Me._paths.Count
            End Get
        End Property

        Private ReadOnly Property IsReadOnly As Boolean Implements System.Collections.Generic.ICollection(Of System.DirectoryServices.DirectoryEntry).IsReadOnly
            Get
                'Nothing in this collection is writable by a collection member.
                Return True
            End Get
        End Property

        Private Function Remove(ByVal item As System.DirectoryServices.DirectoryEntry) As Boolean Implements System.Collections.Generic.ICollection(Of System.DirectoryServices.DirectoryEntry).Remove
            Return False
        End Function

        Private Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of System.DirectoryServices.DirectoryEntry) Implements System.Collections.Generic.IEnumerable(Of System.DirectoryServices.DirectoryEntry).GetEnumerator
            ' The enumerator is given the same list reference, not a copy, so later Add calls show
            ' up in enumerators created earlier.
            Return New SelectedEntryEnumerator(Me._paths, Me._creds)
        End Function

        Public Function IndexOf(ByVal item As System.DirectoryServices.DirectoryEntry) As Integer Implements System.Collections.Generic.IList(Of System.DirectoryServices.DirectoryEntry).IndexOf
            ' The match is an exact string comparison on Path, so an entry whose path differs only
            ' in case or form is not found.
            Return Me._paths.IndexOf(item.Path)
        End Function

        Friend Sub Insert(ByVal index As Integer, ByVal item As System.DirectoryServices.DirectoryEntry)
            'Do nothing
        End Sub

        Private Sub Insert0(ByVal index As Integer, ByVal item As System.DirectoryServices.DirectoryEntry) Implements System.Collections.Generic.IList(Of System.DirectoryServices.DirectoryEntry).Insert
            Me.Insert(index, item)
        End Sub

        Public Property Item(ByVal index As Integer) As System.DirectoryServices.DirectoryEntry Implements System.Collections.Generic.IList(Of System.DirectoryServices.DirectoryEntry).Item
            Get
                ' authType starts as zero (no flags). Each check below may OR in one flag.
                Dim authType As AuthenticationTypes
                If Me._paths(index).Split("/"c).Length > 3 Then
                    authType = authType Or AuthenticationTypes.ServerBind
                End If
                ' Paths whose last component is an o= name, as in ".../ou=a,o=Org", are bound
                ' without Secure. Every other path gets Secure.
                If Not Regex.IsMatch(Me._paths(index), "(?:/|,)o=[ -ÿ]+$", RegexOptions.IgnoreCase) Then
                    authType = authType Or AuthenticationTypes.Secure
                End If
                ' With no credentials or an empty user name, the entry is given Nothing for the
                ' user name and password, so it binds with the current security context.
                If Me._creds Is Nothing OrElse String.IsNullOrEmpty(Me._creds.UserName) Then
                    Return New DirectoryEntry(Me._paths(index), Nothing, Nothing, authType)
                Else
                    Return New DirectoryEntry(Me._paths(index), Me._creds.UserName, Me._creds.Password, authType)
                End If
            End Get
            Set(ByVal value As System.DirectoryServices.DirectoryEntry)
                'Do nothing
            End Set
        End Property

        Private Sub RemoveAt(ByVal index As Integer) Implements System.Collections.Generic.IList(Of System.DirectoryServices.DirectoryEntry).RemoveAt
            'Do nothing
        End Sub

        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.GetEnumerator()
        End Function


        ''' <summary>
        ''' Walks the shared path list by index. The cursor starts at -1, so Current is only valid
        ''' after MoveNext has returned True. Current applies the same binding rules as the
        ''' collection's Item.
        ''' </summary>
        Private Class SelectedEntryEnumerator
            Implements System.Collections.Generic.IEnumerator(Of System.DirectoryServices.DirectoryEntry)

            Private _paths As List(Of String)
            Private _creds As System.Net.NetworkCredential

            Private cur As Integer = -1

            Public Sub New(ByVal ADPaths As List(Of String), ByVal creds As System.Net.NetworkCredential)
                Me._paths = ADPaths

                Me._creds = creds
            End Sub
            Public ReadOnly Property Current As System.DirectoryServices.DirectoryEntry Implements System.Collections.Generic.IEnumerator(Of System.DirectoryServices.DirectoryEntry).Current
                Get
                    Dim authType As AuthenticationTypes
                    If Me._paths(Me.cur).Split("/"c).Length > 3 Then
                        authType = authType Or AuthenticationTypes.ServerBind
                    End If
                    If Not Regex.IsMatch(Me._paths(Me.cur), "(?:/|,)o=[ -ÿ]+$", RegexOptions.IgnoreCase) Then
                        authType = authType Or AuthenticationTypes.Secure
                    End If

                    If Me._creds Is Nothing OrElse String.IsNullOrEmpty(Me._creds.UserName) Then
                        Return New DirectoryEntry(Me._paths(Me.cur), Nothing, Nothing, authType)
                    End If
                    Return New DirectoryEntry(Me._paths(Me.cur), Me._creds.UserName, Me._creds.Password, authType)
                End Get
            End Property

            Private ReadOnly Property Current1() As Object Implements System.Collections.IEnumerator.Current
                Get
                    Return Me.Current
                End Get
            End Property

            Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
                ' With three paths, successive calls move cur to 0, 1 and 2 and return True. The
                ' next call finds 2 < 2 false and falls through, returning the default False.
                If Me.cur < Me._paths.Count - 1 Then
                    Me.cur += 1
                    Return True
                End If
            End Function

            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                Me.cur = -1
            End Sub

#Region "IDisposable Support"
            ''' <summary>
            ''' Dispose only sets this flag. The enumerator holds no resources of its own.
            ''' </summary>
            Private disposedValue As Boolean ' To detect redundant calls

            ' IDisposable
            Protected Overridable Sub Dispose(disposing As Boolean)
                If Not Me.disposedValue Then
                End If
                Me.disposedValue = True
            End Sub

            ' This code added by Visual Basic to correctly implement the disposable pattern.
            Public Sub Dispose() Implements System.IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region

        End Class
    End Class

    Partial Public Class ClassItems

        ''' <summary>
        ''' The public settings and results object for the form. Each property reads or writes
        ''' controls or fields on this parent form.
        ''' </summary>
        Private parent As frmAccountPicker

        Public Sub New(ByVal parent As frmAccountPicker)
            Me.parent = parent
        End Sub

        ''' <summary>
        ''' When DN is empty the top node is selected. The label is read from SelectedNode
        ''' afterwards, so SetNodeFromDN must leave a node selected.
        ''' </summary>
        Public Sub SetCurrentContainer(Optional ByVal DN As String = "")
            'if not specified, set current to top node
            If String.IsNullOrEmpty(DN) Then
                Me.parent.AdTree.TopNode.Selected = True
            Else
                Me.parent.AdTree.SetNodeFromDN(DN)
            End If

            Me.parent.lblCurLocation.Text = Me.parent.AdTree.SelectedNode.Text
        End Sub

        Public ReadOnly Property RootEntry As DirectoryEntry
            Get
                Return parent.AdTree.TreeRoot
            End Get
        End Property

        ''' <summary>
        ''' Visible and Enabled are set together, but the getter reports only Visible.
        ''' </summary>
        Public Property ShowNewOUButton As Boolean
            Get
                Return parent.btnNewOU.Visible
            End Get
            Set(value As Boolean)
                parent.btnNewOU.Visible = value
                parent.btnNewOU.Enabled = value
            End Set
        End Property

        Private _showCaptionOnShow As Boolean
        Public Property ShowCaptionOnShow() As Boolean
            Get
                Return _showCaptionOnShow
            End Get
            Set(ByVal value As Boolean)
                _showCaptionOnShow = value
            End Set
        End Property

        Private _captionHeader As String
        Public Property CaptionHeader() As String
            Get
                Return _captionHeader
            End Get
            Set(ByVal value As String)
                _captionHeader = value
            End Set
        End Property

        Private _captionDetail As String
        Public Property CaptionDetail() As String
            Get
                Return _captionDetail
            End Get
            Set(ByVal value As String)
                _captionDetail = value
            End Set
        End Property

        Private _allowMultiSelect As Boolean
        Public Property AllowMultiSelect() As Boolean
            Get
                Return _allowMultiSelect
            End Get
            Set(ByVal value As Boolean)
                _allowMultiSelect = value
                ' Extended lets the user select several grid rows with Ctrl or Shift. Single
                ' allows one row.
                If value Then
                    parent.gridMain.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended
                Else
                    parent.gridMain.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
                End If
            End Set
        End Property

        Public Property AvailableObjectTypes() As frmObjectTypes.DefaultType
            Get
                Return parent._types.AvailableTypes
            End Get
            Set(ByVal value As frmObjectTypes.DefaultType)
                parent._types.AvailableTypes = value
            End Set
        End Property

        Public Property ChangeServerButton As Boolean
            'Controls whether the "Change Server" button on the dialog is visible and usable
            Get
                Return parent.btnChangeServer.Visible
            End Get
            Set(value As Boolean)
                parent.btnChangeServer.Visible = value
            End Set
        End Property

        Public ReadOnly Property Columns() As Infragistics.Win.UltraWinGrid.ColumnsCollection
            Get
                Return parent.gridMain.DisplayLayout.Bands(0).Columns
            End Get
        End Property
        ''' <summary>
        ''' Setting this property binds a fresh copy of the RootDSE entry with the new user name and
        ''' password. It then stores the credential, resets the container options, re-roots the tree
        ''' and reloads the grid. value must not be Nothing, because its UserName is read at once.
        ''' </summary>
        Public Property Credentials() As Net.NetworkCredential
            Get
                Return parent._creds
            End Get
            Set(ByVal value As Net.NetworkCredential)
                'Test credentials
                Dim newRoot As DirectoryEntry = CloneDirEntry(parent._dse, "")

                ' For DirectoryIs55 the passed credential object itself is rewritten into a
                ' DN-style user name, so the caller sees the changed UserName.
                If parent.AdTree.DirectoryIs55 Then
                    'Get correct username
                    If value.UserName.Contains("@") Then
                        ' "jsmith@corp" becomes "cn=jsmith,dc=corp,cn=admin". For the backslash
                        ' form, "CORP\jsmith" becomes "cn=jsmith,dc=CORP,cn=admin".
                        value.UserName = "cn=" & value.UserName.Split("@"c)(0) & ",dc=" & value.UserName.Split("@"c)(1) & ",cn=admin"
                    ElseIf value.UserName.Contains("\") Then
                        value.UserName = "cn=" & value.UserName.Split("\"c)(1) & ",dc=" & value.UserName.Split("\"c)(0) & ",cn=admin"
                    End If
                    newRoot.AuthenticationType = AuthenticationTypes.ServerBind
                Else
                    newRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind
                End If

                newRoot.Username = value.UserName
                newRoot.Password = value.Password

                'Save the credential information, update the text, and update the treeview
                parent._creds = value
                parent.lblConnectedAs.Tag = value.UserName & vbCr & value.Password
                ' If a box was checked, unchecking it raises its CheckedChanged handler. For
                ' chkGroupsAsContainers that handler reloads the grid before SetRoot runs.
                parent.chkGroupsAsContainers.Checked = False
                parent.chkSubcontainers.Checked = False
                SetRoot(newRoot, "")

                parent.LoadContents(False, "", "", TriState.UseDefault)
            End Set
        End Property

        Public ReadOnly Property DirectoryIs55() As Boolean
            Get
                Return parent.AdTree.DirectoryIs55
            End Get
        End Property

        Public ReadOnly Property DirectoryServer() As String
            Get
                Dim temp As String = parent._dse.Path.Split("/"c)(2)
                If temp.Contains(":") Then
                    'Don't include port
                    Return temp.Split(":"c)(0)
                Else
                    Return temp
                End If
            End Get
        End Property

        Public Property EnabledObjectTypes() As frmObjectTypes.DefaultType
            Get
                Return parent._types.EnabledTypes
            End Get
            Set(ByVal value As frmObjectTypes.DefaultType)
                ' Enabled types are ORed into the available types. Enabling a type that was not
                ' available therefore also makes it available.
                parent._types.EnabledTypes = value
                'Make sure the Enabled types are also available
                parent._types.AvailableTypes = parent._types.AvailableTypes Or value
            End Set
        End Property


        Private _additionalFilter As String
        Public Property AdditionalFilter As String
            Get
                Return _additionalFilter
            End Get
            Set(value As String)
                _additionalFilter = value
            End Set
        End Property

        ''' <summary>
        ''' Keyed by the lowercased DN and holding the original casing as the value. Lookups can
        ''' therefore ignore case, and the getter returns the DNs as they were supplied.
        ''' </summary>
        Friend _excludedDNs As New Dictionary(Of String, String)

        Public Property ExcludedDNs As String()
            Get
                ' With no entries the bounds are 0 To -1, which yields an empty array rather than
                ' Nothing.
                Dim vals(0 To _excludedDNs.Count - 1) As String
                _excludedDNs.Values.CopyTo(vals, 0)
                Return vals
            End Get
            Set(ByVal value As String())
                _excludedDNs.Clear()
                ' The array must not be Nothing. Two DNs that differ only in case make Add throw
                ' partway through, after the earlier ones have been added.
                For Each val As String In value
                    _excludedDNs.Add(val.ToLower, val)
                Next
            End Set
        End Property

        Public ReadOnly Property ObjectTypeDialog() As frmObjectTypes
            Get
                Return parent._types
            End Get
        End Property

        Public ReadOnly Property SelectedCount() As Integer
            Get
                'Return the number of currently selected items
                Return parent.gridMain.Selected.Rows.Count
            End Get
        End Property


        ''' <summary>
        ''' Maps each selected row's Tag Guid to its location cell, runs the form's search, and
        ''' keeps the path of every result whose Guid is in that map. Results come back in search
        ''' order, not selection order. Two selected rows with the same Tag make the first Add
        ''' throw.
        ''' </summary>
        Public ReadOnly Property SelectedEntries As SelectedEntryCollection
            Get
                'Construct a list of the ADSPaths for the currently selected rows and return it
                Dim results As New SelectedEntryCollection(Credentials)

                Dim values As New Dictionary(Of Guid, String)

                For Each item As Infragistics.Win.UltraWinGrid.UltraGridRow In parent.gridMain.Selected.Rows
                    values.Add(item.ListObject.Tag, item.Cells("location").Value)
                Next

                Using children As SearchResultCollection = parent._dss.FindAll
                    For Each child As SearchResult In children
                        If DirectoryIs55() Then
                            ' For this directory type the key is a Guid built from the hash code
                            ' of the distinguished name plus zeros. A row matches only if its Tag
                            ' was built the same way.
                            'compare distinguishedname
                            If values.ContainsKey(New Guid(child.Properties("distinguishedname")(0).GetHashCode(), 0, 0, New Byte(7) {})) Then
                                'Collect this item
                                results.Add(child.Path)
                            End If
                        Else
                            ' For other directories the row Tag must hold the Guid built from the
                            ' object's objectGuid bytes.
                            If values.ContainsKey(New Guid(DirectCast(child.Properties("objectGuid")(0), Byte()))) Then
                                'Collect this item
                                results.Add(child.Path)
                            End If
                        End If
                        ' The loop stops early once every selected row has been matched, so the
                        ' rest of the search results are not checked.
                        If results.Count = values.Count Then
                            'Optimization, if we found all the selected items without checking all children then quit
                            Exit For
                        End If
                    Next
                End Using


                Return results
            End Get
        End Property

    End Class

#Region "Dialog Code"

    ''' <summary>
    ''' Hides the base ShowDialog. The grid is loaded only on the first show: the marker string in
    ''' dsMain.Rows.Tag makes later shows keep the rows already loaded.
    ''' </summary>
    Public Overloads Function ShowDialog(Optional ByVal Owner As IWin32Window = Nothing) As DialogResult
        'To guard against forms trying to use this when not ready (because importing is usually pretty slow)

        If _rootRequired Then Throw New InvalidOperationException("No directory root has been set for the dialog.")

        If dsMain.Rows.Tag Is Nothing Then
            RefreshData()
            dsMain.Rows.Tag = "shown once"
        End If

        Return MyBase.ShowDialog(Owner)
    End Function

    ''' <summary>
    ''' Clears the grid and type cache, then reloads the current location. DoEvents lets the cleared
    ''' grid and new label paint before the load starts.
    ''' </summary>
    Public Sub RefreshData()
        lblTypes.Text = _types.ToString
        dsMain.Rows.Clear()
        _loadedObjectTypes.Clear()
        Application.DoEvents()
        LoadContents(False, "", "", TriState.UseDefault)
    End Sub

    ''' <summary>
    ''' Gives callers the same ClassItems instance the form itself uses, so settings made through it
    ''' act on this form.
    ''' </summary>
    Public ReadOnly Property _PublicItems() As ClassItems
        Get
            Return _theseClassItems
        End Get
    End Property

#End Region

    Private Sub btnCancelSubcontainerLoad_Click(sender As Object, e As EventArgs) Handles btnCancelSubcontainerLoad.Click
        ' The flag is set only while a load is running, so no stale cancel is left to stop the
        ' next load.
        If _contentsLoading Then _cancelSubcontainerLoad = True
    End Sub

    Private Sub btnGoUpContainer_Click(sender As Object, e As EventArgs) Handles btnGoUp.Click
        ' The top node has no parent, so the button does nothing there. popTree_Closed is reused
        ' to reload the grid for the newly selected node.
        If AdTree.SelectedNode.Parent IsNot Nothing Then
            'Select the parent
            AdTree.SelectedNode.Parent.Selected = True
            'And update the grid and ADTree
            Me.popTree_Closed(Me, e)
            'Set the label
            Me.lblCurLocation.Text = AdTree.SelectedNode.Text
        End If
    End Sub


    Private Sub gridMain_DoubleClickRow(sender As Object, e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles gridMain.DoubleClickRow
        ' A double-click acts exactly like clicking OK, including cancelling a load in progress.
        btnOK.PerformClick()
    End Sub

    ''' <summary>
    ''' The three styles are applied independently, so a row can be faded, struck through and red at
    ''' once.
    ''' </summary>
    Private Sub gridMain_InitializeRow(sender As Object, e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles gridMain.InitializeRow
        'Set formatting based on hidden, disabled, or deleted status
        If e.Row.Cells("hidden").Value = True Then
            e.Row.Appearance.AlphaLevel = 100
        End If

        If e.Row.Cells("isdeleted").Value = True Then
            e.Row.Appearance.FontData.Strikeout = Infragistics.Win.DefaultableBoolean.True
        End If

        If e.Row.Cells("disabled").Value = True Then
            e.Row.Appearance.ForeColor = Color.Red
        End If
    End Sub

    Private Sub gridMain_KeyUp(sender As Object, e As KeyEventArgs) Handles gridMain.KeyUp
        If e.KeyCode = Keys.F5 Then
            ' F5 reloads the current location without clearing the loaded-type cache, unlike the
            ' Refresh button.
            LoadContents(False, "", "", TriState.UseDefault)
        End If
    End Sub


    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        'Cancel any ongoing load
        If _contentsLoading Then _cancelSubcontainerLoad = True
    End Sub

    Private Sub btnOK_MouseEnter(sender As Object, e As EventArgs) Handles btnOK.MouseEnter
        ' OK is enabled only when at least one row is selected, and this is re-checked each time
        ' the pointer enters the button.
        If gridMain.Selected.Rows.Count = 0 Then
            btnOK.Enabled = False
        Else
            btnOK.Enabled = True
        End If
    End Sub

    Private Sub btnChangeServer_Click(sender As Object, e As EventArgs) Handles btnChangeServer.Click
        'Show the credentials dialog and update the root

        Using dlg As New frmCredentialsEntryForm
            If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' Re-roots the picker on the server and account entered in the credentials form.
                ' It passes an empty string and False as the remaining two arguments.
                _theseClassItems.SetRoot(dlg.creds.CurrentCredential.Server, dlg.creds.CurrentCredential.Username, dlg.creds.CurrentCredential.Password, "", False)
            End If
            dlg.Close()
        End Using
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        'Cancel any ongoing load
        If _contentsLoading Then _cancelSubcontainerLoad = True
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        RefreshData()
    End Sub

    Private Sub btnCloseCaption_Click(sender As Object, e As EventArgs) Handles btnCloseCaption.Click
        'Hide the caption
        grpCaption.Hide()
        ' The main panel and filter group are enabled again when the caption is hidden.
        pnlMain.Enabled = True
        grpFilter.Enabled = True

    End Sub

    Private Sub btnNewOU_Click(sender As Object, e As EventArgs) Handles btnNewOU.Click
        Dim strNew As String = KryptonInputBox.Show(Me, "Enter the name for the new Organization Unit.", "New Organizational Unit")
        ' The form's DialogResult is reset to None so that the modal picker stays open after the
        ' input box returns.
        DialogResult = DialogResult.None

        ' A cancelled or empty input box creates nothing.
        If String.IsNullOrEmpty(strNew) Then Exit Sub

        Try


            ' The new OU is created as a child of the entry selected in the tree, with the RDN
            ' "ou=" plus the entered name. displayName is set to the same text before the commit.
            Using top As DirectoryEntry = Me.AdTree.SelectedEntry
                'Top is writable because this is the scenario the button is enabled

                Using added As DirectoryEntry = top.Children.Add("ou=" & strNew, "organizationalUnit")
                    'cn, realname, samaccountname - on win2k
                    'cn, displayname - anywhere else
                    LDAP.Common.SetProp(added, "displayName", strNew, False)
                    added.CommitChanges()
                End Using
            End Using

            'Refresh the data
            btnRefresh_Click(btnRefresh, Nothing)

        Catch ex As Exception
            KryptonMessageBox.Show(ex.Message, "Create Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub AdTree_LostFocus(sender As Object, e As EventArgs) Handles AdTree.LostFocus
    End Sub

End Class
