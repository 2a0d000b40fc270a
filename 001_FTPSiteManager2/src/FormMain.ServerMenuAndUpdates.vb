' Builds the server list's right-click menu from the connection state and the selection, forwards
' menu and button clicks to other form methods, and keeps labels and buttons in step with the
' connection and both file lists through CheckControlContext. Downloads go through
' DownloadFilesWrapped, which takes a collection of server entries (by default the server
' selection), clears transfer data, runs the overwrite check and only then shows progress and
' refreshes the local list. UpdateLocalFiles and UpdateServerFiles pair items across the two lists
' by displayed name, and the download one passes the newer-only option on. ExtractFilename gives
' the name part of a path only when that file exists.
Imports System.Text
Imports System.IO

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    'Context menus handler
    Protected Sub ServerContextHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        mnuServerFiles.Items.Clear()
        ' The menu is rebuilt on every open, so it is cleared first or items from earlier opens
        ' would pile up. The item held in mNewFolderServer creates a new server folder; it is only
        ' added in the connected branches.
        Dim mNewFolderServer As New ToolStripMenuItem(ResMan.GetString("NewFolder"), register.serverfolder_16x16, New EventHandler(AddressOf newFolderServer_click))


        ' All menu items are built on every call, but only those added below appear. Each one is
        ' bound to its click handler here, so an item that is not added never fires.
        Dim mConnect As New ToolStripMenuItem(Globals.ResMan.GetString("tConnect"), register.connect_16x16, New EventHandler(AddressOf boutonConnect_Click))
        Dim mAdd As New ToolStripMenuItem(Globals.ResMan.GetString("Add"), register.addconnexion_32x32, New EventHandler(AddressOf add_click))
        Dim mRemove As New ToolStripMenuItem(Globals.ResMan.GetString("Remove"), register.deleteconnexion_32x32, New EventHandler(AddressOf remove_click))
        Dim mProperties As New ToolStripMenuItem(ResMan.GetString("Properties"), register.propertiesconnexion_32x32, New EventHandler(AddressOf properties_click))


        ' When disconnected, the menu holds connection commands. With exactly one connection
        ' selected all four are enabled. With none selected only Add stays enabled. With two or
        ' more selected neither branch runs and the menu stays empty.
        If Not CurrentlyConnected() Then
            If (listServer.SelectedItems.Count = 1) Then 'enable only if one item is selected and we are not connected
                mnuServerFiles.Items.Add(mConnect)
                mnuServerFiles.Items.Add(mAdd)
                mnuServerFiles.Items.Add(mRemove)
                mnuServerFiles.Items.Add(mProperties)
            ElseIf (listServer.SelectedItems.Count = 0) Then
                mnuServerFiles.Items.Add(mConnect)
                mnuServerFiles.Items.Add(mAdd)
                mnuServerFiles.Items.Add(mRemove)
                mnuServerFiles.Items.Add(mProperties)

                ' The indexes follow the add order just above: 0 Connect, 1 Add, 2 Remove, 3
                ' Properties. Reordering the Add calls would disable the wrong items.
                mnuServerFiles.Items(0).Enabled = False
                mnuServerFiles.Items(1).Enabled = True
                mnuServerFiles.Items(2).Enabled = False
                mnuServerFiles.Items(3).Enabled = False
            End If
        Else

            Dim mRefreshServer As New ToolStripMenuItem(ResMan.GetString("Refresh"), register.refresh_16x16, New EventHandler(AddressOf refreshServer_click))
            Dim mDeleteServer As New ToolStripMenuItem(ResMan.GetString("Delete"), register.serverdelete_16x16, New EventHandler(AddressOf deleteServer_click))
            Dim mDeleteOlderServer As New ToolStripMenuItem(ResMan.GetString("DeleteOlder"), register.serverdelete_16x16, New EventHandler(AddressOf deleteOlderServer_click))
            Dim mDownloadServer As New ToolStripMenuItem(ResMan.GetString("Download"), register.serverdownload_16x16, New EventHandler(AddressOf downloadServer_click))
            Dim mRenameServer As New ToolStripMenuItem(ResMan.GetString("Rename"), register.serverrename_16x16, New EventHandler(AddressOf renameServer_click))
            Dim mSelectAllServer As New ToolStripMenuItem(ResMan.GetString("SelectAll"), Nothing, New EventHandler(AddressOf selectAllServer_click))
            Dim mOpenFileServer As New ToolStripMenuItem(ResMan.GetString("OpenFile"), register.serverexecute_16x16, New EventHandler(AddressOf openServer_click))

            ' When connected, the menu holds file commands for the remote folder. The one-item and
            ' many-item branches add the same eight items in the same order, which the index-based
            ' disabling below relies on.
            If (listServer.SelectedItems.Count = 1) Then
                mnuServerFiles.Items.Add(mDownloadServer)
                mnuServerFiles.Items.Add(mOpenFileServer)
                mnuServerFiles.Items.Add(mSelectAllServer)
                mnuServerFiles.Items.Add(mDeleteServer)
                mnuServerFiles.Items.Add(mDeleteOlderServer)
                mnuServerFiles.Items.Add(mRenameServer)
                mnuServerFiles.Items.Add(mRefreshServer)
                mnuServerFiles.Items.Add(mNewFolderServer)
            ElseIf (listServer.SelectedItems.Count > 1) Then
                mnuServerFiles.Items.Add(mDownloadServer)
                mnuServerFiles.Items.Add(mOpenFileServer)
                mnuServerFiles.Items.Add(mSelectAllServer)
                mnuServerFiles.Items.Add(mDeleteServer)
                mnuServerFiles.Items.Add(mDeleteOlderServer)
                mnuServerFiles.Items.Add(mRenameServer)
                mnuServerFiles.Items.Add(mRefreshServer)
                mnuServerFiles.Items.Add(mNewFolderServer)
                ' Index 1 is Open File and index 5 is Rename in the add order above. Both act on a
                ' single entry, so they are disabled when several entries are selected.
                mnuServerFiles.Items(1).Enabled = False
                mnuServerFiles.Items(5).Enabled = False
            Else
                ' With no server entry selected, only commands that need no selection are offered.
                mnuServerFiles.Items.Add(mSelectAllServer)
                mnuServerFiles.Items.Add(mRefreshServer)
                mnuServerFiles.Items.Add(mNewFolderServer)
            End If
        End If
    End Sub

    ''' <summary>
    ''' These handlers forward to form methods and pass no menu state along.
    ''' </summary>
    Private Sub add_click(ByVal sender As Object, ByVal e As System.EventArgs)
        AddConnection(False)
    End Sub
    Private Sub remove_click(ByVal sender As Object, ByVal e As System.EventArgs)
        RemoveSelectedConnection()
    End Sub
    Private Sub properties_click(ByVal sender As Object, ByVal e As System.EventArgs)
        EditConnectionProperties()
    End Sub
    Private Sub refreshServer_click(ByVal sender As Object, ByVal e As System.EventArgs)
        RefreshRemoteFiles()
    End Sub
    ''' <summary>
    ''' Passes showMsgs False, so an empty selection returns without any message box.
    ''' </summary>
    Private Async Sub downloadServer_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Await DownloadFilesWrapped(False)
    End Sub

    ''' <summary>
    ''' Downloads the given server items (by default the server selection) into the current local
    ''' folder; with newerOnly, local copies newer than the server's are kept without asking.
    ''' Returns False when nothing ran.
    ''' </summary>
    Private Function DownloadFilesWrapped(ByVal showMsgs As Boolean, Optional ByVal newerOnly As Boolean = False, Optional ByVal coll As Collection = Nothing) As Task(Of Boolean)
        ' An omitted collection falls back to the current server selection. An empty collection
        ' ends here with a completed False task, and nothing is cleared or shown.
        If coll Is Nothing Then coll = GetServerSelection()
        If coll.Count = 0 Then
            If showMsgs Then MsgBox(ResMan.GetString("OneOrMoreItemRequired"), MsgBoxStyle.Exclamation)
            Return Task.FromResult(False)
        End If
        ' The newer-only flags are set on m_frmFileAlreadyExists before CheckOverwritesDownload
        ' runs. This way the overwrite decision for every existing local file comes from these
        ' settings and not from a question per file.
        ClearTransferData()
        If newerOnly Then
            m_frmFileAlreadyExists.applyToAll = True
            m_frmFileAlreadyExists.overwriteNewer = True
        End If
        ' CheckOverwritesDownload receives the collection and the renames field. Only a True
        ' result leads to the progress window and a local list refresh.
        Dim ok As Boolean = CheckOverwritesDownload(coll, renames)
        If ok Then
            ShowTransferProgress(FormProgress.Actions.Download)
            RefreshLocalFiles()
        End If
        ' The cursor is reset on both outcomes. The body runs to the end synchronously, so the
        ' Task.FromResult value is already complete when callers await it.
        Cursor = DefaultCursor
        Return Task.FromResult(ok)
    End Function

    Private Sub newFolderServer_click(ByVal sender As Object, ByVal e As System.EventArgs)
        newFolderServer()
    End Sub

    Private Sub deleteOlderServer_click(ByVal sender As Object, ByVal e As System.EventArgs)
        advancedDelete()
    End Sub

    Private Sub deleteServer_click(ByVal sender As Object, ByVal e As System.EventArgs)
        DeleteServer()
    End Sub

    Private Sub openServer_click(ByVal sender As Object, ByVal e As System.EventArgs)
        ExecuteServer()
    End Sub
    Private Sub renameServer_click(ByVal sender As Object, ByVal e As System.EventArgs)
        RenameServer()
    End Sub

    ''' <summary>
    ''' Each item is selected one at a time, and the labels and buttons are updated once afterwards.
    ''' </summary>
    Private Sub selectAllServer_click(ByVal sender As Object, ByVal e As System.EventArgs)
        For i As Integer = 0 To listServer.Items.Count - 1
            listServer.Items(i).Selected = True
        Next
        CheckControlContext()
    End Sub

    ''' <summary>
    ''' Brings the counters, labels, buttons and command states in line with the connection and both
    ''' selections. It also detects a connection that dropped under the app.
    ''' </summary>
    Private Sub CheckControlContext()
        ' The check updates the window's controls, so a call from a worker thread runs it on the
        ' UI thread.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf CheckControlContext))
            Return
        End If
        ' This case applies when m_currentCon still holds a connection object but
        ' CurrentlyConnected reports it is gone.
        If ((Not m_currentCon Is Nothing) AndAlso (Not CurrentlyConnected())) Then
            ' If connected, but the tcp socket has been disconnected, 
            ' like when the server side closes the connection, update the state
            ' of the app 
            MsgBoxDisconnected()

            ' Clearing the connection object keeps this block from running again on the next call,
            ' since its first test then fails.
            m_currentCon = Nothing

            LabelServer.Text = ResMan.GetString("NotConnected")
            SwitchToRootRemote()
            RefreshRemoteFiles()
        End If
        ' When connected, Compare runs on every call, so every selection change and every Select
        ' All triggers it.
        If CurrentlyConnected Then
            Call Compare()
        End If

        ' The counter reads selected over total. For example, 3 selected of 10 gives "3 / 10"
        ' followed by the localized Items word.
        If (listLocal.SelectedItems.Count = 0) Then
            LabelNumberLocal.Text = "0  / " + listLocal.Items.Count.ToString + " " + ResMan.GetString("Items")
        Else
            LabelNumberLocal.Text = listLocal.SelectedItems.Count.ToString + " / " + listLocal.Items.Count.ToString + " " + ResMan.GetString("Items")
        End If

        If (listServer.SelectedItems.Count = 0) Then
            LabelNumberServer.Text = "0 / " + listServer.Items.Count.ToString + " " + ResMan.GetString("Items")
        Else
            LabelNumberServer.Text = listServer.SelectedItems.Count.ToString + " / " + listServer.Items.Count.ToString + " " + ResMan.GetString("Items")
        End If

        ' This block runs for both states and sets the status labels, the view style and the
        ' toolbar toggles. Connected switches the server view style to index 2. Disconnected
        ' forces large icons and index 0.
        If (CurrentlyConnected) Then
            LabelLocal.Text = ResMan.GetString("Ready")
            LabelServer.Text = ResMan.GetString("Connected") + " " + multiXceed.ServerAddress
            Me.boutonUploadSite.Enabled = True
            Me.butToggleSynchBrowsing.Enabled = True



            Me.butToggleDirCompare.Enabled = True

            ' The update buttons are disabled while a transfer runs, so no second transfer can be
            ' started from them.
            If TransferInProgress Then
                UpdateServerFilesButton.Enabled = False
                UpdateLocalFilesButton.Enabled = False
            Else
                UpdateServerFilesButton.Enabled = True
                UpdateLocalFilesButton.Enabled = True
            End If

            butUpDirRemoteXP1.Enabled = True
            serverViewStyle.Enabled = True
            serverViewStyle.SelectedIndex = 2
        Else

            ' Resets the server view to large icons and the view style box to its first entry.
            listServer.View = View.LargeIcon
            serverViewStyle.SelectedIndex = 0

            LabelLocal.Text = ResMan.GetString("Ready")
            LabelServer.Text = ResMan.GetString("NotConnected")

            ' This requires cboRemoteDir to hold at least one item, because setting SelectedIndex
            ' to 0 on an empty ComboBox throws.
            cboRemoteDir.SelectedIndex = 0
            Me.boutonUploadSite.Enabled = False
            ' The synchronized browsing and directory compare toggles are released as well as
            ' disabled, so they do not reopen in the pressed state.
            butToggleSynchBrowsing.Pressed = False
            Me.butToggleSynchBrowsing.Enabled = False
            Me.butToggleDirCompare.Enabled = False
            butToggleDirCompare.Pressed = False


            Me.UpdateServerFilesButton.Enabled = False
            Me.UpdateLocalFilesButton.Enabled = False

            butUpDirRemoteXP1.Enabled = False
            serverViewStyle.Enabled = False
        End If


        ' While search is set, the whole command-state block is skipped and the buttons keep their
        ' current state.
        If (Not search) Then

            If (CurrentlyConnected()) Then
                boutonDisconnect.Enabled = True
                ' The local commands depend on the local selection count. Rename and execute need
                ' exactly one item, and delete needs at least one. Upload also needs no transfer
                ' in progress.
                If (listLocal.SelectedItems.Count = 0) Then
                    contextualBoutonDeleteLocal.Enabled = False
                    contextualBoutonRenameLocal.Enabled = False
                    contextualBoutonExecuteLocal.Enabled = False
                    contextualBoutonUploadLocal.Enabled = False
                    butUploadXP.Enabled = False
                ElseIf (listLocal.SelectedItems.Count = 1) Then
                    contextualBoutonRenameLocal.Enabled = True
                    contextualBoutonDeleteLocal.Enabled = True
                    contextualBoutonExecuteLocal.Enabled = True
                    If TransferInProgress Then
                        contextualBoutonUploadLocal.Enabled = False
                        butUploadXP.Enabled = False
                    Else
                        contextualBoutonUploadLocal.Enabled = True
                        butUploadXP.Enabled = True
                    End If

                Else
                    contextualBoutonRenameLocal.Enabled = False
                    contextualBoutonDeleteLocal.Enabled = True
                    contextualBoutonExecuteLocal.Enabled = False
                    If TransferInProgress Then
                        contextualBoutonUploadLocal.Enabled = False
                        butUploadXP.Enabled = False
                    Else
                        contextualBoutonUploadLocal.Enabled = True
                        butUploadXP.Enabled = True
                    End If
                End If


                ' CurrentlyConnected is asked again in each selection branch. Its Else parts
                ' disable all server file commands and leave only Add among the connection
                ' buttons.
                If (listServer.SelectedItems.Count = 0) Then
                    If CurrentlyConnected() Then
                        contextualBoutonDeleteServer.Enabled = False
                        Me.AdvandcedDelete.Enabled = False
                        contextualBoutonRenameServer.Enabled = False
                        contextualBoutonDownloadServer.Enabled = False
                        butDownloadXP.Enabled = False
                        ' With nothing selected on the server, only new folder stays available,
                        ' and the connection buttons show the connected state: Disconnect on,
                        ' Connect off.
                        contextualBoutonCreateNewFolderServer.Enabled = True
                        contextualBoutonExecuteServer.Enabled = False

                        boutonProperties.Enabled = False
                        boutonRemove.Enabled = False
                        boutonAdd.Enabled = False
                        boutonConnect.Enabled = False
                        boutonDisconnect.Enabled = True
                        ApplicationCommands.Connect.Enabled = False
                        ApplicationCommands.Disconnect.Enabled = True
                    Else

                        contextualBoutonDeleteServer.Enabled = False
                        Me.AdvandcedDelete.Enabled = False
                        contextualBoutonRenameServer.Enabled = False
                        contextualBoutonDownloadServer.Enabled = False
                        butDownloadXP.Enabled = False
                        contextualBoutonCreateNewFolderServer.Enabled = False
                        contextualBoutonExecuteServer.Enabled = False

                        boutonProperties.Enabled = False
                        boutonRemove.Enabled = False
                        boutonAdd.Enabled = True
                        boutonConnect.Enabled = False
                        boutonDisconnect.Enabled = False
                        ApplicationCommands.Connect.Enabled = False
                        ApplicationCommands.Disconnect.Enabled = False
                    End If
                ElseIf listServer.SelectedItems.Count = 1 Then
                    ' With exactly one server entry, every file command is available, and download
                    ' also depends on TransferInProgress.
                    If CurrentlyConnected Then
                        contextualBoutonCreateNewFolderServer.Enabled = True
                        contextualBoutonExecuteServer.Enabled = True
                        contextualBoutonRenameServer.Enabled = True
                        contextualBoutonDeleteServer.Enabled = True
                        Me.AdvandcedDelete.Enabled = True
                        If TransferInProgress Then
                            contextualBoutonDownloadServer.Enabled = False
                            butDownloadXP.Enabled = False
                        Else
                            contextualBoutonDownloadServer.Enabled = True
                            butDownloadXP.Enabled = True
                        End If

                        boutonProperties.Enabled = False
                        boutonRemove.Enabled = False
                        boutonAdd.Enabled = False
                        boutonConnect.Enabled = False
                        boutonDisconnect.Enabled = True
                        ApplicationCommands.Connect.Enabled = False
                        ApplicationCommands.Disconnect.Enabled = True
                    Else
                        contextualBoutonExecuteServer.Enabled = False
                        contextualBoutonDeleteServer.Enabled = False
                        Me.AdvandcedDelete.Enabled = False
                        contextualBoutonRenameServer.Enabled = False
                        contextualBoutonDownloadServer.Enabled = False
                        butDownloadXP.Enabled = False
                        contextualBoutonCreateNewFolderServer.Enabled = False

                        boutonProperties.Enabled = False
                        boutonRemove.Enabled = False
                        boutonAdd.Enabled = True
                        boutonConnect.Enabled = False
                        boutonDisconnect.Enabled = False
                        ApplicationCommands.Connect.Enabled = False
                        ApplicationCommands.Disconnect.Enabled = False
                    End If
                Else
                    ' With several server entries, execute and rename are disabled because they
                    ' take one entry. Delete, advanced delete and download apply to the whole
                    ' selection.
                    If CurrentlyConnected Then
                        contextualBoutonCreateNewFolderServer.Enabled = True
                        contextualBoutonExecuteServer.Enabled = False
                        contextualBoutonRenameServer.Enabled = False
                        contextualBoutonDeleteServer.Enabled = True
                        Me.AdvandcedDelete.Enabled = True
                        If TransferInProgress Then
                            contextualBoutonDownloadServer.Enabled = False
                            butDownloadXP.Enabled = False
                        Else
                            contextualBoutonDownloadServer.Enabled = True
                            butDownloadXP.Enabled = True
                        End If

                        boutonProperties.Enabled = False
                        boutonRemove.Enabled = False
                        boutonAdd.Enabled = False
                        boutonConnect.Enabled = False
                        boutonDisconnect.Enabled = True
                        ApplicationCommands.Connect.Enabled = False
                        ApplicationCommands.Disconnect.Enabled = True
                    Else
                        contextualBoutonExecuteServer.Enabled = False
                        contextualBoutonDeleteServer.Enabled = False
                        Me.AdvandcedDelete.Enabled = False
                        contextualBoutonRenameServer.Enabled = False
                        contextualBoutonDownloadServer.Enabled = False
                        butDownloadXP.Enabled = False
                        contextualBoutonCreateNewFolderServer.Enabled = False

                        boutonProperties.Enabled = False
                        boutonRemove.Enabled = False
                        boutonAdd.Enabled = True
                        boutonConnect.Enabled = False
                        boutonDisconnect.Enabled = False
                        ApplicationCommands.Connect.Enabled = False
                        ApplicationCommands.Disconnect.Enabled = False
                    End If
                End If
            Else
                ' When disconnected, every server file command and every upload command is off,
                ' whatever is selected.
                ApplicationCommands.Disconnect.Enabled = False
                boutonDisconnect.Enabled = False
                contextualBoutonUploadLocal.Enabled = False
                butUploadXP.Enabled = False
                contextualBoutonDeleteServer.Enabled = False
                Me.AdvandcedDelete.Enabled = False
                contextualBoutonRenameServer.Enabled = False
                contextualBoutonDownloadServer.Enabled = False
                butDownloadXP.Enabled = False
                contextualBoutonExecuteServer.Enabled = False
                contextualBoutonCreateNewFolderServer.Enabled = False

                ' Here the server list shows saved connections. Properties and Connect need
                ' exactly one of them selected, Remove needs at least one, and Add is always on.
                If (listServer.SelectedItems.Count = 0) Then
                    boutonProperties.Enabled = False
                    boutonRemove.Enabled = False
                    boutonAdd.Enabled = True
                    boutonConnect.Enabled = False
                    ApplicationCommands.Connect.Enabled = False
                ElseIf listServer.SelectedItems.Count = 1 Then
                    boutonProperties.Enabled = True
                    boutonRemove.Enabled = True
                    boutonAdd.Enabled = True
                    boutonConnect.Enabled = True
                    ApplicationCommands.Connect.Enabled = True
                Else
                    boutonProperties.Enabled = False
                    boutonRemove.Enabled = True
                    boutonAdd.Enabled = True
                    boutonConnect.Enabled = False
                    ApplicationCommands.Connect.Enabled = False
                End If
                ' The local commands follow the same count rules as in the connected case. Upload
                ' is not among them because it is already disabled above.
                If (listLocal.SelectedItems.Count = 0) Then
                    contextualBoutonDeleteLocal.Enabled = False
                    contextualBoutonRenameLocal.Enabled = False
                    contextualBoutonExecuteLocal.Enabled = False
                ElseIf listLocal.SelectedItems.Count = 1 Then
                    contextualBoutonRenameLocal.Enabled = True
                    contextualBoutonDeleteLocal.Enabled = True
                    contextualBoutonExecuteLocal.Enabled = True
                Else
                    contextualBoutonRenameLocal.Enabled = False
                    contextualBoutonDeleteLocal.Enabled = True
                    contextualBoutonExecuteLocal.Enabled = False
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Awaits the update so that it runs after the click, on the UI thread.
    ''' </summary>
    Private Async Sub UpdateLocalFilesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateLocalFilesButton.Click
        Await UpdateLocalFiles()
    End Sub

    Private Async Sub UpdateServerFilesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateServerFilesButton.Click
        Await UpdateServerFiles()
    End Sub

    ''' <summary>
    ''' Downloads the server items named like the selected local items, replacing only the local
    ''' files older than the server ones.
    ''' </summary>
    Private Function UpdateLocalFiles() As Task
        ' For each selected local item, the server list is searched for the first entry with the
        ' same text and a DirEntry tag. For example, if the local selection is a.txt and b.txt and
        ' the server shows only a.txt, the collection holds one entry.
        Dim coll As New Collection
        For Each li As ListViewItem In listLocal.SelectedItems
            For Each lvi As ListViewItem In listServer.Items
                If lvi.Text = li.Text AndAlso lvi.Tag IsNot Nothing Then
                    ' Named relative to the current remote folder, as GetServerSelection gives it.
                    Dim entry As DirEntry = CType(lvi.Tag, DirEntry)
                    ' Both name fields are set to the bare listed name, so the entry points to a
                    ' name inside the current remote folder.
                    entry.filename = lvi.Text
                    entry.fullpath = lvi.Text
                    coll.Add(entry)
                    Exit For
                End If
            Next
        Next
        ' Passes showMsgs True, so an empty match set shows the one-or-more-items message. It also
        ' passes newerOnly True, so only older local copies are replaced.
        Return DownloadFilesWrapped(True, True, coll)
    End Function

    ''' <summary>
    ''' Uploads the local items named like the selected server items, replacing only the server
    ''' files older than the local ones.
    ''' </summary>
    Private Function UpdateServerFiles() As Task
        ' This is the mirror of UpdateLocalFiles. It matches each selected server item to the
        ' first local item with the same text and a non-null tag. The local tags are added
        ' unchanged, without any name rewrite.
        Dim coll As New Collection
        For Each li As ListViewItem In listServer.SelectedItems
            For Each lvi As ListViewItem In listLocal.Items
                If lvi.Text = li.Text AndAlso lvi.Tag IsNot Nothing Then
                    coll.Add(lvi.Tag)
                    Exit For
                End If
            Next
        Next
        ' The empty case is handled here with the message and a completed task, before
        ' RemoteUploadFiles is called.
        If coll.Count = 0 Then
            MsgBox(ResMan.GetString("OneOrMoreItemRequired"), MsgBoxStyle.Exclamation)
            Return Task.CompletedTask
        End If
        Return RemoteUploadFiles(coll, "", 2)
    End Function

    ''' <summary>
    ''' Returns the part after the last backslash, but only for a file that exists; every other case
    ''' returns an empty string. For example, "C:\dir\f.txt" gives "f.txt" if the file exists. A
    ''' path ending in a backslash gives empty even when the folder exists.
    ''' </summary>
    Function ExtractFilename(ByVal filepath As String) As String
        If filepath.Trim.EndsWith("\") Then
            Return String.Empty
        End If

        ' Only backslashes split the path here. A path with forward slashes only is handled as a
        ' bare name below.
        Dim pos As Integer = filepath.LastIndexOf("\"c)
        If pos = -1 Then
            'The user have input the path directly to the filename
            If File.Exists(System.Environment.CurrentDirectory & Path.DirectorySeparatorChar & filepath) Then
                Return filepath
            Else
                Return String.Empty
            End If
        End If

        If File.Exists(filepath) Then
            Return filepath.Substring(pos + 1)
        Else
            Return String.Empty
        End If
    End Function

End Class
