' Holds the part of the wizard form that handles option toggles, credential entry and picking
' pre-, post- and post-job script files. Each script browse handler takes a path from the shared
' open-file dialog, asks the Windows shell which program opens that file, and checks that the
' program exists before filling in the engine box and enabling the matching Run checkbox. The
' What-If checkbox writes straight into the staging options object, so _Options must be assigned
' before those handlers fire. Tab switching is blocked unless AllowTabChange is True.
Option Explicit On

Imports System.IO

Partial Public Class FrmWiz
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Staging options object that the What-If handlers write into; it is read here but never
    ''' created in this code.
    ''' </summary>
    Private _Options As Ellerix.Migration.Staging.options

#Region "Mmm or rational exception"
    ''' <summary>
    ''' Open-dialog filter made of description|pattern pairs, one per script or launchable type;
    ''' FilterIndex counts these pairs from 1.
    ''' </summary>
    Public Shared ReadOnly STR_ScriptDialogFilter As String = "Active Server Page(*.asp)|*.asp|Batch Processing(*.bat)|*.bat|DOS CP/M Command file, Command file for Windows NT(*.cmd)|*.cmd|Command (*.com)|*.com|csh Script(*.csh)|*.csh|Executable file(*.exe)|*.exe|Microsoft Management Consol Snap-in Control File|*.msc|Windows Explorer Command(*.scf)|*.scf|Internet Location(*.url)|*.url|VBScript File or Any Visual Basic Source(*.vb)|*.vb|VBScript Encoded Script File(*.vbe)|*.vbe|VBScript Script File,Visual Basic For Applications Script(*.vbs)|*.vbs|Windows Script File(*.ws)|*.ws|Windows Script Component(*.wsc)|*.wsc|Windows Script File(*.wsf)|*.wsf|Windows Script Host Setting File(*.wsh)|*.wsh"
#End Region

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Run checkboxes for the three script slots; a browse handler checks and enables its box once
    ''' an engine is found.
    ''' </summary>
    Friend WithEvents chkRunPreScript As System.Windows.Forms.CheckBox
    Friend WithEvents chkRunPostScript As System.Windows.Forms.CheckBox
    Friend WithEvents chkRunPostJobScript As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Engine and file text boxes for each slot; an engine box is enabled for manual entry when the
    ''' found program path does not exist.
    ''' </summary>
    Private WithEvents txtPreScriptEngine As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents txtPreScriptFile As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents txtPostScriptEngine As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents txtPostScriptFile As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents txtPostJobScriptEngine As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents txtPostJobScriptFile As ComponentFactory.Krypton.Toolkit.KryptonTextBox

