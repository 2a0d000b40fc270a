' Handles the remote file list and the download check for the main form: in-place renames, deletes
' and new folders on the server go through multiXceed, and right-clicks on either list build
' context menus. For a download, CheckOverwritesDownload walks the chosen entries and the remote
' subfolders, clearing and then refilling colFilestoTransfer and recording renames as it goes.
' StartDownload then hands colFilestoTransfer and a renames map to multiXceed.DownloadFiles, so
' the check has to run first. The m_frmFileAlreadyExists dialog is reused throughout, and once
' applyToAll is set its last choice applies to every later conflict. FtpOperationInProgress is
' raised for the length of a server rename.
Imports System.Globalization
Imports System.Runtime.InteropServices


Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Polls the keyboard on each tick and takes the bitwise And of the two states reported for F
    ''' and Ctrl; a nonzero result counts as True. In that case it shows the tools ribbon tab and
    ''' moves the focus to an emptied search box. listServer_AfterLabelEdit also switches this timer
    ''' on.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As System.EventArgs) Handles Timer1.Tick
        If (GetAsyncKeyState(Keys.F) And GetAsyncKeyState(Keys.ControlKey)) Then
            RibbonTabTools.Enabled = True
            RibbonTabTools.Visible = True
            searchText.Focus()
            searchText.Text = ("")
            searchText.SelectAll()
        End If
    End Sub


#Region "LISTE LOCALE"

#Region "SERVER FUNCTIONS"

#Region "LIST SERVER TREE"
    ''' <summary>
    ''' In-place renaming is blocked while the remote view is at its root.
    ''' </summary>
    Private Sub listServer_BeforeLabelEdit(sender As Object, e As System.Windows.Forms.LabelEditEventArgs) Handles listServer.BeforeLabelEdit
        If m_atRootRemote Then
            e.CancelEdit = True
        End If
    End Sub

    ''' <summary>
    ''' Runs when an in-place edit of a remote name ends. It rejects empty, unchanged and duplicate
    ''' names, renames the item on the server and then stores the new name in the item's DirEntry.
    ''' Setting e.CancelEdit makes the list keep the old label.
    ''' </summary>
    Private Sub listServer_AfterLabelEdit(sender As Object, e As System.Windows.Forms.LabelEditEventArgs) Handles listServer.AfterLabelEdit
        Dim itemRename As System.Windows.Forms.ListViewItem = listServer.Items(e.Item)
        Dim oldExtension As String
        Dim newExtension As String
        Dim pathOrExtensionChanged As Boolean
        ' Leaves only the edited item selected, so selection-based actions target it afterwards.
        listServer.SelectedItems.Clear()
        listServer.Items(e.Item).Selected = True
        If (e.Label = "" Or itemRename.Text = e.Label) Then
            e.CancelEdit = True
            Exit Sub
        End If
        pathOrExtensionChanged = False
        For i As Integer = 0 To listServer.Items.Count - 1
            Dim item As System.Windows.Forms.ListViewItem = listServer.Items(i)
            ' The edited item has the focus, so checking Focused skips its own entry; any other
            ' item with the same text cancels the edit.
            If item.Text = e.Label And Not item.Focused Then
                MsgBox(resman.GetString("fileExists"), MsgBoxStyle.Exclamation, "")
                e.CancelEdit = True
                Exit Sub
            End If
        Next i
        Try
            pathOrExtensionChanged = False
            FtpOperationInProgress = True
            ' A slash or backslash in the new label means the item moves to another path, which
            ' sets the flag that later enables Timer1.
            If InStr(e.Label, "\") <> 0 Or InStr(e.Label, "/") <> 0 Then
                pathOrExtensionChanged = True
            End If
            ' The old name is taken from the focused item. Exit Sub inside the Try still runs
            ' Finally, so FtpOperationInProgress is cleared on this path too.
            If Not multiXceed.RenameFile(listServer.FocusedItem.Text, e.Label) Then
                e.CancelEdit = True
                Exit Sub
            End If
            Dim direntry As DirEntry
            direntry = CType(itemRename.Tag, DirEntry)
            ' Only files get an extension comparison; folders leave both extensions empty, so a
            ' folder rename never sets the flag that way.
            If direntry.dType <> DirEntryType.DET_FILE Then
                oldExtension = ""
                newExtension = ""
            Else
                Dim oldDot As Integer
                Dim newDot As Integer
                oldDot = InStrRev(listServer.FocusedItem.Text, ".")
                newDot = InStrRev(e.Label, ".")
                ' When exactly one of the names has a dot, two different placeholder strings force
                ' a mismatch. For example, "a.txt" to "a" gives oldDot 4 and newDot 0, so the
                ' extensions count as changed.
                If ((oldDot = 0) Or (newDot = 0)) And Not (oldDot = 0 And newDot = 0) Then
                    oldExtension = "z"
                    newExtension = "zzz"
                ElseIf oldDot > 0 And newDot > 0 Then
                    oldExtension = Mid(listServer.FocusedItem.Text, oldDot)
                    newExtension = Mid(e.Label, newDot)
                Else
                    oldExtension = ""
                    newExtension = ""
                End If
            End If
            ' The entry is stored back into Tag after the edit, so later reads of the item see the
            ' new name.
            direntry.filename = e.Label
            direntry.fullpath = e.Label
            itemRename.Tag = direntry
            If newExtension <> oldExtension Then
                pathOrExtensionChanged = True
            End If
            If pathOrExtensionChanged Then
                Me.Timer1.Enabled = True
            End If
        Catch
            MsgBox(resman.GetString("RenameFailed"), MsgBoxStyle.Exclamation, "")
            e.CancelEdit = True
        Finally
            FtpOperationInProgress = False
        End Try
        ' Reselects and refocuses the item whether the rename succeeded or failed.
        itemRename.Selected = True
        listServer.Focus()
    End Sub

    ''' <summary>
    ''' A failed remote refresh is treated as a lost session, so the client disconnects after the
    ''' message.
    ''' </summary>
    Private Sub contextualBoutonRefreshServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles contextualBoutonRefreshServer.Click
        Try
            RefreshRemoteFiles()
        Catch
            MsgBox(resman.GetString("RemoteListingFailed"), MsgBoxStyle.Critical, "")
            Disconnect(False, False)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Only a single file or a single folder can be renamed. BeginEdit starts the in-place edit
    ''' that listServer_BeforeLabelEdit and listServer_AfterLabelEdit then handle.
    ''' </summary>
    Private Sub RenameServer()
        If RemoteSelection() <> LMFTP_SELECTION_TYPE.SINGLE_DIR And RemoteSelection() <> LMFTP_SELECTION_TYPE.SINGLE_FILE Then
            Exit Sub
        End If
        Dim itemRename As System.Windows.Forms.ListViewItem = listServer.SelectedItems(0)
        itemRename.BeginEdit()
    End Sub

    Private Sub contextualBoutonRenameServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles contextualBoutonRenameServer.Click
        RenameServer()
    End Sub

    ''' <summary>
    ''' Asks for confirmation before deleting the remote selection. Only a single file gets its name
    ''' in the question; a single folder and any multiple selection get the generic text.
    ''' </summary>
    Private Sub DeleteServer()
        Dim answer As Integer
        If RemoteSelection() = LMFTP_SELECTION_TYPE.NONE Then
            MsgBox(resman.GetString("OneOrMoreItemRequired"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim ask As String
        If RemoteSelection() = LMFTP_SELECTION_TYPE.SINGLE_FILE Then
            ask = resman.GetString("ConfirmDeleteSingleFile") & " " & listServer.SelectedItems.Item(0).Text & " ?"
        Else
            ask = resman.GetString("ConfirmDeleteMultipleFiles")
        End If
        ' The MsgBox result is cast to Integer and compared with MsgBoxResult.Yes; any other
        ' answer leaves without deleting.
        answer = CInt(MsgBox(ask, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ""))
        If answer <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        DeleteRemoteFiles(Nothing)
    End Sub

    Private Sub contextualBoutonDeleteServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles contextualBoutonDeleteServer.Click
        DeleteServer()
    End Sub

    ''' <summary>
    ''' Creates a remote folder with a free default name and then opens it for in-place renaming.
    ''' </summary>
    Private Sub newFolderServer()
        Me.Cursor = Cursors.WaitCursor
        Dim tag As DirEntry

        ' Loads the icons when the image list is empty, so that IMG_FOLDER points to a loaded
        ' image.
        If imgIconsSmall.Images.Count = 0 Then
            InitBitmaps()
        End If

        Dim name As String
        Dim found As Boolean
        Dim folderNumber As Integer = 1
        ' Tries the base name first, then "(2)", "(3)" and so on, checking each against the
        ' DirEntry filenames of the listed items. For example, with "New folder" and "New folder
        ' (2)" present, the third try, "New folder (3)", is used.
        Do
            If folderNumber = 1 Then
                name = resman.GetString("NewFolder")
            Else
                name = resman.GetString("NewFolder") & " (" & folderNumber & ")"
            End If
            folderNumber = folderNumber + 1
            found = False
            For i As Integer = 0 To listServer.Items.Count - 1
                tag = CType(listServer.Items(i).Tag, DirEntry)
                If tag.filename = name Then
                    found = True
                    Exit For
                End If
            Next i

        Loop While found

        ' If the server refuses to create the folder, the cursor is restored and nothing is added
        ' to the list.
        If Not multiXceed.CreateFolder(name) Then
            Me.Cursor = Me.DefaultCursor
            Exit Sub
        End If
        Me.Cursor = Me.DefaultCursor
        Dim li As System.Windows.Forms.ListViewItem = listServer.Items.Add(name)
        li.ImageIndex = IMAGE_INDEXES.IMG_FOLDER
        li.SubItems.Add("")
        li.SubItems.Add(resman.GetString("FileFolder"))
        ' The date shown is the local clock at creation time, formatted with DATE_FORMAT, and the
        ' tag's sDate copies that same text.
        li.SubItems.Add(Format(Now, DATE_FORMAT))
        tag = New DirEntry
        tag.dType = DirEntryType.DET_DIRECTORY
        tag.filename = name
        tag.fullpath = name
        tag.lSize = 0
        tag.sDate = li.SubItems(3).Text
        li.Tag = tag
        ' Starts an in-place rename, which goes through listServer_AfterLabelEdit. That renames
        ' the focused item, so the new folder takes the focus.
        li.Focused = True
        li.BeginEdit()
    End Sub

    ''' <summary>
    ''' Add remote folder.
    ''' </summary>
    Private Sub contextualBoutonCreateNewFolderServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles contextualBoutonCreateNewFolderServer.Click
        newFolderServer()
    End Sub

    ''' <summary>
    ''' Builds a 1-based Collection of DirEntry values for the selected remote items, skipping items
    ''' with empty text. Both filename and fullpath are set to the displayed name only.
    ''' </summary>
    Private Function GetServerSelection() As Collection
        Dim filename As String
        Dim direntry As DirEntry
        Dim selection As New Collection
        Dim colIndices As Collection = CopySelectedIndexCollection(listServer.SelectedIndices)
        For i As Integer = 1 To colIndices.Count()
            filename = listServer.Items(colIndices.Item(i)).Text
            If filename <> "" Then
                direntry = CType(listServer.Items(colIndices.Item(i)).Tag, DirEntry)
                direntry.filename = filename
                direntry.fullpath = filename
                selection.Add(direntry)
            End If
        Next
        Return selection
    End Function

#End Region

#Region "UI_NEW_DOWLOAD"

#Region "CHECK DOWLOAD"

    ''' <summary>
    ''' Checks the top-level download entries against the current local list and asks the user how
    ''' to resolve each clash. It then fills colFilestoTransfer with the folders and files to fetch.
    ''' It returns False as soon as the user cancels.
    ''' </summary>
    Private Function CheckOverwritesDownload(ByVal transfer As Collection, ByRef renames As Dictionary(Of String, String)) As Boolean

        Dim entry As DirEntry
        Dim direntry As DirEntry
        colFilestoTransfer.Clear()
        ' Walks from the last entry back to the first, so that transfer.Remove(i) only shifts
        ' entries that have already been visited.
        For i As Integer = transfer.Count To 1 Step -1
            entry = CType(transfer(i), DirEntry)
            If entry.dType = DirEntryType.DET_FILE Then
                Dim again As Boolean
                again = True
                While again
                    again = False
                    Dim name As String
                    name = entry.filename
                    ' A name already chosen through a rename is the one checked against the local
                    ' list.
                    If renames.ContainsKey(entry.filename) Then name = renames(entry.filename)
                    For Each itm As ListViewItem In listLocal.Items
                        If itm.Text = name Then
                            direntry = CType(itm.Tag, DirEntry)
                            ' The dialog is only shown until applyToAll is set; after that, the
                            ' flags of the last answer decide each later conflict.
                            If Not m_frmFileAlreadyExists.applyToAll Then
                                m_frmFileAlreadyExists.sourceNameLabel.Text = entry.fullpath
                                m_frmFileAlreadyExists.targetNameLabel.Text = itm.Text

                                m_frmFileAlreadyExists.sourceSizeLabel.Text = entry.lSize & " Bytes"
                                m_frmFileAlreadyExists.targetSizeLabel.Text = direntry.lSize & " Bytes"
                                m_frmFileAlreadyExists.ShowDialog()
                            End If
                            If m_frmFileAlreadyExists.canceled Then
                                Return False
                            ElseIf m_frmFileAlreadyExists.overwriteNewer Then
                                ' With overwrite-newer, the remote file is dropped when the local
                                ' entry's sDate string is greater than the remote one. Both dates
                                ' are the DATE_FORMAT text held in the list.
                                If direntry.sDate > entry.sDate Then
                                    transfer.Remove(i)
                                End If
                            ElseIf m_frmFileAlreadyExists.rename Then
                                m_frmTextPopup.newFileName.Text = System.IO.Path.GetFileNameWithoutExtension(name)
                                m_frmTextPopup.textName.Text = System.IO.Path.GetFileNameWithoutExtension(name)
                                m_frmTextPopup.ShowDialog()
                                If m_frmTextPopup.canceled Then
                                    transfer.Remove(i)
                                Else
                                    Dim ext As String
                                    ext = System.IO.Path.GetExtension(entry.filename)
                                    renames.Item(entry.filename) = m_frmTextPopup.getnameText() & ext
                                    again = True
                                End If
                            ElseIf m_frmFileAlreadyExists.skip Then
                                transfer.Remove(i)
                            End If
                            ' If no flag matches, the file stays in transfer and is overwritten.
                            ' The cursor is reset to waiting after the dialog.
                            Me.Cursor = Cursors.WaitCursor
                            Exit For
                        End If
                    Next
                End While
            ElseIf entry.dType = DirEntryType.DET_DIRECTORY Then
                Dim localfolderAvailable As Boolean
                localfolderAvailable = False
                ' A local item with the same name only counts when it is also a folder.
                For Each itm As ListViewItem In listLocal.Items
                    If itm.Text = entry.filename Then
                        direntry = CType(itm.Tag, DirEntry)
                        If direntry.dType = DirEntryType.DET_DIRECTORY Then
                            localfolderAvailable = True
                        End If
                        Exit For
                    End If
                Next
                '' ce dossier n'existe pas en local
                If Not localfolderAvailable Then
                    ' A folder missing on the local side is queued so that the download creates
                    ' it.
                    colFilestoTransfer.Add(entry, Nothing, Nothing, Nothing)
                End If

                Dim strCurrentPath As String = GetLocalDirectory()
                ' The desktop pseudo-entry of the local combo is mapped to the real desktop path
                ' with a trailing backslash, because the recursive check joins root and relative
                ' path directly.
                If strCurrentPath = LMSystemCombo.VD_DESKTOP Then
                    strCurrentPath = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\"
                End If
                If Not CheckOverwritesDownload(strCurrentPath, entry.filename, renames, localfolderAvailable) Then
                    Return False
                End If
            End If
        Next
        ' Surviving top-level files are appended after the loop, so folders and their recursively
        ' queued contents come before them in colFilestoTransfer.
        For Each transferItem In transfer
            direntry = CType(transferItem, DirEntry)
            If direntry.dType = DirEntryType.DET_FILE Then
                colFilestoTransfer.Add(direntry, Nothing, Nothing, Nothing)
            End If
        Next

        Return True
    End Function

