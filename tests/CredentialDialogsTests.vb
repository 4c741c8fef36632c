Imports System.Windows.Forms
Imports Ellerix.Components
Imports Xunit

''' <summary>
''' The credential dialogs of 007 (Ellerix.Components) under Xvfb, against the directory stand-in.
''' </summary>
<Collection("Directory")>
Public Class CredentialDialogsTests

    <Fact>
    Public Sub NewCredential_IsSavedInTheStore()
        Dim server As String = "dc-" & Guid.NewGuid.ToString
        Using store As New frmCredentials
            ' New opens the new credential dialog; Use there adds the credential to the store.
            Dim timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       Dim entry As frmNewCreds = Application.OpenForms.OfType(Of frmNewCreds).FirstOrDefault
                                       If entry Is Nothing OrElse Not entry.Visible Then Return
                                       timer.Stop()
                                       entry.ConnectionEditor1.Server = server
                                       entry.ConnectionEditor1.Username = "SOURCE\Administrator"
                                       entry.ConnectionEditor1.Password = "Source#Pass1"
                                       entry.btnOk.PerformClick()
                                   End Sub
            store.Show()
            timer.Start()
            store.btnNew.PerformClick()
            timer.Dispose()
            Assert.Equal(server, store.lvCredentials.Items(store.lvCredentials.Items.Count - 1).Value)
        End Using
        Dim saved As clsCredentials = clsCredentials.Load
        Dim credential As Connection = saved.Single(Function(c) c.Server = server)
        Assert.Equal("Source#Pass1", credential.Password)
        saved.Remove(credential)
        saved.Save()
    End Sub

    <Fact>
    Public Sub EditedCredential_KeepsItsPassword()
        Dim server As String = "dc-" & Guid.NewGuid.ToString
        Dim stored As clsCredentials = clsCredentials.Load
        stored.AddCredential("SOURCE\Administrator", "Source#Pass1", server)
        stored.Save()
        Using store As New frmCredentials
            ' Edit changes only the server; the password box is left as it opens.
            Dim timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       Dim entry As frmNewCreds = Application.OpenForms.OfType(Of frmNewCreds).FirstOrDefault
                                       If entry Is Nothing OrElse Not entry.Visible Then Return
                                       timer.Stop()
                                       entry.ConnectionEditor1.Server = server & "-moved"
                                       entry.btnOk.PerformClick()
                                   End Sub
            store.Show()
            For Each item As Infragistics.Win.UltraWinListView.UltraListViewItem In store.lvCredentials.Items
                item.Selected = (item.Value = server)
            Next
            timer.Start()
            store.btnEdit.PerformClick()
            timer.Dispose()
        End Using
        Dim saved As clsCredentials = clsCredentials.Load
        Dim credential As Connection = saved.Single(Function(c) c.Server = server & "-moved")
        saved.Remove(credential)
        saved.Save()
        Assert.Equal("Source#Pass1", credential.Password)
    End Sub

    <Fact>
    Public Sub Connect_ListsTheDomainControllers()
        Using entry As New frmCredentialsEntryForm
            Dim connected As Connection = Nothing
            AddHandler entry.creds.Connected, Sub(c) connected = c
            entry.Show()
            ' The account and password boxes show whole beside their captions.
            For Each field As TextWithLabel In {entry.creds.txtAccount, entry.creds.txtPassword}
                Assert.InRange(field.TextBox.Left, field.Caption.Right, field.Width - field.TextBox.Width)
            Next
            ' The selector's panel shows inside the form, and its lowest row inside the panel (the designed
            ' layout has no pixel to spare: its last row of pixels may fall on the panel's edge).
            Dim panel = entry.creds.grpMain.Panel
            Assert.True(entry.RectangleToScreen(entry.ClientRectangle).Contains(panel.RectangleToScreen(panel.ClientRectangle)))
            Assert.InRange(entry.creds.btnStartURL.Bottom, 0, panel.Height + 1)
            entry.creds.Server = "localhost"
            entry.creds.Account = "SOURCE\Administrator"
            entry.creds.Password = "Source#Pass1"
            entry.creds.Connect()
            Assert.Equal("Administrator", connected.Username.Split("\"c)(1))
            Assert.Equal("srcdc1.source.example", entry.creds.txtDC.ComboBoxItems(0).ToString)
            ' A wrong password is reported, not connected.
            Dim failed As Exception = Nothing
            AddHandler entry.creds.ConnectError, Sub(ex) failed = ex
            entry.creds.Password = "wrong"
            entry.creds.Connect()
            Assert.NotNull(failed)
        End Using
    End Sub

    <Fact>
    Public Sub WebRequest_FillsTheSelectorAndTheProgramGoesOn()
        Using entry As New frmCredentialsEntryForm
            entry.Show()
            entry.creds.Server = "localhost"
            ' The caching question is answered No.
            Using timer As New Timer With {.Interval = 50}
                AddHandler timer.Tick, Sub()
                                           For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray
                                               f.DialogResult = DialogResult.No
                                           Next
                                       End Sub
                timer.Start()
                entry.creds.btnStartURL.PerformClick()
            End Using
            Dim url As String = entry.creds.Controls.Find("lblURL", True)(0).Text
            Dim reply = Threading.Tasks.Task.Run(Function()
                                                     Using web As New Net.WebClient
                                                         web.Headers(Net.HttpRequestHeader.ContentType) = "application/x-www-form-urlencoded"
                                                         Return web.UploadString(url, "username=Administrator&password=Source%23Pass1")
                                                     End Using
                                                 End Function)
            Dim until As Date = Now.AddSeconds(30)
            While (Not reply.IsCompleted OrElse entry.creds.btnStartURL.Text <> "&Request Credentials") AndAlso Now < until
                Application.DoEvents()
            End While
            Assert.Contains("Thank you", reply.Result)
            Assert.Equal("localhost\Administrator", entry.creds.Account)
            Assert.Equal("Source#Pass1", entry.creds.Password)
            ' The request has ended and the selector is ready for another.
            Assert.Equal("&Request Credentials", entry.creds.btnStartURL.Text)
        End Using
    End Sub

End Class
