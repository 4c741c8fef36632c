' Runs a modal dialog around the AdBrowser1 control for picking directory objects, and hands the
' result back through properties. The caller sets AuthPackage, AllowedObjectTypes,
' AllowMultiSelection, AllowContainerSelection and DialogTitle before showing the form, because
' Load passes them to InitializeBrowser once. While the browser works asynchronously, its start
' and finish events disable and then re-enable both buttons. SelectionMade keeps the label and the
' Select button in step with the current choice. Select, or a tree double-click, checks container
' classes, stores the DN, path or recipient list, and closes with OK; Cancel or a failed load
' closes with Cancel.
Imports System.IO
Imports System.DirectoryServices
Imports Ellerix.Migration.Staging.LDAP
Imports ADObjectbrowser.net.ADHelper
Public Class FormBrowseAD

    Private oAuthPackage As ADBrowserAuthPackage = Nothing
    ''' <summary>
    ''' Load uses the InitializeBrowser overload that takes a starting path only when this is
    ''' non-empty.
    ''' </summary>
    Private StartingPath As String = String.Empty

    Private oAllowedObjectTypes As AdBrowser.AllowedObjectTypes
    ''' <summary>
    ''' Guards Load so the browser is initialized once per form instance; it is set to True even
    ''' when initialization throws.
    ''' </summary>
    Private FormInitialized As Boolean = False

    Private oSelectedObjectDN As String
    Private oAllowContainerSelection As Boolean = False
    Private _DialogTitle As String = String.Empty
    Private oAllowMultiSelection As Boolean = False

    ''' <summary>
    ''' Result fields exposed through the properties below; within this form only oDN is written, by
    ''' ReturnSelected, and the rest keep whatever the caller stored.
    ''' </summary>
    Private oDisplayName As String = String.Empty
    Private oFirstName As String = String.Empty
    Private oLastName As String = String.Empty
    Private oHomeServer As String = String.Empty
    Private oHasDelegates As Boolean = False
    Private oDepartment As String = String.Empty
    Private oManager As String = String.Empty
    Private oOffice As String = String.Empty
    Private oDN As String = String.Empty
    ''' <summary>
    ''' In multi-select mode CmdSelect_Click assigns the browser's MultiSelection to this before
    ''' checking its items.
    ''' </summary>
    Private oSelectedRecipients As New ArrayList


    Public Property DialogTitle() As String
        Get
            Return _DialogTitle
        End Get
        Set(ByVal value As String)
            _DialogTitle = value
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return oDisplayName
        End Get
        Set(ByVal value As String)
            oDisplayName = value
        End Set
    End Property

    Public Property FirstName() As String
        Get
            Return oFirstName
        End Get
        Set(ByVal value As String)
            oFirstName = value
        End Set
    End Property

    Public Property LastName() As String
        Get
            Return oLastName
        End Get
        Set(ByVal value As String)
            oLastName = value
        End Set
    End Property

    Public Property HomeServer() As String
        Get
            Return oHomeServer
        End Get
        Set(ByVal value As String)
            oHomeServer = value
        End Set
    End Property

    Public Property HasDelegates() As Boolean
        Get
            Return oHasDelegates
        End Get
        Set(ByVal value As Boolean)
            oHasDelegates = value
        End Set
    End Property

    Public Property Department() As String
        Get
            Return oDepartment
        End Get
        Set(ByVal value As String)
            oDepartment = value
        End Set
    End Property

    Public Property Manager() As String
        Get
            Return oManager
        End Get
        Set(ByVal value As String)
            oManager = value
        End Set
    End Property

    Public Property Office() As String
        Get
            Return oOffice
        End Get
        Set(ByVal value As String)
            oOffice = value
        End Set
    End Property

    Public Property DN() As String
        Get
            Return oDN
        End Get
        Set(ByVal value As String)
            oDN = value
        End Set
    End Property


    Public Property AllowContainerSelection() As Boolean
        Get
            Return oAllowContainerSelection
        End Get
        Set(ByVal value As Boolean)
            oAllowContainerSelection = value
        End Set
    End Property


    Public Property AllowedObjectTypes() As AdBrowser.AllowedObjectTypes
        Get
            Return oAllowedObjectTypes
        End Get
        Set(ByVal value As AdBrowser.AllowedObjectTypes)
            oAllowedObjectTypes = value
        End Set
    End Property


    Public Property AuthPackage() As ADBrowserAuthPackage
        Get
            Return oAuthPackage
        End Get
        Set(ByVal value As ADBrowserAuthPackage)
            oAuthPackage = value
        End Set
    End Property

    Private _selectedObjectPath As String
    Public Property SelectedObjectPath() As String
        Get
            Return _selectedObjectPath
        End Get
        Set(ByVal value As String)
            _selectedObjectPath = value
        End Set
    End Property

    Public Property SelectedObjectDN() As String
        Get
            Return oSelectedObjectDN
        End Get
        Set(ByVal value As String)
            oSelectedObjectDN = value
        End Set
    End Property


    Public Property SelectedRecipients() As ArrayList
        Get
            Return oSelectedRecipients
        End Get
        Set(ByVal value As ArrayList)
            oSelectedRecipients = value
        End Set
    End Property


    Public Property AllowMultiSelection() As Boolean
        Get
            Return oAllowMultiSelection
        End Get
        Set(ByVal value As Boolean)
            oAllowMultiSelection = value
        End Set
    End Property


    Private Sub FormBrowseAD_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If (Not FormInitialized) Then
            Try

                ' Both overloads receive the same auth, type filter and multi-select settings; the
                ' first also starts the tree at StartingPath.
                If StartingPath <> "" Then
                    ' starting path is set
                    AdBrowser1.InitializeBrowser(StartingPath, AuthPackage, Me.AllowedObjectTypes, Me.AllowMultiSelection)
                Else
                    AdBrowser1.InitializeBrowser(AuthPackage, AllowedObjectTypes, AllowMultiSelection)
                End If
                If Me._DialogTitle <> String.Empty Then
                    Me.Text = Me._DialogTitle
                End If
            Catch ex As System.Exception
                MsgBox(ex.ToString)
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End Try
            FormInitialized = True
        End If
    End Sub

    ''' <summary>
    ''' Pairs with AdBrowser1_startingworkasycn: the buttons disabled while the browser works are
    ''' enabled again here.
    ''' </summary>
    Private Sub AdBrowser1_completedWorkAsync() Handles AdBrowser1.completedWorkAsync

        Me.CmdCancel.Enabled = True
        Me.CmdSelect.Enabled = True


    End Sub

    Private Sub AdBrowser1_SelectionMade() Handles AdBrowser1.SelectionMade
        ' In single-select mode an empty selection disables Select and leaves the label showing
        ' its previous text.
        If Not oAllowMultiSelection Then
            If AdBrowser1.SelectedObject Is Nothing Then
                CmdSelect.Enabled = False
                Exit Sub
            End If
        End If
        Dim o As ADHelper.iObject = AdBrowser1.SelectedObject
        If Not oAllowMultiSelection Then
            LblSelection.Text = o.ObjectName & " (" & o.ObjectClass & ")"
        Else
            ' With multi-selection the label names the object only when exactly one is chosen;
            ' with three chosen it reads "3  items selected".
            If AdBrowser1.MultiSelection.Count = 1 Then
                LblSelection.Text = o.ObjectName & " (" & o.ObjectClass & ")"
            Else
                LblSelection.Text = AdBrowser1.MultiSelection.Count & "  items selected"
            End If
        End If

        CmdSelect.Enabled = True
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Fills SelectedObjectDN from the object's own DN when it has one; otherwise it rebuilds a DN
    ''' from ObjectPath with Common.ExtractDN and also records that path in SelectedObjectPath,
    ''' which the other branch leaves untouched.
    ''' </summary>
    Private Sub ReturnSelected(ByVal Sel As ADHelper.iObject)
        If Sel.DN = String.Empty Then
            'Convert DC string to old style AD Distinguished name
            Dim dcpath As String = Sel.ObjectPath
            Dim Domain As String = ""
            Dim Container As String = ""
            Dim OBJNAme As String = ""
            SelectedObjectDN = Common.ExtractDN(dcpath, Domain, Container, OBJNAme)
            SelectedObjectPath = Sel.ObjectPath
        Else
            SelectedObjectDN = Sel.DN
        End If
        ' DN copies Sel.DN as it is, so it stays empty when the DN had to be derived from the
        ' path.
        DN = Sel.DN
    End Sub

    Private Sub CmdSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdSelect.Click

        ' Single mode refuses a missing selection, and refuses container-like classes unless
        ' AllowContainerSelection is set; each refusal beeps and leaves the dialog open.
        If Not oAllowMultiSelection Then
            If AdBrowser1.SelectedObject Is Nothing Then
                Beep()
                Exit Sub
            End If
            ' check if an object can be selected first because of the container stuff
            Select Case AdBrowser1.SelectedObject.ObjectClass
                ' Class names are matched exactly against this list; any class not listed is
                ' accepted without further checks.
                Case "organizationalUnit"
                    If Not AllowContainerSelection Then
                        Beep()
                        Exit Sub
                    End If
                Case "container"
                    If Not AllowContainerSelection Then
                        Beep()
                        Exit Sub
                    End If
                Case "builtinDomain"
                    If Not AllowContainerSelection Then
                        Beep()
                        Exit Sub
                    End If
                Case "Top"
                    ' we probably selected the ad root
                    If Not AllowContainerSelection Then
                        Beep()
                        Exit Sub
                    End If
                Case Else
                    ' do nothing

            End Select
            ReturnSelected(AdBrowser1.SelectedObject)
        Else
            ' check if anything has been selected at all

            If AdBrowser1.MultiSelection.Count = 0 Then
                ' An empty multi-selection beeps and keeps the dialog open without changing
                ' SelectedRecipients.
                Beep()
                Exit Sub
            Else
                SelectedRecipients = AdBrowser1.MultiSelection
            End If
            Dim Obj As New ADHelper.iObject
            ' Every item goes through the same class rules as single mode, so one container among
            ' five items rejects the whole selection; items that are Nothing are skipped.
            For i As Integer = 0 To SelectedRecipients.Count - 1
                Obj = SelectedRecipients(i)
                If Not IsNothing(Obj) Then
                    ' Top is checked here too, so the root is refused as in single mode.
                    Select Case Obj.ObjectClass
                        Case "organizationalUnit"
                            If Not AllowContainerSelection Then
                                Beep()
                                Exit Sub
                            End If
                        Case "container"
                            If Not AllowContainerSelection Then
                                Beep()
                                Exit Sub
                            End If
                        Case "builtinDomain", "Top"
                            If Not AllowContainerSelection Then
                                Beep()
                                Exit Sub
                            End If
                        Case Else
                            ' do nothing
                    End Select
                End If

            Next
            ' Only the last item of the list feeds ReturnSelected, so SelectedObjectDN and DN
            ' describe that item while SelectedRecipients holds them all.
            ReturnSelected(Obj)
        End If

        ' Reached only after every check passes; setting OK closes the modal dialog so the caller
        ' can read the result properties.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Enables Select on any click in the control, even with no selection; CmdSelect_Click's own
    ''' checks then beep if nothing valid is chosen.
    ''' </summary>
    Private Sub AdBrowser1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdBrowser1.Click
        CmdSelect.Enabled = True
    End Sub

    ''' <summary>
    ''' Locks both buttons until completedWorkAsync fires, so Cancel and Select cannot run while the
    ''' browser is loading.
    ''' </summary>
    Private Sub AdBrowser1_startingworkasycn() Handles AdBrowser1.startingworkasycn
        Me.CmdCancel.Enabled = False
        Me.CmdSelect.Enabled = False


    End Sub

    ''' <summary>
    ''' Shares LblSelection with SelectionMade, so status text replaces the selection summary until
    ''' the next selection; Refresh repaints the label at once.
    ''' </summary>
    Private Sub AdBrowser1_StatusMessage(ByVal Message As String) Handles AdBrowser1.StatusMessage
        LblSelection.Text = Message
        LblSelection.Refresh()
    End Sub

    ''' <summary>
    ''' A double-click in the tree goes through CmdSelect's click handler, so it gets the same
    ''' validation and closing logic.
    ''' </summary>
    Private Sub AdBrowser1_TreeViewDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdBrowser1.TreeViewDoubleClick
        CmdSelect.PerformClick()
    End Sub
End Class
