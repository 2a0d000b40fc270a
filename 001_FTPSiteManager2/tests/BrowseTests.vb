' Browsing as a user does it: the local list from "/" and outside My Documents, and synchronized
' browsing of both lists.
<Collection("Program")>
Public Class BrowseTests
    ''' <summary>
    ''' Fixture shared by the "Program" collection, which xUnit hands to the constructor. Each test
    ''' opens the main window through it, and it also supplies the server folder and the saved
    ''' connections.
    ''' </summary>
    Private ReadOnly host As TestHost

    Public Sub New(ByVal host As TestHost)
        Me.host = host
    End Sub

    <Fact>
    Public Sub BrowseLocal_SortedAtStart_FromRootToAFolderOutsideDocuments_ComboShowsIt()
        ' A folder and a file are put in the Personal folder before the window opens, so the first
        ' listing holds both kinds of entry for the order check below.
        Dim docs As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Directory.CreateDirectory(Path.Combine(docs, "fsm2-bt-folder"))
        File.WriteAllText(Path.Combine(docs, "fsm2-bt-file.txt"), "f")
        ' root is a fresh temp folder, outside the Personal folder, that holds one sub-folder,
        ' "sub".
        Dim root As String = NewFolder("sub/")
        Using form As FormMain = host.OpenMain()
            Dim rows() As ListViewItem = form.listLocal.Items.Cast(Of ListViewItem).ToArray()
            ' A copy of the rows is sorted with DirEntryComparer. If the copy equals the shown
            ' list, the list was already in that order when the window opened.
            Array.Sort(rows, New DirEntryComparer())
            Assert.Equal(rows.Select(Function(i) i.Text), Names(form.listLocal))
            Dim combo As ComboBox = form.LmSystemCombo1.ComboBox1
            ' Choosing the "/" entry of the drive combo starts the local list at the file system
            ' root.
            combo.SelectedItem = combo.Items.Cast(Of LMSystemCombo.LMSystemComboItem).First(Function(i) i.m_fullPath = "/")
            ' Splitting on "/" gives each folder name from the root down. For a root of "/a/b",
            ' the parts are "a", "b" and "sub". Activating each part walks down the tree as a
            ' double-click would.
            For Each part As String In (root & "/sub").Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
                Steps.Activate(form.listLocal, part)
            Next
            ' Going up from "sub" must land back in root.
            Steps.Activate(form.listLocal, "..")
            ' Both the current directory and the selected combo item end in a backslash. When the
            ' item matches, the combo shows the folder that browsing reached.
            Assert.Equal(root & "\", form.LmSystemCombo1.CurrentDir)
            Assert.Equal(root & "\", CType(combo.SelectedItem, LMSystemCombo.LMSystemComboItem).m_fullPath)
        End Using
    End Sub

    <Fact>
    Public Sub ChangeToParentDir_FromAFolderUnderADesktopFolderOrADrive_GoesUpOneFolder()
        ' The combo must list the "bt-desk" folder under this folder with the path desk &
        ' "\bt-desk\", or the First call below throws.
        Dim desk As String = Path.Combine(Path.GetTempPath(), "fsm2-common-desktop")
        Directory.CreateDirectory(Path.Combine(desk, "bt-desk/inner"))
        Using form As FormMain = host.OpenMain()
            Dim combo As LMSystemCombo = form.LmSystemCombo1
            combo.ComboBox1.SelectedItem = combo.ComboBox1.Items.Cast(Of LMSystemCombo.LMSystemComboItem).First(Function(i) i.m_fullPath = desk & "\bt-desk\")
            Steps.Activate(form.listLocal, "inner")
            ' Going up from "inner" returns to the combo entry's path, trailing backslash
            ' included.
            combo.ChangeToParentDir()
            Assert.Equal(desk & "\bt-desk\", combo.CurrentDir)
            ' A first folder on the drive "/", such as "/tmp".
            combo.CurrentDir = Path.GetDirectoryName(NewFolder())
            combo.ChangeToParentDir()
            ' Going up from a first-level folder gives "/", not an empty path.
            Assert.Equal("/", combo.CurrentDir)
        End Using
    End Sub

    <Fact>
    Public Sub SynchronizedBrowsing_EntersTheSameFolderOnBothSides_UntilTurnedOffOrAFolderIsMissing()
        ' Both sides get "common/inner". Only the server has "remoteonly", and only the local side
        ' has "common/localonly" and "here.txt". Seeing here.txt therefore proves the local list
        ' moved.
        Directory.CreateDirectory(Path.Combine(host.ServerRoot, "common/inner"))
        Directory.CreateDirectory(Path.Combine(host.ServerRoot, "remoteonly"))
        Dim root As String = NewFolder("common/inner/", "common/inner/here.txt", "common/localonly/")
        host.SaveConnection("BT synch")
        Using form As FormMain = host.OpenMain()
            form.LmSystemCombo1.CurrentDir = root
            Steps.Activate(form.listServer, "BT synch")
            ' The test waits for the connection, then answers No to the message box that shows
            ' after connecting.
            TestHost.WaitFor(Function() form.multiXceed.IsConnected)
            TestHost.AnswerMessageBox(DialogResult.No)
            ' This turns synchronized browsing on.
            form.butToggleSynchBrowsing.PerformClick()
            Steps.Activate(form.listLocal, "common")
            ' Entering "common" locally moves the server list to "/common".
            Assert.Equal("/common", form.cboRemoteDir.Text)
            Steps.Activate(form.listServer, "inner")
            ' Entering "inner" on the server moves the local list into common/inner, where
            ' here.txt lies.
            Assert.Contains("here.txt", Names(form.listLocal))
            Steps.Activate(form.listLocal, "..")
            Assert.Equal("/common", form.cboRemoteDir.Text)
            Steps.Activate(form.listServer, "..")
            ' ".." on the server takes the local list back to root, which holds "common".
            Assert.Contains("common", Names(form.listLocal))
            ' A folder only one side has ends the pairing: ".." then moves that side alone.
            Steps.Activate(form.listServer, "remoteonly")
            Assert.False(form.butToggleSynchBrowsing.Pressed)
            Steps.Activate(form.listServer, "..")
            Assert.Contains("common", Names(form.listLocal))
            form.butToggleSynchBrowsing.PerformClick()
            Steps.Activate(form.listLocal, "common")
            Steps.Activate(form.listLocal, "localonly")
            ' "localonly" exists only locally, so entering it turns the pairing off and the server
            ' stays at "/common".
            Assert.False(form.butToggleSynchBrowsing.Pressed)
            Steps.Activate(form.listLocal, "..")
            Assert.Equal("/common", form.cboRemoteDir.Text)
            Steps.Activate(form.listLocal, "..")
            ' Two clicks leave synchronizing off. Entering "common" locally then leaves the server
            ' at "/".
            form.butToggleSynchBrowsing.PerformClick()
            form.butToggleSynchBrowsing.PerformClick()
            Steps.Activate(form.listLocal, "common")
            Assert.Equal("/", form.cboRemoteDir.Text)
            ' The session is disconnected before the window is disposed.
            form.boutonDisconnect.PerformClick()
        End Using
    End Sub
End Class
