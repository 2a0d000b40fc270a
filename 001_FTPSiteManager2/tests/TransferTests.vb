Imports System.Reflection

' Transfers through the progress window: upload and download from each control, the answers to an
' existing target, text and binary modes, abort and the transfer log, site upload, update, open.
<Collection("Program")>
Public Class TransferTests
    Implements IDisposable
    Private ReadOnly host As TestHost
    ''' <summary>
    ''' One short unique name serves as the saved connection, the local and remote folder suffix,
    ''' and the remote file in the open test.
    ''' </summary>
    Private ReadOnly name As String = "tr" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly local, remote As String
    ''' <summary>
    ''' Set by Open so Dispose can close the sessions. It stays Nothing in a test that never opens a
    ''' window.
    ''' </summary>
    Private window As FormMain

    Public Sub New(ByVal host As TestHost)
        Me.host = host
        local = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "fsm2-" & name)).FullName
        remote = Directory.CreateDirectory(Path.Combine(host.ServerRoot, name)).FullName
    End Sub

    ''' <summary>Closes the test's FTP sessions and removes its folders.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Sessions are closed before both folder trees are deleted recursively.
        If window IsNot Nothing Then window.multiXceed.Disconnect()
        Directory.Delete(local, True)
        Directory.Delete(remote, True)
    End Sub

    ''' <summary>Writes folder/relative (folders made as needed), dated when a date is given.</summary>
    Private Shared Sub Put(ByVal folder As String, ByVal relative As String, ByVal text As String, Optional ByVal stamp As Date = Nothing)
        Dim full As String = Path.Combine(folder, relative)
        Directory.CreateDirectory(Path.GetDirectoryName(full))
        File.WriteAllText(full, text)
        ' A Date left at Nothing is the minimum date, so the stamp is applied only when a caller
        ' gives one.
        If stamp <> Nothing Then File.SetLastWriteTime(full, stamp)
    End Sub

    ''' <summary>
    ''' The window on the local folder, connected to the server folder; in active mode (passive 0)
    ''' when asked, as the connection dialog leaves a new site.
    ''' </summary>
    Private Function Open(Optional ByVal passiveMode As Integer = 1) As FormMain
        ' The remote folder and mode are changed after SaveConnection stored the connection, so
        ' they are saved again below.
        With host.SaveConnection(name)
            .remoteDir = "/" & name
            .passiveMode = passiveMode
        End With
        SaveConnections()
        ' OpenMain empties g_connections before building the window, so the window reads back the
        ' connection as saved.
        Dim form As FormMain = host.OpenMain()
        window = form
        form.LmSystemCombo1.CurrentDir = local
        Activate(form.listServer, name)
        ' Activating the site connects it. The wait ends when the remote folder box shows the
        ' test's folder, and throws after 20 seconds.
        TestHost.WaitFor(Function() form.cboRemoteDir.Text = "/" & name)
        ' Earlier windows of the run stay subscribed to the shared ribbon commands.
        For Each command As Elegant.Ui.Command In {ApplicationCommands.Upload, ApplicationCommands.Download}
            ' Reads the command's private Executed delegate list through reflection.
            Dim field As FieldInfo = GetType(Elegant.Ui.Command).GetField("Executed", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim handlers As [Delegate] = field.GetValue(command)
            For Each h As [Delegate] In handlers.GetInvocationList()
                ' Drops every handler whose target is not this window. Without this, one Upload or
                ' Download click would also run in each window from earlier tests.
                If h.Target IsNot form Then handlers = [Delegate].Remove(handlers, h)
            Next
            ' The trimmed list is written back into the shared command.
            field.SetValue(command, handlers)
        Next
        Return form
    End Function

    ''' <summary>Runs act on the UI thread once ready holds.</summary>
    Private Shared Function Later(ByVal ready As Func(Of Boolean), ByVal act As Action) As Timer
        Dim timer As New Timer With {.Interval = 50}
        ' A Windows Forms timer ticks on the UI thread, and only while messages are pumped, either
        ' by WaitFor or by a modal dialog's loop. Disposing it first means act runs only once.
        AddHandler timer.Tick, Sub() If ready() Then timer.Dispose() : act()
        timer.Start()
        Return timer
    End Function

    ''' <summary>
    ''' Starts a transfer and waits until done holds. A modal window still open after a minute is
    ''' hidden, so a transfer that never ends fails the test instead of hanging the run.
    ''' </summary>
    Private Shared Sub Run(ByVal start As Action, ByVal done As Func(Of Boolean))
        Dim limit As Date = Now.AddMinutes(1)
        ' After one minute the guard hides every modal form. The 70-second wait then ends either
        ' by done holding or by a TimeoutException.
        Dim guard As Timer = Later(Function() Now > limit, Sub() Application.OpenForms.OfType(Of Form).Where(Function(f) f.Modal).ToList().ForEach(Sub(f) f.Hide()))
        start()
        TestHost.WaitFor(done, 70)
        ' Disposed so it can't hide dialogs in the test's later steps.
        guard.Dispose()
    End Sub

    ''' <summary>Right-clicks the named item and runs the first entry of the list's menu.</summary>
    Private Shared Sub ByMenu(ByVal list As ListView, ByVal menu As ContextMenuStrip, ByVal item As String, ByVal done As Func(Of Boolean))
        Choose(list, item)
        ' A right mouse-up at (5, 5) on the list stands for the right-click that brings up its
        ' menu.
        Steps.Invoke(list, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        Run(Sub()
                menu.Items(0).PerformClick()
                ' The menu is closed after its first entry runs, inside the transfer's start.
                menu.Close()
            End Sub, done)
    End Sub

    Private Shared Sub Drop(ByVal target As ListView, ByVal data As DataObject, ByVal done As Func(Of Boolean))
        ' The drop carries Copy both as the allowed and the chosen effect, at (5, 5), with no keys
        ' held.
        Run(Sub() Steps.Invoke(target, "OnDragDrop", New DragEventArgs(data, 0, 5, 5, DragDropEffects.Copy, DragDropEffects.Copy)), done)
    End Sub

    Private Shared Sub Click(ByVal picture As Control)
        Steps.Invoke(picture, "OnClick", EventArgs.Empty)
    End Sub

    Private Shared Function Progress(ByVal form As FormMain) As FormProgress
        ' The main window's progress window is only reachable through its private field.
        Return GetType(FormMain).GetField("m_frmProgress", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    <Fact>
    Public Sub Upload_ButtonRibbonMenuDrag_ArriveWithContents()
        Put(local, "a.bin", "alpha")
        Put(local, "dir/sub/b.bin", "beta")
        ' Each of these files contains its own name, which the check further down compares.
        For Each n As String In {"c.bin", "c2.bin", "d.bin", "e.bin"}
            Put(local, n, n)
        Next
        ' Passive mode 0 runs this upload in active mode.
        Using form As FormMain = Open(0)
            ' The first window is kept open (close when done off) until the user clicks Close.
            Choose(form.listLocal, "a.bin", "dir")
            Dim rows As Task(Of ListView.ListViewItemCollection) = Nothing
            TestHost.OnDialog(Of FormProgress)(Sub(p)
                                                   ' Only the first progress window is told to stay
                                                   ' open. It is read from a thread-pool thread and
                                                   ' closed once its Close button shows.
                                                   p.chkCloseWhenDone.Checked = False
                                                   rows = Task.Run(Function() p.getlistFileTransferItems())
                                                   Later(Function() p.ButClose.Visible, Sub() p.ButClose.PerformClick())
                                               End Sub)
            ' Done means a.bin is on the server and the progress window has gone.
            Run(Sub() Click(form.butUploadXP), Function() File.Exists(Path.Combine(remote, "a.bin")) AndAlso Not Progress(form).Visible)
            Assert.Equal("beta", File.ReadAllText(Path.Combine(remote, "dir/sub/b.bin")))
            Assert.Equal("alpha", File.ReadAllText(Path.Combine(remote, "a.bin")))
            ' The progress window's rows, read from a transfer thread while it showed.
            Assert.Same(Progress(form).listFileTransfer.Items, rows.Result)
            ' The second transfer closes by itself when done.
            TestHost.OnDialog(Of FormProgress)(Sub(p) p.chkCloseWhenDone.Checked = True)
            Choose(form.listLocal, "c.bin", "c2.bin")
            Run(Sub() form.contextualBoutonUploadLocal.PerformClick(), Function() File.Exists(Path.Combine(remote, "c.bin")) AndAlso Not Progress(form).Visible)
            ' Close when done takes each row's bar out of the list; a column change still reaches
            ' the list's subscribers.
            Dim list As nListView = Progress(form).listFileTransfer, widened As Integer
            Assert.Empty(list.Controls.OfType(Of ProgressBar)())
            Assert.Null(list.getPB("Progressbar1"))
            AddHandler list.ColumnWidthChanged, Sub() widened += 1
            list.Columns(0).Width += 5
            ' The added 5 pixels raise ColumnWidthChanged exactly once.
            Assert.Equal(1, widened)
            ByMenu(form.listLocal, form.mnuLocalFiles, "d.bin", Function() File.Exists(Path.Combine(remote, "d.bin")))
            Choose(form.listLocal, "e.bin")
            ' A text payload marking an upload sends the local selection, here e.bin.
            Drop(form.listServer, New DataObject(DataFormats.Text, "DALSATIX.UPLOAD"), Function() File.Exists(Path.Combine(remote, "e.bin")))
            Assert.Equal({"c.bin", "d.bin", "e.bin"}, {"c.bin", "d.bin", "e.bin"}.Select(Function(n) File.ReadAllText(Path.Combine(remote, n))))
            ' A folder dropped from the desktop's file manager.
            Put(local, "drop/in/f.bin", "phi")
            ' A FileDrop of a folder sends its whole tree, down to drop/in/f.bin.
            Drop(form.listServer, New DataObject(DataFormats.FileDrop, {Path.Combine(local, "drop")}), Function() File.Exists(Path.Combine(remote, "drop/in/f.bin")))
            Assert.Equal("phi", File.ReadAllText(Path.Combine(remote, "drop/in/f.bin")))
            Assert.Contains("e.bin", Names(form.listServer))
        End Using
    End Sub

    <Fact>
    Public Sub Download_ButtonRibbonMenuDrag_ArriveOnDisk()
        Put(remote, "a.bin", "alpha")
        Put(remote, "dir/sub/b.bin", "beta")
        For Each n As String In {"c.bin", "d.bin", "e.bin"}
            Put(remote, n, n)
        Next
        Using form As FormMain = Open(0)
            Choose(form.listServer, "a.bin", "dir")
            ' Done once the deepest file, dir/sub/b.bin, is on disk.
            Run(Sub() Click(form.butDownloadXP), Function() File.Exists(Path.Combine(local, "dir/sub/b.bin")))
            Assert.Equal("beta", File.ReadAllText(Path.Combine(local, "dir/sub/b.bin")))
            Assert.Equal("alpha", File.ReadAllText(Path.Combine(local, "a.bin")))
            Choose(form.listServer, "c.bin")
            Run(Sub() form.contextualBoutonDownloadServer.PerformClick(), Function() File.Exists(Path.Combine(local, "c.bin")))
            ByMenu(form.listServer, form.mnuServerFiles, "d.bin", Function() File.Exists(Path.Combine(local, "d.bin")))
            Choose(form.listServer, "e.bin")
            ' The matching text payload for a download fetches the server selection e.bin.
            Drop(form.listLocal, New DataObject(DataFormats.Text, "DALSATIX.DOWNLOAD"), Function() File.Exists(Path.Combine(local, "e.bin")))
            Assert.Equal({"c.bin", "d.bin", "e.bin"}, {"c.bin", "d.bin", "e.bin"}.Select(Function(n) File.ReadAllText(Path.Combine(local, n))))
            Assert.Contains("e.bin", Names(form.listLocal))
        End Using
    End Sub

    ''' <summary>
    ''' Answers the next existing-target questions in turn: a button name of the dialog, "*" first
    ''' for the same answer for the rest, ":name" last for the new name a rename asks.
    ''' </summary>
    Private Shared Sub Answer(ByVal choices As Queue(Of String))
        TestHost.OnDialog(Of FormFileAlreadyExists)(
            Sub(d)
                ' An answer such as "Rename:o4b" splits into "Rename" and "o4b"; one without ":"
                ' gives a single element.
                Dim choice() As String = choices.Dequeue().Split(":"c)
                ' A leading "*" ticks the box that applies this answer to every later question.
                d.chkAll.Checked = choice(0).StartsWith("*")
                ' The popup's answer is armed before the button click that opens it.
                If choice.Length > 1 Then TestHost.OnDialog(Of FormTextPopup)(Sub(p)
                                                                                  p.textName.Text = choice(1)
                                                                                  p.butOK.PerformClick()
                                                                              End Sub)
                ' The next question's answer is armed before this click, so it is in place
                ' whenever that dialog opens.
                If choices.Count > 0 Then Answer(choices)
                ' "*Overwrite", for example, clicks butOverwrite. Find(...)(0) throws if no button
                ' has that name.
                CType(d.Controls.Find("but" & choice(0).TrimStart("*"c), True)(0), Button).PerformClick()
            End Sub)
    End Sub

    <Fact>
    Public Sub ExistingTarget_EachAnswer_AndSameForTheRest()
        For Each n As String In {"o1.bin", "o2.bin", "o3.bin", "o4.bin", "o5.bin"}
            ' o3's server copy is dated tomorrow and the other four yesterday. The local copies,
            ' written now, are therefore newer except o3.
            Put(remote, n, "old", If(n = "o3.bin", Now.AddDays(1), Now.AddDays(-1)))
            Put(local, n, "new")
        Next
        Using form As FormMain = Open()
            ' Asked from the last selected item back: o5 skipped, o4 renamed, o3 kept (the server
            ' copy is newer), o2 overwritten and o1 with it without asking.
            Dim answers As New Queue(Of String)({"Skip", "Rename:o4b", "OverwriteNewer", "*Overwrite"})
            Answer(answers)
            Choose(form.listLocal, "o1.bin", "o2.bin", "o3.bin", "o4.bin", "o5.bin")
            ' o4b.bin appearing shows the rename ran, which comes after the later answers in the
            ' order they are asked.
            Run(Sub() Click(form.butUploadXP), Function() File.Exists(Path.Combine(remote, "o4b.bin")))
            ' The expected contents in order are o1 new, o2 new, o3 old, o4 old, o4b new and o5
            ' old.
            Assert.Equal({"new", "new", "old", "old", "new", "old"}, {"o1", "o2", "o3", "o4", "o4b", "o5"}.Select(Function(n) File.ReadAllText(Path.Combine(remote, n & ".bin"))))
            ' Cancel transfers nothing, here on the way down (from the ribbon, which the questions
            ' leave usable).
            answers.Enqueue("Cancel")
            Answer(answers)
            Choose(form.listServer, "o5.bin")
            ' Done once the Cancel answer has been taken from the queue.
            Run(Sub() form.contextualBoutonDownloadServer.PerformClick(), Function() answers.Count = 0)
            ' The server's o5 holds "old", so the local "new" shows nothing came down.
            Assert.Equal("new", File.ReadAllText(Path.Combine(local, "o5.bin")))
        End Using
    End Sub

    <Fact>
    Public Sub TextFilesGoInAsciiMode_OthersInBinary()
        ' The .txt and .html files are expected in text mode and the .bin files in binary. Each
        ' direction sends the same bytes under both kinds of name.
        Put(local, "up.txt", "a" & vbCrLf & "b" & vbCrLf)
        Put(local, "up.bin", "a" & vbCrLf & "b" & vbCrLf)
        Put(remote, "down.html", "c" & vbLf)
        Put(remote, "down.bin", "c" & vbLf)
        Using form As FormMain = Open()
            Choose(form.listLocal, "up.txt", "up.bin")
            Run(Sub() Click(form.butUploadXP), Function() File.Exists(Path.Combine(remote, "up.bin")) AndAlso File.Exists(Path.Combine(remote, "up.txt")))
            Choose(form.listServer, "down.html", "down.bin")
            Run(Sub() Click(form.butDownloadXP), Function() File.Exists(Path.Combine(local, "down.bin")) AndAlso File.Exists(Path.Combine(local, "down.html")))
        End Using
        ' The server keeps text with its own line ends (LF), the disk with the client's (CRLF).
        Assert.Equal("a" & vbLf & "b" & vbLf, File.ReadAllText(Path.Combine(remote, "up.txt")))
        ' The binary upload keeps its CRLF as sent. These asserts run after the window is
        ' disposed.
        Assert.Equal("a" & vbCrLf & "b" & vbCrLf, File.ReadAllText(Path.Combine(remote, "up.bin")))
        Assert.Equal("c" & vbCrLf, File.ReadAllText(Path.Combine(local, "down.html")))
        Assert.Equal("c" & vbLf, File.ReadAllText(Path.Combine(local, "down.bin")))
    End Sub

    <Fact>
    Public Sub Abort_ByButtonOrClosingTheWindow_StopsTheTransfer()
        Using form As FormMain = Open()
            ' Two rounds: the first aborts by the button, the second by closing the progress
            ' window.
            For Each abort As Action(Of FormProgress) In {Sub(p As FormProgress) p.butAbort.PerformClick(), Sub(p As FormProgress) p.Close()}
                ' The name takes the server list's current item count.
                Dim big As String = "big" & form.listServer.Items.Count & ".bin"
                Using stream As New FileStream(Path.Combine(local, big), FileMode.Create)
                    ' 1L << 30 is 1,073,741,824 bytes, set by length alone. That is big enough to
                    ' still be moving when the abort comes.
                    stream.SetLength(1L << 30)
                End Using
                Dim onServer As String = Path.Combine(remote, big)
                Dim box As Func(Of String) = Nothing
                ' Once the server copy has any bytes, the confirmation box is armed to answer Yes
                ' and the abort runs.
                TestHost.OnDialog(Of FormProgress)(Sub(p) Later(Function() File.Exists(onServer) AndAlso New FileInfo(onServer).Length > 0,
                                                                Sub()
                                                                    box = TestHost.AnswerMessageBox(DialogResult.Yes)
                                                                    abort(p)
                                                                End Sub))
                ' The local folder is set again before the new file is chosen.
                form.LmSystemCombo1.CurrentDir = local
                Choose(form.listLocal, big)
                ' Done once the box has been answered and no transfer is in progress.
                Run(Sub() Click(form.butUploadXP), Function() box IsNot Nothing AndAlso Not form.TransferInProgress)
                Assert.Contains(ResMan.GetString("AbortConfirm"), box())
                Assert.False(Progress(form).Visible)
                Assert.True(form.Enabled)
                Threading.Thread.Sleep(500)
                ' After half a second the server copy is at least 1 byte and short of the full
                ' size, so the transfer stopped part-way.
                Assert.InRange(New FileInfo(onServer).Length, 1, (1L << 30) - 1)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TimeoutInBatch_ReconnectPassWhileErrorShows_ProgressWindowCloses()
        Put(local, "t.bin", "t")
        Using form As FormMain = Open()
            ' The private connected array holds one flag per pooled client. The wait needs client
            ' 1 connected and the pool idle.
            Dim pool() As Boolean = GetType(MultiXceedFtp).GetField("connected", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form.multiXceed)
            TestHost.WaitFor(Function() pool(1) AndAlso Not form.multiXceed.IsBusy)
            ' The stopped server lets the second client's folder change time out; while the error
            ' shows, the server runs again and the pool's reconnect pass (MaintainConnectionPool's)
            ' runs.
            Dim signal = Sub(name As String) Process.Start("kill", "-" & name & " " & host.Server.Id).WaitForExit()
            Dim box As Func(Of String) = Nothing
            ' Runs when the error box shows. It resumes the server, runs the reconnect pass on a
            ' pool thread, and once that ends answers the still-visible box with OK, keeping its
            ' text.
            TestHost.OnDialog(Of Form)("MessageBoxForm", Sub()
                                                             signal("CONT")
                                                             Dim pass As Task = Task.Run(Function() form.multiXceed.LaunchChangeNbQueue())
                                                             Later(Function() pass.IsCompleted, Sub() box = TestHost.AnswerMessageBox(DialogResult.OK))
                                                         End Sub)
            ' SIGSTOP freezes the server process, so the folder change gets no answer and times
            ' out.
            signal("STOP")
            Try
                Choose(form.listLocal, "t.bin")
                ' box() is Nothing until the box has been answered, so this waits for the answer
                ' itself.
                Run(Sub() Click(form.butUploadXP), Function() box IsNot Nothing AndAlso box() IsNot Nothing AndAlso Not form.TransferInProgress)
            Finally
                ' Resumed again in Finally, so a failure never leaves the shared server stopped.
                signal("CONT")
            End Try
            Assert.Contains("Timed out", box())
            Assert.False(Progress(form).Visible)
        End Using
    End Sub

    <Fact>
    Public Sub FailedItem_LandsInTheTransferLogWithItsReason()
        Put(local, "clash.bin", "x")
        ' A folder on the server with the local file's name makes the upload fail after the
        ' Overwrite answer.
        Directory.CreateDirectory(Path.Combine(remote, "clash.bin"))
        Using form As FormMain = Open()
            Answer(New Queue(Of String)({"Overwrite"}))
            Choose(form.listLocal, "clash.bin")
            Run(Sub() Click(form.butUploadXP), Function() form.m_frmLog.Visible)
            Dim row As ListViewItem = form.m_frmLog.listLog.Items.Cast(Of ListViewItem).Single()
            Assert.Equal("clash.bin", row.Text)
            ' The third column holds the reason the server gave.
            Assert.Contains("Is a directory", row.SubItems(2).Text)
            form.m_frmLog.butClose.PerformClick()
            ' The question it asked first leaves the window usable.
            Assert.True(form.Enabled)
        End Using
    End Sub

    ''' <summary>Runs the site upload with the dialog's given choice.</summary>
    Private Sub UploadSite(ByVal form As FormMain, ByVal choose As Action(Of FormUploadSite), ByVal done As Func(Of Boolean))
        TestHost.OnDialog(Of FormUploadSite)(Sub(d)
                                                 ' The source is the test's local folder and the
                                                 ' destination is left empty.
                                                 d.txtSourceDir.Text = local
                                                 d.txtDestDir.Text = ""
                                                 choose(d)
                                                 d.butOK.PerformClick()
                                             End Sub)
        ' The upload-site button opens the dialog, which the handler above fills in and confirms.
        Run(Sub() form.boutonUploadSite.PerformClick(), done)
    End Sub

    <Fact>
    Public Sub UploadSite_NewerOnly_SinceDate_AllFiles()
        ' s1 is older locally (2020) than on the server (now). s2 is newer locally (an hour ago)
        ' than on the server (2019). sub/s3 exists only locally.
        Put(local, "s1.bin", "local", #6/1/2020#)
        Put(local, "s2.bin", "local", Now.AddHours(-1))
        Put(local, "sub/s3.bin", "local")
        Put(remote, "s1.bin", "server")
        Put(remote, "s2.bin", "server", #6/1/2019#)
        Dim onServer = Function(n As String) File.ReadAllText(Path.Combine(remote, n))
        Using form As FormMain = Open()
            ' Escape sends nothing and gives the window back.
            TestHost.OnDialog(Of FormUploadSite)(Sub(d) Press(d, "Escape"))
            form.boutonUploadSite.PerformClick()
            Assert.True(form.Enabled)
            ' Newer-only keeps the server's s1 and sends s2 and sub/s3.
            UploadSite(form, Sub(d) d.radNewerFiles.Checked = True, Function() File.Exists(Path.Combine(remote, "sub/s3.bin")))
            Assert.Equal({"server", "local", "local"}, {onServer("s1.bin"), onServer("s2.bin"), onServer("sub/s3.bin")})
            ' s2 is reset to the old server copy so the date run has something to send.
            Put(remote, "s2.bin", "server", #6/1/2019#)
            UploadSite(form, Sub(d)
                                 d.radByDateTime.Checked = True
                                 ' From midnight on 1 January 2021, s2 (an hour old) qualifies and
                                 ' s1 (June 2020) doesn't.
                                 d.dtDate.Value = #1/1/2021#
                                 d.dtTime.Value = #1/1/2021#
                             End Sub, Function() onServer("s2.bin") = "local")
            Assert.Equal("server", onServer("s1.bin"))
            ' All files also sends s1, whatever its date.
            UploadSite(form, Sub(d) d.radAllFiles.Checked = True, Function() onServer("s1.bin") = "local")
        End Using
    End Sub

    <Fact>
    Public Sub UpdateServerFiles_ThenUpdateLocalFiles_NewerCopiesWin()
        Put(remote, "u1.bin", "server")
        ' u1 is newer on the server (now against 2019), and u2 is newer locally (tomorrow against
        ' 2019).
        Put(remote, "u2.bin", "server", #6/1/2019#)
        Put(local, "u1.bin", "local", #6/1/2019#)
        Put(local, "u2.bin", "local", Now.AddDays(1))
        Using form As FormMain = Open()
            Choose(form.listServer, "u1.bin", "u2.bin")
            ' Updating the server replaces only u2, the file whose local copy is newer.
            Run(Sub() form.UpdateServerFilesButton.PerformClick(), Function() File.ReadAllText(Path.Combine(remote, "u2.bin")) = "local")
            Assert.Equal("server", File.ReadAllText(Path.Combine(remote, "u1.bin")))
            ' The local selection, which brings up the Local tab and its button.
            Choose(form.listLocal, "u1.bin", "u2.bin")
            ' Choosing in the local list makes RibbonTabPage1 the current tab.
            Assert.Same(form.RibbonTabPage1, form.RibbonFile.CurrentTabPage)
            ' Updating locally brings down only u1.
            Run(Sub() form.UpdateLocalFilesButton.PerformClick(), Function() File.ReadAllText(Path.Combine(local, "u1.bin")) = "server")
            Assert.Equal("local", File.ReadAllText(Path.Combine(local, "u2.bin")))
        End Using
    End Sub

    <Fact>
    Public Sub OpenRemoteFile_DownloadedToTheCacheAndOpened()
        Dim bin As String = Directory.CreateDirectory(Path.Combine(local, "bin")).FullName
        Dim opened As String = Path.Combine(local, "opened.txt")
        ' The script writes its first argument into opened.txt, so the test learns which path the
        ' program asked to open.
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "printf %s ""$1"" > '" & opened & "'" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Put(remote, name & ".txt", "remote text")
        Dim oldPath As String = Environment.GetEnvironmentVariable("PATH")
        ' Prepends the script's folder to this process's PATH so it is found before any other
        ' xdg-open. PATH is restored in Finally.
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
        Try
            Using form As FormMain = Open()
                Choose(form.listServer, name & ".txt")
                ' Activating the item starts the download and the open. Done when the script has
                ' run.
                Run(Sub() Steps.Invoke(form.listServer, "OnItemActivate", EventArgs.Empty), Function() File.Exists(opened))
                Dim target As String = File.ReadAllText(opened)
                ' The copy lands in the temp folder under the file's own name.
                Assert.Equal(Path.Combine(Path.GetTempPath(), name & ".txt"), target)
                Assert.Equal("remote text", File.ReadAllText(target))
                File.Delete(target)
                ' The transfer is over: the other transfer buttons take the selection again.
                Choose(form.listServer, name & ".txt")
                ' The selection enables the other transfer buttons again.
                Assert.True(form.UpdateServerFilesButton.Enabled)
            End Using
        Finally
            Environment.SetEnvironmentVariable("PATH", oldPath)
        End Try
    End Sub
End Class
