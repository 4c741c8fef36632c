Namespace My

    ''' <summary>
    ''' The licence wizard's start: the application framework shows MainForm and ends when it closes.
    ''' </summary>
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = New Global.Ellerix.Licensing.MMMLicenseWizard.MainForm
        End Sub

        ''' <summary>
        ''' True for the partner (OEM) edition, which is told by UI.Data.dll in the program folder;
        ''' it chooses the branding, the contact address and the file filters.
        ''' </summary>
        Public ReadOnly Property IsOem As Boolean
            Get
                Return Global.Ellerix.MMMCommon.EnumAndConstant.GetOEMStatus
            End Get
        End Property

    End Class

End Namespace
