' Handles the local-disk side of the main form and the saved connection list: it builds the shared
' icon lists, and it renames, creates, deletes, opens and uploads local entries. It also fetches a
' server file so it can be opened. Each list item carries a DirEntry in its Tag. LocalSelection
' and RemoteSelection classify a selection from those tags, so commands can refuse entries that
' don't suit them. Disk changes are followed either by RefreshLocalFiles or by edits to the item
' and its DirEntry, which keeps the list and the tags in step. ExecuteShellAction queues a server
' entry in colFilestoTransfer, and StartExecute downloads the queued entries one after another on
' background tasks while it updates the progress form.
Imports LMFTPUtilWRP
Imports Xceed.Ftp
Imports System.IO

Partial Public Class FormMain
    Inherits Form

    ''' <summary>
    ''' Fills the small and large image lists once and shares them between both list views. Images
    ''' are added in pairs, a small one (size argument 0) and then a large one (-1), so an image has
    ''' the same index in both lists. For example, the Program Files folder icon is the fourth pair,
    ''' so it lands at index 3 in each list.
    ''' </summary>
    Public Sub InitBitmaps()

        Dim displayName As String
        Dim hBitmap As Long

        displayName = ""

        ' The small list doubles as the guard for both lists, so a second call adds nothing and
        ' reassigns nothing.
        If imgIconsSmall.Images.Count > 0 Then Exit Sub

        imgIconsSmall.ColorDepth = ColorDepth.Depth32Bit
        imgIconsSmall.ImageSize = New Size(16, 16)
        ' White pixels in these images are drawn as transparent.
        imgIconsSmall.TransparentColor = Color.FromArgb(255, 255, 255)

        imgIconsLarge.ColorDepth = ColorDepth.Depth32Bit
        imgIconsLarge.ImageSize = New Size(32, 32)
        imgIconsLarge.TransparentColor = Color.FromArgb(255, 255, 255)

        m_iconExtractor.GetIconFromCLSID(0, 0, hBitmap, permanentDisplayNames(0))
        imgIconsSmall.Images.Add(Bitmap.FromHbitmap(New IntPtr(hBitmap)))
        ' FromHbitmap leaves the GDI handle owned by the caller, so each handle is released right
        ' after its bitmap has been added.
        m_iconExtractor.DeleteBitmap(hBitmap)

        m_iconExtractor.GetIconFromCLSID(0, -1, hBitmap, permanentDisplayNames(0))
        imgIconsLarge.Images.Add(Bitmap.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        m_iconExtractor.GetIconFromCLSID(5, 0, hBitmap, permanentDisplayNames(1))
        imgIconsSmall.Images.Add(Bitmap.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        m_iconExtractor.GetIconFromCLSID(5, -1, hBitmap, permanentDisplayNames(1))
        imgIconsLarge.Images.Add(Bitmap.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        m_iconExtractor.GetIconFromCLSID(17, 0, hBitmap, permanentDisplayNames(2))
        imgIconsSmall.Images.Add(Bitmap.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        m_iconExtractor.GetIconFromCLSID(17, -1, hBitmap, permanentDisplayNames(2))
        imgIconsLarge.Images.Add(Bitmap.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        ' Unlike the other pairs, this pair is taken from a real folder path rather than from an
        ' identifier.
        m_iconExtractor.GetIconFromFilename(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), 0, hBitmap, displayName)
        imgIconsSmall.Images.Add(Bitmap.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        m_iconExtractor.GetIconFromFilename(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), -1, hBitmap, displayName)
        imgIconsLarge.Images.Add(Bitmap.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        m_iconExtractor.GetIconFromCLSID(18, 0, hBitmap, displayName)
        imgIconsSmall.Images.Add(Bitmap.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        m_iconExtractor.GetIconFromCLSID(18, -1, hBitmap, displayName)
        imgIconsLarge.Images.Add(Bitmap.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        Me.listLocal.SmallImageList = imgIconsSmall
        Me.listLocal.LargeImageList = imgIconsLarge

        Me.listServer.SmallImageList = imgIconsSmall
        Me.listServer.LargeImageList = imgIconsLarge

    End Sub

    ''' <summary>
    ''' Connecting expects at least one server item to be selected, and only the first selected one
    ''' is used. Nothing happens while a connection is already open.
    ''' </summary>
    Private Sub boutonConnect_Click(sender As System.Object, e As System.EventArgs) Handles boutonConnect.Click
        If Not CurrentlyConnected() Then
            EstablishConnection(getConnectionFromDisplayName(listServer.SelectedItems(0).Text), True)
        End If
    End Sub

    Private Sub boutonRemove_Click(sender As System.Object, e As System.EventArgs) Handles boutonRemove.Click
        RemoveSelectedConnection()
    End Sub

    ''' <summary>
    ''' Asks once, then removes each selected connection from the list view and from g_connections,
    ''' and persists what is left.
    ''' </summary>
    Private Sub RemoveSelectedConnection()

        Dim Reponse As Integer

        Reponse = MsgBox(ResMan.GetString("ConfirmDelCon"), MsgBoxStyle.Question + MsgBoxStyle.YesNo)
        If Reponse = vbYes Then

            Dim it As ListViewItem
            Dim i, j As Integer
            For Each it In listServer.SelectedItems
                i = it.Index
                ' g_connections is a VB Collection, so its indexes run from 1. It is matched on
                ' entryName against the item's text, and only the first match is removed.
                For j = 1 To g_connections.Count
                    If g_connections(j).entryName = it.Text Then
                        g_connections.Remove(j)
                        Exit For
                    End If
                Next
                listServer.Items.RemoveAt(i)
            Next

            ' The file is saved and the control state recomputed once, after all removals.
            SaveConnections()
            CheckControlContext()

        End If

    End Sub

    ''' <summary>
    ''' Combo positions 0, 1 and 2 map to large icons, small icons and details. Any other position,
    ''' including -1 when nothing is selected, gives the plain list view.
    ''' </summary>
    Private Sub localViewStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles localViewStyle.SelectedIndexChanged

        If localViewStyle.SelectedIndex = 0 Then
            Me.listLocal.View = View.LargeIcon
        ElseIf localViewStyle.SelectedIndex = 1 Then
            Me.listLocal.View = View.SmallIcon
        ElseIf localViewStyle.SelectedIndex = 2 Then
            Me.listLocal.View = View.Details
        Else
            Me.listLocal.View = View.List
        End If

    End Sub

    Private Sub serverViewStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles serverViewStyle.SelectedIndexChanged

        If serverViewStyle.SelectedIndex = 0 Then
            Me.listServer.View = View.LargeIcon
        ElseIf serverViewStyle.SelectedIndex = 1 Then
            Me.listServer.View = View.SmallIcon
        ElseIf serverViewStyle.SelectedIndex = 2 Then
            Me.listServer.View = View.Details
        Else
            Me.listServer.View = View.List
        End If

    End Sub

    ''' <summary>
    ''' A disabled list gets the control background, so the change can be seen.
    ''' </summary>
    Private Sub listLocal_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles listLocal.EnabledChanged

        If Me.listLocal.Enabled Then
            Me.listLocal.BackColor = SystemColors.Window
        Else
            Me.listLocal.BackColor = SystemColors.Control
        End If

    End Sub

    Private Sub listServer_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles listServer.EnabledChanged

        If Me.listServer.Enabled Then
            Me.listServer.BackColor = SystemColors.Window
        Else
            Me.listServer.BackColor = SystemColors.Control
        End If

    End Sub

    ''' <summary>
    ''' Only file and directory entries can be renamed. Editing a drive, desktop or other special
    ''' entry is cancelled before the edit box opens.
    ''' </summary>
    Private Sub listLocal_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles listLocal.BeforeLabelEdit

        Dim de As DirEntry
        de = listLocal.Items(e.Item).Tag

        If de.dType <> DirEntryType.DET_DIRECTORY And de.dType <> DirEntryType.DET_FILE Then
            e.CancelEdit = True
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Handles two cases. An item with empty text is a pending new folder, which is created on disk
    ''' under the typed name. Any other item is renamed on disk. In both cases the item's DirEntry
    ''' is updated to match.
    ''' </summary>
    Private Sub listLocal_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles listLocal.AfterLabelEdit

        Dim newFolderPath As String
        Dim newLocalPath As String
        Dim newfileinfo As FileInfo
        Dim oldfileinfo As FileInfo
        Dim de As DirEntry
        Dim it As ListViewItem
        Dim refreshNeeded As Boolean

        it = listLocal.Items(e.Item)
        listLocal.SelectedItems.Clear()
        ' The edited item becomes the only selection, whatever the outcome.
        listLocal.Items(e.Item).Selected = True

        de = it.Tag

        If it.Text = "" Then

            ' A new folder left unnamed is dropped from the list and never created.
            If e.Label = "" Then
                e.CancelEdit = True
                listLocal.Items.RemoveAt(it.Index)
                Exit Sub
            Else
                If LmSystemCombo1.CurrentDir = LMSystemCombo.VD_DESKTOP Then
                    newFolderPath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\"
                Else
                    ' The typed name is appended directly, so CurrentDir must already end with a
                    ' separator, just as the desktop path does after the appended backslash.
                    newFolderPath = LmSystemCombo1.CurrentDir()
                End If
                newFolderPath = newFolderPath & e.Label
                Try
                    MkDir(newFolderPath)
                    de.filename = e.Label
                    de.fullpath = newFolderPath & "\"
                    it.Tag = de
                    it.Selected = True
                    Me.listLocal.Focus()
                Catch ex As Exception
                    MsgBox(ResMan.GetString("MkDirFailed"), MsgBoxStyle.Exclamation)
                    e.CancelEdit = True
                    ' On failure the placeholder item goes away, so no item is left without a
                    ' folder behind it.
                    listLocal.Items.RemoveAt(it.Index)
                End Try
            End If

        Else

            ' An empty or unchanged label cancels the edit without touching the disk.
            If e.Label = "" Or it.Text = e.Label Then
                e.CancelEdit = True
                Exit Sub
            End If

            newfileinfo = Nothing
            oldfileinfo = Nothing
            refreshNeeded = False

            Try

                ' Cuts the file name and its separator off the full path. For example,
                ' "C:\a\b.txt" with filename "b.txt" keeps 10-5-1=4 characters, giving "C:\a".
                ' Adding "\" and the label "c.txt" then gives "C:\a\c.txt".
                Dim dir As String = Mid(de.fullpath, 1, Len(de.fullpath) - Len(de.filename) - 1)
                If Mid(dir, Len(dir), 1) <> "\" Then dir = dir & "\"
                newLocalPath = dir & e.Label
                oldfileinfo = New FileInfo(de.fullpath)
                newfileinfo = New FileInfo(newLocalPath)
                ' A label containing a slash or backslash places the entry somewhere else, so the
                ' item no longer belongs in this list as shown.
                If InStr(e.Label, "\") <> 0 Or InStr(e.Label, "/") <> 0 Then
                    refreshNeeded = True
                End If
                Rename(de.fullpath, newLocalPath)
                de.filename = e.Label
                ' A full path stored with a trailing backslash keeps that form after the rename.
                If Mid(de.fullpath, Len(de.fullpath), 1) = "\" Then
                    newLocalPath = newLocalPath & "\"
                End If
                de.fullpath = newLocalPath
                it.Tag = de

            Catch
                MsgBox(ResMan.GetString("RenameFailed"), MsgBoxStyle.Exclamation)
                ' A failed rename cancels the edit, so the old label comes back and the DirEntry
                ' is left untouched.
                e.CancelEdit = True
            End Try

            ' A changed extension also triggers a reload from disk. The FileInfo objects only read
            ' names, so this runs even after a failed rename.
            If oldfileinfo IsNot Nothing AndAlso newfileinfo IsNot Nothing AndAlso oldfileinfo.Extension <> newfileinfo.Extension Then
                refreshNeeded = True
            End If
            If refreshNeeded Then RefreshLocalFiles()

        End If

    End Sub

    Private Sub renameLocal()

        Dim lvwI As ListViewItem

        ' Rename works on a single file or a single folder only. Mixed, multiple or empty
        ' selections are ignored.
        If LocalSelection() <> LMFTP_SELECTION_TYPE.SINGLE_DIR And LocalSelection() <> LMFTP_SELECTION_TYPE.SINGLE_FILE Then Exit Sub

        lvwI = listLocal.SelectedItems(0)

        lvwI.BeginEdit()

    End Sub

    Private Sub contextualBoutonRenameLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles contextualBoutonRenameLocal.Click

        renameLocal()

    End Sub

    ''' <summary>
    ''' Colours matching entries of the two lists after a comparison, and only while compareBool is
    ''' set. Every server item except ".." is first reset to yellow. Each local file or folder is
    ''' then matched by display text alone. Equal sDate values make both sides green. Otherwise the
    ''' side with the greater sDate turns green and the other pink. Items with no match stay yellow.
    ''' </summary>
    Private Sub Compare()

        Dim li As ListViewItem
        Dim localEntry, serverEntry As DirEntry

        If compareBool Then

            For Each li In listServer.Items
                If li.Text <> ".." Then
                    li.BackColor = Color.LightGoldenrodYellow
                End If
            Next
            For Each li In listLocal.Items
                If li.Text <> ".." Then
                    localEntry = li.Tag
                    If (localEntry.dType = DirEntryType.DET_DIRECTORY OrElse localEntry.dType = DirEntryType.DET_FILE) Then
                        li.BackColor = Color.LightGoldenrodYellow
                        For Each serverItem As ListViewItem In listServer.Items
                            If li.Text = serverItem.Text Then
                                serverEntry = serverItem.Tag
                                If localEntry.sDate = serverEntry.sDate Then
                                    li.BackColor = Color.LightGreen
                                    serverItem.BackColor = Color.LightGreen
                                ElseIf localEntry.sDate > serverEntry.sDate Then
                                    li.BackColor = Color.LightGreen
                                    serverItem.BackColor = Color.LightPink
                                Else
                                    li.BackColor = Color.LightPink
                                    serverItem.BackColor = Color.LightGreen
                                End If
                                ' Only the first server item with the same name is coloured.
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        End If

    End Sub

    Private Async Sub contextualBoutonUploadLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Await UploadLocal(True)
    End Sub

    ''' <summary>
    ''' Uploads the files and folders selected in the local list into the current server folder.
    ''' </summary>
    Private Function UploadLocal(ByVal showMsgs As Boolean) As Task
        ' Only file and directory entries are gathered. Drives, desktop entries and ".." are
        ' skipped even when selected.
        Dim coll As New Collection
        For Each item As ListViewItem In listLocal.SelectedItems
            ' ".." has no Tag; drives and system folders are not uploaded.
            If item.Tag IsNot Nothing Then
                Dim de As DirEntry = item.Tag
                If de.dType = DirEntryType.DET_FILE OrElse de.dType = DirEntryType.DET_DIRECTORY Then coll.Add(de)
            End If
        Next
        ' With nothing to send, an already completed task is returned. The message is shown only
        ' when showMsgs is set.
        If coll.Count = 0 Then
            If showMsgs Then MsgBox(ResMan.GetString("OneOrMoreItemRequired"), MsgBoxStyle.Exclamation)
            Return Task.CompletedTask
        End If
        Return RemoteUploadFiles(coll)
    End Function

    Private Async Function upload() As Task

        Dim li As ListViewItem
        Dim lvi As ListViewItem
        Dim i As Integer = -1
        Dim de As DirEntry
        Dim listServerDirEntry As DirEntry
        Dim filestoTransfer As New Collection
        Dim lmftpFrame As New Frame
        Dim tableau() As String

        i = -1

        If listServer.SelectedIndices.Count <> 0 Then

            For Each li In listServer.SelectedItems

                listServerDirEntry = CType(li.Tag, DirEntry)
                If listServerDirEntry.dType = DirEntryType.DET_DIRECTORY Then

                    For Each lvi In listLocal.Items
                        de = CType(lvi.Tag, DirEntry)

                        If lvi.Text = li.Text Then

                            If de.dType = DirEntryType.DET_FILE Then
                                filestoTransfer.Add(New DirEntry(de), de.fullpath)
                            Else
                                lmftpFrame.GetNetworkTreeFromDiskTree(de.fullpath)
                                tableau = lmftpFrame.GetFlatList
                                For i = 0 To tableau.Length - 1
                                    filestoTransfer.Add(New DirEntry(DirEntryType.DET_FILE, tableau(i)), tableau(i))
                                Next
                            End If

                            Exit For
                        End If

                    Next

                End If

            Next

        Else

            Exit Function

        End If

    End Function

    ''' <summary>
    ''' Counts selected files and directories, ignoring every other entry type, and maps the pair of
    ''' counts to a selection kind. For example, 2 files and 1 folder give MULTIPLE_FILE_AND_DIR,
    ''' while a selection of drives only gives NONE.
    ''' </summary>
    Private Function LocalSelection() As LMFTP_SELECTION_TYPE

        Dim de As DirEntry
        Dim i, selFiles, selDirs As Integer

        If listLocal.SelectedIndices.Count = 0 Then Return LMFTP_SELECTION_TYPE.NONE

        selFiles = 0
        selDirs = 0

        For i = 0 To listLocal.SelectedIndices.Count - 1
            de = listLocal.Items(listLocal.SelectedIndices(i)).Tag
            If de.dType = DirEntryType.DET_FILE Then
                selFiles = selFiles + 1
            ElseIf de.dType = DirEntryType.DET_DIRECTORY Then
                selDirs = selDirs + 1
            End If
        Next

        If selFiles = 1 And selDirs = 0 Then Return LMFTP_SELECTION_TYPE.SINGLE_FILE
        If selFiles = 0 And selDirs = 1 Then Return LMFTP_SELECTION_TYPE.SINGLE_DIR
        If selFiles > 1 And selDirs = 0 Then Return LMFTP_SELECTION_TYPE.MULTIPLE_FILE
        If selFiles = 0 And selDirs > 1 Then Return LMFTP_SELECTION_TYPE.MULTIPLE_DIR
        ' The cases above cover every pair of counts except 0 and 0, which falls through to NONE.
        If selFiles >= 1 And selDirs >= 1 Then Return LMFTP_SELECTION_TYPE.MULTIPLE_FILE_AND_DIR

        Return LMFTP_SELECTION_TYPE.NONE

    End Function

    ''' <summary>
    ''' Works like LocalSelection but reads the server list.
    ''' </summary>
    Private Function RemoteSelection() As LMFTP_SELECTION_TYPE

        Dim li As ListViewItem
        Dim de As DirEntry
        Dim i, selFiles, selDirs As Integer

        If listServer.SelectedIndices.Count = 0 Then Return LMFTP_SELECTION_TYPE.NONE

        selFiles = 0
        selDirs = 0

        For i = 0 To listServer.SelectedIndices.Count - 1
            li = listServer.Items(listServer.SelectedIndices(i))
            de = li.Tag
            If de.dType = DirEntryType.DET_FILE Then
                selFiles = selFiles + 1
            ElseIf de.dType = DirEntryType.DET_DIRECTORY Then
                selDirs = selDirs + 1
            End If
        Next

        If selFiles = 1 And selDirs = 0 Then Return LMFTP_SELECTION_TYPE.SINGLE_FILE
        If selFiles = 0 And selDirs = 1 Then Return LMFTP_SELECTION_TYPE.SINGLE_DIR
        If selFiles > 1 And selDirs = 0 Then Return LMFTP_SELECTION_TYPE.MULTIPLE_FILE
        If selFiles = 0 And selDirs > 1 Then Return LMFTP_SELECTION_TYPE.MULTIPLE_DIR
        If selFiles >= 1 And selDirs >= 1 Then Return LMFTP_SELECTION_TYPE.MULTIPLE_FILE_AND_DIR

        Return LMFTP_SELECTION_TYPE.NONE

    End Function

    ''' <summary>
    ''' Deletes the selected local files and folders and then reloads the list. showMsgs only skips
    ''' the confirmation; an empty selection is reported either way.
    ''' </summary>
    Private Sub DeleteLocal(Optional ByVal showMsgs As Boolean = True)

        Dim selectedIndexes As Microsoft.VisualBasic.Collection
        Dim de As DirEntry
        Dim branchEntry As DirEntry
        Dim i, j As Integer
        Dim resp As Integer
        Dim msg As String

        If LocalSelection() = LMFTP_SELECTION_TYPE.NONE Then
            MsgBox(ResMan.GetString("OneOrMoreItemRequired"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If showMsgs Then
            ' Only a single-file selection names the item in the question.
            If LocalSelection() = LMFTP_SELECTION_TYPE.SINGLE_FILE Then
                msg = ResMan.GetString("ConfirmDeleteSingleFile") & " " & listLocal.SelectedItems(0).Text & " ?"
            Else
                msg = ResMan.GetString("ConfirmDeleteMultipleFiles")
            End If
            resp = MsgBox(msg, MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If resp <> vbYes Then Exit Sub
        End If

        'This scheme deletes all (and only) what was selected.
        'If a subfolder cannot be removed, the user will be warned, but the item
        'will not be deleted.

        selectedIndexes = CopySelectedIndexCollection(listLocal.SelectedIndices)

        For i = 1 To selectedIndexes.Count
            de = listLocal.Items(selectedIndexes(i)).Tag
            Select Case de.dType
                Case DirEntryType.DET_FILE
                    Dim fileinfo As New FileInfo(de.fullpath)
                    ' A file that cannot be deleted is reported and left in place, and the loop
                    ' goes on.
                    Try
                        fileinfo.Delete()
                    Catch ex As Exception
                        MsgBox(ResMan.GetString("ExceptionMsg") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
                    End Try
                Case DirEntryType.DET_DIRECTORY
                    Dim colDirContents As New Microsoft.VisualBasic.Collection
                    ' relativeLocalPath is form-level state, and it is set before GetLocalBranch
                    ' fills the branch collection.
                    relativeLocalPath = de.filename
                    GetLocalBranch(colDirContents, de.fullpath)
                    ' The branch is walked from its last entry to its first. RmDir succeeds only
                    ' on an empty folder, so this order matters whenever a folder is listed before
                    ' its contents.
                    For j = colDirContents.Count To 1 Step -1
                        branchEntry = colDirContents(j)
                        If branchEntry.dType = DirEntryType.DET_DIRECTORY Then
                            Try
                                RmDir(branchEntry.fullpath)
                            Catch
                                MsgBox(ResMan.GetString("deldirhiddenfile"), MsgBoxStyle.Exclamation)
                            End Try
                        Else
                            ' A file that stays makes its folder's RmDir fail, which is reported.
                            Try
                                Dim fileinfo As New FileInfo(branchEntry.fullpath)
                                fileinfo.Delete()
                            Catch
                            End Try
                        End If
                    Next
                    Try
                        ' The selected folder itself goes last, once its branch has been emptied.
                        RmDir(de.fullpath)
                    Catch
                        MsgBox(ResMan.GetString("deldirhiddenfile"), MsgBoxStyle.Exclamation)
                    End Try
                Case DirEntryType.DET_DESKTOP
                    'Don't do anything
                Case DirEntryType.DET_DRIVE
                    'Don't do anything
            End Select
        Next

        ' The list is rebuilt from disk, so items whose deletion failed still show.
        RefreshLocalFiles()
        GiveLocalFocus()

    End Sub

    Private Sub contextualBoutonDeleteLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles contextualBoutonDeleteLocal.Click

        DeleteLocal()

    End Sub

    ''' <summary>
    ''' Acts on the focused item, which can differ from the selection. The entry goes through
    ''' ResolveDe before it is opened with the default shell action (an empty action string).
    ''' </summary>
    Private Sub ExecuteLocal()

        Dim it As ListViewItem
        Dim de As DirEntry

        it = listLocal.FocusedItem
        If it Is Nothing Then Exit Sub
        de = it.Tag

        ResolveDe(de)
        ExecuteShellAction(de, "", True)

    End Sub

    Private Sub contextualBoutonExecuteLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles contextualBoutonExecuteLocal.Click

        ExecuteLocal()

    End Sub

    Private Sub ExecuteShellAction(ByVal de As DirEntry, ByVal action As String, ByVal local As Boolean)

        Dim cachedPathname As String
        Dim cacheFolder As String

        ' The abort flag is cleared first, so StartExecute downloads instead of aborting.
        m_abortBatch = False

        ' A server entry is first brought into the Internet cache folder (the temporary folder
        ' where the system has none) under its own name. It is queued as the only entry for
        ' StartExecute, and that cached copy is what gets opened.
        If Not local Then

            ClearTransferData()

            cacheFolder = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache)
            ' The trailing separator is trimmed because a backslash is added below. For example,
            ' "C:\Temp\" becomes "C:\Temp", and the path becomes "C:\Temp\name".
            If cacheFolder = "" Then cacheFolder = Path.GetTempPath().TrimEnd(Path.DirectorySeparatorChar)
            cachedPathname = cacheFolder & "\" & de.filename
            ' A name that resolves outside the cache folder, such as "..\x", is neither fetched nor
            ' opened.
            If Not MultiXceedFtp.IsInsideFolder(cacheFolder & "\", cachedPathname) Then Exit Sub
            de.fullpath = cachedPathname
            colFilestoTransfer.Clear()
            colFilestoTransfer.Add(de)
            ' executeDE keeps the queued entry, now pointing at its cached path, for the rest of
            ' the form.
            executeDE = de

            With m_frmProgress
                .action = FormProgress.Actions.Execute
                .chkCloseWhenDone.Visible = False
            End With

            ' Both flags are raised before any transfer starts.
            FtpOperationInProgress = True
            TransferInProgress = True

        Else

            cachedPathname = de.fullpath

        End If

        ' The "<EDIT>" action opens the file in Notepad with the path in quotes, so spaces in it
        ' survive. Any other action string, including an empty one, goes to ShellExecuteA.
        If action = "<EDIT>" Then
            System.Diagnostics.Process.Start("notepad.exe", """" & cachedPathname & """")
        Else
            m_util.ShellExecuteA(action, cachedPathname)
        End If

    End Sub

    ''' <summary>
    ''' Zero-based position of the entry StartExecute is working on. It equals the queue's Count
    ''' once the loop is done.
    ''' </summary>
    Private currentFileIndex As Integer

    ''' <summary>
    ''' Downloads entry.filename from the current server folder to entry.fullpath.
    ''' </summary>
    Private Function ServerToLocal(ByVal entry As DirEntry) As Task
        Dim col As New Collection
        col.Add(entry)
        ' Strips the file name from the full path and keeps the trailing separator. For example,
        ' "C:\cache\a.txt" minus "a.txt" gives "C:\cache\".
        Dim localDir As String = entry.fullpath.Remove(entry.fullpath.Length - entry.filename.Length)
        ' The download runs on a task-pool thread, so awaiting the returned task doesn't block the
        ' form while DownloadFiles runs.
        Return Task.Factory.StartNew(Sub() multiXceed.DownloadFiles(col, renames, localDir))
    End Function

    ''' <summary>
    ''' Downloads each queued entry in order, showing per-file and overall progress, then hides the
    ''' progress form. When the abort flag is set, it aborts the transfer object and downloads
    ''' nothing.
    ''' </summary>
    Public Async Function StartExecute() As Task

        Dim i As Integer = -1

        If m_abortBatch Then

            multiXceed.Abort()

        Else

            'For each target:
            While i < colFilestoTransfer.Count

                i = i + 1
                currentFileIndex = i

                If i < colFilestoTransfer.Count Then

                    With m_frmProgress

                        .lblFilename.Text = Globals.ResMan.GetString("Downloading") & " " & Path.GetFileName(colFilestoTransfer(i + 1).fullpath)
                        .chkCloseWhenDone.Visible = False
                        .pbCurrent.Value = 0
                        ' Shows the share of files already done. With 3 files this gives 0, 33 and
                        ' 67, since 66.67 is rounded when stored into the integer value.
                        .pbAll.Value = i * 100 / colFilestoTransfer.Count
                        ' A zero-byte file shows a full bar at once, since it has no bytes to
                        ' count. The bar is in percent, as the transfer events set it.
                        If colFilestoTransfer(i + 1).lsize = 0 Then .pbCurrent.Value = .pbCurrent.Maximum
                        .Show()

                        ' Get the file and put it in the local folder pointed to
                        Await ServerToLocal(colFilestoTransfer(i + 1))

                        ' The bar reads 100 after each file until the next pass sets it back to
                        ' that file's share.
                        .lblFilename.Text = "Process complete"
                        .pbAll.Value = 100

                    End With

                End If

            End While

        End If

        m_frmProgress.Hide()

    End Function

    ''' <summary>
    ''' Creates a folder with a free default name in the current local directory, adds its item by
    ''' hand without reloading, and opens the label for editing.
    ''' </summary>
    Private Sub newFolderLocal()

        Dim Target As String
        Dim newlyCreatedDir As DirEntry
        Dim candidateDir As DirectoryInfo
        Dim folderItem As ListViewItem
        Dim nombreRepertoire As String
        Dim i As Integer

        If LmSystemCombo1.CurrentDir = LMSystemCombo.VD_DESKTOP Then
            Target = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\"
        Else
            Target = LmSystemCombo1.CurrentDir()
        End If

        ' The first try is the plain resource name. Later tries add " (2)", " (3)" and so on,
        ' because i is raised before the next pass, until no directory with that name exists.
        i = 1
        Do
            If i = 1 Then
                nombreRepertoire = ResMan.GetString("NewFolder")
            Else
                nombreRepertoire = ResMan.GetString("NewFolder") & " (" & CStr(i) & ")"
            End If
            i = i + 1
            candidateDir = New DirectoryInfo(Target & nombreRepertoire)
        Loop While candidateDir.Exists

        Try
            MkDir(Target & nombreRepertoire)
        Catch
            MsgBox(ResMan.GetString("MkDirFailed"), MsgBoxStyle.Exclamation)
            Exit Sub
        End Try

        folderItem = listLocal.Items.Add(nombreRepertoire)
        folderItem.ImageIndex = IMAGE_INDEXES.IMG_FOLDER
        folderItem.SubItems.Add("")
        folderItem.SubItems.Add(ResMan.GetString("FileFolder"))
        ' Subitem 0 is the label, so the date added here is SubItems(3). It is read back below so
        ' that sDate holds exactly the displayed text.
        folderItem.SubItems.Add(Format(Now(), DATE_FORMAT))
        newlyCreatedDir = New DirEntry()
        newlyCreatedDir.dType = DirEntryType.DET_DIRECTORY
        newlyCreatedDir.filename = nombreRepertoire
        newlyCreatedDir.fullpath = Target & nombreRepertoire & "\"
        newlyCreatedDir.lSize = 0
        newlyCreatedDir.sDate = folderItem.SubItems(3).Text
        folderItem.Tag = newlyCreatedDir
        ' The item already has text, so when the edit ends AfterLabelEdit takes its rename path,
        ' not its create path.
        folderItem.BeginEdit()
        CheckControlContext()

    End Sub

    Private Sub contextualBoutonCreateNewFolderLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles contextualBoutonCreateNewFolderLocal.Click

        newFolderLocal()

    End Sub

End Class
