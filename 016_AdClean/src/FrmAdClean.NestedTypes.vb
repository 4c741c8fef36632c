' Holds the small data types nested in the form: a three-state status enum, a record that ties a
' browse data row to its scan status, notes and list item, a pairing of a list item with an error
' reason, status counters, group result tallies, a source-to-target property name pair, and a
' name/value pair for rollback. These types carry only fields, properties and constructors, with
' no behaviour of their own.
Imports System.DirectoryServices.AccountManagement
Imports System.DirectoryServices
Imports Ellerix.Framework.LDAP.Manipulation
Imports Ellerix.Framework.Logging
Imports ComponentFactory.Krypton.Toolkit
Imports Infragistics.Win.UltraWinTree
Imports Ellerix.Framework
Imports Infragistics.Win.UltraWinListView
Imports Ellerix.AD.Logic
Imports Ellerix.Framework.Migration
Imports System.DirectoryServices.AccountManagement.PrincipalContext
Imports Ellerix.Framework.AdUtils
Imports System.Delegate
Imports ADObjectBrowser
Imports Ellerix.Framework.Hub
Imports System.ComponentModel
Imports Ellerix.Framework.Database

Partial Public Class FrmAdClean
    Inherits System.Windows.Forms.Form

#Region "Emun"
    Public Enum ObjectStatus
        Pending
        Ready
        HasIssues
    End Enum

#End Region


#Region "New Classes"
    Public Class ContactSelection
        Public BrowseDataRow As Infragistics.Win.UltraWinDataSource.UltraDataRow
        Public Status As ObjectStatus
        Public LastScanNotes As String = String.Empty
        Public ScanListViewItem As ListViewItem = Nothing
        ''' <summary>
        ''' A new selection always starts as Pending, with empty notes and no list item. The row is
        ''' stored as given and is not checked for Nothing.
        ''' </summary>
        Public Sub New(ByVal DataRow As Infragistics.Win.UltraWinDataSource.UltraDataRow)
            BrowseDataRow = DataRow
            Status = ObjectStatus.Pending

        End Sub
    End Class

    Public Class BGWReportError
        Public LV As ListViewItem
        Public Reason As String

        Public Sub New(LVItem As ListViewItem, StrReason As String)
            LV = LVItem
            Reason = StrReason
        End Sub
    End Class

    Public Class ScanStats
        Public Ready As Integer = 0
        Public Pending As Integer = 0
        Public HaveIssue As Integer = 0

        ''' <summary>
        ''' VB names are case-insensitive, so these parameters hide the fields of the same name. The
        ''' Me. qualifier is what makes each assignment reach the field; without it, each parameter
        ''' would be assigned to itself.
        ''' </summary>
        Public Sub New(Ready As Integer, pending As Integer, haveissue As Integer)
            Me.HaveIssue = haveissue
            Me.Pending = pending
            Me.Ready = Ready
        End Sub

        ''' <summary>
        ''' With this constructor, all three counts stay at their default of zero.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class

    Public Class groupStatus
        Public AddedGroups As String
        Public FailedGroups As String
        Public ok As Integer = 0
        Public Failed As Integer = 0


    End Class

    Public Class DirectoryProperty
        Public Property TargetProp As String
        Public Property SourceProp As String


    End Class

    Private Class RollBackProp
        Private _PropValue As Object

        Public Property PropName As String

        ''' <summary>
        ''' The value is kept as an Object in the backing field, with no conversion or check.
        ''' </summary>
        Public Property Value As Object
            Get
                Return _PropValue
            End Get
            Set(value As Object)
                _PropValue = value
            End Set
        End Property
    End Class
#End Region

End Class
