' Uploads a local folder tree to the FTP server and keeps the server pane in step with the
' connection. CheckOverwrites walks the local tree and compares names with the server listing. It
' settles clashes through the already-exists and rename dialogs, and fills colFilestoTransfer and
' renames, which RemoteUploadFilesAsync filters and InitAndStartUpload hands to multiXceed. The
' listing methods share colRemoteFiles and relativeRemotePath: GetRemoteFiles resets or appends,
' SetRemoteFiles adds prefixed entries, and RefreshRemoteFiles and GetRemoteBranch read the
' result. EstablishConnection and Disconnect switch the pane between a server folder and the
' saved-connection list, chosen by m_atRootRemote.
Imports System.ComponentModel
Imports System.IO
Imports Xceed.Ftp

Partial Public Class FormMain
    Inherits Form

    ''' <summary>
    ''' Recursively walks root + path and adds a DirEntry to colFilestoTransfer for each file to
    ''' send and each directory the server lacks. path is relative to root and is joined with a
    ''' backslash to form each entry's filename. remote says whether the matching server folder
    ''' exists and should be checked for clashes. Returns False as soon as the user cancels; entries
    ''' added before that stay in colFilestoTransfer.
    ''' </summary>
    Private Function CheckOverwrites(root As String, path As String,
                             ByRef renames As Dictionary(Of String, String),
                             remote As Boolean) As Boolean

        Dim remoteInfo As FtpItemInfoList = Nothing
        If remote Then
            ' The server listing for the same relative path. It stays Nothing when the folder is
            ' new on the server, so no clash checks run below.
            remoteInfo = multiXceed.GetFolderContents(path)
        End If

        Dim di As New DirectoryInfo(root + path)
        For Each fi As FileInfo In di.EnumerateFiles()
            Dim transfer As Boolean = True
            Dim de As DirEntry
            de.dType = DirEntryType.DET_FILE
            de.filename = path + "\" + fi.Name
            de.fullpath = fi.FullName
            de.lSize = fi.Length
            de.sDate = Format(fi.LastWriteTime(), DATE_FORMAT)

            If remoteInfo IsNot Nothing Then
                Dim iterate As Boolean = True
                ' Loops again after a rename so the new name is itself checked against the
                ' listing. For example, renaming a.txt to b when b.txt also exists on the server
                ' brings up the dialog a second time.
                While iterate
                    iterate = False
                    Dim targetName As String = fi.Name
                    If renames.ContainsKey(de.filename) Then
                        ' A stored rename has the form path\newname.ext, so the text after the
                        ' last backslash is the name to look for. For example, \docs\b.txt gives
                        ' b.txt.
                        targetName = renames(de.filename).Substring(renames(de.filename).LastIndexOf("\", StringComparison.Ordinal) + 1)
                    End If
                    For Each remoteItem As FtpItemInfo In remoteInfo
                        If remoteItem.Name = targetName Then
                            ' With applyToAll set, the dialog's last choices are reused without
                            ' showing it. RemoteUploadFilesAsync uses this to pre-answer for
                            ' actions 1 and 2.
                            If Not m_frmFileAlreadyExists.applyToAll Then
                                m_frmFileAlreadyExists.sourceNameLabel.Text = de.fullpath
                                m_frmFileAlreadyExists.targetNameLabel.Text = path + "\" + remoteItem.Name
                                m_frmFileAlreadyExists.sourceSizeLabel.Text = de.lSize & " Bytes"
                                m_frmFileAlreadyExists.targetSizeLabel.Text = remoteItem.Size & " Bytes"

                                m_frmFileAlreadyExists.ShowDialog()
                            End If

                            If m_frmFileAlreadyExists.canceled Then
                                Return False
                            Else
                                ' A server copy with a later timestamp than the local file is left
                                ' alone; equal or older ones are overwritten.
                                If m_frmFileAlreadyExists.overwriteNewer Then
                                    Dim ts As Date = remoteItem.DateTime
                                    If (ts.CompareTo(fi.LastWriteTime) > 0) Then
                                        transfer = False
                                    End If
                                ElseIf m_frmFileAlreadyExists.rename Then
                                    m_frmTextPopup.newFileName.Text = System.IO.Path.GetFileNameWithoutExtension(targetName)
                                    m_frmTextPopup.textName.Text = System.IO.Path.GetFileNameWithoutExtension(targetName)
                                    m_frmTextPopup.ShowDialog()
                                    If m_frmTextPopup.canceled Then
                                        transfer = False
                                    Else
                                        Dim extension As String = fi.Extension
                                        ' Keyed by the entry's relative filename. The new name
                                        ' keeps the local file's extension, since the popup only
                                        ' edits the part before it.
                                        renames(de.filename) = path + "\" + m_frmTextPopup.getnameText() + extension
                                        iterate = True
                                    End If
                                ElseIf m_frmFileAlreadyExists.skip Then
                                    transfer = False
                                End If
                                Cursor = Cursors.WaitCursor
                            End If
                            ' Only the first server item with the same name is considered,
                            ' whatever its type.
                            Exit For
                        End If
                    Next
                End While
            End If
            If transfer Then
                colFilestoTransfer.Add(de)
            End If
        Next

        For Each dirInfo As DirectoryInfo In di.EnumerateDirectories()
            Dim pathExists As Boolean = False

            If remoteInfo IsNot Nothing Then

                ' A local folder counts as present only when the same-named server item is a
                ' folder. A same-named file still gets the folder queued for creation.
                For Each remoteItem As FtpItemInfo In remoteInfo
                    If dirInfo.Name = remoteItem.Name Then
                        If remoteItem.Type = FtpItemType.Folder Then
                            pathExists = True
                            Exit For
                        Else
                            Exit For
                        End If

                    End If
                Next
            End If

            If Not pathExists Then
                Dim de As DirEntry
                de.dType = DirEntryType.DET_DIRECTORY
                de.filename = path + "\" + dirInfo.Name
                de.fullpath = dirInfo.FullName
                de.lSize = 0
                de.sDate = Format(dirInfo.CreationTime(), DATE_FORMAT)
                ' Added before the recursive call below, so each directory entry comes before its
                ' contents in colFilestoTransfer.
                colFilestoTransfer.Add(de)
            End If

            ' The subfolder is compared with the server only if it already exists there. A cancel
            ' deep in the tree unwinds through every level.
            If Not CheckOverwrites(root, path + "\" + dirInfo.Name, renames, pathExists) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Runs the upload on a pool thread so the caller gets a Task. RemoteUploadFilesAsync then
    ''' marshals the work back to the UI thread.
    ''' </summary>
    Private Function RemoteUploadFiles(localEntries As Collection, Optional siteUploadDate As String = "", Optional action As Integer = 0) As Task
        Return Task.Run(Function() RemoteUploadFilesAsync(localEntries, siteUploadDate, action))
    End Function

    ''' <summary>
    ''' Uploads localEntries, local DirEntry items, into the current server folder. action: 0 asks
    ''' on each clash, 1 replaces every server copy, 2 only those older than the local file. A
    ''' siteUploadDate keeps only the files modified since then. Returns False when cancelled.
    ''' </summary>
    Private Function RemoteUploadFilesAsync(localEntries As Collection, siteUploadDate As String, action As Integer) As Boolean
        ' Off the UI thread the call is re-run through Invoke, which blocks until the UI thread
        ' finishes and returns the Boolean boxed as Object.
        If InvokeRequired Then Return CBool(Invoke(Function() RemoteUploadFilesAsync(localEntries, siteUploadDate, action)))

        ClearTransferData()
        ' A non-zero action pre-answers the clash dialog: applyToAll hides it, and overwriteNewer
        ' is True only for action 2.
        If action > 0 Then
            m_frmFileAlreadyExists.applyToAll = True
            m_frmFileAlreadyExists.overwriteNewer = (action = 2)
        End If
        Dim ok As Boolean = CheckOverwrites(localEntries, renames)
        If ok Then
            If siteUploadDate <> "" Then
                ' Walks backwards because Collection is 1-based and removing index i shifts every
                ' later item down. Directory entries are always kept. sDate and siteUploadDate are
                ' compared as strings, so siteUploadDate must be in the same DATE_FORMAT text
                ' form.
                For i As Integer = colFilestoTransfer.Count To 1 Step -1
                    Dim de As DirEntry = colFilestoTransfer(i)
                    If de.dType = DirEntryType.DET_FILE AndAlso de.sDate < siteUploadDate Then colFilestoTransfer.Remove(i)
                Next
            End If
            ShowTransferProgress(FormProgress.Actions.Upload)
            RefreshRemoteFiles()
        End If
        Cursor = DefaultCursor
        Return ok
    End Function

    Public Function StartUpload() As Task
        Return Task.Run(Function() InitAndStartUpload())
    End Function

    ''' <summary>
    ''' Queues colFilestoTransfer on the pool. The per-file tasks attach to this one, so it ends
    ''' when the last file is done.
    ''' </summary>
    Private Function InitAndStartUpload() As Task
        ' Totals are taken from colFilestoTransfer before multiXceed receives it together with the
        ' renames gathered by CheckOverwrites.
        CountTransferTotals()
        Return Task.Factory.StartNew(Sub() multiXceed.UploadFiles(colFilestoTransfer, renames))
    End Function

    ''' <summary>
    ''' Lists directory and then every subfolder beneath it into colFiles. The While re-reads Count
    ''' on each pass, so folder entries appended by GetLocalFiles are visited in turn, giving a
    ''' breadth-first walk without recursion. relativeLocalPath is set to each folder's filename
    ''' before its listing and reset to empty afterwards.
    ''' </summary>
    Private Sub GetLocalBranch(ByRef colFiles As Collection, directory As String)

        GetLocalFiles(colFiles, directory, False)

        Dim i As Integer = 1
        While i <= colFiles.Count
            Dim entry As DirEntry = colFiles(i)
            If entry.dType = DirEntryType.DET_DIRECTORY Then
                relativeLocalPath = entry.filename
                GetLocalFiles(colFiles, entry.fullpath, True)
            End If
            i += 1
        End While
        relativeLocalPath = ""
    End Sub

    Private Sub MsgBoxDisconnected()
        Dim disconnectedMsg As String = ResMan.GetString("ConnectionLost")
        Dim ownerForm As Form = Me
        ' The message is owned by the progress window while that window is visible, otherwise by
        ' the main form.
        If m_frmProgress.Visible Then
            ownerForm = m_frmProgress
        End If
        Elegant.Ui.MessageBox.Show(ownerForm, disconnectedMsg, "", Elegant.Ui.MessageBoxButtons.OK, Elegant.Ui.MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Hands the selected server rows and the olderThan filter to the delete progress form, then
    ''' relists the server folder. DeleteInProgress and FtpOperationInProgress stay raised for the
    ''' whole operation and are cleared in Finally on every exit path.
    ''' </summary>
    Private Sub DeleteRemoteFiles(olderThan As String)
        m_abortBatch = False
        Dim FileEntriesToDelete As New Collection
        For Each selectedItem As ListViewItem In listServer.SelectedItems
            FileEntriesToDelete.Add(selectedItem)
        Next
        Try
            FtpOperationInProgress = True
            m_frmDeleteProgress.SetParameters(FileEntriesToDelete, olderThan)

            DeleteInProgress = True
            multiXceed.Aborted = False

            While True
                Try
                    RefreshRemoteFiles()
                    Exit While
                Catch ex1 As Exception
                    ' The style flags combine as 1 Or 4 = 5, the Retry/Cancel button set, so the
                    ' answer is Retry or Cancel. Cancel drops the connection and shows the
                    ' connection list; Retry lists again.
                    Select Case MsgBox(ResMan.GetString("RemoteListingFailed"), MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical)
                        Case MsgBoxResult.Cancel
                            m_currentCon = Nothing
                            multiXceed.Disconnect()
                            SwitchToRootRemote()

                            RefreshRemoteFiles()

                            Exit While
                        Case MsgBoxResult.Retry
                            Continue While
                        Case MsgBoxResult.Abort
                            Exit While
                    End Select
                End Try
                Exit While
            End While

        Catch exa As Exception When m_abortBatch
            ' An exception raised while m_abortBatch is set ends the operation without a message.
            Exit Sub
        Catch ex As Exception
            MsgBox(ResMan.GetString("ExceptionMsg") & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            Exit Sub
        Finally
            DeleteInProgress = False
            FtpOperationInProgress = False
        End Try
    End Sub

    ''' <summary>
    ''' Adds one DirEntry per listed server item to colRemoteFiles, skipping empty items, the . and
    ''' .. entries, and Other items. Each name gets the relativeRemotePath prefix, which
    ''' GetRemoteBranch sets so nested items carry their path under the branch root. fullpath stays
    ''' Nothing for server entries.
    ''' </summary>
    Public Sub SetRemoteFiles(files As FtpItemInfoList)
        Dim item As FtpItemInfo
        For Each item In files
            If Not (item.IsEmpty Or item.Name = "." Or item.Name = ".." Or item.Type = FtpItemType.Other) Then
                Dim de As DirEntry
                de.filename = relativeRemotePath + item.Name
                de.fullpath = Nothing
                If item.Type = FtpItemType.File Then
                    de.dType = DirEntryType.DET_FILE
                    de.lSize = item.Size
                ElseIf item.Type = FtpItemType.Folder Then
                    de.dType = DirEntryType.DET_DIRECTORY
                    de.lSize = 0
                Else
                    ' Anything that is neither file, folder nor Other is shown as a symbolic link
                    ' with size 0.
                    de.dType = DirEntryType.DET_SYMBOLIC_LINK
                    de.lSize = 0
                End If
                de.sDate = Format(item.DateTime, DATE_FORMAT)
                colRemoteFiles.Add(de)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Marks each connection whose entryName matches the DisplayName in a recent project's
    ''' lmftp.ini. This loop only sets the flag and never clears it.
    ''' </summary>
    Private Sub updateIsLinkedToWCBooleans(ByRef connections As Collection)

        For i As Integer = 1 To connections.Count
            If isThisProjectNameAWCProject(connections(i).entryName) Then
                connections(i).isLinkedToWcProject = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Searches both recent-project history lists for a project folder whose lmftp.ini holds
    ''' displayName under [Connection] DisplayName, the key EstablishConnection writes. Both loops
    ''' run from 0 to the reported count inclusive, and an entry that throws is passed over.
    ''' </summary>
    Private Function isThisProjectNameAWCProject(displayName As String) As Boolean
        Dim projects As New RecentWCProjects
        For i As Integer = 0 To projects.GetNbHistoryFiles()
            Try
                ' Cuts after the last backslash or slash, so "C:\proj\site.wcp" gives "C:\proj\",
                ' where lmftp.ini is looked for.
                Dim projectDirPath As String = projects.GetHistoryFile(i).Remove(projects.GetHistoryFile(i).LastIndexOfAny("\/".ToCharArray()) + 1)
                Dim filePath As String = projectDirPath + "lmftp.ini"
                Dim buffer As String = Space(250)
                GetPrivateProfileString("Connection", "DisplayName", "", buffer, 250, filePath)
                ' The API writes the value and a null char into the 250-character buffer, so the
                ' text up to the first null is the value. For example, Site A comes back as Site
                ' A, a null and padding, trimmed to Site A. A missing key yields the empty
                ' default.
                Dim checkDisplayname As String = buffer.Remove(buffer.IndexOf(vbNullChar, StringComparison.Ordinal))
                If checkDisplayname = displayName Then
                    Return True
                End If
            Catch ex As Exception

            End Try

        Next
        For i As Integer = 0 To projects.GetNbHistoryFilesMC()
            Try
                ' Same lookup as above, over the second history list.
                Dim projectDirPath As String = projects.GetHistoryFileMC(i).Remove(projects.GetHistoryFileMC(i).LastIndexOfAny("\/".ToCharArray()) + 1)
                Dim filePath As String = projectDirPath + "lmftp.ini"
                Dim buffer As String = Space(250)
                GetPrivateProfileString("Connection", "DisplayName", "", buffer, 250, filePath)
                Dim checkDisplayname As String = buffer.Remove(buffer.IndexOf(vbNullChar, StringComparison.Ordinal))
                If checkDisplayname = displayName Then
                    Return True
                End If
            Catch ex As Exception

            End Try

        Next

        Return False
    End Function

    ''' <summary>
    ''' Rebuilds the server pane. When disconnected or at the root, it lists the saved connections
    ''' not linked to a project. Otherwise it lists the folder named in cboRemoteDir into
    ''' colRemoteFiles and shows each entry's size, type and date, with the DirEntry kept in the
    ''' item's Tag. A listing error is rethrown unless m_abortBatch is set.
    ''' </summary>
    Private Sub RefreshRemoteFiles()

        searchText.Text = ""

        m_abortBatch = False

        If imgIconsSmall.Images.Count = 0 Then
            InitBitmaps()
        End If

        ' Losing the connection forces the root view, so a dropped session shows the connection
        ' list instead of a stale folder.
        If Not CurrentlyConnected() Then
            m_atRootRemote = True
        End If

        If m_atRootRemote Then
            _lastServerFolder.Clear()
            listServer.Items.Clear()
            updateIsLinkedToWCBooleans(g_connections)

            For i As Integer = 1 To g_connections.Count Step 1
                Dim con As FtpConnection = g_connections.Item(i)
                If Not con.isLinkedToWcProject Then
                    Dim Item = listServer.Items.Add(con.entryName)
                    Item.ImageIndex = IMAGE_INDEXES.IMG_CONNECTION
                End If
            Next
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor

        Dim file As DirEntry
        Dim currentDirectory As String
        Try
            GetRemoteFiles(GetRemoteDirectory(), False)
        Catch exa As Exception When m_abortBatch
            Cursor = DefaultCursor
            Exit Sub
        Catch ex As Exception
            Cursor = DefaultCursor
            Throw ex
        End Try

        ' The listing can end with the connection gone; the list is then left unchanged.
        If Not CurrentlyConnected() Then
            Cursor = DefaultCursor
            Exit Sub
        End If

        listServer.Items.Clear()

        currentDirectory = multiXceed.GetCurrentFolder()

        ' A .. row is offered everywhere except the server root.
        If multiXceed.GetCurrentFolder() <> "/" Then
            Dim item As ListViewItem = listServer.Items.Add("..")
            item.ImageIndex = IMAGE_INDEXES.IMG_FOLDER
        End If

        For i As Integer = 1 To colRemoteFiles.Count

            Dim Item As ListViewItem
            file = colRemoteFiles(i)
            Item = listServer.Items.Add(file.filename)
            If file.dType = DirEntryType.DET_DIRECTORY Or file.dType = DirEntryType.DET_SYMBOLIC_LINK Then
                Item.SubItems.Add("")
            Else
                ' Rounds bytes to whole KB by adding 0.5 before CLng. 1536 bytes gives 1.5 + 0.5 =
                ' 2 KB, and 100 bytes gives about 0.6, so 1 KB. CLng rounds halves to even, so a
                ' 0-byte file gives 0.5 and shows 0 KB.
                Item.SubItems.Add(FormatBigNum(CLng((file.lSize / 1024) + 0.5)) & " " & ResMan.GetString("KB"))
            End If
            Item.ImageIndex = GetLocalBitmap(file, 1, True)
            If file.dType = DirEntryType.DET_FILE Then
                Item.SubItems.Add(GetFileType(file.filename))
            Else
                Item.SubItems.Add(ResMan.GetString("FileFolder"))
            End If
            Item.SubItems.Add(file.sDate)
            Item.Tag = file

        Next
        CheckControlContext()

        Cursor = DefaultCursor

    End Sub

    ''' <summary>
    ''' Only resets the address bar to the single connection-list entry. The callers here follow it
    ''' with RefreshRemoteFiles to fill the list.
    ''' </summary>
    Private Sub SwitchToRootRemote()
        m_atRootRemote = True
        cboRemoteDir.Items.Clear()
        cboRemoteDir.Items.Add(ResMan.GetString("ConnectionList"))
        cboRemoteDir.SelectedIndex = 0
        CheckControlContext()
        GiveRemoteFocus()

    End Sub

    Private Function GetRemoteDirectory() As String
        Return cboRemoteDir.Text
    End Function

    ''' <summary>
    ''' Without append, colRemoteFiles and relativeRemotePath are reset so the listing starts fresh.
    ''' With append, new entries join the existing collection, which GetRemoteBranch relies on.
    ''' FtpOperationInProgress is held only for the listing call and cleared even when it throws.
    ''' </summary>
    Private Sub GetRemoteFiles(path As String, append As Boolean)

        If Not append Then
            colRemoteFiles = New Collection
            relativeRemotePath = ""
        End If

        Try
            FtpOperationInProgress = True
            multiXceed.ListFolderContents(path)
        Catch ex As Exception
            Throw ex
        Finally
            FtpOperationInProgress = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns every entry under folder, with nested names relative to it, by listing the folder
    ''' and then appending each subfolder's listing. If the first listing fails, the user is asked
    ''' Abort, Retry or Ignore on the UI thread: Abort rethrows, Retry lists again and Ignore
    ''' returns Nothing. Failures in subfolders are rethrown without asking.
    ''' </summary>
    Public Function GetRemoteBranch(folder As String) As Collection
        Dim file As DirEntry
        While True
            Try
                GetRemoteFiles(folder, False)
                Exit While
            Catch ex As Exception
                Dim TryAgain As Integer
                If InvokeRequired Then
                    Invoke(Sub()
                               TryAgain = MsgBox(ResMan.GetString("branchError") & " " & folder, MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Critical Or MsgBoxStyle.Question)
                           End Sub)
                Else
                    TryAgain = MsgBox(ResMan.GetString("branchError") & " " & folder, MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Critical Or MsgBoxStyle.Question)
                End If

                Select Case TryAgain
                    Case MsgBoxResult.Abort
                        Throw ex
                    Case MsgBoxResult.Retry
                        Continue While
                    Case MsgBoxResult.Ignore
                        Return Nothing
                End Select
            End Try
            Exit While
        End While

        Dim i As Integer = 1
        ' Count is re-read on each pass, so subfolders appended by later listings are walked too.
        ' For example, for /www the entry img sets the prefix img/ and lists /www/img; its child
        ' icons is stored as img/icons and lists /www/img/icons. Only DET_DIRECTORY entries are
        ' entered, not symbolic links.
        While i <= colRemoteFiles.Count
            file = colRemoteFiles(i)
            If file.dType = DirEntryType.DET_DIRECTORY Then
                relativeRemotePath = file.filename + "/"
                Try
                    GetRemoteFiles(folder + "/" + file.filename, True)
                Catch ex As Exception
                    Throw ex
                End Try

            End If
            i += 1
        End While

        Return colRemoteFiles
    End Function

    ''' <summary>
    ''' Connects multiXceed with con. On success it starts the pool keeper, opens con.remoteDir and
    ''' con.localDir, and records the connection in the current project's lmftp.ini. With showMsgs
    ''' False it skips repaints, list clearing, the local folder change and error boxes. Returns
    ''' False when Connect reports a non-zero key or an exception comes before success is set.
    ''' </summary>
    Public Function EstablishConnection(ByRef con As FtpConnection, Optional showMsgs As Boolean = True) As Boolean
        Cursor = Cursors.WaitCursor
        Dim ret As KeyValuePair(Of Integer, String)

        m_abortBatch = False
        Dim success As Boolean = False
        Try
            If showMsgs Then
                FtpOperationInProgress = True
            End If

            If showMsgs Then
                cboRemoteDir.Refresh()
            End If
            If showMsgs Then
                listLocal.Refresh()
            End If
            If showMsgs Then
                listServer.Refresh()
            End If

            multiXceed.SetConnection(con)
            ret = multiXceed.Connect()
            ' A key of 0 means connected; any other key carries the server's message in Value.
            If ret.Key = 0 Then

                ' Started without waiting; MaintainConnectionPool keeps running until
                ' CurrentlyConnected turns False.
                Task.Run(Sub() MaintainConnectionPool())
                m_currentCon = con
                m_atRootRemote = False
                success = True

                If showMsgs Then
                    listServer.Items.Clear()
                End If
                If con.remoteDir <> "/" AndAlso con.remoteDir <> "" Then

                    ' If the saved folder can't be opened, the bar shows / instead.
                    If multiXceed.SetCurrentFolder(con.remoteDir) Then
                        UpdateRemoteBar(con.remoteDir)
                    Else
                        UpdateRemoteBar("/")
                    End If


                Else
                    UpdateRemoteBar("/")
                End If
                listServer.Focus()
                RibbonFile.CurrentTabPage = RibbonTabPage2

                If con.localDir <> "" Then
                    Dim localDi As New DirectoryInfo(con.localDir)

                    If localDi.Exists Then

                        If showMsgs Then
                            LmSystemCombo1.CurrentDir = con.localDir
                        End If

                    End If

                End If
                ' currentProject is used as a folder prefix ending in its separator. This matches
                ' how isThisProjectNameAWCProject builds the same lmftp.ini path.
                If currentProject <> "" Then
                    WritePrivateProfileString("Connection", "DisplayName", con.entryName, currentProject + "lmftp.ini")
                    WritePrivateProfileString("Connection", "RemoteFolder", con.remoteDir, currentProject + "lmftp.ini")
                End If
            Else
                If ret.Key = 1 Then
                    MsgBox(ResMan.GetString("ConnectionFailed") & vbCrLf & vbCrLf & ResMan.GetString("ServerMsg") & vbCrLf & ret.Value, MsgBoxStyle.Exclamation)
                Else
                    MsgBox(ResMan.GetString("ConnectionFailed") & vbCrLf & vbCrLf & ResMan.GetString("ServerMsg") & vbCrLf & ret.Value, MsgBoxStyle.Exclamation)
                End If
                Cursor = DefaultCursor
                ' The Finally block still restores the cursor and control state on this early
                ' return.
                Return False
            End If

        Catch ex As Exception When m_abortBatch
        Catch ex As Exception
            If showMsgs Then
                MsgBox(ResMan.GetString("ExceptionMsg") & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            End If
        Finally
            Cursor = DefaultCursor
            If showMsgs Then
                FtpOperationInProgress = False
            End If
            If showMsgs Then
                CheckControlContext()
            End If
        End Try
        Return success

    End Function

    ''' <summary>
    ''' Runs for the life of a connection: every 30 seconds it brings the pool back to the
    ''' configured number of connections, reopening those that dropped.
    ''' </summary>
    Private Sub MaintainConnectionPool()
        ' seconds starts at 0, so the pool is topped up at once and then after every 30 one-second
        ' sleeps. Wait blocks the loop, so the real interval is 30 seconds plus the time the call
        ' takes. The loop stops within about a second of the connection closing.
        Dim seconds As Integer = 0
        While CurrentlyConnected()
            If seconds Mod 30 = 0 Then multiXceed.LaunchChangeNbQueue().Wait()
            seconds += 1
            Threading.Thread.Sleep(1000)
        End While
    End Sub

    Private Sub GiveRemoteFocus()
        Try
            ' Items(0) throws when the list is empty; the empty Catch just skips the selection.
            listServer.Items(0).Selected = True
        Catch
        End Try
        listServer.Focus()
    End Sub

    ''' <summary>
    ''' confirm asks before disconnecting. force skips the transfer-in-progress check, the question
    ''' and the failure message. Whether or not Disconnect throws, the pane returns to the
    ''' connection list and currentProject is cleared.
    ''' </summary>
    Private Sub Disconnect(confirm As Boolean, Optional force As Boolean = False)

        If Not force AndAlso TransferInProgress Then
            MsgBox(ResMan.GetString("FtpOperationInProgress"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If confirm And Not force Then
            Dim result As MsgBoxResult
            result = MsgBox(ResMan.GetString("DisconnectNow"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
            If result <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If
        Try
            ' The current connection is cleared before Disconnect, so it is gone even if that call
            ' fails.
            m_currentCon = Nothing
            multiXceed.Disconnect()
        Catch ex As Exception
            If Not force Then
                MsgBox(ResMan.GetString("DisconnectFailed") & vbCrLf & vbCrLf & ResMan.GetString("ServerMsg") & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
        SwitchToRootRemote()

        ' With the connection closed, RefreshRemoteFiles takes its root branch and lists the saved
        ' connections.
        RefreshRemoteFiles()
        CheckControlContext()
        currentProject = ""
    End Sub

    ''' <summary>
    ''' Also serves as the stop condition of the MaintainConnectionPool loop.
    ''' </summary>
    Private Function CurrentlyConnected() As Boolean
        Return multiXceed.IsConnected
    End Function

End Class
