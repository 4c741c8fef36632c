' Stand-in for PureComponents.EntrySet.Controls.Licensing: holds the run-time key the program
' hands to the control library. The stand-in controls need no key and check none.
Namespace PureComponents.EntrySet.Controls

    Public NotInheritable Class Licensing
        Private Sub New()
        End Sub

        Public Shared Property RunTimeLicenseKey As String
    End Class

End Namespace
