' Provides a modal picker dialog for Active Directory objects, built around the AdBrowser1
' control. The caller sets AuthPackage, AllowedObjectTypes, AllowMultiSelection,
' AllowContainerSelection and DialogTitle before showing the form, because the Load handler passes
' them to the browser once. Events from the browser then toggle the Select and Cancel buttons and
' update the label. Pressing Select (or double-clicking the tree) rejects disallowed container
' classes and fills SelectedObjectDN, DN or SelectedRecipients. It then sets DialogResult to OK.
Imports ADHelper
Imports Infragistics.Win
Imports Ellerix.Migration.Staging

Public Class FormBrowseAD
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Dim oAuthPackage As ADBrowserAuthPackage = Nothing
    ''' <summary>
    ''' Only a non-empty value here makes Load use the InitializeBrowser overload that takes a
    ''' starting path.
    ''' </summary>
    Dim StartingPath As String = String.Empty
    Dim oAllowedObjectTypes As AdBrowser.AllowedObjectTypes
    ''' <summary>
    ''' Stops the Load handler from initializing the browser a second time if Load is raised again.
    ''' </summary>
    Dim FormInitialized As Boolean = False
    Dim oSelectedObjectDN As String
    Dim oAllowContainerSelection As Boolean = False
    Public Property DialogTitle As String = String.Empty
    Dim oAllowMultiSelection As Boolean = False
    Dim oDisplayName As String = String.Empty
    Dim oFirstName As String = String.Empty
    Dim oLastName As String = String.Empty
    Dim oHomeServer As String = String.Empty
    Dim oHasDelegates As Boolean = False
    Dim oDepartment As String = String.Empty
    Dim oManager As String = String.Empty
    Dim oOffice As String = String.Empty
    Dim oDN As String = String.Empty

    Public Property DisplayName As String
        Get
            Return oDisplayName
        End Get
        Set(ByVal value As String)
            oDisplayName = value
        End Set
    End Property
    Public Property FirstName As String
        Get
            Return oFirstName
        End Get
        Set(ByVal value As String)
            oFirstName = value
        End Set
    End Property
    Public Property LastName As String
        Get
            Return oLastName
        End Get
        Set(ByVal value As String)
            oLastName = value
        End Set
    End Property
    Public Property HomeServer As String
        Get
            Return oHomeServer
        End Get
        Set(ByVal value As String)
            oHomeServer = value
        End Set
    End Property
    Public Property HasDelegates As Boolean
        Get
            Return oHasDelegates
        End Get
        Set(ByVal value As Boolean)
            oHasDelegates = value
        End Set
    End Property
    Public Property Department As String
        Get
            Return oDepartment
        End Get
        Set(ByVal value As String)
            oDepartment = value
        End Set
    End Property
    Public Property Manager As String
        Get
            Return oManager
        End Get
        Set(ByVal value As String)
            oManager = value
        End Set
    End Property
    Public Property Office As String
        Get
            Return oOffice
        End Get
        Set(ByVal value As String)
            oOffice = value
        End Set
    End Property
    Public Property DN As String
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
    Public Property SelectedObjectDN() As String
        Get
            Return oSelectedObjectDN
        End Get
        Set(ByVal value As String)
            oSelectedObjectDN = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as an empty list and is only replaced by the browser's MultiSelection when Select is
    ''' pressed in multi-select mode.
    ''' </summary>
    Dim oSelectedRecipients As New System.Collections.ArrayList
    Public Property SelectedRecipients() As System.Collections.ArrayList
        Get
            Return oSelectedRecipients
        End Get
        Set(ByVal value As System.Collections.ArrayList)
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
    Private Sub FormBrowseAD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' FormInitialized is set even when initialization throws, so a failed start is not retried
        ' on a later Load.
        If Not FormInitialized Then
            Try
                If StartingPath <> "" Then
                    AdBrowser1.InitializeBrowser(StartingPath, AuthPackage, AllowedObjectTypes, AllowMultiSelection)
                Else
                    AdBrowser1.InitializeBrowser(AuthPackage, AllowedObjectTypes, AllowMultiSelection)
                End If
                ' _DialogTitle is the compiler-generated backing field of the DialogTitle
                ' auto-property, so an empty title leaves the designer's caption in place.
                If _DialogTitle <> String.Empty Then
                    Me.Text = _DialogTitle
                End If
            Catch ex As Exception
                MsgBox(ex.ToString)
                ' Setting DialogResult on a modal form closes it, so a browser that fails to
                ' initialize returns Cancel to the caller.
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End Try


            FormInitialized = True
        End If

    End Sub

    ''' <summary>
    ''' Pairs with AdBrowser1_startingworkasycn, re-enabling both buttons once the browser's
    ''' background work ends.
    ''' </summary>
    Private Sub AdBrowser1_completedWorkAsync() Handles AdBrowser1.completedWorkAsync
        CmdCancel.Enabled = True
        CmdSelect.Enabled = True

    End Sub

    Private Sub AdBrowser1_SelectionMade() Handles AdBrowser1.SelectionMade
        ' In single-select mode an empty selection disables Select and leaves the label unchanged.
        If Not oAllowMultiSelection Then
            If AdBrowser1.SelectedObject Is Nothing Then
                CmdSelect.Enabled = False
                Exit Sub
            End If
        End If

        Dim mySel As ADHelper.iObject = AdBrowser1.SelectedObject
        If Not oAllowMultiSelection Then
            LblSelection.Text = mySel.ObjectName & " (" & mySel.ObjectClass & ")"
        Else
            ' With one item the label shows its name and class, for example "Sales
            ' (organizationalUnit)". With three items it reads "3  items selected".
            If AdBrowser1.MultiSelection.Count = 1 Then
                LblSelection.Text = mySel.ObjectName & " (" & mySel.ObjectClass & ")"
            Else
                LblSelection.Text = AdBrowser1.MultiSelection.Count & "  items selected"
            End If
        End If
        CmdSelect.Enabled = True
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Fills the DN outputs from one browser object. When the object has no DN, SelectedObjectDN is
    ''' derived from its ObjectPath by LDAP.Common.ExtractDN. The DN property always copies Sel.DN
    ''' as is, so it can be empty while SelectedObjectDN is not.
    ''' </summary>
    Private Sub ReturnSelected(ByVal Sel As ADHelper.iObject)
        If Sel.DN = String.Empty Then
            Dim cn As String = ""
            Dim ou As String = ""
            Dim dc As String = ""

            SelectedObjectDN = LDAP.Common.ExtractDN(Sel.ObjectPath, cn, ou, dc)
        Else
            SelectedObjectDN = Sel.DN
        End If
        DN = Sel.DN
    End Sub

    Private Sub CmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSelect.Click
        If Not oAllowMultiSelection Then
            If AdBrowser1.SelectedObject Is Nothing Then
                Beep()
                Exit Sub
            End If

            ' The four class names below count as containers. Each is refused with a beep unless
            ' AllowContainerSelection is true, and any other class falls through and is accepted.
            Select Case AdBrowser1.SelectedObject.ObjectClass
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
                    If Not AllowContainerSelection Then
                        Beep()
                        Exit Sub
                    End If
                Case Else
            End Select

            ReturnSelected(AdBrowser1.SelectedObject)
        Else
            ' An empty multi-selection beeps and leaves the dialog open.
            If AdBrowser1.MultiSelection.Count = 0 Then
                Beep()
                Exit Sub
            End If
            ' The list is stored before it is checked, so if a container item is then refused,
            ' SelectedRecipients still holds the rejected list while the dialog stays open.
            SelectedRecipients = AdBrowser1.MultiSelection
            Dim myItem As New ADHelper.iObject
            ' One disallowed container anywhere in the list refuses the whole selection. Items
            ' that are Nothing are skipped in this check.
            For i = 0 To SelectedRecipients.Count - 1
                myItem = SelectedRecipients.Item(i)
                If Not IsNothing(myItem) Then
                    Select Case myItem.ObjectClass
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
                            If Not AllowContainerSelection Then
                                Beep()
                                Exit Sub
                            End If
                        Case Else
                    End Select
                End If
            Next i
            ' After the loop, myItem holds the last item of the list, so in multi-select mode
            ' SelectedObjectDN and DN describe only that last item.
            ReturnSelected(myItem)
        End If
        ' Only reached when every check passed, and closes the modal dialog with OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub AdBrowser1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdBrowser1.Click
        CmdSelect.Enabled = True
    End Sub

    ''' <summary>
    ''' Both buttons stay disabled while the browser works asynchronously, so the user cannot
    ''' confirm or leave mid-load. AdBrowser1_completedWorkAsync turns them back on.
    ''' </summary>
    Private Sub AdBrowser1_startingworkasycn() Handles AdBrowser1.startingworkasycn
        CmdCancel.Enabled = False
        CmdSelect.Enabled = False
    End Sub

    Private Sub AdBrowser1_StatusMessage(ByVal Message As String) Handles AdBrowser1.StatusMessage
        ' Status messages share the selection label, so a message overwrites the selection text
        ' until the next SelectionMade. Refresh repaints the label at once instead of waiting for
        ' the next paint cycle.
        LblSelection.Text = Message
        LblSelection.Refresh()
    End Sub

    Private Sub AdBrowser1_TreeViewDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdBrowser1.TreeViewDoubleClick
        ' Routes a tree double-click through CmdSelect_Click, so the same container and
        ' empty-selection checks apply. PerformClick does nothing while the button is disabled,
        ' for example during asynchronous work.
        CmdSelect.PerformClick()
    End Sub

End Class
