Namespace My

    ''' <summary>
    ''' The application framework's start: the wizard form is the main window. Its Load reads the
    ''' agreement folder, if any, from the command line.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.FrmWiz
        End Sub
    End Class
End Namespace
