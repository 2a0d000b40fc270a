' Turns local folders, shortcuts and dropped paths into DirEntry collections, looks up file type
' descriptions and icons, and handles remote folder changes, local folder changes, stored
' connections, list searches, options and site uploads. Icons are cached in colExtensions as
' indexes into the paired imgIconsSmall and imgIconsLarge lists. Local folder changes keep a back
' stack in _lastFolder and the one-shot _backed flag. Before a transfer, CheckOverwrites settles
' name clashes with the server list and fills colFilestoTransfer, which GetColFilesToTransfer
' hands out. Folder entries here carry a trailing "\" on fullpath, and CheckOverwrites depends on
' it.
Imports System.IO
Imports Microsoft.Win32
Imports System.IO.Path

Partial Public Class FormMain
    Inherits Form

    ''' <summary>
    ''' Lists one folder with VB's Dir search. path must already end with "\" because names are
    ''' appended to it directly. append False starts a fresh collection, while True adds to the
    ''' caller's one. An entry whose attributes, size or date cannot be read is dropped without a
    ''' message.
    ''' </summary>
    Private Sub GetLocalFiles(ByRef colFiles As Collection, ByVal path As String, ByVal append As Boolean)
        If Not append Then colFiles = New Collection

        ' The virtual desktop merges two folders. The first call passes False so the collection is
        ' reset, and the second passes True so its entries are appended.
        If path = LMSystemCombo.VD_DESKTOP Then
            GetLocalFiles(colFiles, Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\", False)
            Try
                ' then add All users desktop
                Dim subKey As RegistryKey = Registry.LocalMachine.OpenSubKey _
                                ("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", False)
                ' A missing key leaves subKey as Nothing and the call throws. The Catch below then
                ' keeps only the user's own desktop entries.
                Dim myAllUserDesktop As String = subKey.GetValue("Common Desktop") + "\"
                subKey.Close()
                GetLocalFiles(colFiles, myAllUserDesktop, True)
            Catch
                ' unable to determine all users desktop folder - skip it
            End Try
        Else
            ' vbDirectory and vbHidden make the search return folders and hidden entries as well
            ' as files. The Dir() at the loop's end continues this same search, so no other Dir
            ' call may run between them.
            Dim filename As String = Dir$(path & "*.*", vbDirectory + vbHidden)
            Dim entry As DirEntry

            ' parse the directory
            Do While filename <> ""
                Try
                    entry = New DirEntry

                    ' relativeLocalPath prefixes the displayed name, while fullpath always stays
                    ' path plus the bare name.
                    If relativeLocalPath <> "" Then
                        entry.filename = relativeLocalPath & "\" & filename
                    Else
                        entry.filename = filename
                    End If
                    entry.fullpath = path & filename
                    If GetAttr(path & filename) And vbDirectory Then
                        Dim dirInfos As New DirectoryInfo(path & filename)

                        entry.dType = DirEntryType.DET_DIRECTORY
                        entry.lSize = 0
                        entry.sDate = Format(dirInfos.CreationTime, DATE_FORMAT)
                        ' Folder paths end with "\" so they can be used as prefixes, and
                        ' CheckOverwrites scans back from that separator.
                        entry.fullpath = entry.fullpath & "\"
                    Else
                        entry.dType = DirEntryType.DET_FILE
                        ' Files get their byte length and FileDateTime, while folders above get
                        ' size 0 and their creation time, all formatted with DATE_FORMAT.
                        entry.lSize = FileLen(path & filename)
                        entry.sDate = Format(FileDateTime(path & filename), DATE_FORMAT)
                    End If
                    colFiles.Add(entry)                             ' add to collection
                Catch
                End Try
                ' Dir() with no argument returns "" once the search is exhausted, which ends the
                ' loop.
                filename = Dir()                                    ' get next entry
            Loop
        End If
    End Sub

    Public Function GetLocalDirectory() As String
        Return LmSystemCombo1.CurrentDir
    End Function

    ''' <summary>
    ''' Holds what the last CheckOverwrites call left: folders missing on the server plus the files
    ''' that survived the overwrite prompts.
    ''' </summary>
    Public Function GetColFilesToTransfer() As Collection
        Return colFilestoTransfer
    End Function

    ''' <summary>
    ''' Resolves a description through HKEY_CLASSES_ROOT in two hops: extension key, then its
    ''' default value as a ProgID, then that ProgID key's default value. Only the text after the
    ''' last dot counts, so "Report.Final.PDF" gives ".pdf".
    ''' </summary>
    Private Function GetFileType(ByVal filename As String) As String
        'first, get the extension
        Dim tmpStr As String = filename
        Dim ext As String
        Dim nameParts() As String = tmpStr.Split(".")
        ' A name with no dot splits into one part, so the generic "File" text is returned.
        If UBound(nameParts) = 0 Then
            Return ResMan.GetString("File")   ' can't determine description
        End If
        ext = "." & LCase(nameParts(UBound(nameParts)))

        'then see if that extension exists in the Windows Registry
        Dim extensionKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(ext, False)
        If extensionKey Is Nothing Then
            tmpStr = ResMan.GetString("UnknownExtension")
            ' "ZZZ" in the resource text is replaced by the bare extension in upper case, so
            ' ".pdf" shows as "PDF".
            tmpStr = tmpStr.Replace("ZZZ", UCase$(Mid$(ext, 2)))
            Return tmpStr      ' unknown file
        End If

        'then look for the value in the entry
        Dim progId As String = CType(extensionKey.GetValue(Nothing), String)
        extensionKey.Close()
        ' In VB, comparing a String with Nothing is also true for "", so an empty default value
        ' counts as unknown.
        If progId = Nothing Then
            tmpStr = ResMan.GetString("UnknownExtension")
            tmpStr = tmpStr.Replace("ZZZ", UCase$(ext.Substring(1)))
            Return tmpStr
        End If

        'then see if that value exists in the Windows Registry
        Dim progIdKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(progId, False)
        ' A ProgID with no key of its own yields Nothing rather than a text, and callers get no
        ' fallback description.
        If progIdKey Is Nothing Then Return Nothing

        'then try to get the strValue
        Using progIdKey
            Return CType(progIdKey.GetValue(Nothing), String)
        End Using
    End Function

    ''' <summary>
    ''' Returns an image index valid in both imgIconsSmall and imgIconsLarge, because each cache
    ''' miss adds one image to each list. Remote entries are looked up by name only. Local ones use
    ''' the full path and also fill displayName; remote calls leave displayName as passed.
    ''' </summary>
    Private Function GetLocalBitmap(ByVal de As DirEntry, ByRef displayName As String, ByVal remote As Boolean) As Integer
        ' convert dirEntry icon to bmp
        Dim hBitmap As Long

        Dim filename As String
        If remote Then
            filename = de.filename
        Else
            filename = de.fullpath
        End If

        ' Test for special cases
        If de.dType = DirEntryType.DET_DESKTOP Then
            If Not remote Then
                displayName = de.filename
            End If
            Return IMAGE_INDEXES.IMG_DESKTOP
        ElseIf de.dType = DirEntryType.DET_MY_DOCUMENTS Then
            If Not remote Then
                displayName = de.filename
            End If
            Return IMAGE_INDEXES.IMG_MY_DOCUMENTS
        ElseIf de.dType = DirEntryType.DET_MY_COMPUTER Then
            If Not remote Then
                displayName = de.filename
            End If
            Return IMAGE_INDEXES.IMG_MY_COMPUTER
        ElseIf de.dType = DirEntryType.DET_DIRECTORY Then
            If Not remote Then
                displayName = de.filename
            End If
            Return IMAGE_INDEXES.IMG_FOLDER
        End If

        ' This is a normal file
        Dim ext As String
        ext = Path.GetExtension(filename)

        '    => test for specific icon files
        Dim cacheKey As String
        ' Most files share one cached icon per upper-case extension, so "a.txt" and "B.TXT" both
        ' use ".TXT". Names without an extension share "<NONE>". .EXE and .LNK files are keyed by
        ' their own name, since each can carry its own icon.
        Select Case ext.ToUpper
            Case ""
                cacheKey = "<NONE>"
            Case ".EXE"
                cacheKey = filename
            Case ".LNK"
                cacheKey = filename
            Case Else
                cacheKey = ext.ToUpper
        End Select

        ' A drive entry is keyed by its own path whatever its extension test gave.
        If de.dType = DirEntryType.DET_DRIVE Then     ' unlikely to be of concern...
            cacheKey = filename
        End If

        Dim cachedIndex As Integer
        cachedIndex = -1
        ' colExtensions maps each key to the image index created on its first miss.
        If colExtensions.Contains(cacheKey) Then
            cachedIndex = colExtensions.Item(cacheKey)
        End If

        If cachedIndex <> -1 Then
            ' On a cache hit the icon is reused, but a local display name is still fetched per
            ' file because it differs from file to file.
            If Not remote Then
                ' Retrieve display name
                Call m_iconExtractor.GetDisplayNameFromFilename(filename, displayName)
            End If
            Return cachedIndex
        End If

        ' The data was not in the cache => get the icon and save it in the cache
        ' Get and add the small icon in the pool
        If remote Then
            ' The second argument is 0 here and -1 below, picking the image for the small list and
            ' the large list respectively.
            Call m_iconExtractor.GetIconFromName(filename, 0, hBitmap)
        Else
            Call m_iconExtractor.GetIconFromFilename(filename, 0, hBitmap, displayName)
        End If
        imgIconsSmall.Images.Add(Image.FromHbitmap(New IntPtr(hBitmap)))
        ' Image.FromHbitmap makes its own copy, so the GDI bitmap handle is freed right after to
        ' avoid leaking it on every miss.
        Call m_iconExtractor.DeleteBitmap(hBitmap)

        ' Get and add the large icon in the pool
        If remote Then
            Call m_iconExtractor.GetIconFromName(filename, -1, hBitmap)
        Else
            Call m_iconExtractor.GetIconFromFilename(filename, -1, hBitmap, displayName)
        End If
        ' Both lists grow together, so after this add Count - 1 of the small list is also the
        ' large image's index. That value is cached and returned.
        imgIconsLarge.Images.Add(Image.FromHbitmap(New IntPtr(hBitmap)))
        Call m_iconExtractor.DeleteBitmap(hBitmap)

        ' Add the data to the cache
        colExtensions.Add(imgIconsSmall.Images.Count - 1, cacheKey)

        ' Return the index of the last entry in the list
        Return imgIconsSmall.Images.Count - 1
    End Function

    ''' <summary>
    ''' "&lt;CDUP&gt;" asks for the parent folder, and any other value is a folder to enter.
    ''' FtpOperationInProgress and the wait cursor are set for the duration and always reset in
    ''' Finally, even when the failed-change branch leaves with Exit Sub.
    ''' </summary>
    Private Sub AttemptRemoteDirChange(ByVal newDir As String)
        ' Cleared first so the exception filter below reflects only an abort requested during this
        ' call.
        m_abortBatch = False

        Me.Cursor = Cursors.WaitCursor
        Try
            FtpOperationInProgress = True
            Try
                If newDir = "<CDUP>" Then     ' when newDir is CDUP, we need to move to the parent folder
                    multiXceed.ChangeToParentFolder()
                Else
                    multiXceed.SetCurrentFolder(newDir)
                End If
            Catch
                MsgBox(ResMan.GetString("ChrDirFailed"), MsgBoxStyle.Exclamation, "")
                Exit Sub
            End Try

            ' Runs only after a successful change and receives newDir as given, including the
            ' literal "<CDUP>".
            UpdateRemoteBar(newDir)
        Catch e As Exception When m_abortBatch
        Catch e As Exception
            MsgBox(ResMan.GetString("ExceptionMsg") & vbCrLf & e.Message, MsgBoxStyle.Critical, "")
        Finally
            FtpOperationInProgress = False
            Me.Cursor = Me.DefaultCursor
        End Try
    End Sub

    ''' <summary>
    ''' When de.fullpath names a .lnk file, de is replaced by a new entry for the shortcut's target.
    ''' Entries with an empty fullpath, non-link entries and links that resolve to "" stay
    ''' unchanged.
    ''' </summary>
    Private Sub ResolveDe(ByRef de As DirEntry)

        If de.fullpath = "" Then Exit Sub

        Dim entryInfo As FileInfo
        entryInfo = New FileInfo(de.fullpath)

        If LCase(entryInfo.Extension) = ".lnk" Then
            ' Now de is a link
            Dim linkTarget As String = ""
            m_util.LnkResolve(Me.Handle, de.fullpath, linkTarget)
            If linkTarget = "" Then Exit Sub
            ' The link was resolved => refresh the directory

            de = New DirEntry
            de.filename = System.IO.Path.GetFileName(linkTarget)
            de.fullpath = linkTarget
            Dim targetInfo As New DirectoryInfo(linkTarget)
            ' A target that exists as a folder becomes a directory entry. Anything else takes the
            ' file branch, where FileLen throws to the caller if the target is missing.
            If targetInfo.Exists Then
                Dim dirInfos As New DirectoryInfo(linkTarget)

                de.dType = DirEntryType.DET_DIRECTORY
                de.lSize = 0
                de.sDate = Format(dirInfos.CreationTime, DATE_FORMAT)
                ' Matches GetLocalFiles by giving folder paths their trailing "\".
                de.fullpath = de.fullpath & "\"
            Else
                de.dType = DirEntryType.DET_FILE
                de.lSize = FileLen(linkTarget)
                de.sDate = Format(FileDateTime(linkTarget), DATE_FORMAT)
            End If
        End If
    End Sub

    Private Sub GiveLocalFocus()
        Try
            ' Selecting item 0 throws on an empty list; the exception is ignored so focus still
            ' moves to the list.
            listLocal.Items.Item(0).Selected = True
        Catch
        End Try

        listLocal.Focus()
    End Sub

    Private Sub ExecuteServer()
        Dim li As ListViewItem
        li = listServer.FocusedItem
        If li Is Nothing Then Exit Sub

        ' An entry without fullpath falls back to its filename before the shell action is called.
        Dim de As DirEntry = li.Tag
        If de.fullpath Is Nothing Then de.fullpath = de.filename
        ' Folders are opened through the same handler as activating the item, and anything else
        ' goes to ExecuteShellAction.
        If de.dType = DirEntryType.DET_DIRECTORY Then                       ' is it a directory?
            listServer_ItemActivate(Nothing, Nothing)
            Exit Sub
        Else
            ExecuteShellAction(de, "", False)
        End If
    End Sub

    Private Sub LmSystemCombo1_SelectionChanged() Handles LmSystemCombo1.SelectionChanged
        ' Static keeps the flag across calls, so only the first SelectionChanged this form
        ' receives is ignored. Every later one refreshes the local list and control states.
        Static b_starting As Boolean = True
        If b_starting Then
            b_starting = False
            Exit Sub
        End If

        RefreshLocalFiles()
        CheckControlContext()
    End Sub

    Private Sub LmSystemCombo1_SelectionChanging(ByVal newSelection As String, ByRef cancel As Boolean) _
    Handles LmSystemCombo1.SelectionChanging
        ' The folder being left is pushed for going back, except when this change is itself a
        ' going-back step; _backed is consumed once. A cancelled change takes its push back.
        Dim pushed As Boolean = Not _backed
        If Not _backed Then
            _lastFolder.Push(LmSystemCombo1.CurrentDir)
        Else
            _backed = False
        End If
        ' The first character picks the check. "<" leaves at once, keeping the push and skipping
        ' every test. "\" or "/" skip the drive test, and any other character is treated as a
        ' drive letter.
        Dim driveLetter As String = Mid$(newSelection, 1, 1)
        Select Case driveLetter
            Case "<"
                Exit Sub
            Case "\", "/"
            Case Else
                Try
                    ' The drive index is the letter's code minus 65, so "d" becomes "D", 68 - 65 =
                    ' 3. Any exception from this probe is taken to mean the drive is not ready.
                    Dir(DriveDirectory(Asc(driveLetter.ToUpper()) - 65), vbNormal)
                Catch
                    MsgBox(driveLetter & ":\ " & ResMan.GetString("DriveNotReady") & vbCrLf & vbCrLf & ResMan.GetString("RemovableMedia") & vbCrLf & ResMan.GetString("NetworkDrive"), MsgBoxStyle.Exclamation, "")
                    cancel = True
                    If pushed Then _lastFolder.Pop()
                    Exit Sub
                End Try
        End Select
        Try
            If Directory.Exists(newSelection) = False Then
                ' A missing folder is thrown so it shares the one failure path: message, cancel,
                ' and undoing the push.
                Throw New System.Exception
            End If

        Catch
            MsgBox(ResMan.GetString("ChrDirFailed"), MsgBoxStyle.Exclamation, "")
            cancel = True
            If pushed Then _lastFolder.Pop()
        End Try
    End Sub

    Private Sub boutonAdd_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles boutonAdd.Click
        AddConnection()
    End Sub

    ''' <summary>
    ''' Edits a new FTP-type connection in the dialog and stores it in g_connections under its
    ''' entryName. On OK it is saved and the controls refreshed. The connection is opened when the
    ''' connect argument or the dialog's connect button asks for it. The dialog is disposed on every
    ''' path.
    ''' </summary>
    Private Sub AddConnection(Optional ByVal connect As Boolean = False)
        Dim ftpConn As New FtpConnection
        ftpConn.type = ServerType.FTP_SERVER
        Dim form As New FormConnection2(Me)
        form.SetConnection(ftpConn)
        form.ShowDialog()

        If form.blnOkPressed Then
            g_connections.Add(ftpConn, ftpConn.entryName)

            ' Connections appear as list items only while the server list shows the root, so
            ' elsewhere the item is added just to the collection.
            If m_atRootRemote Then
                Dim lvitem As ListViewItem
                lvitem = listServer.Items.Add(ftpConn.entryName)
                lvitem.ImageIndex = IMAGE_INDEXES.IMG_CONNECTION     ' the connection icon
                lvitem.Selected = True
            End If
            SaveConnections()

            CheckControlContext()

            If connect OrElse form.blnConnectPressed Then
                Me.EstablishConnection(ftpConn, True)
                form.Dispose()
                Exit Sub
            End If
        End If

        form.Dispose()
    End Sub

    Public Sub OpenHelp(ByVal topic As Integer)
        Dim helpFile As String
        ' The help file name comes from resources and is looked up next to the executable. The
        ' topic number is passed through unchanged.
        helpFile = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\" & ResMan.GetString("HELPFILE")
        m_help.WinHelpA(Me.Handle, helpFile, topic)
    End Sub

    Private Sub boutonProperties_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles boutonProperties.Click
        EditConnectionProperties()
    End Sub

#Region "Connections"    ' menu: connections

    ''' <summary>
    ''' Searches the 1-based collection linearly and returns the first entry whose entryName equals
    ''' displayName, or Nothing when none matches.
    ''' </summary>
    Private Function getConnectionFromDisplayName(ByVal displayName As String) As FtpConnection
        Dim index As Integer
        Dim ftpConn As FtpConnection
        For index = 1 To g_connections.Count
            If g_connections.Item(index).entryName = displayName Then
                ftpConn = CType(g_connections.Item(index), FtpConnection)
                Exit For
            End If
        Next
        getConnectionFromDisplayName = ftpConn
    End Function

    Private Sub EditConnectionProperties()
        ' Only the first selected server item is edited, and one that names no stored connection
        ' is ignored.
        If listServer.SelectedItems Is Nothing OrElse listServer.SelectedItems.Count = 0 Then Exit Sub
        Dim lvitem As ListViewItem
        lvitem = listServer.SelectedItems.Item(0)
        Dim ftpConn As FtpConnection
        ftpConn = getConnectionFromDisplayName(lvitem.Text)
        If IsNothing(ftpConn) Then Exit Sub

        Dim form As New FormConnection2(Me)
        form.SetConnection(ftpConn)
        form.ShowDialog()

        If form.blnOkPressed Then
            lvitem.Text = ftpConn.entryName
            ' g_connections is keyed by entryName: the entry takes its new name as key, in its
            ' place.
            Dim index As Integer = 1
            ' Finds the entry by reference. This stops only because ftpConn was taken from this
            ' collection, so it is always present.
            Do Until g_connections(index) Is ftpConn : index += 1 : Loop
            g_connections.Remove(index)
            ' Reinserting before the old index keeps its position. For example, at 3 of 5 it is
            ' removed and then added before item 3. If it was last, e.g. 5 of 5 leaving 4, it is
            ' appended.
            If index > g_connections.Count Then g_connections.Add(ftpConn, ftpConn.entryName) Else g_connections.Add(ftpConn, ftpConn.entryName, index)
            SaveConnections()
            If form.blnConnectPressed Then Me.EstablishConnection(ftpConn, True)
        End If

        form.Dispose()
    End Sub

#End Region

    ''' <summary>
    ''' Selects items whose first column contains the search text, using String.Contains, which is
    ''' case-sensitive. It then removes all others, so the list stays filtered until it is refilled.
    ''' </summary>
    Private Sub SearchLocal()
        listServer.HideSelection = False
        listLocal.Focus()
        For i As Integer = 0 To listLocal.Items.Count - 1
            listLocal.Items(i).Selected = False
            If listLocal.Items(i).SubItems(0).Text.Contains(searchText.Text) Then
                listLocal.Items(i).Selected = True
            End If
        Next

        ' Iterates over a snapshot array because removing items while enumerating listLocal.Items
        ' directly would break the enumeration.
        For Each item As ListViewItem In listLocal.Items.Cast(Of ListViewItem).ToArray()
            If Not item.Selected Then
                item.Remove()
            End If
        Next

    End Sub

    Private Sub SearchServer()
        listLocal.HideSelection = False
        listServer.Focus()
        For i As Integer = 0 To listServer.Items.Count - 1
            listServer.Items(i).Selected = False
            If listServer.Items(i).SubItems(0).Text.Contains(searchText.Text) Then
                listServer.Items(i).Selected = True
            End If
        Next

        ' Same snapshot approach as SearchLocal, here removing server items that did not match.
        For Each item As ListViewItem In listServer.Items.Cast(Of ListViewItem).ToArray()
            If Not item.Selected Then
                item.Remove()
            End If
        Next

    End Sub

    Private Sub Options()
        Dim form As New FormConfig(Me)
        form.ShowDialog()

        If form.blnOkPressed Then
            ' An empty maximum-transfer box means one transfer, and otherwise the typed text is
            ' assigned as is.
            If form.txtMaxTransfer.Text.Equals("") Then
                g_ftpConfig.nbTransferString = 1
            Else
                g_ftpConfig.nbTransferString = form.txtMaxTransfer.Text
            End If

            ' The queue resize is started on the thread pool and not awaited, so the settings are
            ' saved without waiting for it.
            Task.Run(AddressOf multiXceed.LaunchChangeNbQueue)
            g_ftpConfig.Save()

        End If
        form.Dispose()
    End Sub

    Private Sub fileOptions_Click(sender As Object, e As EventArgs) _
    Handles butOptions.Click
        Options()
    End Sub

    Private Async Sub boutonUploadSite_Click(sender As Object, e As EventArgs) Handles boutonUploadSite.Click
        Await UploadSite()
    End Sub

    ''' <summary>
    ''' Uploads the contents of the chosen local folder into the chosen server folder (the current
    ''' one when left empty): all files, only those newer than the server copies, or only those
    ''' modified since the chosen date and time.
    ''' </summary>
    Private Async Function UploadSite() As Task
        Dim form As New FormUploadSite(Me)
        form.SetSourceDir(m_currentCon.localDir)
        form.LoadPreviousDateTime()
        form.ShowDialog()
        ' Short-circuit order matters: an empty destination skips the folder change and uploads
        ' into the current server folder. Otherwise SetCurrentFolder must return True or nothing
        ' is uploaded.
        If form.blnOkPressed AndAlso (form.txtDestDir.Text = "" OrElse multiXceed.SetCurrentFolder(FixRemoteDir(form.txtDestDir.Text))) Then
            UpdateRemoteBar(multiXceed.GetCurrentFolder())
            Dim localEntries As New Collection
            ' The source text goes through FixDirBackSlash before listing, because GetLocalFiles
            ' appends names straight onto the path.
            GetLocalFiles(localEntries, LMSystemCombo.FixDirBackSlash(form.txtSourceDir.Text), False)
            Dim siteUploadDate As String = ""
            ' The date filter is year-month-day plus 24-hour time, and stays "" unless the by-date
            ' option is chosen.
            If form.radByDateTime.Checked Then siteUploadDate = Format(form.dtDate.Value, "yyyy-MM-dd") & " " & Format(form.dtTime.Value, "HH:mm:ss")
            ' Mode 2 is passed when the newer-files option is chosen, and 1 otherwise, which
            ' covers both the all-files and the by-date uploads.
            Await RemoteUploadFiles(localEntries, siteUploadDate, If(form.radNewerFiles.Checked, 2, 1))
        End If
        form.Dispose()
    End Function


    ''' <summary>
    ''' Builds entries from full paths, such as dropped items. Folders get a trailing "\" on
    ''' fullpath, while filename comes from the path as given. A path that is neither an existing
    ''' folder nor a file takes the file branch, where FileLen throws.
    ''' </summary>
    Public Function CreateDirEntryCollectionFromFilenames(ByRef filenames() As String) As Collection
        Dim entries As New Collection
        For i = 0 To filenames.Length - 1
            Dim de As DirEntry
            de = New DirEntry
            If Directory.Exists(filenames(i)) Then
                de.dType = DirEntryType.DET_DIRECTORY
                de.fullpath = filenames(i) & "\"
                de.lSize = 0
                Dim folderInfo As New DirectoryInfo(filenames(i))
                de.sDate = Format(folderInfo.CreationTime, DATE_FORMAT)
            Else
                de.dType = DirEntryType.DET_FILE
                de.fullpath = filenames(i)
                de.lSize = FileLen(filenames(i))
                de.sDate = Format(FileDateTime(filenames(i)), DATE_FORMAT)
            End If

            de.filename = System.IO.Path.GetFileName(filenames(i))
            entries.Add(de)
        Next

        Return entries
    End Function

    ''' <summary>
    ''' Walks transfer from the end so Remove(i) never shifts an index still to be visited. Returns
    ''' False as soon as the clash dialog is cancelled. On True, colFilestoTransfer holds folders
    ''' missing on the server, then the files that survived. renames maps local filenames to chosen
    ''' server names and is shared with the caller and the recursive overload.
    ''' </summary>
    Private Function CheckOverwrites(ByVal transfer As Collection, ByRef renames As Dictionary(Of String, String)) As Boolean
        ' Cleared so each check builds the list from scratch rather than adding to a previous run.
        colFilestoTransfer.Clear()
        Dim newName As String
        Dim serverEntry As DirEntry

        For i As Integer = transfer.Count To 1 Step -1
            Dim localEntry As DirEntry
            localEntry = transfer(i)
            If localEntry.dType = DirEntryType.DET_FILE Then  ' Is localEntry a file in local collection ?
                Dim tryAgain As Boolean = True

                While (tryAgain)      'Do while will stop on cancel, skip actions depending on settings with a break.
                    tryAgain = False
                    newName = localEntry.filename
                    ' A name chosen earlier for this file is what gets compared with the server
                    ' list.
                    If renames.ContainsKey(localEntry.filename) Then
                        newName = renames(localEntry.filename)
                    End If
                    For Each lvItem As ListViewItem In listServer.Items
                        If lvItem.Text = newName Then
                            serverEntry = lvItem.Tag               ' serverEntry is a possible overwrite on server
                            ' Once applyToAll is set the dialog is not shown again, and its last
                            ' choice applies to every later clash.
                            If (Not m_frmFileAlreadyExists.applyToAll) Then
                                m_frmFileAlreadyExists.sourceNameLabel.Text = localEntry.fullpath
                                m_frmFileAlreadyExists.targetNameLabel.Text = lvItem.Text
                                m_frmFileAlreadyExists.sourceSizeLabel.Text = CStr(localEntry.lSize) & " Bytes"
                                m_frmFileAlreadyExists.targetSizeLabel.Text = CStr(serverEntry.lSize) & " Bytes"
                                m_frmFileAlreadyExists.ShowDialog()
                            End If
                            If (m_frmFileAlreadyExists.canceled) Then
                                Return False
                            End If
                            If m_frmFileAlreadyExists.overwriteNewer Then
                                ' sDate values are compared as strings, so "newer" follows the
                                ' text order that DATE_FORMAT produces.
                                If serverEntry.sDate > localEntry.sDate Then    ' remote copy is newer than the local one
                                    transfer.Remove(i)                ' remove item
                                End If
                            ElseIf m_frmFileAlreadyExists.rename Then

                                m_frmTextPopup.newFileName.Text = GetFileNameWithoutExtension(newName)
                                m_frmTextPopup.textName.Text = GetFileNameWithoutExtension(newName)
                                m_frmTextPopup.ShowDialog()
                                ' Let the user choose a new name for the transferred file
                                If (m_frmTextPopup.canceled) Then    ' Stopped
                                    transfer.Remove(i)                ' remove item
                                Else 'Enable rename
                                    Dim extension As String = GetExtension(localEntry.filename)
                                    ' Keyed by the original local name, and the original extension
                                    ' is kept. For example, "index.html" renamed to "home" becomes
                                    ' "home.html", and the loop repeats to test that name against
                                    ' the server list.
                                    renames(localEntry.filename) = m_frmTextPopup.getnameText() + extension
                                    tryAgain = True    ' Check the new name against the server again
                                End If
                            ElseIf m_frmFileAlreadyExists.skip Then

                                transfer.Remove(i)                ' remove item
                            End If

                            ' This is a DIALOG! *AND* WE MUST GET THE FOCUS BACK
                            Me.Cursor = Cursors.WaitCursor
                            ' Only the first server item with a matching name is handled.
                            Exit For
                        End If
                    Next
                End While
            ElseIf localEntry.dType = DirEntryType.DET_DIRECTORY Then      ' Is localEntry a folder in local collection ?
                Dim bFolderFoundRemote As Boolean = False
                For Each lvItem As ListViewItem In listServer.Items
                    If lvItem.Text = localEntry.filename Then        ' if folder found remotely
                        serverEntry = lvItem.Tag
                        ' A server item of the same name counts as the folder only if it is a
                        ' directory. A same-named file leaves the folder marked as missing.
                        If serverEntry.dType = DirEntryType.DET_DIRECTORY Then
                            bFolderFoundRemote = True
                        End If
                        Exit For
                    End If
                Next
                If Not bFolderFoundRemote Then        ' there is no folder on the server
                    colFilestoTransfer.Add(localEntry)
                End If

                Dim j As Integer
                ' Start one character before the trailing "\" that folder paths always carry, e.g.
                ' "C:\site\img\" (length 12) scans from index 10 back to 7, and parentPath becomes
                ' "C:\site\". This requires fullpath to end with "\" and contain an earlier one, or
                ' an earlier "/" in a path dropped from the desktop here.
                j = localEntry.fullpath.Length - 2
                Do While localEntry.fullpath(j) <> "\" AndAlso localEntry.fullpath(j) <> "/"
                    j = j - 1
                Loop

                Dim parentPath As String = localEntry.fullpath.Remove(j + 1)
                ' The overload gets the folder's parent path, its name, the shared renames and
                ' whether it already exists on the server. A False result cancels the whole check.
                If Not CheckOverwrites(parentPath, localEntry.filename, renames, bFolderFoundRemote) Then Return False
            End If
        Next

        For Each entry As DirEntry In transfer
            ' Folders were added above, so only surviving file entries are appended here, after
            ' them.
            If entry.dType = DirEntryType.DET_FILE Then colFilestoTransfer.Add(entry)
        Next

        Return True

    End Function

End Class
