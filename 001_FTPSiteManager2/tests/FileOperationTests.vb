Imports System.Reflection

' File jobs of both lists: new folder, rename in place, delete, open; on the server also delete
' older than a date.
<Collection("Program")>
Public Class FileOperationTests
    Implements IDisposable
    ''' <summary>
    ''' Shared fixture that opens the main window and serves the FTP folder.
    ''' </summary>
    Private ReadOnly host As TestHost
    ''' <summary>
    ''' These are set by tests that create a server site. Dispose removes both after each test.
    ''' </summary>
    Private site, serverFolder As String

    Public Sub New(ByVal host As TestHost)
        Me.host = host
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit disposes each test's instance. Forget skips values that are Nothing, so tests that
        ' never set them are unaffected.
        Steps.Forget(site, serverFolder)
    End Sub

    <Fact>
    Public Sub Local_NewFolder_TakesTheTypedName()
        ' An empty local folder, so the only entry afterward is the new one.
        Dim dir As String = NewFolder()
        Using form As FormMain = host.OpenMain()
            form.LmSystemCombo1.CurrentDir = dir
            ' The button opens the in-place edit box, and TypeLabel waits for it.
            form.contextualBoutonCreateNewFolderLocal.PerformClick()
            Steps.TypeLabel(form.listLocal, "Made")
            ' Exactly one folder exists, bearing the typed name, so no default-named folder is
            ' left behind.
            Assert.Equal({"Made"}, Directory.GetDirectories(dir).Select(AddressOf Path.GetFileName))
            Assert.Contains("Made", Steps.Names(form.listLocal))
        End Using
    End Sub

    <Fact>
    Public Sub Local_Rename_InPlace_ExistingNameRefused()
        ' Each file holds its own name as text, so the contents later show which file is which.
        Dim dir As String = NewFolder("a.txt", "taken.txt")
        Using form As FormMain = host.OpenMain()
            form.LmSystemCombo1.CurrentDir = dir
            Steps.Choose(form.listLocal, "a.txt")
            form.contextualBoutonRenameLocal.PerformClick()
            Steps.TypeLabel(form.listLocal, "b.txt")
            Assert.Equal({"b.txt", "taken.txt"}, Directory.GetFiles(dir).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
            Assert.Contains("b.txt", Steps.Names(form.listLocal))

            Steps.Choose(form.listLocal, "b.txt")
            form.contextualBoutonRenameLocal.PerformClick()
            ' The answer is armed before typing, because committing the taken name raises the
            ' error box.
            Dim message As Func(Of String) = TestHost.AnswerMessageBox(DialogResult.OK)
            Steps.TypeLabel(form.listLocal, "taken.txt")
            Assert.Contains(ResMan.GetString("RenameFailed"), message())
            ' Neither file was overwritten: b.txt still holds "a.txt" and taken.txt its own text.
            Assert.Equal("a.txt", File.ReadAllText(Path.Combine(dir, "b.txt")))
            Assert.Equal("taken.txt", File.ReadAllText(Path.Combine(dir, "taken.txt")))
            ' The list is unchanged, with ".." first.
            Assert.Equal({"..", "b.txt", "taken.txt"}, Steps.Names(form.listLocal))
        End Using
    End Sub

    ' Clicks on a selected row start a rename, which a site at the server root and My Computer refuse.
    <Fact>
    Public Sub Rename_ClicksOnASelectedRowThatCannotBeRenamed_KeepTheWindow()
        ' Storing the site lets Dispose remove this saved connection.
        site = "FO fixed"
        host.SaveConnection(site)
        Using form As FormMain = host.OpenMain()
            ' The desktop view is where the local list shows "My Computer".
            form.LmSystemCombo1.CurrentDir = "<DESKTOP>"
            For Each row As Tuple(Of ListView, String) In {Tuple.Create(form.listServer, site), Tuple.Create(form.listLocal, "My Computer")}
                ' The label bounds give a point 5 pixels in and halfway down, converted to screen
                ' coordinates because xdotool moves the real pointer.
                Dim label As Drawing.Rectangle = row.Item1.Items.Cast(Of ListViewItem).First(Function(i) i.Text = row.Item2).GetBounds(ItemBoundsPortion.Label)
                Dim point As Drawing.Point = row.Item1.PointToScreen(New Drawing.Point(label.X + 5, label.Y + label.Height \ 2))
                ' Three single clicks, 700 ms apart, so each one lands as a separate click on a
                ' row that is already selected.
                For clicks As Integer = 1 To 3
                    Process.Start("xdotool", "mousemove " & point.X & " " & point.Y & " click 1").WaitForExit()
                    TestHost.Pump(700)
                Next
                ' Afterward, the clicked row is still the only selected one.
                Assert.Equal({row.Item2}, Steps.Names(row.Item1).Where(Function(n) row.Item1.SelectedItems.Cast(Of ListViewItem).Any(Function(i) i.Text = n)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Local_Delete_FilesAndFoldersOnlyAfterYes()
        ' The folder holds a nested sub-folder, so deleting "sub" must remove its whole tree.
        Dim dir As String = NewFolder("f.txt", "keep.txt", "locked.txt", "sub/", "sub/inner/", "sub/inner/x.txt")
        ' A locked file is reported and stays; the rest of the selection is still deleted.
        Process.Start("chattr", "+i " & Path.Combine(dir, "locked.txt")).WaitForExit()
        ' The Finally block clears the immutable flag again so the folder can be removed later.
        Try
            Using form As FormMain = host.OpenMain()
                form.LmSystemCombo1.CurrentDir = dir
                Steps.Choose(form.listLocal, "f.txt", "sub")
                ' Answering No to the confirmation must delete nothing.
                Dim question As Func(Of String) = TestHost.AnswerMessageBox(DialogResult.No)
                form.contextualBoutonDeleteLocal.PerformClick()
                Assert.Contains(ResMan.GetString("ConfirmDeleteMultipleFiles"), question())
                Assert.True(File.Exists(Path.Combine(dir, "f.txt")) AndAlso Directory.Exists(Path.Combine(dir, "sub")))

                Steps.Choose(form.listLocal, "locked.txt", "f.txt", "sub")
                ' Yes confirms the delete, and OK closes the error box for locked.txt. boxes(1) is
                ' that error's text.
                Dim boxes As List(Of String) = Steps.AnswerBoxes(form, DialogResult.Yes, DialogResult.OK)
                form.contextualBoutonDeleteLocal.PerformClick()
                Assert.StartsWith(ResMan.GetString("ExceptionMsg"), boxes(1))
                ' f.txt and the whole "sub" tree are gone, while keep.txt and the locked file
                ' remain.
                Assert.Equal({"keep.txt", "locked.txt"}, Directory.GetFileSystemEntries(dir).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
                Assert.Equal({"..", "keep.txt", "locked.txt"}, Steps.Names(form.listLocal))
            End Using
        Finally
            Process.Start("chattr", "-i " & Path.Combine(dir, "locked.txt")).WaitForExit()
        End Try
    End Sub

    <Fact>
    Public Sub Local_Open_FileAndLinkThroughItsTarget()
        Dim dir As String = NewFolder("doc.txt", "target/", "target/real.txt")
        ' shortcut.lnk is a symbolic link with a relative target inside the folder.
        Process.Start("ln", "-s target/real.txt """ & Path.Combine(dir, "shortcut.lnk") & """").WaitForExit()
        Dim opened As String = Path.Combine(dir, "opened.log")
        Dim bin As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "fsm2-bin-" & Guid.NewGuid().ToString("N"))).FullName
        ' A script named xdg-open appends each argument it receives to opened.log. Put first on
        ' PATH below, it records what the program asks to open instead of opening it.
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & opened & """" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(bin, "xdg-open") & """").WaitForExit()
        Dim oldPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
        Try
            Using form As FormMain = host.OpenMain()
                form.LmSystemCombo1.CurrentDir = dir
                Steps.Choose(form.listLocal, "doc.txt")
                form.contextualBoutonExecuteLocal.PerformClick()
                Steps.Choose(form.listLocal, "shortcut.lnk")
                form.contextualBoutonExecuteLocal.PerformClick()
                ' Opening may finish after the click returns, so the test waits for both lines.
                TestHost.WaitFor(Function() File.Exists(opened) AndAlso File.ReadAllLines(opened).Length = 2)
                ' The link is opened through the full path of its target, not the link itself.
                Assert.Equal({Path.Combine(dir, "doc.txt"), Path.Combine(dir, "target", "real.txt")}, File.ReadAllLines(opened))
            End Using
        Finally
            ' The PATH restore runs even if an assert fails.
            Environment.SetEnvironmentVariable("PATH", oldPath)
        End Try
    End Sub

    ''' <summary>A fresh server folder holding the given files, and the window connected to it.</summary>
    Private Function Connected(ByVal names() As String) As FormMain
        ' A short unique name serves as the server folder, the site name and the remote directory.
        Dim folder As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 8)
        site = folder
        serverFolder = Directory.CreateDirectory(Path.Combine(host.ServerRoot, folder)).FullName
        For Each name As String In names
            Dim full As String = Path.Combine(serverFolder, name)
            ' This creates the parent folders of nested names such as "sub/inner/x.txt".
            Directory.CreateDirectory(Path.GetDirectoryName(full))
            File.WriteAllText(full, name)
        Next
        ' SaveConnection returns the new connection, so its remoteDir can be set. SaveConnections
        ' then stores that change.
        host.SaveConnection(folder).remoteDir = "/" & folder
        SaveConnections()
        Dim form As FormMain = host.OpenMain()
        Steps.Activate(form.listServer, folder)
        ' The test waits until the server list has reached the site's folder.
        TestHost.WaitFor(Function() form.cboRemoteDir.Text = "/" & folder)
        Return form
    End Function

    Private Function OnServer() As String()
        ' Entries are listed relative to the server folder, such as "sub/y.txt". Ordinal sorting
        ' puts uppercase first, which is why "Made" comes before "a.txt".
        Return Directory.GetFileSystemEntries(serverFolder, "*", SearchOption.AllDirectories).Select(Function(p) p.Substring(serverFolder.Length + 1)).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray()
    End Function

    <Fact>
    Public Sub Remote_NewFolder_TakesTheTypedName()
        Using form As FormMain = Connected({"a.txt"})
            ' Another item has the focus, as after a click on it.
            Steps.Choose(form.listServer, "a.txt")
            form.contextualBoutonCreateNewFolderServer.PerformClick()
            Steps.TypeLabel(form.listServer, "Made")
            Assert.Equal({"Made", "a.txt"}, OnServer())
            Assert.Contains("Made", Steps.Names(form.listServer))
        End Using
    End Sub

    <Fact>
    Public Sub Remote_Rename_InPlace_ExistingNameRefused()
        Using form As FormMain = Connected({"a.txt", "taken.txt"})
            Steps.Choose(form.listServer, "a.txt")
            form.contextualBoutonRenameServer.PerformClick()
            Steps.TypeLabel(form.listServer, "b.txt")
            Assert.Equal({"b.txt", "taken.txt"}, OnServer())

            Steps.Choose(form.listServer, "b.txt")
            form.contextualBoutonRenameServer.PerformClick()
            Dim message As Func(Of String) = TestHost.AnswerMessageBox(DialogResult.OK)
            Steps.TypeLabel(form.listServer, "taken.txt")
            ' A clash on the server raises the "fileExists" message, and nothing changes.
            Assert.Contains(ResMan.GetString("fileExists"), message())
            Assert.Equal({"b.txt", "taken.txt"}, OnServer())
            Assert.Equal("a.txt", File.ReadAllText(Path.Combine(serverFolder, "b.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub Remote_Delete_FilesAndFoldersThroughTheProgressWindow()
        Using form As FormMain = Connected({"f.txt", "keep.txt", "sub/inner/x.txt", "sub/y.txt"})
            Steps.Choose(form.listServer, "f.txt", "sub")
            ' This answers Yes to the delete confirmation.
            TestHost.AnswerMessageBox(DialogResult.Yes)
            form.contextualBoutonDeleteServer.PerformClick()
            Assert.Equal({"keep.txt"}, OnServer())
            Assert.Equal({"..", "keep.txt"}, Steps.Names(form.listServer))
            ' The main window is enabled again once the progress window is done.
            Assert.True(form.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Remote_DeleteFailure_AbortStops_RetryTriesAgain_IgnoreGoesOn()
        Using form As FormMain = Connected({"z-gone.txt", "y-gone.txt", "later.txt"})
            ' z-gone.txt is removed behind the list's back, so it is still shown and deleting it
            ' fails.
            File.Delete(Path.Combine(serverFolder, "z-gone.txt"))
            ' A click on the first column changes the order. later.txt surviving the Abort below
            ' shows that z-gone.txt is handled first.
            Steps.Invoke(form.listServer, "OnColumnClick", New ColumnClickEventArgs(0))
            Steps.Choose(form.listServer, "z-gone.txt", "later.txt")
            Dim boxes As List(Of String) = Steps.AnswerBoxes(form, DialogResult.Yes, DialogResult.Abort)
            form.contextualBoutonDeleteServer.PerformClick()
            ' Two boxes appear: the confirmation and the failure. Abort stops before later.txt is
            ' deleted.
            Assert.Equal(2, boxes.Count)
            Assert.Equal(ResMan.GetString("remoteDeleteFailure") & " z-gone.txt", boxes(1))
            Assert.Equal({"later.txt", "y-gone.txt"}, OnServer())

            File.Delete(Path.Combine(serverFolder, "y-gone.txt"))
            Steps.Choose(form.listServer, "y-gone.txt", "later.txt")
            ' Retry fails again with the same box, and Ignore goes on to delete later.txt.
            boxes = Steps.AnswerBoxes(form, DialogResult.Yes, DialogResult.Retry, DialogResult.Ignore)
            form.contextualBoutonDeleteServer.PerformClick()
            Assert.Equal(3, boxes.Count)
            Assert.Equal(boxes(1), boxes(2))
            Assert.Empty(OnServer())
        End Using
    End Sub

    <Fact>
    Public Sub Remote_DeleteOlderThan_RemovesOlderFilesOnly_FoldersStay()
        Using form As FormMain = Connected({"old.txt", "new.txt", "dir/old-inner.txt", "dir/new-inner.txt"})
            ' The old files get a write time far before the cutoff set in the dialog, and Refresh
            ' makes the list show the new times.
            File.SetLastWriteTime(Path.Combine(serverFolder, "old.txt"), #1/1/2001#)
            File.SetLastWriteTime(Path.Combine(serverFolder, "dir/old-inner.txt"), #1/1/2001#)
            form.contextualBoutonRefreshServer.PerformClick()
            Steps.Choose(form.listServer, "old.txt", "new.txt", "dir")
            Dim boxes As List(Of String) = Nothing
            TestHost.OnDialog(Of FormOlderThan)(Sub(dialog)
                                                    dialog.dtDate.Value = #1/1/2010#
                                                    ' Answering is armed inside the dialog handler,
                                                    ' before Return closes the dialog and the
                                                    ' confirmation shows.
                                                    boxes = Steps.AnswerBoxes(form, DialogResult.Yes)
                                                    ' Return is sent through the X server. This finds
                                                    ' the dialog by its exact caption.
                                                    Press(dialog, "Return")
                                                End Sub)
            form.AdvandcedDelete.PerformClick()
            ' Exactly one box appears: the confirmation.
            Assert.Equal({ResMan.GetString("ConfirmDeleteMultipleFiles")}, boxes)
            ' Only files older than the cutoff go; "dir" stays even though one of its files was
            ' deleted.
            Assert.Equal({"dir", "dir/new-inner.txt", "new.txt"}, OnServer())
            Assert.True(form.Enabled)
        End Using
    End Sub
End Class

''' <summary>What a user does with the lists: pick items, type a name in place, activate.</summary>
Friend Module Steps
    ''' <summary>
    ''' A fresh local folder holding the given files, each with its own name as its text (names
    ''' ending in "/" are folders).
    ''' </summary>
    Function NewFolder(ParamArray names() As String) As String
        ' Each call makes a new uniquely named folder under the temp path.
        Dim dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "fsm2-local-" & Guid.NewGuid().ToString("N"))).FullName
        For Each name As String In names
            ' A file's text is its own name, so "a.txt" contains "a.txt".
            If name.EndsWith("/") Then Directory.CreateDirectory(Path.Combine(dir, name)) Else File.WriteAllText(Path.Combine(dir, name), name)
        Next
        Return dir
    End Function

    Function Names(ByVal list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    ''' <summary>Selects the named items, the first one focused, as left clicks with Ctrl do.</summary>
    Sub Choose(ByVal list As ListView, ParamArray names() As String)
        ' Focus comes first so the selection and the focused item act as they do after a click.
        list.Focus()
        list.SelectedItems.Clear()
        For Each item As ListViewItem In list.Items
            If names.Contains(item.Text) Then item.Selected = True
        Next
        ' The first name must be in the list; otherwise First throws.
        Dim first As ListViewItem = list.Items.Cast(Of ListViewItem).First(Function(i) i.Text = names(0))
        first.Focused = True
        ' Raising mouse-up at the item's corner runs the list's click handlers. Pump then lets the
        ' queued messages run.
        Invoke(list, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, first.Bounds.X + 2, first.Bounds.Y + 2, 0))
        TestHost.Pump(50)
    End Sub

    ''' <summary>Double-click on the named item.</summary>
    Sub Activate(ByVal list As ListView, ByVal name As String)
        Choose(list, name)
        ' Activation acts on the item that Choose just selected.
        Invoke(list, "OnItemActivate", EventArgs.Empty)
    End Sub

    ''' <summary>Presses a key in the window through the X server, as the keyboard does.</summary>
    Sub Press(ByVal window As Form, ByVal key As String)
        ' Both "--sync" options wait for a window whose title matches the form's text from start
        ' to end and for the focus to reach it.
        Process.Start("xdotool", "search --sync --name ""^" & window.Text & "$"" windowfocus --sync key " & key).WaitForExit()
    End Sub

    ''' <summary>Types text into the list's open in-place edit box and presses Enter.</summary>
    Sub TypeLabel(ByVal list As ListView, ByVal text As String)
        Dim box As TextBox = Nothing
        ' Polls until the edit box is visible, with a limit of 5 passed to WaitFor.
        TestHost.WaitFor(Function()
                             box = EditBox(list)
                             Return box IsNot Nothing
                         End Function, 5)
        box.Text = text
        ' Enter, raised through OnKeyDown, commits the edit, and Pump lets the rename run.
        Invoke(box, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        TestHost.Pump(100)
    End Sub

    '''<summary>
    ''' Answers the next message boxes in turn (while the window is open) and hands back their
    ''' texts.
    ''' </summary>
    Function AnswerBoxes(ByVal window As Form, ParamArray answers() As DialogResult) As List(Of String)
        Dim texts As New List(Of String)
        Dim done As New List(Of Form)
        ' The Tick handler keeps running while a modal box pumps messages, so the box gets
        ' answered.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' Once the window closes, the timer is disposed, and this tick
                                   ' still runs to its end.
                                   If window.IsDisposed Then timer.Dispose()
                                   ' Only visible "MessageBoxForm" forms count, and the "done"
                                   ' list keeps a box from being answered twice while it closes.
                                   Dim box As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm" AndAlso Not done.Contains(f))
                                   If box Is Nothing Then Return
                                   done.Add(box)
                                   texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                   ' The nth box gets the nth answer. With Yes and then OK, the
                                   ' first box gets Yes, the second gets OK, and the timer then
                                   ' stops.
                                   box.DialogResult = answers(texts.Count - 1)
                                   If texts.Count = answers.Length Then timer.Dispose()
                               End Sub
        timer.Start()
        ' The list is returned at once and fills as boxes appear, so callers read it after the
        ' click that raises them.
        Return texts
    End Function

    ''' <summary>Removes a test's saved connection and server folder.</summary>
    Sub Forget(ByVal site As String, ByVal serverFolder As String)
        ' The removal is saved so that later windows no longer load the connection.
        If site IsNot Nothing AndAlso g_connections.Contains(site) Then g_connections.Remove(site) : SaveConnections()
        If serverFolder IsNot Nothing AndAlso Directory.Exists(serverFolder) Then Directory.Delete(serverFolder, True)
    End Sub

    ''' <summary>Raises a control's event through its protected On… method.</summary>
    Sub Invoke(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        ' The lookup runs on the runtime type with NonPublic, so the protected On… method is found
        ' even when a base class declares it.
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    ''' <summary>Mono keeps the box in the list's inner item control.</summary>
    Private Function EditBox(ByVal list As ListView) As TextBox
        Const flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        ' Reads the private field "item_control", then its private field "edit_text_box".
        Dim items As Object = GetType(ListView).GetField("item_control", flags).GetValue(list)
        Dim box As TextBox = items.GetType().GetField("edit_text_box", flags).GetValue(items)
        ' A box counts only while it is visible, so a hidden box left from an earlier edit is not
        ' used.
        Return If(box IsNot Nothing AndAlso box.Visible, box, Nothing)
    End Function
End Module
