' Declares the designer-side part of a Krypton form: its buttons, header group, caption label and
' progress bar. It also holds fields for directory-service objects, filter strings, an object-type
' lookup, a credential and several Boolean flags. Its Dispose override releases the designer's
' component container before handing off to the base form.
#Region "Imports statements"
Imports Ellerix.Staging.Logic

Imports ComponentFactory.Krypton.Toolkit
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinGrid

Imports System.DirectoryServices
Imports Ellerix.Controls
Imports System.Net

Imports System.IO
Imports WindowsEnvironmentPickers

Imports Infragistics.Win.UltraWinStatusBar

#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAccountPicker
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally guarantees MyBase.Dispose runs even if disposing the component container throws,
        ' so the base form is always torn down.
        Try
            ' Components are released only on an explicit Dispose call (disposing is True) and
            ' only when the designer created a container; a finalizer-driven call skips straight
            ' to the base.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets these fields appear in Handles clauses, and assigning a different control to
    ''' one of them moves its handlers to the new control.
    ''' </summary>
    Friend WithEvents btnConnectAs As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnCancelSubcontainerLoad As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents progressSubcontainers As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents btnGoUp As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnLoadListFromClipboard As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnChangeServer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnRefresh As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents grpCaption As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents btnCloseCaption As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents btnNewOU As ComponentFactory.Krypton.Toolkit.KryptonButton

#Region " Public member variables and properties "
    ''' <summary>
    ''' Boolean fields such as this one start as False in Visual Basic until assigned.
    ''' </summary>
    Private _contentsLoading As Boolean


#Region " Directory variables "
    Private _dse As DirectoryEntry
    Private _root As DirectoryEntry
    Private _dss As DirectorySearcher
#End Region

#Region " Search options "

#Region " Type filter properties ( desired object class) "
    Private _typeFilter As String
#End Region

#Region " User filter properties "
    Private _userFilter As String
#End Region

#Region " Objecttypes collection "

    ''' <summary>
    ''' Keyed by Guid, so each Guid maps to at most one string, and Dictionary.Add with an existing
    ''' key throws.
    ''' </summary>
    Private _loadedObjectTypes As Dictionary(Of Guid, String)

#End Region

#End Region
#End Region

#Region " Private member variables "

    Private _viewIsFromStreamLoad As Boolean

    Private _initializing As Boolean

    ''' <summary>
    ''' Stores the selected classItems
    ''' </summary>
    Private _theseClassItems As ClassItems

#End Region

#Region " Declarations for the form components "
    Private _lastNode As ADTree.DirectoryNode
    Private _creds As NetworkCredential

    Private _cancelSubcontainerLoad As Boolean
#End Region

End Class
