Imports Microsoft.Win32
Imports System.Drawing

' Main-window jobs as a user runs them: sites, connecting, browsing, search, compare, options, help,
' layout and the start-up imports.
<Collection("Program")>
Public Class WindowJobTests
    ''' <summary>
    ''' Shared for every test in the "Program" collection, which xUnit runs one at a time. Each test
    ''' therefore gives its sites, folders and files names of their own (mostly prefixed "WJ" or
    ''' "wj-") so that they do not collide in the one server root and the saved connections.
    ''' </summary>
    Private ReadOnly host As TestHost

    Public Sub New(ByVal host As TestHost)
        Me.host = host
    End Sub

    ''' <summary>
    ''' Calls the control's protected On… method named by text, so an event can be raised without
    ''' real input. It then pumps the message loop so the handlers' follow-up work lands before the
    ''' next assert.
    ''' </summary>
    Private Shared Sub Raise(ByVal target As Control, ByVal method As String, ByVal args As EventArgs)
        Steps.Invoke(target, method, args)
        TestHost.Pump(100)
    End Sub

    ''' <summary>A click on the item of that name (it alone selected), or a double-click.</summary>
    Private Shared Sub Pick(ByVal list As ListView, ByVal text As String, Optional ByVal twice As Boolean = False)
        ' Activate stands for a double-click, and Choose for a single click that leaves only that
        ' item selected.
        If twice Then Steps.Activate(list, text) Else Steps.Choose(list, text)
        TestHost.Pump(100)
    End Sub

    ''' <summary>
    ''' A double-click on a site row connects. The wait makes the test go on only once the client
    ''' reports itself connected, because the connect finishes after the click returns.
    ''' </summary>
    Private Shared Sub Connect(ByVal form As FormMain, ByVal site As String)
        Pick(form.listServer, site, True)
        TestHost.WaitFor(Function() form.multiXceed.IsConnected)
    End Sub

    ''' <summary>
    ''' Points the connection dialog at the loopback host with the test account. The dialog is
    ''' handed back so the caller can chain the button that closes it in one expression.
    ''' </summary>
    Private Shared Function Fill(ByVal d As FormConnection2, ByVal name As String, ByVal port As String) As FormConnection2
        d.txtEntryName.Text = name
        d.txtHost.Text = "127.0.0.1"
        d.txtPort.Text = port
        d.txtUsername.Text = TestHost.User
        d.txtPassword.Text = TestHost.Password
        Return d
    End Function

    ''' <summary>Client connections open to the server on that port, as the system lists them.</summary>
    Private Shared Function Sessions(ByVal port As Integer, Optional ByVal query As String = "-Htn state established ( dport = :{0} )") As Integer
        ' The ss query has no header (-H), lists only TCP (-t) and gives numeric ports (-n), so
        ' each established client link to that destination port is exactly one output line. Output
        ' is read to the end before WaitForExit so a full pipe cannot stall the child process.
        Using ss As Process = Process.Start(New ProcessStartInfo("ss", String.Format(query, port)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim text As String = ss.StandardOutput.ReadToEnd()
            ss.WaitForExit()
            Return text.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
        End Using
    End Function


    <Fact>
    Public Sub AddConnection_ConnectButton_Connects()
        ' The marker file in the server root is what proves, once it shows up in the server list,
        ' that the root folder was listed after connecting.
        File.WriteAllText(Path.Combine(host.ServerRoot, "wj-connect.txt"), "x")
        Using form As FormMain = host.OpenMain()
            ' The handler is set up first because the dialog opens during the Add click. The
            ' Connect button saves the new site and connects at once.
            TestHost.OnDialog(Of FormConnection2)(Sub(d) Fill(d, "WJ connect", host.Port.ToString()).butConnect.PerformClick())
            form.boutonAdd.PerformClick()
            TestHost.WaitFor(Function() Names(form.listServer).Contains("wj-connect.txt"))
            Assert.True(form.multiXceed.IsConnected)
            Assert.Equal("/", form.cboRemoteDir.Text)
            form.boutonDisconnect.PerformClick()
            Assert.False(form.multiXceed.IsConnected)
        End Using
    End Sub

    <Fact>
    Public Sub EditConnection_Properties_SavedConnectedAndListedAfterRestart_OldNameFree()
        ' SaveConnection stores the site ahead of start-up so it is already listed when the window
        ' opens.
        host.SaveConnection("WJ edit")
        Directory.CreateDirectory(Path.Combine(host.ServerRoot, "wj-www"))
        Using form As FormMain = host.OpenMain()
            Pick(form.listServer, "WJ edit")
            ' The dialog opened by Properties must show the stored values, which the host check
            ' confirms. Renaming the site and giving it a start folder must then both be saved and
            ' used for this connect.
            TestHost.OnDialog(Of FormConnection2)(Sub(d)
                                                      Assert.Equal("127.0.0.1", d.txtHost.Text)
                                                      d.txtEntryName.Text = "WJ edited"
                                                      d.txtRemoteDir.Text = "/wj-www"
                                                      d.butConnect.PerformClick()
                                                  End Sub)
            form.boutonProperties.PerformClick()
            Assert.Equal("/wj-www", form.cboRemoteDir.Text)
            form.boutonDisconnect.PerformClick()
            ' After a disconnect the server list goes back to showing the sites, now under the new
            ' name.
            Assert.Contains("WJ edited", Names(form.listServer))
            ' The old name is free for a new site.
            TestHost.OnDialog(Of FormConnection2)(Sub(d) Fill(d, "WJ edit", host.Port.ToString()).butOK.PerformClick())
            form.boutonAdd.PerformClick()
        End Using
        ' A fresh window reads the saved sites again. Exactly one "WJ edit" must exist, with the
        ' renamed entry kept apart and its start folder stored.
        Using form As FormMain = host.OpenMain()
            Assert.Contains("WJ edited", Names(form.listServer))
            Assert.Single(Names(form.listServer), "WJ edit")
            Assert.Equal("/wj-www", CType(g_connections("WJ edited"), FtpConnection).remoteDir)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveConnection_AsksFirst_GoneAfterRestart()
        host.SaveConnection("WJ remove")
        Using form As FormMain = host.OpenMain()
            Pick(form.listServer, "WJ remove")
            ' AnswerMessageBox answers the next message box with the given button and returns a
            ' function that yields the text that box showed.
            Dim question As Func(Of String) = TestHost.AnswerMessageBox(DialogResult.No)
            form.boutonRemove.PerformClick()
            Assert.Contains(ResMan.GetString("ConfirmDelCon"), question())
            Assert.Contains("WJ remove", Names(form.listServer))
            ' Removal happens only on Yes, so the first No must leave the row in place.
            TestHost.AnswerMessageBox(DialogResult.Yes)
            form.boutonRemove.PerformClick()
            Assert.DoesNotContain("WJ remove", Names(form.listServer))
        End Using
        Using form As FormMain = host.OpenMain()
            Assert.DoesNotContain("WJ remove", Names(form.listServer))
        End Using
    End Sub

    <Fact>
    Public Sub AddConnection_PortOutOfRangeRefused_HighestPortKept()
        Using form As FormMain = host.OpenMain()
            Dim message As Func(Of String) = Nothing
            ' The message answer is armed inside the handler, before the first OK. Port 65536 is
            ' one past the highest TCP port, so it is refused, the dialog stays open, and the
            ' second OK with 65535 succeeds.
            TestHost.OnDialog(Of FormConnection2)(Sub(d)
                                                      message = TestHost.AnswerMessageBox(DialogResult.OK)
                                                      Fill(d, "WJ port", "65536").butOK.PerformClick()
                                                      d.txtPort.Text = "65535"
                                                      d.butOK.PerformClick()
                                                  End Sub)
            form.boutonAdd.PerformClick()
            Assert.Contains(ResMan.GetString("InvalidPort"), message())
        End Using
        Using form As FormMain = host.OpenMain()
            ' Reading it back after a restart shows the upper limit itself is accepted and stored
            ' as a number.
            Assert.Equal(65535, CType(g_connections("WJ port"), FtpConnection).port)
        End Using
    End Sub


    <Fact>
    Public Sub Connect_RibbonButton_DisconnectRibbonButton()
        host.SaveConnection("WJ ribbon")
        Using form As FormMain = host.OpenMain()
            Pick(form.listServer, "WJ ribbon")
            form.boutonConnect.PerformClick()
            Assert.True(form.multiXceed.IsConnected)
            Assert.True(form.boutonDisconnect.Enabled)
            form.boutonDisconnect.PerformClick()
            Assert.False(form.multiXceed.IsConnected)
            Assert.Contains("WJ ribbon", Names(form.listServer))
            ' When not connected, the remote path box shows the connection-list caption in place
            ' of a path.
            Assert.Equal(ResMan.GetString("ConnectionList"), form.cboRemoteDir.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Connect_DoubleClickAtRoot_AndContextMenu()
        host.SaveConnection("WJ menu")
        Using form As FormMain = host.OpenMain()
            Connect(form, "WJ menu")
            Assert.Equal("/", form.cboRemoteDir.Text)
            form.boutonDisconnect.PerformClick()
            Pick(form.listServer, "WJ menu")
            ' A right-button mouse-up inside the list opens the server context menu. With a site
            ' selected, its first item is the connect command.
            Raise(form.listServer, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
            Dim connectItem As ToolStripItem = form.mnuServerFiles.Items(0)
            Assert.Equal(ResMan.GetString("tConnect"), connectItem.Text)
            connectItem.PerformClick()
            ' The menu is closed by hand because PerformClick on an item does not dismiss a menu
            ' shown this way.
            form.mnuServerFiles.Close()
            Assert.True(form.multiXceed.IsConnected)
            form.boutonDisconnect.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub Connect_WrongPassword_LoginFailedNotConnected()
        ' SaveConnection returns the stored connection, so its password can be spoiled and written
        ' out again before the window loads the list.
        host.SaveConnection("WJ wrong").password = "wrong" : SaveConnections()
        Using form As FormMain = host.OpenMain()
            Dim message As Func(Of String) = TestHost.AnswerMessageBox(DialogResult.OK)
            Pick(form.listServer, "WJ wrong", True)
            Assert.Contains(ResMan.GetString("ConnectionFailed"), message())
            Assert.False(form.multiXceed.IsConnected)
            Assert.Contains("WJ wrong", Names(form.listServer))
        End Using
    End Sub

    <Fact>
    Public Sub Connect_ServerDropsLink_NoticeAndConnectionListBack()
        Dim port As Integer
        ' This test has a server process of its own on a free port, so killing it leaves the
        ' shared server running for the other tests.
        Dim server As Process = TestHost.StartServer(NewFolder("gone.txt"), port)
        Try
            host.SaveConnection("WJ drop").port = port : SaveConnections()
            Using form As FormMain = host.OpenMain()
                ' Ten pooled clients make a hang easy to see. The wait below holds until all ten
                ' links are established and the client is idle, so every pooled link is open when
                ' the server dies.
                g_ftpConfig.nbTransferString = "10"
                Connect(form, "WJ drop")
                Assert.Contains("gone.txt", Names(form.listServer))
                TestHost.WaitFor(Function() Sessions(port) = 10 AndAlso Not form.multiXceed.IsBusy)
                server.Kill() : server.WaitForExit()
                Dim notice As Func(Of String) = TestHost.AnswerMessageBox(DialogResult.OK)
                Dim clock As Stopwatch = Stopwatch.StartNew()
                ' A refresh is the first request after the server died. It must bring the
                ' connection-lost notice and return the window to the site list.
                form.contextualBoutonRefreshServer.PerformClick()
                TestHost.WaitFor(Function() notice() IsNot Nothing)
                ' No pooled client waits out its time-out (15 s) for a reply from the closed link.
                Assert.InRange(clock.Elapsed.TotalSeconds, 0, 10)
                Assert.Contains(ResMan.GetString("ConnectionLost"), notice())
                Assert.False(form.multiXceed.IsConnected)
                Assert.Contains("WJ drop", Names(form.listServer))
            End Using
        Finally
            ' Still killed here when an assert failed before the kill in the body.
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub


    <Fact>
    Public Sub BrowseLocal_FolderUpBackComboRefresh()
        ' The "N" format gives a GUID without hyphens, so the name is unique and safe as a path
        ' part. The folder sits in the Personal folder because the local list is expected to open
        ' there and show it.
        Dim name As String = "fsm2-wj-" & Guid.NewGuid().ToString("N")
        Dim root As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), name)
        Directory.CreateDirectory(Path.Combine(root, "sub"))
        File.WriteAllText(Path.Combine(root, "sub/inner.txt"), "i")
        File.WriteAllText(Path.Combine(root, "top.txt"), "t")
        Using form As FormMain = host.OpenMain()
            Pick(form.listLocal, name, True)
            ' Only this first listing is sorted before comparing; the sub-folder listing below is
            ' asserted in the order shown, with ".." first.
            Assert.Equal({"..", "sub", "top.txt"}, Names(form.listLocal).OrderBy(Function(n) n).ToArray())
            Pick(form.listLocal, "sub", True)
            Assert.Equal({"..", "inner.txt"}, Names(form.listLocal))
            Pick(form.listLocal, "..", True)
            Assert.Contains("top.txt", Names(form.listLocal))
            ' After climbing with "..", this button goes back to the folder visited before, which
            ' is why inner.txt shows again.
            form.butUpDirXP1.PerformClick()
            Assert.Contains("inner.txt", Names(form.listLocal))
            Dim combo As ComboBox = form.LmSystemCombo1.ComboBox1
            ' Combo items keep full paths ending in a backslash. Picking the entry for the test
            ' folder must navigate there as if chosen by hand.
            combo.SelectedItem = combo.Items.Cast(Of LMSystemCombo.LMSystemComboItem).First(Function(i) i.m_fullPath.EndsWith(name & "\"))
            Assert.Contains("top.txt", Names(form.listLocal))
            File.WriteAllText(Path.Combine(root, "new.txt"), "n")
            ' The list does not follow the disk by itself; new.txt appears only after the refresh.
            form.contextualBoutonRefreshLocal.PerformClick()
            Assert.Contains("new.txt", Names(form.listLocal))
        End Using
    End Sub

    <Fact>
    Public Sub BrowseLocal_ViewStyleAndColumnSort()
        Dim root As String = NewFolder("b.txt", "aaaa.txt", "cc.txt")
        Using form As FormMain = host.OpenMain()
            form.LmSystemCombo1.CurrentDir = root
            ' Index 3 of the view-style combo maps to View.List.
            form.localViewStyle.SelectedIndex = 3
            Assert.Equal(View.List, form.listLocal.View)
            ' The first click on column 1 sorts by that column and the second click reverses it.
            ' The ".." row is left out of each compare, and the reversed order must also survive a
            ' refresh.
            Raise(form.listLocal, "OnColumnClick", New ColumnClickEventArgs(1))
            Assert.Equal({"b.txt", "cc.txt", "aaaa.txt"}, Names(form.listLocal).Where(Function(n) n <> "..").ToArray())
            Raise(form.listLocal, "OnColumnClick", New ColumnClickEventArgs(1))
            form.contextualBoutonRefreshLocal.PerformClick()
            Assert.Equal({"aaaa.txt", "cc.txt", "b.txt"}, Names(form.listLocal).Where(Function(n) n <> "..").ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub BrowseRemote_FolderUpBackPathRefreshViewSort()
        Directory.CreateDirectory(Path.Combine(host.ServerRoot, "wj-r1/wj-r2"))
        ' Different sizes make the sort check meaningful: zz.txt holds 9000 bytes against 1 for
        ' aa.txt and the later new.txt.
        File.WriteAllText(Path.Combine(host.ServerRoot, "wj-r1/zz.txt"), New String("z"c, 9000))
        File.WriteAllText(Path.Combine(host.ServerRoot, "wj-r1/aa.txt"), "a")
        host.SaveConnection("WJ remote")
        Using form As FormMain = host.OpenMain()
            Connect(form, "WJ remote")
            Pick(form.listServer, "wj-r1", True)
            Pick(form.listServer, "wj-r2", True)
            Assert.Equal("/wj-r1/wj-r2", form.cboRemoteDir.Text)
            Pick(form.listServer, "..", True)
            Assert.Equal("/wj-r1", form.cboRemoteDir.Text)
            ' As on the local side, this button steps back in history (from /wj-r1 back into
            ' wj-r2) rather than up.
            form.butUpDirRemoteXP1.PerformClick()
            Assert.Equal("/wj-r1/wj-r2", form.cboRemoteDir.Text)
            form.cboRemoteDir.SelectedIndex = 0
            ' Setting SelectedIndex from code does not raise SelectionChangeCommitted, so the
            ' event is raised by hand. That makes index 0, the root "/", be browsed to as a user
            ' choice would.
            Raise(form.cboRemoteDir, "OnSelectionChangeCommitted", EventArgs.Empty)
            Assert.Equal("/", form.cboRemoteDir.Text)
            Assert.Contains("wj-r1", Names(form.listServer))
            Pick(form.listServer, "wj-r1", True)
            File.WriteAllText(Path.Combine(host.ServerRoot, "wj-r1/new.txt"), "n")
            form.contextualBoutonRefreshServer.PerformClick()
            Assert.Contains("new.txt", Names(form.listServer))
            ' Index 1 of the server view-style combo maps to View.SmallIcon.
            form.serverViewStyle.SelectedIndex = 1
            Assert.Equal(View.SmallIcon, form.listServer.View)
            Raise(form.listServer, "OnColumnClick", New ColumnClickEventArgs(1))
            ' Two clicks on column 1 give the reversed size sort, so the 9000-byte zz.txt leads
            ' the .txt files ahead of the 1-byte ones.
            Raise(form.listServer, "OnColumnClick", New ColumnClickEventArgs(1))
            Assert.Equal("zz.txt", Names(form.listServer).First(Function(n) n.EndsWith(".txt")))
            form.boutonDisconnect.PerformClick()
        End Using
    End Sub


    <Fact>
    Public Sub Search_FiltersBothLists_CtrlFEmptiesAndRestores()
        ' Rows that don't match stand side by side on both lists.
        Dim root As String = NewFolder("keep-me.txt", "other.txt", "other2.txt")
        For Each name As String In {"keep-remote.txt", "other-remote.txt", "other-remote2.txt", "other-remote3.txt"}
            File.WriteAllText(Path.Combine(host.ServerRoot, name), name)
        Next
        host.SaveConnection("WJ search")
        Using form As FormMain = host.OpenMain()
            form.LmSystemCombo1.CurrentDir = root
            Connect(form, "WJ search")
            ' Typing in the search box filters both lists at once, keeping only names containing
            ' "keep".
            form.searchText.Text = "keep"
            Assert.Equal({"keep-me.txt"}, Names(form.listLocal))
            Assert.Equal({"keep-remote.txt"}, Names(form.listServer))
            ' Ctrl+F is sent as real key presses through xdotool, since the shortcut is handled
            ' from the keyboard. The wait allows up to 5 for the box to clear.
            Process.Start("xdotool", "keydown ctrl keydown f").WaitForExit()
            Try
                TestHost.WaitFor(Function() form.searchText.Text = "", 5)
            Finally
                ' Keys are released in Finally so a failed wait does not leave Ctrl and F held
                ' down for the rest of the session.
                Process.Start("xdotool", "keyup f keyup ctrl").WaitForExit()
            End Try
            ' After the shortcut the search box must have focus, and the emptied filter must bring
            ' every row back.
            Assert.True(form.searchText.Focused)
            Assert.Contains("other.txt", Names(form.listLocal))
            Assert.Contains("other-remote.txt", Names(form.listServer))
            form.boutonDisconnect.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub CompareAndSynchronizedBrowsing_Toggles()
        Dim root As String = NewFolder("both.txt", "local-only.txt")
        ' The local both.txt is dated 2001 while the server copy is written just now, so the two
        ' sides differ by date for the compare.
        File.SetLastWriteTime(Path.Combine(root, "both.txt"), New Date(2001, 1, 1))
        File.WriteAllText(Path.Combine(host.ServerRoot, "both.txt"), "b")
        host.SaveConnection("WJ compare")
        Using form As FormMain = host.OpenMain()
            form.LmSystemCombo1.CurrentDir = root
            Connect(form, "WJ compare")
            ' The compare toggle asks a question first, which is answered No here.
            TestHost.AnswerMessageBox(DialogResult.No)
            form.butToggleDirCompare.PerformClick()
            Dim colour As Func(Of ListView, String, Color) = Function(l, n) l.Items.Cast(Of ListViewItem).First(Function(i) i.Text = n).BackColor
            ' Colours traced: a file on both sides but older locally is pink on the local side and
            ' green on the server side, and a local-only file is goldenrod-yellow.
            Assert.Equal(Color.LightPink, colour(form.listLocal, "both.txt"))
            Assert.Equal(Color.LightGoldenrodYellow, colour(form.listLocal, "local-only.txt"))
            Assert.Equal(Color.LightGreen, colour(form.listServer, "both.txt"))
            form.butToggleDirCompare.PerformClick()
            ' Turning compare off puts the rows back to the list's own background.
            Assert.Equal(form.listLocal.BackColor, colour(form.listLocal, "both.txt"))
            Directory.CreateDirectory(Path.Combine(host.ServerRoot, "wj-synch"))
            form.contextualBoutonRefreshServer.PerformClick()
            Pick(form.listServer, "wj-synch", True)
            TestHost.AnswerMessageBox(DialogResult.No)
            ' With the server list inside wj-synch, synchronized browsing is turned on after
            ' answering No to its question. This must also press the compare toggle and bring the
            ' remote path back to "/".
            form.butToggleSynchBrowsing.PerformClick()
            Assert.True(form.butToggleDirCompare.Pressed)
            Assert.Equal("/", form.cboRemoteDir.Text)
            form.boutonDisconnect.PerformClick()
            ' Disconnecting turns synchronized browsing off.
            Assert.False(form.butToggleSynchBrowsing.Pressed)
        End Using
    End Sub

    <Fact>
    Public Sub Options_SavedAndReadBack_TransfersResizePool()
        Dim port As Integer
        Dim server As Process = TestHost.StartServer(NewFolder(), port)
        ' The options are saved to the shared configuration, so the values from before are loaded
        ' here and written back in Finally.
        Dim before As New FtpConfig : before.Load()
        Try
            host.SaveConnection("WJ options").port = port : SaveConnections()
            Using form As FormMain = host.OpenMain()
                g_ftpConfig.nbTransferString = "10"
                Connect(form, "WJ options")
                ' Ten pooled links must be open before the options change, so the later drop to 3
                ' can be counted.
                TestHost.WaitFor(Function() Sessions(port) = 10)
                Dim refused As Func(Of String) = Nothing
                TestHost.OnDialog(Of FormConfig)(Sub(d)
                                                     refused = TestHost.AnswerMessageBox(DialogResult.OK)
                                                     ' The limit is 10, so 11 is refused with a message
                                                     ' and the dialog stays open for the accepted values
                                                     ' below.
                                                     d.txtMaxTransfer.Text = "11"
                                                     d.butOK.PerformClick()
                                                     d.txtMaxTransfer.Text = "3"
                                                     d.chkConfirmDisconnect.Checked = True
                                                     ' Extensions are given with a space and a leading
                                                     ' dot. They must come back stored as bare names,
                                                     ' "txt" and "md".
                                                     d.txtExtensions.Text = "txt; .md"
                                                     d.butOK.PerformClick()
                                                 End Sub)
                form.butOptions.PerformClick()
                Assert.Contains("between 1 and 10", refused())
                ' Lowering the pool size closes extra links while still connected, so only 3 stay
                ' established.
                TestHost.WaitFor(Function() Sessions(port) = 3)
                Dim after As New FtpConfig : after.Load()
                Assert.Equal("3", after.nbTransferString)
                Assert.Equal(1S, after.confirmDisconnect)
                Assert.Equal({"txt", "md"}, after.colTextExt.Cast(Of String).ToArray())
                ' With confirmDisconnect now stored as 1, Disconnect asks first, and Yes still
                ' disconnects.
                Dim question As Func(Of String) = TestHost.AnswerMessageBox(DialogResult.Yes)
                form.boutonDisconnect.PerformClick()
                Assert.Contains(ResMan.GetString("DisconnectNow"), question())
                Assert.False(form.multiXceed.IsConnected)
            End Using
        Finally
            before.Save()
            server.Kill()
        End Try
    End Sub

    ' A logging xdg-open stands in for the desktop's opener.
    <Fact>
    Public Sub Help_ButtonAndF1OpenHelpLink_DialogOpensHelpFile()
        ' PATH is changed for the whole process, so it is kept here and put back in Finally.
        Dim oldPath As String = Environment.GetEnvironmentVariable("PATH")
        Using form As FormMain = host.OpenMain()
            Dim bin As String = NewFolder(), log As String = Path.GetTempFileName()
            ' The fake opener appends its own path and arguments to the log. Each line then
            ' contains "xdg-open" followed by what was opened, and the count of matching lines is
            ' the number of opens.
            File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$0 $@"" >> " & log & vbLf)
            Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
            Dim opened As Func(Of String, Integer) = Function(text) File.ReadAllLines(log).Count(Function(l) l.Contains(text))
            Dim link As String = "xdg-open " & ResMan.GetString("HelpLink")
            Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
            Try
                form.butHelp.PerformClick()
                TestHost.WaitFor(Function() opened(link) = 1)
                ' F1 is sent as a real key to the main window. The title is anchored with ^ and $
                ' so xdotool matches that window exactly, and --sync waits for it to be found and
                ' focused.
                Process.Start("xdotool", "search --sync --name ^" & form.Text & "$ windowfocus --sync key F1").WaitForExit()
                TestHost.WaitFor(Function() opened(link) = 2)
                TestHost.OnDialog(Of FormConnection2)(Sub(d)
                                                          ' The help button in the connection dialog opens the
                                                          ' local help file beside the program, not the web
                                                          ' link. Cancel then closes the dialog without saving
                                                          ' a site.
                                                          d.ButHelp.PerformClick()
                                                          d.butCancel.PerformClick()
                                                      End Sub)
                form.boutonAdd.PerformClick()
                TestHost.WaitFor(Function() opened("xdg-open " & Application.StartupPath & "/" & ResMan.GetString("HELPFILE")) = 1)
            Finally
                Environment.SetEnvironmentVariable("PATH", oldPath)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub About_ShowsProductVersionAndLicence()
        Using form As FormMain = host.OpenMain()
            Dim shown As String = Nothing
            TestHost.OnDialog(Of FormAbout)(Sub(d)
                                                shown = d.Text & "|" & d.lblVersion.Text & "|" & d.lblLicence.Text
                                                d.butOK.PerformClick()
                                            End Sub)
            form.butAbout.PerformClick()
            ' The app name is regex-escaped so its characters match literally. The pattern also
            ' demands a dotted numeric version and the licence text "Licensed".
            Assert.Matches("^About " & System.Text.RegularExpressions.Regex.Escape(ResMan.GetString("RES_APPNAME")) & "\|Version [0-9.]+\|Licensed$", shown)
        End Using
    End Sub


    <Fact>
    Public Sub Layout_SavedOnCloseWhileConnected_RestoredAtNextStart()
        host.SaveConnection("WJ layout")
        Using form As FormMain = host.OpenMain()
            Connect(form, "WJ layout")
            ' The state is set to Normal before the bounds so the bounds set become the restore
            ' bounds that are saved.
            form.WindowState = FormWindowState.Normal
            form.Bounds = New Rectangle(40, 30, 900, 640)
            form.localViewStyle.SelectedIndex = 3
            form.ColumnLocalSize.Width = 111
            form.ColumnServerDate.Width = 150
            ' Closing while still connected must still save the layout. The client is disconnected
            ' after the close so no link stays open past this window.
            form.Close()
            form.multiXceed.Disconnect()
        End Using
        Using form As FormMain = host.OpenMain()
            Assert.Equal(View.List, form.listLocal.View)
            Assert.Equal(111, form.ColumnLocalSize.Width)
            Assert.Equal(150, form.ColumnServerDate.Width)
            Assert.Equal(New Rectangle(40, 30, 900, 640), form.RestoreBounds)
        End Using
    End Sub

    ''' <summary>
    ''' The settings are written with SaveSetting, which keeps them in the current user's registry
    ''' under the VB program-settings key. The password is encrypted with g_crypto and its key, the
    ''' form the start-up import reads back.
    ''' </summary>
    <Fact>
    Public Sub Start_ImportsLegacyConnectionOnce()
        Const app As String = "DALSATIX FTP Site Manager"
        SaveSetting(app, "Connections", "count", "1")
        For Each pair As String() In {({"EntryName", "WJ legacy"}), ({"HostName", "127.0.0.1"}), ({"Port", host.Port.ToString()}), ({"Username", TestHost.User}),
                                       ({"Password", g_crypto.Encrypt(TestHost.Password, "DalsaTix.LMFtp.Globals")}), ({"RemoteDir", "/"}), ({"LocalDir", ""}),
                                       ({"PassiveMode", "1"}), ({"StartPage", ""}), ({"UseFirewall", "0"})}
            SaveSetting(app, "Connections\Connection1", pair(0), pair(1))
        Next
        ' With this flag False the first start scans the older settings and imports them.
        Registry.CurrentUser.CreateSubKey("Software\DALSATIX\LMFTP").SetValue("scannedFTP1Connections", False)
        Try
            Using form As FormMain = host.OpenMain()
                Connect(form, "WJ legacy")
                form.boutonDisconnect.PerformClick()
            End Using
            Using form As FormMain = host.OpenMain()
                ' A second start must not import the site again: exactly one "WJ legacy" row.
                Assert.Single(Names(form.listServer).Where(Function(n) n = "WJ legacy"))
            End Using
        Finally
            ' Removes the older settings so later runs start without them.
            DeleteSetting(app, "Connections")
        End Try
    End Sub

    <Fact>
    Public Sub Start_UsesLanguageOfIniBesideProgram()
        Dim ini As String = Path.Combine(Application.StartupPath, "FTPSiteManager2.INI")
        Dim root As String = NewFolder()
        ' New Byte(2100000) holds 2,100,001 bytes, since the bound is the last index. 2,100,001 /
        ' 1024 ≈ 2050.78, shown as "2,051" with the en-US group separator.
        File.WriteAllBytes(Path.Combine(root, "big.bin"), New Byte(2100000) {})
        Try
            Using form As FormMain = host.OpenMain()
                ' With no INI beside the program the window starts in fr-CA.
                Assert.Equal("fr-CA", form.m_cultureInfo.Name)
            End Using
            File.WriteAllText(ini, "[FTPSiteManager2]" & vbCrLf & "lang=en-US" & vbCrLf)
            Using form As FormMain = host.OpenMain()
                Assert.Equal("en-US", form.m_cultureInfo.Name)
                form.LmSystemCombo1.CurrentDir = root
                Assert.Equal("2,051 " & ResMan.GetString("KB"), form.listLocal.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "big.bin").SubItems(1).Text)
            End Using
        Finally
            ' Deleted in Finally so the other tests see the default language again.
            File.Delete(ini)
        End Try
    End Sub
End Class
