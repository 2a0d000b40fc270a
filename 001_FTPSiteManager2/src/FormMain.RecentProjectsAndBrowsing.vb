' Fills the recent-projects view with framed thumbnails and opens a chosen project by finding its
' saved connection in the project's ini file. It also drives browsing in the local and server
' lists. Each side keeps a back stack, and the remote path box is rebuilt from the current server
' folder. With synchronized browsing on, a folder entered on one side is entered on the other
' through SynchBrowse, which uses a flag to stop the mirrored activation from echoing back. The
' saved layout is restored once the form has loaded, and the key handlers send F1, F5, Ctrl+A,
' Delete and F2 to the matching actions.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.IO
Imports Elegant.Ui

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the view from both history lists. Each entry gets a 255x255 tile holding its
    ''' thumbnail fitted into 235x235. ImageIndex points at the tile just added, so the image list
    ''' and the items have to grow together; that is why both are cleared first.
    ''' </summary>
    Private Sub UpdateListViewRecent()
        Dim exeFile As System.IO.FileInfo = New System.IO.FileInfo(Application.ExecutablePath)
        ' Ends with a separator so "notfound.bmp" can be appended directly.
        Dim exePath As String = exeFile.Directory.FullName + Path.DirectorySeparatorChar
        Me.ListViewRecent.Items.Clear()
        Me.ImageListRecent.Images.Clear()
        Dim recentProjects As New RecentWCProjects
        Dim item As ListViewItem
        Me.ListViewRecent.BeginUpdate()

        For i As Integer = 0 To recentProjects.GetNbHistoryFiles()
            Dim projectFile As String = recentProjects.GetHistoryFile(i)
            ' Empty history slots produce no tile and no item.
            If (projectFile Is Nothing) Or (projectFile = "") Then Continue For
            Dim bmp As Bitmap
            Dim thumbnail As String
            Try
                ' An unreadable project throws from GetPageName's StreamReader. So does a missing
                ' thumbnail or fallback bitmap. Any of these skips the entry entirely. An empty
                ' result, meaning no page or no thumbnail, falls back to the image beside the
                ' executable.
                thumbnail = GetThumbnailFilename(projectFile)
                If thumbnail <> "" Then
                    bmp = New Bitmap(thumbnail)
                Else
                    bmp = New Bitmap(exePath + "notfound.bmp")
                End If
            Catch ex As System.Exception
                Continue For
            End Try
            System.GC.WaitForPendingFinalizers()

            Dim tile As Bitmap = New Bitmap(255, 255, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            Dim fitRect As Rectangle
            ' The fit rectangle is centred in 235x235, and the 10-pixel offset below centres it in
            ' the tile. For example, a 470x235 thumbnail gives Height = Int(235*235/470+0.5) = 118
            ' and Y = Int(58.5) = 58, so it is drawn at (10, 68) with size 235x118.
            GetBmpBestFitRect(bmp, 235, 235, fitRect)
            Dim g As Graphics = Graphics.FromImage(tile)

            Dim gpath As System.Drawing.Drawing2D.GraphicsPath
            gpath = New System.Drawing.Drawing2D.GraphicsPath
            ' The path spans 0..254 so the one-pixel outline stays inside the 255-pixel bitmap.
            AddRoundRect(gpath, 0, 0, 254, 254, 15)
            Dim brush As New System.Drawing.SolidBrush(Color.FromArgb(239, 246, 253))
            Dim pen As New Pen(Color.FromArgb(139, 160, 188))
            g.FillPath(brush, gpath)
            g.DrawPath(pen, gpath)



            ' If drawing fails, the tile is still added as an empty frame.
            Try
                g.DrawImage(bmp, fitRect.X + 10, fitRect.Y + 10, fitRect.Width, fitRect.Height)
            Catch
            End Try
            ' The tile itself is not disposed because the image list keeps it.
            bmp.Dispose() : g.Dispose() : gpath.Dispose() : brush.Dispose() : pen.Dispose()

            Me.ImageListRecent.Images.Add(tile)

            Dim fi As System.IO.FileInfo = New System.IO.FileInfo(projectFile)

            ' The caption is the file name without its extension. Tag keeps the full path, which
            ' OpenProject reads.
            item = Me.ListViewRecent.Items.Add(fi.Name.Substring(0, fi.Name.Length - fi.Extension.Length))
            item.ToolTipText = fi.FullName
            item.Tag = projectFile
            item.ImageIndex = Me.ImageListRecent.Images.Count - 1
        Next
        ' The second history list gets the same treatment, and its items are appended after the
        ' first list's.
        For i As Integer = 0 To recentProjects.GetNbHistoryFilesMC()
            Dim projectFile As String = recentProjects.GetHistoryFileMC(i)
            If (projectFile Is Nothing) Or (projectFile = "") Then Continue For
            Dim bmp As Bitmap
            Dim thumbnail As String
            Try
                thumbnail = GetThumbnailFilename(projectFile)
                If thumbnail <> "" Then
                    bmp = New Bitmap(thumbnail)
                Else
                    bmp = New Bitmap(exePath + "notfound.bmp")
                End If
            Catch ex As System.Exception
                Continue For
            End Try
            System.GC.WaitForPendingFinalizers()

            Dim tile As Bitmap = New Bitmap(255, 255, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            Dim fitRect As Rectangle
            GetBmpBestFitRect(bmp, 235, 235, fitRect)
            Dim g As Graphics = Graphics.FromImage(tile)

            Dim gpath As System.Drawing.Drawing2D.GraphicsPath
            gpath = New System.Drawing.Drawing2D.GraphicsPath
            AddRoundRect(gpath, 0, 0, 254, 254, 15)
            Dim brush As New System.Drawing.SolidBrush(Color.FromArgb(239, 246, 253))
            Dim pen As New Pen(Color.FromArgb(139, 160, 188))
            g.FillPath(brush, gpath)
            g.DrawPath(pen, gpath)


            Try
                g.DrawImage(bmp, fitRect.X + 10, fitRect.Y + 10, fitRect.Width, fitRect.Height)
            Catch
            End Try
            bmp.Dispose() : g.Dispose() : gpath.Dispose() : brush.Dispose() : pen.Dispose()

            Me.ImageListRecent.Images.Add(tile)

            Dim fi As System.IO.FileInfo = New System.IO.FileInfo(projectFile)

            item = Me.ListViewRecent.Items.Add(fi.Name.Substring(0, fi.Name.Length - fi.Extension.Length))
            item.ToolTipText = fi.FullName
            item.Tag = projectFile
            item.ImageIndex = Me.ImageListRecent.Images.Count - 1
        Next

        Me.ListViewRecent.EndUpdate()

        ' Selects the first row, which comes from the first list whenever that list produced any
        ' item.
        If Me.ListViewRecent.Items.Count > 0 Then
            Me.ListViewRecent.Items.Item(0).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Computes where bmp lands when scaled to fit nDestWidth x nDestHeight with its aspect ratio
    ''' kept, returning the result through rect. With a zero size or equal ratios, rect covers the
    ''' whole area at (0,0). "/" divides in floating point here, so the ratios are not truncated.
    ''' </summary>
    Public Sub GetBmpBestFitRect(ByVal bmp As Bitmap, ByVal nDestWidth As Integer, ByVal nDestHeight As Integer, ByRef rect As Rectangle)
        rect.X = 0
        rect.Y = 0
        rect.Width = nDestWidth
        rect.Height = nDestHeight

        Dim nSourceWidth As Integer = bmp.Width
        Dim nSourceHeight As Integer = bmp.Height

        If nSourceWidth = 0 Or nSourceHeight = 0 Or nDestWidth = 0 Or nDestHeight = 0 Then Exit Sub

        If (nDestWidth / nSourceWidth) = (nDestHeight / nSourceHeight) Then Exit Sub

        ' The smaller ratio limits the scale. For 100x200 into 235x235, 2.35 > 1.175, so Width =
        ' Int(235*100/200+0.5) = 118 and X = Int(117/2) = 58.
        If (nDestWidth / nSourceWidth) > (nDestHeight / nSourceHeight) Then
            rect.Width = Int(nDestHeight * nSourceWidth / nSourceHeight + 0.5)
            rect.X = Int((nDestWidth - rect.Width) / 2.0)
        Else
            rect.Height = Int(nDestWidth * nSourceHeight / nSourceWidth + 0.5)
            rect.Y = Int((nDestHeight - rect.Height) / 2.0)
        End If
    End Sub
    ''' <summary>
    ''' Finds the thumbnail for a project's first page. It looks in the page's folder for
    ''' "~tn_&lt;page name without extension&gt;" as .png first, then .gif, and returns "" when
    ''' there is no page or no file.
    ''' </summary>
    Public Function GetThumbnailFilename(ByVal prj As String) As String
        Dim prjFile As System.IO.FileInfo = New System.IO.FileInfo(prj)
        Dim dirName As String = prjFile.DirectoryName
        Dim pagename As String
        pagename = Me.GetPageName(prj)
        If pagename = "" Then
            Return ""
        End If
        ' A ".\" prefix is resolved against the project folder. For example, project "D:\S\p.xsc"
        ' with page ".\pages\home.htm" gives "D:\S\pages\home.htm" and then
        ' "D:\S\pages\~tn_home.png". Other relative pages are resolved by FileInfo against the
        ' process's current directory.
        If pagename.StartsWith(".\") Then pagename = dirName + "\" + pagename.Substring(2)
        prjFile = New System.IO.FileInfo(pagename)
        pagename = Mid(prjFile.Name, 1, Len(prjFile.Name) - Len(prjFile.Extension))
        Dim thumbnail As String
        thumbnail = Path.Combine(prjFile.DirectoryName, "~tn_" & pagename & ".png")
        If File.Exists(thumbnail) Then
            Return thumbnail
        End If
        thumbnail = Path.Combine(prjFile.DirectoryName, "~tn_" & pagename & ".gif")
        If File.Exists(thumbnail) Then
            Return thumbnail
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Builds a closed rounded-rectangle outline from four edges and, when radius &gt; 0, four
    ''' quarter arcs in 2*radius boxes at the corners. Segments in one figure are joined by GDI+, so
    ''' each edge connects to the next arc. With radius 0 the figure is a plain rectangle. Double
    ''' arguments are truncated with Int before use.
    ''' </summary>
    Public Sub AddRoundRect(ByVal gp As System.Drawing.Drawing2D.GraphicsPath, _
    ByVal X As Double, ByVal Y As Double, ByVal width As Double, ByVal height As Double, _
    ByVal radius As Double)
        ' Make the outline.
        gp.AddLine(CInt(Int(X + radius)), CInt(Int(Y)), CInt(Int(X + width - radius * 2)), CInt(Int(Y)))
        If radius > 0 Then
            gp.AddArc(CInt(Int(X + width - radius * 2)), CInt(Int(Y)), CInt(Int(radius * 2)), CInt(Int(radius * 2)), 270, 90)
        End If
        gp.AddLine(CInt(Int(X + width)), CInt(Int(Y + radius)), CInt(Int(X + width)), CInt(Int(Y + height - radius * 2)))
        If radius > 0 Then
            gp.AddArc(CInt(Int(X + width - radius * 2)), CInt(Int(Y + height - radius * 2)), CInt(Int(radius * 2)), CInt(Int(radius * 2)), 0, 90)
        End If
        gp.AddLine(CInt(Int(X + width - radius * 2)), CInt(Int(Y + height)), CInt(Int(X + radius)), CInt(Int(Y + height)))
        If radius > 0 Then
            gp.AddArc(CInt(Int(X)), CInt(Int(Y + height - radius * 2)), CInt(Int(radius * 2)), CInt(Int(radius * 2)), 90, 90)
        End If
        gp.AddLine(CInt(Int(X)), CInt(Int(Y + height - radius * 2)), CInt(Int(X)), CInt(Int(Y + radius)))
        If radius > 0 Then
            gp.AddArc(CInt(Int(X)), CInt(Int(Y)), CInt(Int(radius * 2)), CInt(Int(radius * 2)), 180, 90)
        End If
        gp.CloseFigure()
    End Sub
    ''' <summary>
    ''' Reads the project's first page. A name ending in ".xsc" (case-sensitive) returns the text
    ''' after the first "FirstNode=" on a trimmed line. For example, "FirstNode=.\index.htm" gives
    ''' ".\index.htm", since 10 is the length of the key. Any other file returns the trimmed line
    ''' after the first line that is exactly "GENERAL {". Both return "" when nothing is found or
    ''' reading fails.
    ''' </summary>
    Private Function GetPageName(ByVal projectname As String) As String
        Dim reader As StreamReader
        ' This is opened outside the Try, so a missing or locked file throws to the caller;
        ' UpdateListViewRecent catches it.
        reader = New StreamReader(projectname, System.Text.Encoding.UTF8)
        If projectname.EndsWith(".xsc") Then
            Try
                While Not reader.EndOfStream
                    Dim line As String = reader.ReadLine.Trim
                    Dim pos As Integer = InStr(line, "FirstNode=")
                    If pos > 0 Then
                        Dim ret As String = Mid(line, pos + 10)
                        reader.Close()
                        Return ret
                    End If
                End While
                reader.Close()
            Catch ex As System.Exception
                reader.Close()
                Return ""
            End Try
            Return ""
        Else
            Try
                While Not reader.EndOfStream
                    If reader.ReadLine.Trim() = "GENERAL {" Then
                        Dim ret As String = reader.ReadLine.Trim
                        reader.Close()
                        Return ret
                    End If
                End While
                reader.Close()
            Catch ex As System.Exception
                reader.Close()
                Return ""
            End Try
            Return ""
        End If


    End Function

    ''' <summary>
    ''' Turning synchronized browsing on also turns on directory compare and moves the server side
    ''' to the root, paired with the local folder unless that is the Desktop. Turning it off ends
    ''' the pairing.
    ''' </summary>
    Private Sub butToggleSynchBrowsing_PressedChanged(sender As Object, e As EventArgs) Handles butToggleSynchBrowsing.PressedChanged
        If butToggleSynchBrowsing.Pressed Then
            butToggleDirCompare.Pressed = True
            ' While the local side shows the Desktop, the flag stays off, so SynchBrowse does
            ' nothing until the toggle is pressed again elsewhere.
            If (LmSystemCombo1.CurrentDir <> LMSystemCombo.VD_DESKTOP) Then
                _synchPaired = True
            End If

            ' Setting butToggleDirCompare above raises its own handler, which refreshes both lists
            ' before this move to the root.
            If cboRemoteDir.Text <> "/" Then AttemptRemoteDirChange("/")
        Else
            _synchPaired = False
        End If

    End Sub
    ''' <summary>
    ''' This is kept apart from the toggle state so SynchBrowse can suspend mirroring during the
    ''' activation it triggers itself.
    ''' </summary>
    Private _synchPaired As Boolean = False
    ''' <summary>
    ''' While the sides are paired, a folder (or "..") entered on one side is entered on the other
    ''' too, through that list's own row of the same name. When it has none, the pairing ends and the
    ''' toggle is released. The other side does not follow back.
    ''' </summary>
    Private Sub SynchBrowse(ByVal other As ListView, ByVal name As String)
        If Not _synchPaired Then Return
        ' A row matches when it has the same text and is either the tagless ".." row or a
        ' directory. Every tagged row is cast to DirEntry.
        Dim row As ListViewItem = other.Items.Cast(Of ListViewItem).FirstOrDefault(Function(i) i.Text = name AndAlso (i.Tag Is Nothing OrElse CType(i.Tag, DirEntry).dType = DirEntryType.DET_DIRECTORY))
        If row Is Nothing Then
            butToggleSynchBrowsing.Pressed = False
            Return
        End If
        ' The worker called next reaches SynchBrowse again for the opposite list. With the flag
        ' cleared, that call returns at once instead of mirroring back. Afterwards the flag is
        ' taken from the toggle rather than set to True.
        _synchPaired = False
        If other Is listServer Then listServer_ItemActivate_worker(row) Else listLocal_ItemActivate_worker(row)
        _synchPaired = butToggleSynchBrowsing.Pressed
    End Sub
    ''' <summary>
    ''' Sets compareBool before refreshing both lists, whichever way the toggle moved.
    ''' </summary>
    Private Sub butToggleDirCompare_PressedChanged(sender As Object, e As EventArgs) Handles butToggleDirCompare.PressedChanged

        If butToggleDirCompare.Pressed Then
            compareBool = True
            If g_ftpConfig.defTransferMode = Xceed.Ftp.RepresentationType.Binary Then
                Dim result As Integer = MsgBox("For better results, do you want to change the upload type de ASCII?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "")
                ' MsgBox returns MsgBoxResult, and its Yes shares the value 6 with
                ' DialogResult.Yes, so this comparison holds.
                If result = DialogResult.Yes Then
                    g_ftpConfig.defTransferMode = Xceed.Ftp.RepresentationType.Ascii
                End If
            End If
        Else
            compareBool = False

        End If
        RefreshLocalFiles()
        RefreshRemoteFiles()
    End Sub
    Private Sub FormMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetForegroundWindow(Me.Handle)
        ' Invoke on the UI thread runs LateLoading synchronously, inside Load.
        Me.Invoke(New MethodInvoker(AddressOf LateLoading))
    End Sub
    ''' <summary>
    ''' Restores the layout FormMain_Closing saved under "Disposition". The window state is left to
    ''' FormMain_Shown, which maximizes, and the server view to CheckControlContext, which sets it.
    ''' </summary>
    Private Sub LateLoading()
        ' Names the application key under which GetSetting reads the saved values. Every read
        ' defaults to the current value, so a missing setting leaves that part of the layout as it
        ' is.
        Const app As String = "DALSATIX FTP Site Manager"
        Dim savedBounds As New Rectangle(CInt(GetSetting(app, "Disposition", "FormMain_Left", Left)), CInt(GetSetting(app, "Disposition", "FormMain_Top", Top)),
                               CInt(GetSetting(app, "Disposition", "FormMain_Width", Width)), CInt(GetSetting(app, "Disposition", "FormMain_Height", Height)))
        ' Bounds saved while minimized may lie off every screen.
        If Screen.AllScreens.Any(Function(s) s.WorkingArea.IntersectsWith(savedBounds)) Then Bounds = savedBounds
        Dim localView As View = CType(CInt(GetSetting(app, "Disposition", "LocalView", CInt(listLocal.View))), View)
        ' The combo's entries follow this array's order. A stored view outside it, such as
        ' View.Tile, gives -1.
        localViewStyle.SelectedIndex = Array.IndexOf(New View() {View.LargeIcon, View.SmallIcon, View.Details, View.List}, localView)
        Dim columns() As ColumnHeader = {ColumnLocalFile, ColumnLocalSize, ColumnLocalType, ColumnLocalDate, ColumnServerFile, ColumnServerSize, ColumnServerType, ColumnServerDate}
        ' Setting names pair with the columns by position, so both arrays must keep the same order
        ' and length.
        Dim names() As String = {"ColumnLocalFile", "ColumnLocalSize", "ColumnLocalType", "ColumnLocalDate", "ColumnRemoteFile", "ColumnRemoteSize", "ColumnRemoteType", "ColumnRemoteDate"}
        For i As Integer = 0 To columns.Length - 1
            columns(i).Width = CInt(GetSetting(app, "Disposition", names(i), columns(i).Width))
        Next
    End Sub
    Private Sub FormMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.WindowState = FormWindowState.Maximized
    End Sub
    ''' <summary>
    ''' Selected rows are handled first. The first worker that returns True (folder change, upload
    ''' or connection) stops the rest, including checked rows. Rows that only open a file let the
    ''' loop continue, so several files open at once.
    ''' </summary>
    Private Async Sub listLocal_ItemActivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listLocal.ItemActivate
        Dim cancelMe As Boolean = False
        For Each item As ListViewItem In listLocal.SelectedItems
            If listLocal_ItemActivate_worker(item) Then
                cancelMe = True
                Exit For
            End If
        Next
        If Not cancelMe Then
            For Each item As ListViewItem In listLocal.CheckedItems
                If listLocal_ItemActivate_worker(item) Then Exit For
            Next
        End If
    End Sub
    ''' <summary>
    ''' ".." and folders are entered; a file is uploaded with the whole selection while connected,
    ''' unless the option asks to open it, as it is when not connected.
    ''' </summary>
    Private Function listLocal_ItemActivate_worker(ByVal item As ListViewItem) As Boolean
        If item.Tag Is Nothing Then
            ' The parent RefreshLocalFiles found when it added "..".
            LmSystemCombo1.CurrentDir = New DirectoryInfo(LmSystemCombo1.CurrentDir).Parent.FullName
            SynchBrowse(listServer, "..")
            Return True
        End If
        Dim de As DirEntry = item.Tag
        ResolveDe(de)
        Select Case de.dType
            Case DirEntryType.DET_FILE
                ' UploadLocal uploads the whole selection. Returning True stops the caller's loop
                ' so the upload happens once, not once per selected file.
                If g_ftpConfig.openOnLocalDblClick = 0 AndAlso CurrentlyConnected() Then
                    UploadLocal(False)
                    Return True
                End If
                ExecuteShellAction(de, "", True)
                ' False lets the caller go on to the next selected or checked file.
                Return False
            Case DirEntryType.DET_MY_COMPUTER
                ' No SynchBrowse here, so the server side does not follow into My Computer.
                LmSystemCombo1.CurrentDir = LMSystemCombo.VD_MY_COMPUTER
            Case Else
                LmSystemCombo1.CurrentDir = de.fullpath
                SynchBrowse(listServer, de.filename)
        End Select
        Return True
    End Function
    Private Sub butUpDirXP1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butUpDirXP1.Click
        If _lastFolder.Count > 0 Then
            ' _backed is raised before CurrentDir changes, so it is already set while the change
            ' is handled.
            _backed = True
            LmSystemCombo1.CurrentDir = _lastFolder.Pop
        End If
    End Sub
    Private Sub contextualBoutonRefreshLocal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles contextualBoutonRefreshLocal.Click
        RefreshLocalFiles()
    End Sub
    Private Sub listLocal_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles listLocal.Leave
        listLocal.SelectedItems.Clear()
    End Sub
    Private Sub listServer_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles listServer.Leave
        listServer.SelectedItems.Clear()
    End Sub
    ''' <summary>
    ''' Both the mouse press and focus switch the ribbon to the server tab, and only while
    ''' connected.
    ''' </summary>
    Private Sub listServer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles listServer.MouseDown, listServer.GotFocus
        If RibbonFile.CurrentTabPage IsNot RibbonTabPage2 Then
            If CurrentlyConnected() Then RibbonFile.CurrentTabPage = RibbonTabPage2
        End If
    End Sub
    Private Sub listLocal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles listLocal.MouseDown, listLocal.GotFocus
        If RibbonFile.CurrentTabPage IsNot RibbonTabPage1 Then
            If CurrentlyConnected() Then RibbonFile.CurrentTabPage = RibbonTabPage1
        End If
    End Sub
    ''' <summary>
    ''' Mono starts a rename inside the click on a selected row, and a rename that BeforeLabelEdit
    ''' refuses there ends the program: a row that it refuses takes no rename by click.
    ''' </summary>
    Private Sub lists_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles listLocal.MouseDown, listServer.MouseDown
        Dim list As ListView = sender
        Dim item As ListViewItem = list.GetItemAt(e.X, e.Y)
        ' With no row under the pointer, the index is -1 and no handler runs, so CancelEdit stays
        ' False and LabelEdit turns on.
        Dim args As New LabelEditEventArgs(If(item Is Nothing, -1, item.Index))
        If item IsNot Nothing AndAlso list Is listLocal Then listLocal_BeforeLabelEdit(list, args)
        If item IsNot Nothing AndAlso list Is listServer Then listServer_BeforeLabelEdit(list, args)
        list.LabelEdit = Not args.CancelEdit
    End Sub
    Private Sub lists_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles listLocal.MouseUp, listServer.MouseUp
        ' Re-enables renaming after every click so keyboard renames are unaffected by a row
        ' refused at MouseDown.
        CType(sender, ListView).LabelEdit = True
    End Sub
    Private Async Sub listServer_ItemActivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listServer.ItemActivate
        Dim cancelMe As Boolean = False
        For Each item As ListViewItem In listServer.SelectedItems
            If listServer_ItemActivate_worker(item) Then
                cancelMe = True
                Exit For
            End If
        Next
        If Not cancelMe Then
            For Each item As ListViewItem In listServer.CheckedItems
                If listServer_ItemActivate_worker(item) Then Exit For
            Next
        End If
    End Sub
    ''' <summary>
    ''' At the root a saved connection is opened; ".." and folders are entered, pushing the folder
    ''' left for going back; a file is opened.
    ''' </summary>
    Private Function listServer_ItemActivate_worker(ByVal item As ListViewItem) As Boolean
        ' At the root, the rows are saved connection display names rather than folders.
        If m_atRootRemote Then
            EstablishConnection(getConnectionFromDisplayName(item.Text))
            Return True
        End If
        Dim de As DirEntry
        If item.Tag IsNot Nothing Then
            de = item.Tag
            If de.dType = DirEntryType.DET_FILE Then
                ExecuteShellAction(de, "", False)
                Return False
            End If
        End If
        ' The folder is pushed before the change and popped again if the change fails, so the back
        ' stack only holds folders actually left. A tagless row is "..", and it goes to the parent
        ' folder.
        _lastServerFolder.Push(multiXceed.GetCurrentFolder())
        Me.Cursor = Cursors.WaitCursor
        If If(item.Tag Is Nothing, multiXceed.ChangeToParentFolder(), multiXceed.SetCurrentFolder(de.filename)) Then
            UpdateRemoteBar(multiXceed.GetCurrentFolder())
            ' Mirrors the same row text, ".." or the folder name, on the local side.
            SynchBrowse(listLocal, item.Text)
        Else
            _lastServerFolder.Pop()
        End If
        Me.Cursor = Me.DefaultCursor
        Return True
    End Function
    ''' <summary>
    ''' Fills the box with every ancestor of remotePath and shows the full path, then refreshes the
    ''' list. The first pass drops the first character, so the path must start with "/". For
    ''' example, "/pub/site/img" yields "/", "/pub", "/pub/site" and "/pub/site/img". "/" alone
    ''' yields just "/".
    ''' </summary>
    Private Sub UpdateRemoteBar(ByVal remotePath As String)
        cboRemoteDir.Items.Clear()
        Dim dir As String = "/"
        Dim idx As Integer = 0
        While idx <> -1
            If dir <> "/" Then dir += "/"
            dir += remotePath.Substring(0, idx)
            remotePath = remotePath.Remove(0, idx + 1)
            idx = remotePath.IndexOf("/")
            cboRemoteDir.Items.Add(dir)
        End While

        ' A one-level path such as "/pub" leaves dir at "/", which the else branch handles without
        ' doubling the slash.
        If dir <> "/" Then
            cboRemoteDir.Items.Add(dir + "/" + remotePath)
            cboRemoteDir.Text = dir + "/" + remotePath
        Else
            If remotePath.Length > 0 Then
                cboRemoteDir.Items.Add(dir + remotePath)
                cboRemoteDir.Text = dir + remotePath
            Else
                cboRemoteDir.Text = dir
            End If
        End If
        RefreshRemoteFiles()
    End Sub
    Private Sub cboRemoteDir_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboRemoteDir.SelectionChangeCommitted
        _lastServerFolder.Push(multiXceed.GetCurrentFolder)

        Me.Cursor = Cursors.WaitCursor
        ' On success the box is rebuilt. On failure the pushed folder is popped back into the
        ' text, so the stack is unchanged.
        If multiXceed.SetCurrentFolder(cboRemoteDir.Text) Then
            UpdateRemoteBar(cboRemoteDir.Text)
        Else
            cboRemoteDir.Text = _lastServerFolder.Pop
        End If
        Me.Cursor = Me.DefaultCursor
    End Sub
    ''' <summary>
    ''' Returns the MsgBox result as an integer: 3 for Abort, 4 for Retry, 5 for Ignore. After an
    ''' abort it returns 0 without asking.
    ''' </summary>
    Public Function DeleteFailure(ByVal fileName As String) As Integer
        If multiXceed.Aborted Then Return 0

        Return MsgBox(ResMan.GetString("remoteDeleteFailure") & " " & fileName, MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Critical)
    End Function
    Public Sub Disconnected()
        CheckControlContext()
    End Sub
    ''' <summary>
    ''' Calls from other threads are marshalled to the UI thread and wait there until the message is
    ''' closed. One level of inner exception is shown in place of the wrapper.
    ''' </summary>
    Public Sub Exception(ByVal ex As System.Exception)
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(Sub() Exception(ex)))
        Else
            If ex.InnerException IsNot Nothing Then ex = ex.InnerException
            MsgBox(ResMan.GetString("ExceptionMsg") & vbNewLine & ex.Message, MsgBoxStyle.Critical, "")
        End If
    End Sub
    Private Sub butUpDirRemoteXP1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butUpDirRemoteXP1.Click
        If _lastServerFolder.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor
            ' The popped folder is discarded even when it cannot be entered.
            If multiXceed.SetCurrentFolder(_lastServerFolder.Pop) Then
                UpdateRemoteBar(multiXceed.GetCurrentFolder())
            End If
            Me.Cursor = Me.DefaultCursor
        End If
    End Sub
    Private Sub GlobalKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            Help_Click(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.F5 Then
            ' F5 refreshes the local side and then the server side.
            refresh_click(Nothing, Nothing)
            refreshServer_click(Nothing, Nothing)
        End If
    End Sub
    Private Sub listLocal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles listLocal.KeyDown
        If e.KeyCode = Keys.A AndAlso e.Control Then
            ' MultiSelect is turned on first; without it, each new selection would drop the
            ' previous one and only the last row would stay selected.
            listLocal.MultiSelect = True
            For Each LVI As ListViewItem In listLocal.Items
                LVI.Selected = True
            Next
            CheckControlContext()
        ElseIf e.KeyCode = Keys.Delete Then
            delete_click(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.F2 Then
            rename_click(Nothing, Nothing)
        End If
    End Sub
    Private Sub listServer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles listServer.KeyDown
        If e.KeyCode = Keys.A AndAlso e.Control Then
            listServer.MultiSelect = True
            For Each LVI As ListViewItem In listServer.Items
                LVI.Selected = True
            Next
            CheckControlContext()
        ElseIf e.KeyCode = Keys.Delete Then
            deleteServer_click(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.F2 Then
            renameServer_click(Nothing, Nothing)
        End If
    End Sub
    Private Sub ListViewRecent_ItemActivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewRecent.ItemActivate
        OpenProject()
    End Sub
    Private Sub ListView1_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.ItemActivate
        OpenProject()
    End Sub
    ''' <summary>
    ''' Disconnects any live session, then reads the chosen project's "lmftp.ini". The [Connection]
    ''' DisplayName is matched against the saved connections, and a matching connection is given the
    ''' project's local and remote folders before connecting. The row comes from the recent list
    ''' when the first tab is shown, otherwise from ListView1, and a selected row is required.
    ''' </summary>
    Private Sub OpenProject()
        Dim iniValue As String
        Dim projectname As String
        Dim sIniFile As String
        Dim displayName As String
        Dim projectOpened As Boolean = False
        If CurrentlyConnected() Then
            Disconnect(False, True)
        End If

        Dim lvitem As ListViewItem
        If ribTabControlOpen.SelectedTabPage.Name = ribTabControlOpen.TabPages.Item(0).Name Then
            lvitem = ListViewRecent.SelectedItems.Item(0)
        Else
            lvitem = ListView1.SelectedItems.Item(0)
        End If
        ' Trimming after the last "\" or "/" keeps the project folder with its trailing separator,
        ' e.g. "D:\Sites\Shop\shop.xsc" becomes "D:\Sites\Shop\".
        Dim pos As Integer = lvitem.Tag.ToString.LastIndexOfAny("\/".ToCharArray())

        projectname = lvitem.Tag.ToString.Remove(pos + 1)

        currentProject = projectname
        sIniFile = projectname + "lmftp.ini"
        iniValue = Space(250)
        Call GetPrivateProfileString("Connection", "DisplayName", "", iniValue, 250, sIniFile)
        ' GetPrivateProfileString ends the value with a NUL inside the 250-space buffer; only the
        ' text before it is kept.
        displayName = iniValue.Remove(iniValue.IndexOf(Chr(0)))
        If displayName <> "" Then
            Dim i As Integer
            Dim c As FtpConnection
            ' g_connections is indexed from 1 here.
            For i = 1 To g_connections.Count
                c = g_connections(i)
                If c.entryName = displayName Then
                    If c.localDir = "" Then
                        ' An empty local folder defaults to the "Web" folder inside the project.
                        c.localDir = projectname + "Web"
                    End If
                    iniValue = Space(250)
                    Call GetPrivateProfileString("Connection", "RemoteFolder", "", iniValue, 250, sIniFile)
                    c.remoteDir = FixRemoteDir(iniValue.Remove(iniValue.IndexOf(Chr(0))))
                    ' A failed connection switches to the connection tab, but the project still
                    ' counts as opened.
                    If Not EstablishConnection(c, True) Then RibbonFile.CurrentTabPage = RibbonTabConnection
                    BackstageView1.Hide()
                    projectOpened = True
                End If
            Next i
        End If
        ' Without a matching connection, the message is shown and the tabs and backstage are left
        ' as they are.
        If Not projectOpened Then
            MsgBox(ResMan.GetString("noProjectFTP"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        RibbonFile.CurrentTabPage = RibbonTabConnection
        BackstageView1.Hide()
        If g_connections.Count = 0 Then
            AddConnection(True)
        End If
    End Sub


End Class
