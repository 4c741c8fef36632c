''' <summary>
''' The right-hand pane of the main window: the details of the agreement selected in the tree,
''' read from its options.dat, and buttons that hand each action back to FrmMainUI through the
''' events, which act on the selected tree node.
''' </summary>
Public Class CtlAgreementView

    Public Event EditAgreement()
    Public Event RefreshUI()
    Public Event RemoveAgreement()
    Public Event RunAgreement()
    Public Event RunAgreementInMergeMode()
    Public Event RunAgreementInWhatIfMode()
    Public Event ShowLogs()

    ''' <summary>
    ''' Shows the agreement whose options.dat is OptionsPath. The heading is its name.dat text, or
    ''' CAGuid (the folder name) when it has none. An unreadable options.dat is shown as an error,
    ''' and the agreement can still be edited, removed or its logs opened.
    ''' </summary>
    Public Sub ShowAgreement(OptionsPath As String, CAGuid As String)
        Dim NameFile As String = IO.Path.GetDirectoryName(OptionsPath) & "\name.dat"
        LvDetails.Items.Clear()
        KryptonHeaderGroup1.ValuesPrimary.Heading = CAGuid
        If IO.File.Exists(NameFile) Then KryptonHeaderGroup1.ValuesPrimary.Heading = IO.File.ReadAllText(NameFile)
        KryptonHeaderGroup1.ValuesPrimary.Description = CAGuid
        For Each Item As ToolStripItem In ToolStrip1.Items
            Item.Enabled = True
        Next
        Try
            Dim options As options = options.DeSerializeFromFile(OptionsPath)
            AddDetail("Description", options.AgreementDescription)
            AddDetail("Source object type", options.SourceFilter.SearchType.ToString)
            AddDetail("Target object type", options.TargetObjectType.ToString)
            AddDetail("Group mode", options.IsGroupMode.ToString)
            AddDetail("Source server", options.SourceCreds.ServerName)
            AddDetail("Target server", options.TargetCreds.ServerName)
            AddDetail("Target location", options.TargetLocation)
            AddDetail("USN based tracking", options.UseUSNBasedObjectTracking.ToString)
            AddDetail("What If mode", options.IsWhatIfMode.ToString)
            AddDetail("Has run", options.HasRun.ToString)
            If options.HasRun Then
                AddDetail("Last run", options.LastRun.ToString)
                AddDetail("Last run time", options.LastTotalRunTime.ToString)
                AddDetail("Total processed", options.TotalProcessed.ToString)
                AddDetail("Total completed", options.TotalCompleted.ToString)
                AddDetail("Total failed", options.TotalFailed.ToString)
                AddDetail("Total skipped", options.TotalSkippedAsAlreadyMigrated.ToString)
            End If
        Catch ex As Exception
            ' Nothing can be run from an agreement whose options cannot be read.
            AddDetail("Error", "The agreement options could not be read. " & ex.Message)
            TsRun.Enabled = False
            TsRunMerge.Enabled = False
            TsRunWhatIf.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Shows no agreement; only Refresh stays available.
    ''' </summary>
    Public Sub Reset()
        LvDetails.Items.Clear()
        KryptonHeaderGroup1.ValuesPrimary.Heading = "No agreement selected"
        KryptonHeaderGroup1.ValuesPrimary.Description = "Select a connection agreement in the tree"
        For Each Item As ToolStripItem In ToolStrip1.Items
            Item.Enabled = (Item Is TsRefresh)
        Next
    End Sub

    Private Sub AddDetail(Name As String, Value As String)
        LvDetails.Items.Add(Name).SubItems.Add(Value)
    End Sub

    Private Sub ToolStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        Select Case e.ClickedItem.Name
            Case "TsRun"
                RaiseEvent RunAgreement()
            Case "TsRunMerge"
                RaiseEvent RunAgreementInMergeMode()
            Case "TsRunWhatIf"
                RaiseEvent RunAgreementInWhatIfMode()
            Case "TsEdit"
                RaiseEvent EditAgreement()
            Case "TsLogs"
                RaiseEvent ShowLogs()
            Case "TsRemove"
                RaiseEvent RemoveAgreement()
            Case "TsRefresh"
                RaiseEvent RefreshUI()
        End Select
    End Sub
End Class