#End Region

    ''' <summary>
    ''' Lists one remote folder and queues its contents into colFilestoTransfer, resolving clashes
    ''' with files in the matching local folder. It recurses into subfolders. It returns False only
    ''' when the user aborts or cancels.
    ''' </summary>
    Private Function CheckOverwritesDownload(ByVal root As String, ByVal relativePath As String, ByRef renames As Dictionary(Of String, String), ByVal localFolderExists As Boolean) As Boolean
        Dim folder As System.IO.DirectoryInfo = Nothing

        Dim list As Xceed.Ftp.FtpItemInfoList = multiXceed.GetFolderContents(relativePath)
        ' While the listing fails, asks Abort/Retry/Ignore, on the UI thread if needed. Abort
        ' stops the whole check, Ignore skips this folder but continues, and Retry lists again.
        ' The MsgBox result is compared with DialogResult values, whose Abort and Ignore numbers
        ' match MsgBoxResult's.
        While list Is Nothing
            Dim result As Integer
            If Me.InvokeRequired Then
                Me.Invoke(Sub() result = CInt(MsgBox(resman.GetString("branchError") & " " & relativePath, MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "")))
            Else
                result = CInt(MsgBox(resman.GetString("branchError") & " " & relativePath, MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, ""))
            End If
            Select Case result
                Case DialogResult.Abort
                    Return False
                Case DialogResult.Ignore
                    Return True
            End Select
            list = multiXceed.GetFolderContents(relativePath)
        End While
        Dim direntry As New DirEntry
        ' The local folder is only inspected when it exists. Otherwise every file under it is
        ' queued without any conflict check.
        If localFolderExists Then
            folder = New System.IO.DirectoryInfo(root & relativePath)
        End If
        For Each remoteItem As Xceed.Ftp.FtpItemInfo In list
            ' Skips the "." and ".." entries and names that could not be valid local file names,
            ' so these are neither queued nor descended into.
            If remoteItem.Name <> "." AndAlso remoteItem.Name <> ".." AndAlso IsLocalFileName(remoteItem.Name) Then
                If remoteItem.Type = Xceed.Ftp.FtpItemType.Folder Then
                    direntry.dType = DirEntryType.DET_DIRECTORY
                Else
                    direntry.dType = DirEntryType.DET_FILE
                End If
                ' filename holds the path relative to the local download folder, for example
                ' "docs\img\a.png". This same string is the key into renames.
                direntry.filename = relativePath & "\" & remoteItem.Name
                direntry.fullpath = Nothing
                If direntry.dType = DirEntryType.DET_FILE Then
                    direntry.lSize = remoteItem.Size
                Else
                    direntry.lSize = 0
                End If
                direntry.sDate = Format(remoteItem.DateTime, DATE_FORMAT)


                ''normal import with conflict handling
                '' check if file/dir name is available
                '' if not, popup new window with conflict resolution options (skip,overwrite, rename)

                If direntry.dType = DirEntryType.DET_FILE Then
                    Dim insertDefaultAction As Boolean
                    insertDefaultAction = True
                    '' nom du fichier local existant qu'il faudra remplacer car du même nom
                    If Not folder Is Nothing Then
                        Dim again As Boolean
                        again = True


                        While again
                            again = False
                            Dim name As String
                            name = remoteItem.Name
                            ' renames values hold the whole relative path, so only the part after
                            ' the last backslash is compared. For example, "docs\a2.txt" gives
                            ' "a2.txt".
                            If renames.ContainsKey(direntry.filename) Then
                                name = renames(direntry.filename).Substring(renames(direntry.filename).LastIndexOf("\", StringComparison.Ordinal) + 1)
                            End If
                            For Each itm As System.IO.FileInfo In folder.EnumerateFiles()
                                If itm.Name = name Then
                                    If Not m_frmFileAlreadyExists.applyToAll Then
                                        m_frmFileAlreadyExists.sourceNameLabel.Text = direntry.filename
                                        m_frmFileAlreadyExists.targetNameLabel.Text = root & relativePath & "\" & itm.Name

                                        m_frmFileAlreadyExists.sourceSizeLabel.Text = direntry.lSize & " Bytes"
                                        m_frmFileAlreadyExists.targetSizeLabel.Text = itm.Length & " Bytes"
                                        m_frmFileAlreadyExists.ShowDialog()
                                    End If
                                    If m_frmFileAlreadyExists.canceled Then
                                        Return False
                                    ElseIf m_frmFileAlreadyExists.overwriteNewer Then
                                        ' With overwrite-newer, the file is skipped when the local
                                        ' copy was last written after the remote timestamp.
                                        If itm.LastWriteTime.CompareTo(remoteItem.DateTime) > 0 Then
                                            insertDefaultAction = False
                                        End If
                                    ElseIf m_frmFileAlreadyExists.rename Then
                                        m_frmTextPopup.newFileName.Text = System.IO.Path.GetFileNameWithoutExtension(name)
                                        m_frmTextPopup.textName.Text = System.IO.Path.GetFileNameWithoutExtension(name)
                                        m_frmTextPopup.ShowDialog()
                                        If m_frmTextPopup.canceled Then
                                            insertDefaultAction = False
                                        Else
                                            Dim ext As String
                                            ' The extension is taken from the local file whose
                                            ' name matched, and the stored rename keeps the
                                            ' relative folder. Setting again repeats the check
                                            ' with the new name.
                                            ext = itm.Extension
                                            renames(direntry.filename) = relativePath & "\" & m_frmTextPopup.getnameText() & ext
                                            again = True
                                        End If
                                    ElseIf m_frmFileAlreadyExists.skip Then
                                        insertDefaultAction = False
                                    End If
                                    Me.Cursor = Cursors.WaitCursor
                                    Exit For
                                End If
                            Next
                        End While
                    End If
                    ' The file is queued unless it was skipped, kept as the newer local copy, or
                    ' its rename popup was cancelled.
                    If insertDefaultAction Then
                        colFilestoTransfer.Add(direntry, Nothing, Nothing, Nothing)
                    End If
                Else
                    '' ce dossier n'existe pas en local
                    Dim localfolderAvailable As Boolean
                    localfolderAvailable = False
                    If Not folder Is Nothing Then
                        For Each itm As System.IO.DirectoryInfo In folder.EnumerateDirectories()
                            If itm.Name = remoteItem.Name Then
                                localfolderAvailable = True
                                Exit For
                            End If
                        Next
                    End If
                    ' Missing local subfolders are queued so that they are created. The recursion
                    ' gets localfolderAvailable, so a missing folder's whole subtree is queued
                    ' without checks.
                    If Not localfolderAvailable Then
                        colFilestoTransfer.Add(direntry, Nothing, Nothing, Nothing)
                    End If

                    If Not CheckOverwritesDownload(root, relativePath & "\" & remoteItem.Name, renames, localfolderAvailable) Then
                        Return False
                    End If
                End If
            End If
        Next remoteItem
        Return True
    End Function


    ''' <summary>
    ''' Returns False for Nothing and for any name containing a character that
    ''' Path.GetInvalidFileNameChars lists.
    ''' </summary>
    Private Shared Function IsLocalFileName(ByVal name As String) As Boolean
        Return name IsNot Nothing AndAlso name.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) < 0
    End Function

    ''' <summary>
    ''' Elapsed milliseconds of the last StartDownload, taken as a difference of
    ''' Environment.TickCount values.
    ''' </summary>
    Private dureeTransfert As Double

    ''' <summary>
    ''' Downloads colFilestoTransfer into the current local folder. The per-file tasks attach to
    ''' the awaited one, so it ends when the last file is done.
    ''' </summary>
    Public Async Function StartDownload() As Global.System.Threading.Tasks.Task

        Dim localDir As String = GetLocalDirectory()
        ' Maps the desktop pseudo-entry to the real desktop path, in the same way as the overwrite
        ' check.
        If localDir = LMSystemCombo.VD_DESKTOP Then localDir = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\"
        ' Totals are counted before the start time is taken, so the measured duration covers only
        ' the transfer itself.
        CountTransferTotals()
        Dim startTicks As Integer = System.Environment.TickCount
        ' DownloadFiles runs on a pool thread, so the UI thread stays free while the caller awaits
        ' the task.
        Await Task.Factory.StartNew(Sub() multiXceed.DownloadFiles(colFilestoTransfer, renames, localDir))
#Disable Warning BC42016 ' Conversion de 'Integer' en 'Double' implicite.
        dureeTransfert = System.Environment.TickCount - startTicks
#Enable Warning BC42016 ' Conversion de 'Integer' en 'Double' implicite.
    End Function

    ''' <summary>
    ''' Only acts while connected. It passes the configured confirmDisconnect setting to Disconnect
    ''' and clears the current project name.
    ''' </summary>
    Private Sub contextualBoutonDisconnectServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If CurrentlyConnected() Then
            Disconnect(g_ftpConfig.confirmDisconnect, False)
            currentProject = ""
        End If
    End Sub

#End Region

    ''' <summary>
    ''' A right-click rebuilds the local menu for the current selection and shows it at the pointer.
    ''' Both branches then refresh the control states.
    ''' </summary>
    Private Sub listLocal_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles listLocal.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            LocalContextHandler(listLocal, e)
            mnuLocalFiles.Show(listLocal, New Point(e.X, e.Y))
            CheckControlContext()
        Else
            CheckControlContext()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the local context menu from scratch on each call, so handlers from earlier menus do
    ''' not pile up. The Items(n) indexes below depend on the order in which items are added.
    ''' </summary>
    Protected Sub LocalContextHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        mnuLocalFiles.Items.Clear()
        Dim NewFolder As New ToolStripMenuItem(resman.GetString("NewFolder"), register.filefolder_16x16, AddressOf newFolder_click)
        Dim openlocal As New ToolStripMenuItem(resman.GetString("OpenFile"), register.fileexecute_16x16, AddressOf open_click)
        Dim refresh As New ToolStripMenuItem(resman.GetString("Refresh"), register.refresh_16x16, AddressOf refresh_click)
        Dim _delete As New ToolStripMenuItem(resman.GetString("Delete"), register.filedelete_16x16, AddressOf delete_click)
        Dim upload As New ToolStripMenuItem(resman.GetString("Upload"), register.fileupload_16x16, AddressOf upload_click)
        Dim rename As New ToolStripMenuItem(resman.GetString("Rename"), register.filerename_16x16, AddressOf rename_click)
        Dim selectAll As New ToolStripMenuItem(resman.GetString("SelectAll"), Nothing, AddressOf selectAll_click)
        ' With nothing selected, only Select all, Refresh and New folder are offered.
        If listLocal.SelectedItems.Count = 0 Then
            mnuLocalFiles.Items.Add(selectAll)
            mnuLocalFiles.Items.Add(refresh)
            mnuLocalFiles.Items.Add(NewFolder)
        Else
            If listLocal.SelectedItems.Count = 1 Then
                mnuLocalFiles.Items.Add(upload)
                mnuLocalFiles.Items.Add(openlocal)
                mnuLocalFiles.Items.Add(selectAll)
                mnuLocalFiles.Items.Add(_delete)
                mnuLocalFiles.Items.Add(rename)
                mnuLocalFiles.Items.Add(refresh)
                mnuLocalFiles.Items.Add(NewFolder)
            Else
                mnuLocalFiles.Items.Add(upload)
                mnuLocalFiles.Items.Add(openlocal)
                mnuLocalFiles.Items.Add(selectAll)
                mnuLocalFiles.Items.Add(_delete)
                mnuLocalFiles.Items.Add(rename)
                mnuLocalFiles.Items.Add(refresh)
                mnuLocalFiles.Items.Add(NewFolder)
                ' With several items selected, Open (index 1) and Rename (index 4) are shown but
                ' disabled.
                mnuLocalFiles.Items(1).Enabled = False
                mnuLocalFiles.Items(4).Enabled = False
            End If
            ' With a selection, Upload (index 0) is only enabled while a server connection exists.
            If CurrentlyConnected() Then
                mnuLocalFiles.Items(0).Enabled = True
            Else
                mnuLocalFiles.Items(0).Enabled = False
            End If
        End If
    End Sub

    Private Sub refresh_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RefreshLocalFiles()
    End Sub

    Private Sub open_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ExecuteLocal()
    End Sub

    Private Sub newFolder_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        newFolderLocal()
    End Sub

    Private Sub delete_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DeleteLocal(True)
    End Sub

    ''' <summary>
    ''' The Async Sub awaits the upload, so the event handler returns while the upload continues.
    ''' </summary>
    Private Async Sub upload_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Await UploadLocal(True)
    End Sub

    Private Sub rename_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        renameLocal()
    End Sub

    ''' <summary>
    ''' Selects every local item and then updates the control states for the new selection.
    ''' </summary>
    Private Sub selectAll_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        For i As Integer = 0 To listLocal.Items.Count - 1
            listLocal.Items(i).Selected = True
        Next i
        CheckControlContext()
    End Sub


    ''' <summary>
    ''' Does the same as listLocal_MouseUp for the remote list, except that ServerContextHandler
    ''' fills mnuServerFiles.
    ''' </summary>
    Private Sub listServer_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles listServer.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ServerContextHandler(listServer, e)
            mnuServerFiles.Show(listServer, New Point(e.X, e.Y))
            CheckControlContext()
        Else
            CheckControlContext()
        End If
    End Sub


#End Region
End Class
