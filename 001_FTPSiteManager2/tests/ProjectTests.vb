Imports System.Drawing
Imports Microsoft.Win32

' Web projects: the recent-projects page, the browse tab, opening a project and its link to a
' saved connection (lmftp.ini in the project's folder).
<Collection("Program")>
Public Class ProjectTests
    Implements IDisposable
    ''' <summary>
    ''' The shared fixture for the "Program" collection, which ProgramCollection declares as an
    ''' ICollectionFixture(Of TestHost). One instance serves every test class in that collection.
    ''' </summary>
    Private ReadOnly host As TestHost
    ''' <summary>
    ''' These are set only by tests that create a saved connection or a server folder, and stay
    ''' Nothing otherwise. Dispose passes both to Steps.Forget.
    ''' </summary>
    Private site, serverFolder As String

    Public Sub New(ByVal host As TestHost)
        Me.host = host
        ' notfound.bmp ships beside the program's exe; here the program runs inside the test runner.
        Dim besideExe As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "notfound.bmp")
        ' xUnit builds a new instance for every test. The copy is skipped once the file exists,
        ' because File.Copy without overwrite throws if the target is already there.
        If Not File.Exists(besideExe) Then File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "notfound.bmp"), besideExe)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs after each test. The fields therefore name only what that one test created.
        Steps.Forget(site, serverFolder)
    End Sub

    ''' <summary>A project file (.xsc, first page index.htm) in a new folder under parent.</summary>
    Private Shared Function NewProject(ByVal parent As String, ByVal name As String, Optional ByVal ini As String = Nothing) As String
        ' CreateDirectory also creates a missing parent and returns an existing folder unchanged,
        ' so several projects can share one root that was never made beforehand.
        Dim dir As String = Directory.CreateDirectory(Path.Combine(parent, name)).FullName
        ' The [Project] section names index.htm as the first page. The recent test places its
        ' thumbnail as ~tn_index.png beside this file.
        File.WriteAllText(Path.Combine(dir, name & ".xsc"), "[Project]" & vbLf & "FirstNode=.\index.htm" & vbLf)
        ' Without ini the folder gets no lmftp.ini, which is the unlinked case the warning test
        ' relies on.
        If ini IsNot Nothing Then File.WriteAllText(Path.Combine(dir, "lmftp.ini"), ini)
        ' Returns the .xsc file, not its folder. Callers take Path.GetDirectoryName of it when
        ' they need the folder.
        Return Path.Combine(dir, name & ".xsc")
    End Function

    Private Shared Sub SetRecent(ByVal product As String, ParamArray files() As String)
        ' Clears the product's whole key first, so only the given files are listed. Passing False
        ' means a missing key does not throw.
        Registry.CurrentUser.DeleteSubKeyTree("Software\DALSATIX\" & product, False)
        Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\DALSATIX\" & product & "\HistoriqueFichiers")
        For i As Integer = 0 To files.Length - 1
            ' History values are numbered from 1 in argument order. For example, three files give
            ' Fichier1, Fichier2 and Fichier3.
            key.SetValue("Fichier" & (i + 1), files(i))
        Next
    End Sub

    Private Shared Function Unique(ByVal prefix As String) As String
        ' The first 8 of the GUID's 32 hex digits keep names unique between runs. The folder
        ' itself is not created here.
        Return Path.Combine(Path.GetTempPath(), prefix & Guid.NewGuid().ToString("N").Substring(0, 8))
    End Function

    <Fact>
    Public Sub Recent_ListsEveryProjectOfBothLists_WithThumbnailOrNotFound_LinkedSitesHidden()
        Dim root As String = Unique("fsm2-recent-")
        site = "r" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The second connection, with suffix "m", is the one a mobile project links to, so both
        ' lists carry a linked site.
        host.SaveConnection(site) : host.SaveConnection(site & "m")
        Dim link As Func(Of String, String) = Function(name) "[Connection]" & vbLf & "DisplayName=" & name & vbLf
        ' Only w2 gets an lmftp.ini naming site; w1 and w3 stay unlinked.
        Dim web() As String = {"w1", "w2", "w3"}.Select(Function(n) NewProject(root, n, If(n = "w2", link(site), Nothing))).ToArray()
        Using thumbnail As New Bitmap(40, 40)
            Using g As Graphics = Graphics.FromImage(thumbnail)
                g.Clear(Color.Red)
            End Using
            ' Only w1 gets a thumbnail, so w1 should show red and w2 the not-found image.
            thumbnail.Save(Path.Combine(root, "w1", "~tn_index.png"), Imaging.ImageFormat.Png)
        End Using
        SetRecent("Web Creator Pro 6", web)
        ' The second product's history follows the first one's, which gives the expected order w1,
        ' w2, w3, m1, m2.
        SetRecent("Mobile Creator 1", NewProject(root, "m1"), NewProject(root, "m2", link(site & "m")))
        Using form As FormMain = host.OpenMain()
            Assert.Equal({"w1", "w2", "w3", "m1", "m2"}, Steps.Names(form.ListViewRecent))
            ' The sites linked to a listed project are left out of the server list's root.
            Assert.DoesNotContain(Steps.Names(form.listServer), Function(n) n.StartsWith(site))
            ' The tile is sampled at (64, 64), a point the 40-pixel source bitmap doesn't have.
            ' The check therefore reads the image list's own tile.
            Dim tile = Function(i As Integer) CType(form.ImageListRecent.Images(form.ListViewRecent.Items(i).ImageIndex), Bitmap).GetPixel(64, 64)
            Assert.Equal(Color.Red.ToArgb(), tile(0).ToArgb())
            Using notFound As New Bitmap(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "notfound.bmp"))
                ' Compares against the copy in the test's base folder, sampled at (16, 16).
                Assert.Equal(notFound.GetPixel(16, 16).ToArgb(), tile(1).ToArgb())
            End Using
        End Using
        ' Dispose only forgets site, so the second connection is handed over here, with no server
        ' folder.
        Steps.Forget(site & "m", Nothing)
    End Sub

    ''' <summary>
    ''' Opens the File page and, on its browse tab, expands the folder's parents in the tree and
    ''' selects the folder.
    ''' </summary>
    Private Shared Sub BrowseTo(ByVal form As FormMain, ByVal folder As String)
        ' Looks among the grandchildren of RibbonFile for the control labelled "File". First
        ' throws if there is none.
        Dim fileTab As Control = form.RibbonFile.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.Cast(Of Control)).First(Function(c) c.Text = "File")
        ' A left-button mouse-down is what opens the File page here.
        Steps.Invoke(fileTab, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        form.ribTabControlOpen.SelectedTabPage = form.TabPage2
        ' Starts at the root node, whose Tag is "/".
        Dim node As TreeNode = form.UcExplorerBrowser1.tvFolders.Nodes.Cast(Of TreeNode).First(Function(n) CStr(n.Tag) = "/")
        ' Splitting on "/" and dropping empty entries turns an absolute path such as
        ' /tmp/fsm2-browse-ab12cd34 into "tmp" and "fsm2-browse-ab12cd34". Each node is expanded
        ' before its children are searched.
        For Each part As String In folder.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
            node.Expand()
            node = node.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = part)
        Next
        form.UcExplorerBrowser1.tvFolders.SelectedNode = node
    End Sub

    <Fact>
    Public Sub Browse_ListsTheProjectsOfTheChosenFolder()
        Dim root As String = Directory.CreateDirectory(Unique("fsm2-browse-")).FullName
        ' One .xsc without a [Project] header, one .wcp with a GENERAL block, and a .txt. Only the
        ' two project files should be listed, without their extensions.
        File.WriteAllText(Path.Combine(root, "one.xsc"), "FirstNode=.\index.htm")
        File.WriteAllText(Path.Combine(root, "two.wcp"), "GENERAL {" & vbLf & ".\two.htm" & vbLf)
        File.WriteAllText(Path.Combine(root, "notes.txt"), "")
        Using form As FormMain = host.OpenMain()
            BrowseTo(form, root)
            Assert.Equal({"one", "two"}, Steps.Names(form.ListView1))
        End Using
    End Sub

    <Fact>
    Public Sub OpenProject_ConnectsTheSiteNamedInItsIni()
        Dim folder As String = "p" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' One name serves as the server folder, the saved connection and the site field, so
        ' Dispose cleans up all of them.
        site = folder
        serverFolder = Directory.CreateDirectory(Path.Combine(host.ServerRoot, folder)).FullName
        File.WriteAllText(Path.Combine(serverFolder, "page.htm"), "")
        host.SaveConnection(folder)
        ' The ini links the project by DisplayName and sets the remote folder to the one just
        ' created on the server.
        Dim project As String = NewProject(Unique("fsm2-open-"), "site", "[Connection]" & vbLf & "DisplayName=" & folder & vbLf & "RemoteFolder=/" & folder & vbLf)
        Directory.CreateDirectory(Path.Combine(Path.GetDirectoryName(project), "Web"))
        ' The project's Web subfolder holds local.htm, which the local list must show after
        ' opening.
        File.WriteAllText(Path.Combine(Path.GetDirectoryName(project), "Web", "local.htm"), "")
        Using form As FormMain = host.OpenMain()
            BrowseTo(form, Path.GetDirectoryName(project))
            Steps.Choose(form.ListView1, "site")
            form.ribButOpenOK.PerformClick()
            ' WaitFor throws TimeoutException after 20 seconds if the connection never reaches the
            ' folder.
            TestHost.WaitFor(Function() form.cboRemoteDir.Text = "/" & folder)
            Assert.Contains("page.htm", Steps.Names(form.listServer))
            Assert.Contains("local.htm", Steps.Names(form.listLocal))
        End Using
    End Sub

    <Fact>
    Public Sub ProjectWithoutSite_Warns_ThenTheNextConnectLinksIt_OnlyWhileOpen()
        site = "l" & Guid.NewGuid().ToString("N").Substring(0, 8)
        host.SaveConnection(site)
        Dim project As String = NewProject(Unique("fsm2-link-"), "plain")
        ' This file should be written by the first connect after the project opens.
        Dim ini As String = Path.Combine(Path.GetDirectoryName(project), "lmftp.ini")
        ' A relative path resolves against the process's current folder. It is cleared so the
        ' final check starts without a file there, and File.Delete on a missing file doesn't
        ' throw.
        File.Delete("lmftp.ini")
        Using form As FormMain = host.OpenMain()
            BrowseTo(form, Path.GetDirectoryName(project))
            Steps.Choose(form.ListView1, "plain")
            ' The answer is armed before the click, because the box opens during it.
            Dim boxes As List(Of String) = Steps.AnswerBoxes(form, DialogResult.OK)
            form.ribButOpenOK.PerformClick()
            ' Exactly one box opens, and its text is the no-site message.
            Assert.Equal({ResMan.GetString("noProjectFTP")}, boxes)
            Assert.False(form.boutonDisconnect.Enabled)

            ' Hides the backstage so the server list underneath takes the activation.
            form.BackstageView1.Hide()
            Steps.Activate(form.listServer, site)
            TestHost.WaitFor(Function() form.boutonDisconnect.Enabled)
            ' The saved connection's remoteDir "/" becomes RemoteFolder in the written ini.
            Assert.Equal({"[Connection]", "DisplayName=" & site, "RemoteFolder=/"}, File.ReadAllLines(ini))

            ' Disconnecting closes the project: a later connect links nothing.
            form.boutonDisconnect.PerformClick()
            Steps.Activate(form.listServer, site)
            ' Waits for the second connection before checking that nothing was written.
            TestHost.WaitFor(Function() form.boutonDisconnect.Enabled)
            Assert.False(File.Exists("lmftp.ini"))
        End Using
    End Sub
End Class
