' A user control that pairs a Krypton caption label with an Infragistics combo editor, and exposes
' both the inner controls and selected settings as designer-visible properties. Text reads and
' writes the combo's Value. The combo's TextChanged and SelectionChanged events are re-raised as
' this control's own events. The editable flag lives in a field and is turned into the combo's
' DropDownStyle when the property is set, and again on Load and on every Paint. The caption width
' is stored separately and reaches the label only while fixed-width mode is on, so CaptionWidth
' and CaptionFixedWidth may be set in either order.
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win
Imports System.ComponentModel
Imports System.ComponentModel.Design

Public Class ComboWithLabel

       Inherits UserControl

       Private _dropDownWidth As Integer

       ''' <summary>
       ''' Raised from two places: by the Text setter, with this control as sender and Nothing as
       ''' event data, and by the combo's own TextChanged, with the combo as sender.
       ''' </summary>
       Public Event TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
       Public Event SelectionChanged(ByVal s As Object, ByVal e As System.EventArgs)

       <Category("<Control Specific>")>
       <System.ComponentModel.Browsable(True)>
       Public Overrides Property Text() As String
           Get
               Return(cboComboBox.Value)
           End Get
           Set(ByVal Value As String)
               cboComboBox.Value = Value
               ' Handlers receive Nothing for e when the change comes from this setter, so they
               ' must not dereference it.
               RaiseEvent TextChanged(Me, Nothing)
           End Set
       End Property

       <Category("<Control Specific>")>
       <System.ComponentModel.Browsable(True)>
       Public Property Label() As String
           Get
               Return(lblCaption.Text)
           End Get
           Set(ByVal Value As String)
               lblCaption.Text = Value
           End Set
       End Property

       ''' <summary>
       ''' Starts as True, so a control that never sets Editable gets the DropDown style, which
       ''' allows free typing.
       ''' </summary>
       Private _editable As Boolean = True

#Region "Iherent Text Box behaviour"

       <Category("<Control Specific>")>
       <System.ComponentModel.Browsable(True)>
       Public Property [ReadOnly]() As Boolean
           Get
               Return(cboComboBox.ReadOnly)
           End Get
           Set(ByVal Value As Boolean)
               cboComboBox.ReadOnly = Value
           End Set
       End Property

       <Category("<Control Specific>")>
       <System.ComponentModel.Browsable(True)>
       Public Property Editable() As Boolean
           Get
               Return(_editable)
           End Get
           Set(ByVal Value As Boolean)
               _editable = Value
               ' True maps to DropDown, where typing is allowed; False maps to DropDownList, where
               ' only listed items can be picked.
               If _editable Then
                   cboComboBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
               Else
                   cboComboBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
               End If
           End Set
       End Property

#End Region

       Private _ignoreOnValidation As Boolean
       Private _captionFixedWidth As Boolean
       Private _captionWidth As Integer

       <Category("<Control Specific>")>
       <System.ComponentModel.Browsable(True)>
       Public Property IgnoreOnValidation() As Boolean
           Get
               Return(_ignoreOnValidation)
           End Get
           Set(ByVal Value As Boolean)
               _ignoreOnValidation = Value
           End Set
       End Property

       <Category("<Control Specific>")>
       <System.ComponentModel.Browsable(True)>
       Public Property CaptionFixedWidth() As Boolean
           Get
               Return(_captionFixedWidth)
           End Get
           Set(ByVal Value As Boolean)

               ' AutoSize is turned off in fixed mode so that the assigned width sticks. Fixed
               ' captions align near, while auto-sized captions are centered.
               lblCaption.AutoSize = Not (Value)
               If Value Then
                   lblCaption.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
                   ' Applies the remembered width. For example, if CaptionWidth was set to 80
                   ' earlier, enabling fixed width makes the label 80 wide.
                   lblCaption.Width = _captionWidth
               Else
                   lblCaption.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
               End If
               _captionFixedWidth = Value

           End Set
       End Property

       <Category("<Control Specific>")>
       <System.ComponentModel.Browsable(True)>
       Public Property CaptionWidth() As Integer
           Get
               ' In fixed mode the getter reports the label's actual width. Otherwise it returns
               ' the stored value, which is not applied to the label in that mode.
               If _captionFixedWidth Then
                   Return(lblCaption.Width)
               End If
               Return(_captionWidth)
           End Get
           Set(ByVal Value As Integer)
               If _captionFixedWidth Then
                   lblCaption.Width = Value
               End If
               ' Always stored, even when not applied, so that later enabling CaptionFixedWidth
               ' uses it.
               _captionWidth = Value
           End Set
       End Property

       Private Sub ComboBox_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboComboBox.SelectionChanged
           ' Forwards the combo as sender rather than this control, so handlers comparing sender
           ' to this control will not match.
           RaiseEvent SelectionChanged(sender, e)
       End Sub

       <Category("<Control Specific>")>
       <System.ComponentModel.Browsable(True)>
       Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
           Handles cboComboBox.TextChanged
           RaiseEvent TextChanged(sender, e)
       End Sub

#Region "Aditional Control Features"

       ''' <summary>
       ''' Content serialization makes the designer persist the label's own properties into the
       ''' hosting form's code.
       ''' </summary>
       <Category("<Control Specific>")>
       <System.ComponentModel.Browsable(True)>
       <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
       Public ReadOnly Property Caption() As ComponentFactory.Krypton.Toolkit.KryptonLabel
           Get
               Return(lblCaption)
           End Get
       End Property

       <Category("<Control Specific>")>
       <System.ComponentModel.Browsable(True)>
       <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
       Public ReadOnly Property TextBorder() As ComponentFactory.Krypton.Toolkit.KryptonGroup
           Get
               Return(grpTextBorder)
           End Get
       End Property

       <Category("<Control Specific>")>
       <System.ComponentModel.Browsable(True)>
       <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
       Public ReadOnly Property Border() As ComponentFactory.Krypton.Toolkit.KryptonGroup
           Get
               Return(grpBorder)
           End Get
       End Property


       <Category("<Control Specific>")>
       <System.ComponentModel.Browsable(True)>
       <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
       Public ReadOnly Property ComboBox() As UltraComboEditor
           Get
               Return(cboComboBox)
           End Get
       End Property

       ''' <summary>
       ''' Returns the combo's live item collection, so items added here appear in the combo
       ''' directly.
       ''' </summary>
       <Category("<Control Specific>")>
       <System.ComponentModel.Browsable(True)>
       <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
       Public ReadOnly Property ComboBoxItems() As ValueListItemsCollection
           Get
               Return(cboComboBox.Items)
           End Get
       End Property

       <Category("<Control Specific>")>
       <System.ComponentModel.Browsable(True)>
       <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
       Public Property DropDownWidth() As Integer
           Get
               Return(cboComboBox.DropDownListWidth)
           End Get
           Set(ByVal Value As Integer)
               cboComboBox.DropDownListWidth = Value
           End Set
       End Property

#End Region

       Public Sub New()

           ' This call is required by the Windows Form Designer.
           InitializeComponent()

           ' Add any initialization after the InitializeComponent() call.
       End Sub

       Private Sub ComboWithLabel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
           ' Re-syncs DropDownStyle with the Editable field when the control loads.
           If _editable Then
               cboComboBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
           Else
               cboComboBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
           End If

       End Sub

       Private Sub ComboWithLabel_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
           ' Reapplied on every repaint, which forces DropDownStyle back to match the Editable
           ' field even if it was changed through the exposed ComboBox property.
           If _editable Then
               cboComboBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
           Else
               cboComboBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
           End If
       End Sub

End Class
