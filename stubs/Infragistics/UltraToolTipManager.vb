' Stand-in for Infragistics.Win.UltraWinToolTip: tool tips of controls, shown by a Windows Forms
' tool tip.
Namespace Infragistics.Win.UltraWinToolTip

    Public Class UltraToolTipInfo
        Public Sub New()
        End Sub

        Public Sub New(ByVal toolTipText As String, ByVal toolTipImage As ToolTipImage, ByVal toolTipTitle As String, ByVal enabled As DefaultableBoolean)
            Me.ToolTipText = toolTipText
            Me.ToolTipImage = toolTipImage
            Me.ToolTipTitle = toolTipTitle
            Me.Enabled = enabled
        End Sub

        Public Property ToolTipText As String
        Public Property ToolTipImage As ToolTipImage
        Public Property ToolTipTitle As String
        Public Property Enabled As DefaultableBoolean
    End Class

    Public Class UltraToolTipManager
        Inherits Component

        Private ReadOnly _tip As New ToolTip
        Private ReadOnly _infos As New Dictionary(Of Control, UltraToolTipInfo)

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property ContainingControl As ContainerControl

        Public Sub SetUltraToolTip(ByVal control As Control, ByVal info As UltraToolTipInfo)
            _infos(control) = info
            _tip.SetToolTip(control, If(info.Enabled = DefaultableBoolean.False, Nothing, info.ToolTipText))
        End Sub

        Private Function GetUltraToolTip(ByVal control As Control) As UltraToolTipInfo
            If Not _infos.ContainsKey(control) Then _infos(control) = New UltraToolTipInfo
            Return _infos(control)
        End Function

        Public Sub ShowToolTip(ByVal control As Control)
            Dim info As UltraToolTipInfo = GetUltraToolTip(control)
            If info.Enabled <> DefaultableBoolean.False Then _tip.Show(info.ToolTipText, control, 0, control.Height, 5000)
        End Sub
    End Class

End Namespace
