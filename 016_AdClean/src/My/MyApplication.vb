Namespace My

    ''' <summary>
    ''' The application framework's start: the clean-up wizard form is the main window.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.AdClean.FrmAdClean
        End Sub
    End Class
End Namespace
