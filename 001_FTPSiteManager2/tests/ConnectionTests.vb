' Saved connections: add, edit, remove; connect and disconnect.
<Collection("Program")>
Public Class ConnectionTests
    Private ReadOnly host As TestHost

    Public Sub New(ByVal host As TestHost)
        Me.host = host
    End Sub

    <Fact>
    Public Sub AddConnection_SavedAndListedAfterRestart()
        Using form As FormMain = host.OpenMain()
            TestHost.OnDialog(Of FormConnection2)(Sub(dialog)
                                                      dialog.txtEntryName.Text = "Added site"
                                                      dialog.txtHost.Text = "127.0.0.1"
                                                      dialog.txtPort.Text = host.Port.ToString()
                                                      dialog.txtUsername.Text = TestHost.User
                                                      dialog.txtPassword.Text = TestHost.Password
                                                      dialog.butOK.PerformClick()
                                                  End Sub)
            form.boutonAdd.PerformClick()
            Assert.Contains("Added site", Names(form.listServer))
        End Using
        Using form As FormMain = host.OpenMain()
            Assert.Contains("Added site", Names(form.listServer))
            Assert.Equal(TestHost.Password, CType(g_connections("Added site"), FtpConnection).password)
        End Using
    End Sub

    <Fact>
    Public Sub AddConnection_BlankHostIsRefused()
        Using form As FormMain = host.OpenMain()
            Dim message As Func(Of String) = Nothing
            TestHost.OnDialog(Of FormConnection2)(Sub(dialog)
                                                      dialog.txtEntryName.Text = "No host"
                                                      message = TestHost.AnswerMessageBox(DialogResult.OK)
                                                      dialog.butOK.PerformClick()
                                                      dialog.butCancel.PerformClick()
                                                  End Sub)
            form.boutonAdd.PerformClick()
            Assert.Contains(ResMan.GetString("EmptyHostName"), message())
            Assert.DoesNotContain("No host", Names(form.listServer))
        End Using
    End Sub
End Class
