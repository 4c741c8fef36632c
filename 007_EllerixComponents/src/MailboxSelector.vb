''' <summary>
''' A user control whose AddFrom setting picks which add-mailbox footer panels are offered. The
''' AddFrom setter first hides all three panels, then shows each panel whose flag is set, or all
''' three when the value is AllTypes.
''' </summary>
Public Class MailboxSelector
    <Flags()> _
    Public Enum AddFromTypes
        ''' <summary>
        ''' AllTypes is zero, so an And test cannot detect it; the setter checks it by equality and
        ''' treats it as every source.
        ''' </summary>
        AllTypes = 0
        ActiveDirectoryPicker = 1
        ActiveDirectoryBrowser = 2
        MapiAddressBook = 4
    End Enum

    Private _addFrom As AddFromTypes

    Public Property AddFrom() As AddFromTypes
        Get
            Return _addFrom
        End Get
        Set(ByVal value As AddFromTypes)
            _addFrom = value
            ' Hiding every panel first stops panels shown by an earlier value from staying
            ' visible.
            footerTools.Panels.Item("addadbrowser").Visible = False
            footerTools.Panels.Item("addadpicker").Visible = False
            footerTools.Panels.Item("addmapi").Visible = False
            ' Example: value 3 (ActiveDirectoryPicker Or ActiveDirectoryBrowser) shows
            ' addadbrowser and addadpicker but leaves addmapi hidden.
            If value = AddFromTypes.AllTypes OrElse (value And AddFromTypes.ActiveDirectoryBrowser) = AddFromTypes.ActiveDirectoryBrowser Then
                footerTools.Panels.Item("addadbrowser").Visible = True
            End If
            If value = AddFromTypes.AllTypes OrElse (value And AddFromTypes.ActiveDirectoryPicker) = AddFromTypes.ActiveDirectoryPicker Then
                footerTools.Panels.Item("addadpicker").Visible = True
            End If
            If value = AddFromTypes.AllTypes OrElse (value And AddFromTypes.MapiAddressBook) = AddFromTypes.MapiAddressBook Then
                footerTools.Panels.Item("addmapi").Visible = True
            End If
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
