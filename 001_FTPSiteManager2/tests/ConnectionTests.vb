' Saved connections: add, edit, remove; connect and disconnect.
<Collection("Program")>
Public Class ConnectionTests
    ''' <summary>
    ''' Shared fixture of the "Program" collection. It opens the main window and saves connections.
    ''' </summary>
    Private ReadOnly host As TestHost

    Public Sub New(ByVal host As TestHost)
        Me.host = host
    End Sub

    <Fact>
    Public Sub AddConnection_SavedAndListedAfterRestart()
        Using form As FormMain = host.OpenMain()
            ' The dialog handler is registered before the click that opens FormConnection2. It
            ' fills every field and presses OK.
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
        ' A second window loads the saved connections again. The entry must be listed, and its
        ' password must come back as typed.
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
                                                      ' The answer is armed before OK, because OK with a
                                                      ' blank host shows the refusal box. Cancel then
                                                      ' closes the dialog without saving.
                                                      message = TestHost.AnswerMessageBox(DialogResult.OK)
                                                      dialog.butOK.PerformClick()
                                                      dialog.butCancel.PerformClick()
                                                  End Sub)
            form.boutonAdd.PerformClick()
            ' The message text is read only after the dialog has closed.
            Assert.Contains(ResMan.GetString("EmptyHostName"), message())
            Assert.DoesNotContain("No host", Names(form.listServer))
        End Using
    End Sub

    <Fact>
    Public Sub AdjustConnectionNumber_FewerAllowed_SurplusDisconnected()
        host.SaveConnection("Pool site")
        Using form As FormMain = host.OpenMain()
            ' Ten connections are allowed, so connecting must fill all ten flags of the pool.
            g_ftpConfig.nbTransferString = "10"
            Activate(form.listServer, "Pool site")
            ' This reads the private "connected" array by reflection. The same array object is
            ' checked later, so changes made by AdjustConnectionNumber show without reading the
            ' field again.
            Dim pool() As Boolean = GetType(MultiXceedFtp).GetField("connected", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form.multiXceed)
            TestHost.WaitFor(Function() pool.All(Function(c) c) AndAlso Not form.multiXceed.IsBusy)
            g_ftpConfig.nbTransferString = "3"
            ' The adjustment runs on another task while WaitFor polls until it completes.
            Dim adjust As Task = Task.Run(Function() form.multiXceed.AdjustConnectionNumber())
            TestHost.WaitFor(Function() adjust.IsCompleted)
            ' With three connections allowed, slots 1 to 3 stay connected and slots 4 to 10 are
            ' dropped.
            Assert.Equal({True, True, True, False, False, False, False, False, False, False}, pool)
            form.multiXceed.Disconnect()
        End Using
    End Sub
End Class