#Region "Enable all Apply button sets as they are changed"

    ''' <summary>
    ''' The two radio buttons are kept mutually exclusive by hand: checking one clears the other,
    ''' and clearing fires no further change.
    ''' </summary>
    Private Sub RdoUsers_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RdoUsers.CheckedChanged
        If RdoUsers.Checked Then
            RdoGroups.Checked = False
        End If
    End Sub

    Private Sub RdoGroups_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RdoGroups.CheckedChanged
        If RdoGroups.Checked Then
            RdoUsers.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Enables both SamAccountName checkboxes when either prefix or suffix is on (the first two
    ''' branches do the same thing); with neither on they are disabled and also unchecked, so no
    ''' stale ticked setting survives.
    ''' </summary>
    Private Sub doPrefixSuffixSamAccountNameEnableDisable(ByVal PrefixEnabled As Boolean, ByVal suffixEnaled As Boolean)
        If PrefixEnabled = True AndAlso suffixEnaled = True Then
            chkPrePostSamAccountName.Enabled = True
            chkPrePostSamAccountName_User.Enabled = True
        ElseIf PrefixEnabled = True OrElse suffixEnaled = True Then
            chkPrePostSamAccountName.Enabled = True
            chkPrePostSamAccountName_User.Enabled = True
        Else
            chkPrePostSamAccountName.Enabled = False
            chkPrePostSamAccountName_User.Enabled = False
            chkPrePostSamAccountName.Checked = False
            chkPrePostSamAccountName_User.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Turning the prefix off also blanks its text, so a hidden prefix is never carried forward;
    ''' the suffix and user-level handlers below follow the same pattern.
    ''' </summary>
    Private Sub chkRenamePrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRenamePrefix.CheckedChanged
        txtprefix.Enabled = chkRenamePrefix.Checked
        If chkRenamePrefix.Checked = False Then
            txtprefix.Text = String.Empty
        End If

        doPrefixSuffixSamAccountNameEnableDisable(chkRenamePrefix.Checked, ChkRenameSuffix.Checked)

    End Sub

    Private Sub ChkRenameSuffix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkRenameSuffix.CheckedChanged
        txtsuffix.Enabled = ChkRenameSuffix.Checked
        If ChkRenameSuffix.Checked = False Then
            txtsuffix.Text = String.Empty
        End If

        doPrefixSuffixSamAccountNameEnableDisable(chkRenamePrefix.Checked, ChkRenameSuffix.Checked)

    End Sub


    Private Sub btnSelectSourceCreds_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectSourceCreds.Click
        Using oCred As New Ellerix.Components.frmCredentials
            If oCred.ShowDialog(Me) = DialogResult.OK Then
                txtSource_DC.Text = oCred.SelectedServer
                TxtSource_UserName.Text = oCred.SelectedUsername
                If TxtSource_UserName.Text.Contains("\") Then
                    ' Only the first two parts of the split are used, so in "A\B\C" the domain is
                    ' A and the user is B.
                    TxtSource_Domain.Text = TxtSource_UserName.Text.Split("\"c)(0)
                    TxtSource_UserName.Text = TxtSource_UserName.Text.Split("\"c)(1)
                ElseIf TxtSource_UserName.Text.Contains("@") Then
                    TxtSource_Domain.Text = TxtSource_UserName.Text.Split("@"c)(1)
                    TxtSource_UserName.Text = TxtSource_UserName.Text.Split("@"c)(0)

                End If
                TxtSource_Password.Text = oCred.SelectedPassword
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Same account splitting as the source credentials, written to the target boxes.
    ''' </summary>
    Private Sub btnSelectTargetCreds_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectTargetCreds.Click
        Using oCred As New Ellerix.Components.frmCredentials
            If oCred.ShowDialog(Me) = DialogResult.OK Then
                txtTarget_DC.Text = oCred.SelectedServer
                txtTarget_UserName.Text = oCred.SelectedUsername
                If txtTarget_UserName.Text.Contains("\") Then
                    txtTarget_Domain.Text = txtTarget_UserName.Text.Split("\"c)(0)
                    txtTarget_UserName.Text = txtTarget_UserName.Text.Split("\"c)(1)
                ElseIf txtTarget_UserName.Text.Contains("@") Then
                    txtTarget_Domain.Text = txtTarget_UserName.Text.Split("@"c)(1)
                    txtTarget_UserName.Text = txtTarget_UserName.Text.Split("@"c)(0)

                End If
                txtTarget_password.Text = oCred.SelectedPassword
            End If
        End Using

    End Sub

    Private Sub chkrenamewithprefix_user_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkrenamewithprefix_user.CheckedChanged
        txtprefix_user.Enabled = chkrenamewithprefix_user.Checked
        If chkrenamewithprefix_user.Checked = False Then
            txtprefix_user.Text = String.Empty
        End If

        doPrefixSuffixSamAccountNameEnableDisable(chkrenamewithprefix_user.Checked, chkrenamewithsuffix_user.Checked)
    End Sub

    Private Sub chkrenamewithsuffix_user_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkrenamewithsuffix_user.CheckedChanged
        txtsuffix_User.Enabled = chkrenamewithsuffix_user.Checked
        If chkrenamewithsuffix_user.Checked = False Then
            txtsuffix_User.Text = String.Empty
        End If

        doPrefixSuffixSamAccountNameEnableDisable(chkrenamewithprefix_user.Checked, chkrenamewithsuffix_user.Checked)

    End Sub

    ''' <summary>
    ''' What-If can only be chosen together with Execute Now; clearing Execute Now clears What-If
    ''' both on screen and in _Options.
    ''' </summary>
    Private Sub ChkExecuteNow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkExecuteNow.CheckedChanged

        ChkRunInWhatIfMode.Enabled = ChkExecuteNow.Checked
        If ChkExecuteNow.Checked = False Then
            ChkRunInWhatIfMode.Checked = False
            _Options.IsWhatIfMode = False
        End If
    End Sub

    Private Sub ChkRunInWhatIfMode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkRunInWhatIfMode.CheckedChanged
        _Options.IsWhatIfMode = ChkRunInWhatIfMode.Checked
    End Sub

    ''' <summary>
    ''' Tabs can change only while this is True; with its default of False any attempt to switch
    ''' tabs is cancelled.
    ''' </summary>
    Private AllowTabChange As Boolean

    Private Sub UltraTab1_ActiveTabChanging(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangingEventArgs) Handles UltraTab1.ActiveTabChanging
        If Not AllowTabChange Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Only the pre-script handler rejects document-type extensions such as .DOC or .PDF; the
    ''' comparison uses upper case, so ".pdf" is caught too. The file path is stored before the
    ''' engine lookup, so it stays filled in even if that lookup fails.
    ''' </summary>
    Private Sub cmdBrowseforPreScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseforPreScript.Click
        Dim FileName As String = String.Empty
        Dim FileEngine As String
        FileName = GetFileNameFromOpenFileDialog()
        If FileName IsNot Nothing AndAlso FileName <> String.Empty Then
            Dim ExtName As String
            ExtName = Path.GetExtension(FileName)

            If ExtName.ToUpper.Equals(".DOC") Or ExtName.ToUpper.Equals(".XLS") Or ExtName.ToUpper.Equals(".PPT") Or ExtName.ToUpper.Equals(".PDF") Or ExtName.ToUpper.Equals(".XML") Or ExtName.ToUpper.Equals(".WP") Or ExtName.ToUpper.Equals(".MDB") Or ExtName.ToUpper.Equals(".MPP") Then
                MessageBox.Show("Selected file is not in supported format", "Invalid file format", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            txtPreScriptFile.Text = FileName
            Try
                FileEngine = FindExecutable(FileName)
            Catch mEx As MmmException
                MessageBox.Show(mEx.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
            If FileEngine <> String.Empty Then
                ' Drops the final character of the returned text before testing the path. An error
                ' result such as "Error: (2)" becomes "Error: (2", which fails IsPathValid and
                ' leads to the "not installed" message.
                FileEngine = FileEngine.Remove(FileEngine.Length - 1, 1)
                If IsPathValid(FileEngine) = True Then
                    txtPreScriptEngine.Text = FileEngine
                    chkRunPreScript.Checked = True
                    chkRunPreScript.Enabled = True
                Else
                    MessageBox.Show("It seems that application to execute the script is not installed on this machine.", "Unable to find script engine", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The engine box is opened for typing so the user can give the program path by
                    ' hand.
                    txtPreScriptEngine.Enabled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the path is non-blank and File.Exists finds it; every exception
    ''' during the check counts as False, so callers never see one.
    ''' </summary>
    Public Shared Function IsPathValid(ByVal filePath As String) As Boolean

        If filePath Is Nothing OrElse filePath.Trim().Length = 0 OrElse filePath.Equals(String.Empty) Then
            Return False
        End If

        Try
            If Not File.Exists(filePath) Then
                Return False
            End If
            Return True
        Catch notKnown1 As ArgumentException
            Return False
        Catch notKnown2 As System.Security.SecurityException
            Return False
        Catch notKnown3 As NotSupportedException
            Return False
        Catch notKnown4 As PathTooLongException
            Return False
        Catch Ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' On success the shell fills the padded buffer with the path of the program associated with
    ''' the file. A return code below 32 gives the text "Error: (code)" instead of throwing, so
    ''' callers get a non-empty string either way.
    ''' </summary>
    Public Shared Function FindExecutable(ByVal fileName As String) As String
        'this function uses the shell "api call" "FindExecutableA" to return
        'the name of the application that will be used to open the file
        '
        'if an error occurs, you get "Error: (Return Code)"

        Const ERROR_SUCCESS As Int32 = 32

        Try
            Dim fileS As String
            'pad fileS beforehand, so the call has room
            'to return the entire path
            fileS = New String(" "c, 1025)

            Dim rc As Int64
            rc = 0

            Dim dir As String = Nothing

            'get the executable name
            rc = FindExecutableA(fileName, dir, fileS).ToInt64()

            'if Error
            If rc < ERROR_SUCCESS Then Return String.Format("Error: ({0})", rc)

            'if success, then FileS is populated, trim
            'the trailing padding and return the populated value

            Return fileS.TrimEnd()


        Catch Ex As Exception
            ' Any exception from the call, including marshalling failures, is rethrown as this
            ' exception type; the browse handlers show its message and stop.
            Throw New MmmException(MmmException.UnableToFindAssociatedApplication)

        End Try

    End Function

    ''' <summary>
    ''' Returns an empty string on Cancel and on any other dialog result, so callers only need to
    ''' check for empty.
    ''' </summary>
    Private Function GetFileNameFromOpenFileDialog() As String
        Dim SelectedFileName As String = String.Empty
        Using oScriptFileBrowseDialog As New OpenFileDialog
        Const STR_TITLE As String = "Select a script file to use"
        With oScriptFileBrowseDialog
            .AddExtension = True
            .DefaultExt = "vbs"
            .Filter = STR_ScriptDialogFilter
            .Title = STR_TITLE
            ' Index 11 selects the *.vbe pair in the filter, while DefaultExt is vbs.
            .FilterIndex = 11
            ' Shortcut files are returned as the .lnk path itself rather than their target, which
            ' the post-job handler relies on.
            .DereferenceLinks = False
            Dim strFileTypeDesc As String = String.Empty
        End With

        Select Case oScriptFileBrowseDialog.ShowDialog()
            Case DialogResult.OK
                SelectedFileName = oScriptFileBrowseDialog.FileName
            Case DialogResult.Cancel
                SelectedFileName = String.Empty
        End Select
        End Using

        Return SelectedFileName

    End Function

    ''' <summary>
    ''' Same flow as the pre-script handler but with no extension blacklist, and no message when the
    ''' engine path is missing; only the engine box is enabled.
    ''' </summary>
    Private Sub CmdBrowseForPostScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBrowseForPostScript.Click
        Dim FileName As String = String.Empty
        Dim FileEngine As String
        FileName = GetFileNameFromOpenFileDialog()
        If FileName IsNot Nothing AndAlso FileName <> String.Empty Then
            txtPostScriptFile.Text = FileName
            FileEngine = String.Empty
            Try
                FileEngine = FindExecutable(FileName)
            Catch mEx As MmmException
                MessageBox.Show(mEx.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
            If FileEngine <> String.Empty Then
                FileEngine = FileEngine.Remove(FileEngine.Length - 1, 1)
                If IsPathValid(FileEngine) = True Then
                    txtPostScriptEngine.Text = FileEngine
                    chkRunPostScript.Checked = True
                    chkRunPostScript.Enabled = True
                Else
                    txtPostScriptEngine.Enabled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Single parameters window shared by both the pre- and post-script buttons.
    ''' </summary>
    Private oFrmScriptParameter As FormScriptParameters

    ''' <summary>
    ''' Reuses one non-modal window. If Show throws, for example because the window was closed and
    ''' disposed, the field is reset and the method calls itself once to build a fresh instance.
    ''' </summary>
    Private Sub showParameters()
        If oFrmScriptParameter Is Nothing Then
            oFrmScriptParameter = New FormScriptParameters
            oFrmScriptParameter.StartPosition = FormStartPosition.CenterParent
            oFrmScriptParameter.Show()
        Else
            Try
                oFrmScriptParameter.Show()
            Catch ex As Exception
                oFrmScriptParameter = Nothing
                showParameters()
            End Try
        End If
    End Sub

    Private Sub cmdShowPreParameters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowPreParameters.Click
        showParameters()
    End Sub

    Private Sub CmdShowPostParameters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdShowPostParameters.Click
        showParameters()
    End Sub

    ''' <summary>
    ''' For a .lnk whose engine lookup returns an error text, the engine step is skipped and the Run
    ''' box is simply checked and enabled, so the shortcut can run without an engine.
    ''' </summary>
    Private Sub CmdBrowseForPostJobScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBrowseForPostJobScript.Click
        Dim FileName As String = String.Empty
        Dim FileEngine As String
        FileName = GetFileNameFromOpenFileDialog()
        If FileName IsNot Nothing AndAlso FileName <> String.Empty Then
            txtPostJobScriptFile.Text = FileName
            FileEngine = String.Empty
            Try
                FileEngine = FindExecutable(FileName)
            Catch mEx As MmmException
                MessageBox.Show(mEx.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
            ' Any other result, including error text for non-.lnk files, goes through the usual
            ' trim-and-check path.
            If FileEngine <> String.Empty AndAlso Not (FileName.EndsWith(".lnk") AndAlso FileEngine.StartsWith("Error: (")) Then
                FileEngine = FileEngine.Remove(FileEngine.Length - 1, 1)
                If IsPathValid(FileEngine) = True Then
                    txtPostJobScriptEngine.Text = FileEngine
                    chkRunPostJobScript.Checked = True
                    chkRunPostJobScript.Enabled = True
                Else
                    txtPostJobScriptEngine.Enabled = True
                End If
            ElseIf FileName.EndsWith(".lnk") Then
                chkRunPostJobScript.Checked = True
                chkRunPostJobScript.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the page in the default handler; a launch failure is swallowed with no message.
    ''' </summary>
    Private Sub LinkLabel4_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked

        Try
            System.Diagnostics.Process.Start("https://portal.office.com")

        Catch ex As Exception

        End Try

    End Sub

#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Disposes the designer-created components first, then always lets the base form release
        ' itself, even if that first step throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
