Imports System.DirectoryServices
Imports Microsoft.VisualBasic.ControlChars
Imports System.Net
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinDataSource
Imports Microsoft.Win32
Imports Infragistics.Win
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports Infragistics.Win.UltraWinStatusBar
Imports Ellerix.Migration.Staging

Partial Public Class frmAccountPicker
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    Partial Public Class ClassItems
#Region "Properties"

        ''' <summary>
        ''' Gets a data source holding the requested properties of the rows selected in the grid
        ''' </summary>
        Public ReadOnly Property SelectedRows(ByVal ParamArray PropsToRetrieve() As String) As UltraDataSource
            Get
                Dim arSelected As New List(Of SelectedItem)
                Dim dsResultSet As UltraDataSource
                Dim dictValues As New Dictionary(Of String, String)
                For Each item As String In PropsToRetrieve
                    ' Map each requested property to its column caption
                    If item.Contains(":") Then
                        ' Each entry is "attribute" or "attribute:Caption". For example
                        ' "mail:E-mail" maps key "mail" to caption "E-mail", and "mail" alone maps
                        ' "mail" to "mail". Keys are lowercased, so a property requested twice, in
                        ' any casing, makes Dictionary.Add throw.
                        dictValues.Add(item.Substring(0, item.IndexOf(":")).ToLower, item.Substring(item.IndexOf(":") + 1))
                    Else
                        dictValues.Add(item.ToLower, item.ToLower)
                    End If
                Next
                ' The searcher's current attribute list is copied here and restored at the end, so
                ' the grid's own searches keep their columns after this call.
                Dim arAttributesBackup As New List(Of String)
                For Each item As String In parent._dss.PropertiesToLoad
                    arAttributesBackup.Add(item)
                Next
                parent._dss.PropertiesToLoad.Clear()
                For Each item As String In dictValues.Keys
                    ' Add column to ADSI search for each requested property				
                    parent._dss.PropertiesToLoad.Add(item)
                Next
                If Not dictValues.ContainsKey("distinguishedname") Then
                    ' Ensure DN is returned to uniquely identify items
                    parent._dss.PropertiesToLoad.Add("distinguishedname")
                    dictValues.Add("distinguishedname", "Distinguished Name")
                End If
                ' The identifying naming attribute differs by directory type: "rdn" when
                ' DirectoryIs55, otherwise "name".
                If parent.AdTree.DirectoryIs55 Then
                    If Not dictValues.ContainsKey("rdn") Then
                        ' Ensure RDN is returned to uniquely identify items
                        parent._dss.PropertiesToLoad.Add("rdn")
                        dictValues.Add("rdn", "Object Name")
                    End If
                Else
                    If Not dictValues.ContainsKey("name") Then
                        ' Ensure RDN is returned to uniquely identify items
                        parent._dss.PropertiesToLoad.Add("name")
                        dictValues.Add("name", "Object Name")
                    End If
                End If
                If Not dictValues.ContainsKey("objectguid") Then
                    ' Ensure ObjectGUID is returned to extract entry type
                    parent._dss.PropertiesToLoad.Add("objectGuid")
                    dictValues.Add("objectguid", "Object ID")
                End If
                If Not dictValues.ContainsKey("adspath") Then
                    ' Ensure ADsPath is returned to uniquely identify source objects
                    parent._dss.PropertiesToLoad.Add("adspath")
                    dictValues.Add("adspath", "ADS Path")
                End If
                ' Maps each selected row's tag to its location. Dictionary.Add throws if two
                ' selected rows carry the same tag.
                Dim dictTypes As New Dictionary(Of Guid, String)
                For Each row As UltraGridRow In parent.gridMain.Selected.Rows
                    dictTypes.Add(row.ListObject.tag, CStr(row.Cells("location").Value))
                Next

                dsResultSet = New UltraDataSource
                With dsResultSet
                    'Turn off row and column add/delete ability from the datasource
                    .AllowAdd = False
                    .AllowDelete = False
                    ' Add property columns to DataSet
                    For Each value As String In dictValues.Values
                        ' Use Try/Catch to ignore duplicate columns
                        Try
                            ' Two keys can share a caption. For example, a caller's "cn:Object
                            ' Name" and the added "name" both give "Object Name", and only one
                            ' column is created for them.
                            .Band.Columns.Add(value, GetType(Object))
                        Catch ex As Exception
                        End Try
                    Next

                    ' Add custom column to hold Schema Class
                    .Band.Columns.Add("Object Type", GetType(String))

                    ' Callers find the result rows under this band key.
                    .Band.Key = "SelectedObjects"
                    ' Rows restored from a stream come from no live search, so each selected
                    ' object is read again at its own location. Base scope returns only the object
                    ' at SearchRoot.
                    If parent._viewIsFromStreamLoad Then
                        Dim strServer As String = "LDAP://" & DirectoryServer & "/"
                        Dim strSearchRoot As String = parent._dss.SearchRoot.Path
                        Dim srcScope As System.DirectoryServices.SearchScope = parent._dss.SearchScope
                        Dim strOrigFilter As String = parent._dss.Filter
                        parent._dss.Filter = ""
                        parent._dss.SearchScope = System.DirectoryServices.SearchScope.Base
                        For Each row As UltraGridRow In parent.gridMain.Selected.Rows
                            parent._dss.SearchRoot.Path = strServer & row.Cells("location").Value
                            parent.AddSearchRows(dictTypes, dsResultSet, dictValues)
                        Next
                        ' Root, scope and filter are put back so later grid searches run against
                        ' the original container.
                        parent._dss.SearchRoot.Path = strSearchRoot
                        parent._dss.SearchScope = srcScope
                        parent._dss.Filter = strOrigFilter
                    Else
                        parent.AddSearchRows(dictTypes, dsResultSet, dictValues)
                    End If

                End With
                ' Reset ADSI PropertiesToLoad
                parent._dss.PropertiesToLoad.Clear()
                parent._dss.PropertiesToLoad.AddRange(arAttributesBackup.ToArray)
                Return dsResultSet
            End Get
        End Property

        ''' <summary>
        ''' Reports if root information is required (if SetRoot routine has not been called with values)
        ''' </summary>
        Public ReadOnly Property RootRequired As Boolean
            Get
                Return parent._rootRequired
            End Get
        End Property

        Public Property SubContainersChecked() As Boolean
            Get
                Return parent.chkSubcontainers.Checked
            End Get
            Set(ByVal Value As Boolean)
                parent.chkSubcontainers.Checked = Value
            End Set
        End Property

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' The credentials are stored for later use, and no bind is attempted here.
        ''' </summary>
        Public Sub SetCredentials(ByVal Username As String, ByVal Password As String)
            Credentials = New NetworkCredential(Username, Password)
        End Sub

        ''' <summary>
        ''' Connects Picker to Active Directory Tree
        ''' </summary>
        ''' <param name="DC">Globally Unique (FQDN) name to retreive appropriate DC</param>
        ''' <param name="ContainerFilter">Filter to apply to first level containers in AD Tree</param>
        ''' <remarks>
        ''' Use this procedure to create an Active Directory DirectoryEntry using the 
        ''' current credentials when SetCredentials and/or SetRoot(ADPath) have not been called.
        ''' </remarks>
        Public Sub SetRoot(ByVal DC As String, Optional ByVal ContainerFilter As String = "")
            SetRoot(Migration.Staging.LDAP.Common.GetAdObject(DC, "", "", "", False, False, Nothing), ContainerFilter)
            parent._rootRequired = False
        End Sub

        ''' <summary>
        ''' Connects Picker to Active Directory Tree
        ''' </summary>
        ''' <param name="DC">Globally Unique (FQDN) name to retreive appropriate DC</param>
        ''' <param name="ContainerFilter">Filter to apply to first level containers in AD Tree</param>
        ''' <remarks>
        ''' Use this procedure to create an Active Directory DirectoryEntry using the 
        ''' supplied credentials when SetCredentials and/or SetRoot(ADPath) have not been called.
        ''' </remarks>
        Public Sub SetRoot(ByVal DC As String, ByVal Username As String, ByVal Password As String, Optional ByVal ContainerFilter As String = "", Optional ByVal IsEx55 As Boolean = False)
            ' Credentials are stored only after the root is set. If GetAdObject or SetRoot throws,
            ' the previous credentials stay.
            SetRoot(Migration.Staging.LDAP.Common.GetAdObject(DC, "", Username, Password, IsEx55, False, Nothing), ContainerFilter)
            SetCredentials(Username, Password)
            parent._rootRequired = False
        End Sub

        ''' <summary>
        ''' Sets the Root of the tree to a valid DirectoryEntry
        ''' </summary>
        ''' <param name="root">DirectoryEntry object that represents the Root of the Tree to build</param>
        ''' <remarks>
        ''' Use this procedure to quickly display an arbitrary slection of Active Directory containers as the root
        ''' </remarks>
        Public Sub SetRoot(ByVal root As DirectoryEntry, Optional ByVal ContainerFilter As String = "")
            ' A null root throws, and no state of the picker is changed.
            If root Is Nothing Then
                Throw New InvalidOperationException("Cannot SetRoot using a NULL DirectoryEntry")
            Else
                ' Object types loaded for a previous root are discarded.
                parent._loadedObjectTypes = New Dictionary(Of Guid, String)
                ' With no username on the entry, the bind uses the running process's Windows
                ' account, so that account is shown.
                If String.IsNullOrEmpty(root.Username) Then
                    parent.lblConnectedAs.Text = Environment.UserDomainName & "\" & Environment.UserName
                Else
                    If Regex.IsMatch(root.Username, "cn=.+?,dc=.+?,cn=admin", RegexOptions.IgnoreCase) Then
                        ' Pre-Win2k has a specific connection model for LDAP – ensure authentication type does not use Kerberos or ADSI modifications
                        root.AuthenticationType = root.AuthenticationType And (Not AuthenticationTypes.Secure)
                    End If
                    parent.lblConnectedAs.Text = root.Username
                End If
                If Regex.IsMatch(root.Path, "//.+?/.+") Then
                    ' Path names a specific server – add AuthenticationTypes.ServerBind to bind directly to it
                    root.AuthenticationType = root.AuthenticationType Or AuthenticationTypes.ServerBind
                End If

                ' A previous RootDSE entry is closed before it is replaced, so repeated SetRoot
                ' calls don't leave entries open.
                If parent._dse IsNot Nothing Then parent._dse.Close()
                parent._dse = LDAP.Common.CloneDirEntry(root, "/RootDSE", False)
                parent._root = parent._dse
                ' These are String.Format templates. For example, "(&({0})({1}))" with
                ' "objectClass=user" and "cn=A*" gives "(&(objectClass=user)(cn=A*))".
                parent._typeFilter = "(|{0})"
                parent._userFilter = "(&({0})({1}))"
                parent._dss = CreateDirectorySearcher(parent._dse, System.DirectoryServices.SearchScope.OneLevel, parent._typeFilter, parent.PropsToRetrieve().Split(","c))

                ' Rows from the previous root are cleared before the new tree is built.
                parent.dsMain.Rows.Clear()
                parent.AdTree.SetRoot(root, ContainerFilter)

                ' AdTree.SetRoot must run first so that TopNode reflects the new root.
                parent.lblCurLocation.Text = parent.AdTree.TopNode.Text
                parent.lblConnectedTo.Text = parent._dse.Path.Split("/"c)(2)
                parent.Text = "Directory Object Browser - " & parent._dse.Properties("defaultnamingcontext").Value
                If Environment.OSVersion.Version.Major = 6 Then
                    ' OS is Vista or later
                    ' Allow progress bar to use OS themes
                    parent.progressImport.UseOsThemes = DefaultableBoolean.[True]
                Else
                    ' Disable OS themes to fix progress bar painting issue when ADOB is chained
                    parent.progressImport.UseOsThemes = DefaultableBoolean.[False]
                End If
                ' Column tags hold the attribute name queried for each grid column, and that name
                ' depends on the directory type. Keys are compared lowercased, and columns not
                ' listed keep their existing tag.
                If parent.AdTree.DirectoryIs55 Then
                    Dim strColKey As String
                    For Each col As UltraGridColumn In parent.gridMain.DisplayLayout.Bands(0).Columns
                        strColKey = col.Key.ToLower
                        Select Case strColKey
                            Case "displayname"
                                col.Tag = "cn"
                            Case "proxyaddresses"
                                col.Tag = "othermailbox"
                            Case "name"
                                col.Tag = "rdn"
                            Case "nt logon name"
                                col.Tag = "assoc-nt-account"
                            Case "exchangeserver"
                                col.Tag = "home-mdb"
                            Case "mailalias"
                                col.Tag = "uid"
                            Case "created"
                                col.Tag = "when-created"
                            Case "lastmodified"
                                col.Tag = "when-changed"
                        End Select
                    Next
                Else
                    Dim strColKey As String
                    For Each col As UltraGridColumn In parent.gridMain.DisplayLayout.Bands(0).Columns
                        strColKey = col.Key.ToLower
                        Select Case strColKey
                            Case "displayname"
                                col.Tag = "displayname"
                            Case "proxyaddresses"
                                col.Tag = "proxyaddresses"
                            Case "name"
                                col.Tag = "name"
                            Case "nt logon name"
                                col.Tag = "samaccountname"
                            Case "exchangeserver"
                                col.Tag = "msexchhomeservername"
                            Case "mailalias"
                                col.Tag = "mailnickname"
                            Case "created"
                                col.Tag = "whencreated"
                            Case "lastmodified"
                                col.Tag = "whenchanged"
                        End Select
                    Next
                End If
                ' This is reached only when every step above succeeded. An exception leaves
                ' RootRequired unchanged.
                parent._rootRequired = False
            End If
        End Sub

#End Region

    End Class
End Class
