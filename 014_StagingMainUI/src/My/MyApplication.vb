' At startup, loads the license components and sets three public flags from the "MMM" component:
' licensed when that component is unlimited or its MeterCount exceeds today's date number, and
' evaluation only when it is also marked eval. All flags stay False if "MMM" is absent.
Namespace My

    Partial Friend Class MyApplication

        Public IsComponetLicensed As Boolean = False
        Public IsEvalutation As Boolean = False
        Public IsLicensed As Boolean = False
        Public Licenses As Global.StagingMainUI.ЛИСЭНСЬ.Components

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Me.Licenses = New Global.StagingMainUI.ЛИСЭНСЬ.Components()
            If Me.Licenses.ComponentExists("MMM") Then
                ' Today's date is packed as a yyyymmdd integer, so MeterCount must be strictly
                ' greater; an equal value fails.
                If Me.Licenses("MMM").MeterCount > Now.Year * 10000 + Now.Month * 100 + Now.Day OrElse Me.Licenses("MMM").IsUnlimited Then
                    IsLicensed = True
                    IsComponetLicensed = True
                    If Me.Licenses("MMM").IsEval Then
                        IsEvalutation = True
                    End If
                End If
            End If
        End Sub

    End Class
End Namespace
