' Stand-in for Infragistics.Win.UltraWinTabControl (NetAdvantage WinForms tab control), on the
' Windows Forms tab control: each UltraTab shows its page; the wizard and ribbon styles hide the tab
' headers (their pages are designed at the control's full size) so that only code switches pages;
' the shared controls go along with the selected page, behind its own controls.
Namespace Infragistics.Win.UltraWinTabControl

    Public Enum UltraTabControlStyle
        [Default] = 0
        Office2007Ribbon = 7
        Wizard = 8
    End Enum

    Public Enum ViewStyle
        [Default] = 0
        Standard
        Office2003
        VisualStudio2005
        Office2007
    End Enum

    ''' <summary>The page of one tab; its Tab is the tab that shows it.</summary>
    Public Class UltraTabPageControl
        Inherits TabPage

        Public Property Tab As UltraTab
    End Class

    ''' <summary>The page holding the controls shared by every tab.</summary>
    Public Class UltraTabSharedControlsPage
        Inherits Panel
    End Class

    Public Class UltraTab
        Private _tabPage As UltraTabPageControl
        Private _text As String
        Private _visible As Boolean = True

        Friend Owner As UltraTabControl

        Public Sub New()
        End Sub

        Public Sub New(ByVal key As String)
            Me.Key = key
        End Sub

        Public Property Key As String
        Public Property Tag As Object
        Public Property Appearance As Appearance
        Public Property ClientAreaAppearance As Appearance

        Public Property TabPage As UltraTabPageControl
            Get
                Return _tabPage
            End Get
            Set(ByVal value As UltraTabPageControl)
                _tabPage = value
                value.Tab = Me
                value.Text = _text
            End Set
        End Property

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
                If _tabPage IsNot Nothing Then _tabPage.Text = value
            End Set
        End Property

        ''' <summary>A hidden tab's page leaves the tab control until the tab is shown again.</summary>
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                If Owner IsNot Nothing Then Owner.ShowPages()
            End Set
        End Property
    End Class

    Public Class UltraTabsCollection
        Inherits System.Collections.ObjectModel.Collection(Of UltraTab)

        Private ReadOnly _owner As UltraTabControl

        Friend Sub New(ByVal owner As UltraTabControl)
            _owner = owner
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal key As String) As UltraTab
            Get
                For Each tab As UltraTab In Me
                    If String.Equals(tab.Key, key, StringComparison.OrdinalIgnoreCase) Then Return tab
                Next
                Return Nothing
            End Get
        End Property

        Public Sub AddRange(ByVal tabs As UltraTab())
            For Each tab As UltraTab In tabs
                Add(tab)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As UltraTab)
            MyBase.InsertItem(index, item)
            item.Owner = _owner
            _owner.ShowPages()
        End Sub
    End Class

    Public Class ActiveTabChangingEventArgs
        Inherits CancelEventArgs

        Public Sub New(ByVal tab As UltraTab)
            Me.Tab = tab
        End Sub

        Public ReadOnly Property Tab As UltraTab
    End Class

    Public Class UltraTabControl
        Inherits TabControl
        Implements ISupportInitialize

        Private _style As UltraTabControlStyle
        Private _appearance As Appearance

        Public Event ActiveTabChanging As EventHandler(Of ActiveTabChangingEventArgs)

        Public Sub New()
            Tabs = New UltraTabsCollection(Me)
        End Sub

        Public ReadOnly Property Tabs As UltraTabsCollection
        Public ReadOnly Property SharedControls As New List(Of Control)
        Public Property SharedControlsPage As UltraTabSharedControlsPage
        Public Property ViewStyle As ViewStyle
        Public Property ActiveTabAppearance As Appearance
        Public Property ClientAreaAppearance As Appearance

        Public Shadows Property Appearance As Appearance
            Get
                If _appearance Is Nothing Then Me.Appearance = New Appearance
                Return _appearance
            End Get
            Set(ByVal value As Appearance)
                _appearance = value
                value.Attach(Me)
            End Set
        End Property

        ''' <summary>The wizard and ribbon styles show no tab headers.</summary>
        Public Property Style As UltraTabControlStyle
            Get
                Return _style
            End Get
            Set(ByVal value As UltraTabControlStyle)
                _style = value
                If value = UltraTabControlStyle.Wizard OrElse value = UltraTabControlStyle.Office2007Ribbon Then
                    MyBase.Appearance = TabAppearance.FlatButtons
                    SizeMode = TabSizeMode.Fixed
                    ItemSize = New Size(0, 1)
                End If
            End Set
        End Property

        ''' <summary>The wizard and ribbon styles' pages fill the whole control.</summary>
        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                If _style = UltraTabControlStyle.Wizard OrElse _style = UltraTabControlStyle.Office2007Ribbon Then Return ClientRectangle
                Return MyBase.DisplayRectangle
            End Get
        End Property

        Public Shadows Property SelectedTab As UltraTab
            Get
                Dim page As UltraTabPageControl = TryCast(MyBase.SelectedTab, UltraTabPageControl)
                Return If(page Is Nothing, Nothing, page.Tab)
            End Get
            Set(ByVal value As UltraTab)
                MyBase.SelectedTab = value.TabPage
            End Set
        End Property

        ''' <summary>Puts the pages of the visible tabs in the tab control, in the tabs' order.</summary>
        Friend Sub ShowPages()
            Dim wanted As New List(Of TabPage)
            For Each tab As UltraTab In Tabs
                If tab.Visible AndAlso tab.TabPage IsNot Nothing Then wanted.Add(tab.TabPage)
            Next
            Dim same As Boolean = wanted.Count = TabPages.Count
            For i As Integer = 0 To wanted.Count - 1
                If same AndAlso TabPages(i) IsNot wanted(i) Then same = False
            Next
            If same Then Return
            Dim selected As TabPage = MyBase.SelectedTab
            SuspendLayout()
            TabPages.Clear()
            TabPages.AddRange(wanted.ToArray)
            If selected IsNot Nothing AndAlso wanted.Contains(selected) Then MyBase.SelectedTab = selected
            ResumeLayout()
            ShowSharedControls()
        End Sub

        ''' <summary>The shared controls go behind the page's own, in their order, as the designer has
        ''' them on a page: docked ones take their edges before a page's fill-docked control.</summary>
        Private Sub ShowSharedControls()
            If MyBase.SelectedTab Is Nothing Then Return
            For Each c As Control In SharedControls
                MyBase.SelectedTab.Controls.Add(c)
                c.SendToBack()
            Next
        End Sub

        ''' <summary>A change of tab first asks ActiveTabChanging, which may cancel it.</summary>
        Protected Overrides Sub OnSelecting(ByVal e As TabControlCancelEventArgs)
            MyBase.OnSelecting(e)
            Dim page As UltraTabPageControl = TryCast(e.TabPage, UltraTabPageControl)
            If e.Cancel OrElse page Is Nothing Then Return
            Dim args As New ActiveTabChangingEventArgs(page.Tab)
            RaiseEvent ActiveTabChanging(Me, args)
            e.Cancel = args.Cancel
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            ShowSharedControls()
        End Sub

        ''' <summary>The shared controls page is kept aside, not shown as a tab.</summary>
        Protected Overrides Function CreateControlsInstance() As Control.ControlCollection
            Return New UltraTabControlControls(Me)
        End Function

        Private Class UltraTabControlControls
            Inherits TabControl.ControlCollection

            Private ReadOnly _owner As UltraTabControl

            Public Sub New(ByVal owner As UltraTabControl)
                MyBase.New(owner)
                _owner = owner
            End Sub

            Public Overrides Sub Add(ByVal value As Control)
                If TypeOf value Is UltraTabSharedControlsPage Then
                    _owner.SharedControlsPage = CType(value, UltraTabSharedControlsPage)
                ElseIf TypeOf value Is UltraTabPageControl AndAlso CType(value, UltraTabPageControl).Tab Is Nothing Then
                    Return ' shown once a tab takes the page
                Else
                    MyBase.Add(value)
                End If
            End Sub
        End Class

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>The shared controls, added to their page after the tabs, join the selected page.</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ShowPages()
            ShowSharedControls()
        End Sub
    End Class

End Namespace
