' Builds the form by calling the base constructor, then InitializeComponent.
Partial Public Class frmCredentialsEntryForm

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

End Class
