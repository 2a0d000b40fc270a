' Shows the files queued for a download, upload or execute, one list row per file with its own
' embedded progress bar, and reports overall and per-file progress. Each time the form becomes
' visible, RefreshList rebuilds the rows from FormMain's transfer collection. VisibleChanged then
' attaches bars named "Progressbar1" to "ProgressbarN" and records each row's DirEntry in
' rowEntries in the same order, which lets updateProgressBar find a bar by file name. Setting
' TransferComplete switches the form between its running and finished look. Row icons come from an
' icon extractor and are cached in two parallel image lists that InitBitmaps seeds once. A close
' by the user becomes an abort or a hide, so the same instance is shown again for the next
' transfer.
Imports System.ComponentModel
Imports System.IO
Public Class FormProgress
    ''' <summary>
    ''' Owning main form: supplies the transfer collection, file counters, current remote folder,
    ''' local directory and the abort call.
    ''' </summary>
    Private m_frmMain As FormMain
    ''' <summary>
    ''' Read by RefreshList: Upload takes icons and source paths from the local file, and any other
    ''' value treats entries as remote names.
    ''' </summary>
    Enum Actions
        Download
        Upload
        Execute
    End Enum
    ''' <summary>
    ''' Values double as positions in the image lists, so InitBitmaps must add its fixed icons in
    ''' exactly this order.
    ''' </summary>
    Private Enum IMAGE_INDEXES
        IMG_DESKTOP
        IMG_MY_DOCUMENTS
        IMG_MY_COMPUTER
        IMG_FOLDER
        IMG_CONNECTION
    End Enum
    Public Sub New(ByRef frmMain As FormMain)
        Me.m_frmMain = frmMain
        ' This call is required by the designer.
        InitializeComponent()
        ' The stored "1"/"0" string is converted to Integer, and any nonzero value checks the box.
        ' Checking it here raises CheckedChanged, which writes the same value back.
        Dim storedValue As Integer = GetSetting("DALSATIX FTP Site Manager", "Config", "CloseWhenDone", "0")
        Me.chkCloseWhenDone.Checked = (storedValue <> 0)
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private m_complete As Boolean = False
    ''' <summary>
    ''' Must be set before the form is shown, because RefreshList reads it from VisibleChanged.
    ''' </summary>
    Public action As Actions

    ''' <summary>
    ''' True shows the finished state: success text, Close instead of Abort, zeroed speed and times,
    ''' and both bars full. If close-when-done is checked, it also removes the row bars and hides.
    ''' False restores the running look but leaves the label text as it is.
    ''' </summary>
    Property TransferComplete As Boolean
        Get
            Return m_complete
        End Get
        Set(ByVal value As Boolean)
            m_complete = value
            If value = True Then
                lblFilename.ForeColor = Color.FromArgb(0, 100, 0)
                lblFilename.Font = New Font(DefaultFont, FontStyle.Bold)
                lblFilename.Text = ResMan.GetString("TransferComplete")

                butAbort.Visible = False
                ButClose.Visible = True

                lblCurrentSpeed.Text = "0 " + ResMan.GetString("KBS")
                lblAllTime.Text = "0 " + ResMan.GetString("Hours") _
                & "  0 " + ResMan.GetString("Minutes") & "  0 " + ResMan.GetString("Seconds")

                lblCurrentTime.Text = "0 " + ResMan.GetString("Hours") _
                & "  0 " + ResMan.GetString("Minutes") & "  0 " + ResMan.GetString("Seconds")

                pbAll.Value = pbAll.Maximum
                pbCurrent.Value = pbCurrent.Maximum
                m_complete = True
                If chkCloseWhenDone.Checked = True Then
                    ' The array exists only to count rows. With 3 rows it removes Progressbar1 to
                    ' Progressbar3, the names VisibleChanged created. With an empty list it is
                    ' pgb(0 To -1) and nothing is removed.
                    Dim pgb(0 To listFileTransfer.Items.Count - 1) As ProgressBar
                    Dim counter As Integer = 1
                    For Each pgbar In pgb
                        Me.listFileTransfer.RemoveProgressBar("Progressbar" & counter)
                        counter = counter + 1
                    Next
                    Me.Hide()
                    Return
                End If
            Else
                lblFilename.ForeColor = Color.FromArgb(0, 0, 0)
                lblFilename.Font = DefaultFont
                butAbort.Visible = True
                ButClose.Visible = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Once the transfer is complete, it only hides. Otherwise it hides only when FormMain reports
    ''' the abort succeeded, so a refused abort leaves the dialog open. FormClosing calls this with
    ''' Nothing arguments.
    ''' </summary>
    Private Sub butAbort_Click(sender As Object, e As EventArgs) Handles butAbort.Click
        If m_complete = True Then
            Me.Hide()
            Me.listFileTransfer.removeAllBars()
            Exit Sub
        End If
        If Me.m_frmMain.AbortFtpOperation(True) = True Then
            Me.Hide()
            Me.listFileTransfer.removeAllBars()
        End If
    End Sub

    Private Sub FormProgress_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' A close by the user is cancelled and turned into an abort or hide, so the form stays
        ' alive for reuse. Closes for other reasons, such as application exit, go ahead. A close
        ' that finds the form hidden (after the abort, or the one Mono raises when a modal showing
        ' ends) goes ahead, so the windows it disabled are enabled again and the next ShowDialog
        ' raises Shown again.
        If e.CloseReason = CloseReason.UserClosing Then
            If Me.Visible = True Then
                butAbort_Click(Nothing, Nothing)
            End If
            e.Cancel = Me.Visible
            Return
        End If
    End Sub

    ''' <summary>
    ''' Shows "transferred / total" files; FormMain invokes it on the UI thread.
    ''' </summary>
    Public Sub UpdateFilesNumbers()
        ' For example, "3 / 10" after three of ten files.
        lblAllFiles.Text = m_frmMain.NbTransfered & " / " & m_frmMain.NbTotalFiles
    End Sub

    Private Sub ButClose_Click(sender As Object, e As EventArgs) Handles ButClose.Click
        Me.Hide()
        Me.listFileTransfer.removeAllBars()
    End Sub

    ''' <summary>
    ''' Persists the choice as "1" or "0", which the constructor reads back on the next creation.
    ''' </summary>
    Private Sub chkCloseWhenDone_CheckedChanged(sender As Object, e As EventArgs) Handles chkCloseWhenDone.CheckedChanged
        If Me.chkCloseWhenDone.Checked Then
            SaveSetting("DALSATIX FTP Site Manager", "Config", "CloseWhenDone", "1")
        Else
            SaveSetting("DALSATIX FTP Site Manager", "Config", "CloseWhenDone", "0")
        End If
    End Sub

    ''' <summary>
    ''' The file name is painted by GroupBox1_Paint, so the group box must repaint whenever the
    ''' label text changes.
    ''' </summary>
    Private Sub lblFilename_TextChanged(sender As Object, e As EventArgs) Handles lblFilename.TextChanged
        Me.GroupBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Draws only the file-name part of the label text, on one line with path ellipsis, inside the
    ''' label's rectangle and in its current color and font, so the bold green finished style
    ''' carries over.
    ''' </summary>
    Private Sub GroupBox1_Paint(sender As Object, e As PaintEventArgs) Handles GroupBox1.Paint
        Dim style As New StringFormat(StringFormatFlags.NoWrap)
        Dim brush As New SolidBrush(lblFilename.ForeColor)
        style.Trimming = StringTrimming.EllipsisPath
        e.Graphics.DrawString(ExtractFilename(lblFilename.Text), _
lblFilename.Font, brush, _
New RectangleF(lblFilename.Left, lblFilename.Top, _
lblFilename.Width, lblFilename.Height), style)
        ' Both GDI+ objects are created on every paint and freed here.
        brush.Dispose() : style.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the part after the last backslash, but only for a path that exists as a file. A bare
    ''' name is looked up in the current directory and returned whole. A trailing backslash or a
    ''' missing file gives "". For example, an existing "C:\a\b.txt" gives "b.txt".
    ''' </summary>
    Function ExtractFilename(filepath As String) As String
        If filepath.Trim().EndsWith("\") Then
            Return String.Empty
        Else
            Dim index As Integer = filepath.LastIndexOf("\"c)

            If index = -1 Then
                If File.Exists(Environment.CurrentDirectory _
                               + Path.DirectorySeparatorChar + filepath) Then
                    Return filepath
                Else
                    Return String.Empty
                End If
            Else
                If File.Exists(filepath) Then
                    Return filepath.Substring(index + 1)
                Else
                    Return String.Empty
                End If
            End If
        End If
    End Function

    Public Delegate Sub RefreshProgressBarValueDelegate(ByVal ProgressBarObject As System.Windows.Forms.ProgressBar)
    Public Delegate Function getlistfileTransferItemsDelegate() As ListView.ListViewItemCollection

    ''' <summary>
    ''' Called from another thread, it re-invokes itself synchronously on the bar's thread, and that
    ''' second pass does the Refresh.
    ''' </summary>
    Public Sub RefreshProgressBarValue(ByVal ProgressBarObject As System.Windows.Forms.ProgressBar)
        If ProgressBarObject.InvokeRequired Then
            Dim d As New RefreshProgressBarValueDelegate(AddressOf RefreshProgressBarValue)
            ProgressBarObject.Invoke(d, New Object() {ProgressBarObject})
        Else
            ProgressBarObject.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Same marshalling pattern, returning the ListView's live item collection itself.
    ''' </summary>
    Public Function getlistFileTransferItems() As System.Windows.Forms.ListView.ListViewItemCollection
        If listFileTransfer.InvokeRequired Then
            Dim d1 As New getlistfileTransferItemsDelegate(AddressOf getlistFileTransferItems)
            getlistFileTransferItems = CType(listFileTransfer.Invoke(d1), ListView.ListViewItemCollection)
        Else
            getlistFileTransferItems = listFileTransfer.Items
        End If
    End Function

    ''' <summary>
    ''' Every row whose entry has this filename gets value. rowEntries is Nothing until the form
    ''' has first become visible.
    ''' </summary>
    Sub updateProgressBar(value As Short, filename As String)
        ' Bar "Progressbar" & j sits on row j - 1. With rows a.txt and b.txt, rowEntries(0) is
        ' a.txt, which owns Progressbar1.
        Dim j As Integer = 1
        For j = 1 To rowEntries.Count - 1
            Dim curEntry As DirEntry = rowEntries(j - 1)
            ' Matching is by file name only, so every row whose entry has that name gets the same
            ' value.
            If curEntry.filename = filename Then
                Me.listFileTransfer.UpdateProgressBar("Progressbar" & j _
                                                      , value)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sets every bar to value and forces each one to repaint.
    ''' </summary>
    Sub resetProgressBar(value As Integer)
        Dim j As Integer = 1
        For j = 1 To rowEntries.Count - 1
            Me.listFileTransfer.UpdateProgressBar("Progressbar" & j _
                                                  , value)
            ' Each bar is also repainted through the Invoke-aware helper, so this works from a
            ' non-UI caller as far as the refresh goes.
            RefreshProgressBarValue(Me.listFileTransfer.getPB("Progressbar" & j))
        Next
    End Sub

    Private rowCount As Integer
    Private rowEntries() As DirEntry

    Private relativeLocalPath As String
    ''' <summary>
    ''' The list and bars are rebuilt each time the dialog is shown; hiding does nothing here.
    ''' </summary>
    Private Sub FormProgress_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Rows are rebuilt before bars are attached, since bar count and names follow the fresh
        ' item count.
        If Me.Visible Then
            RefreshList()
            Dim i As Integer
            Dim j As Integer
            For j = 1 To listFileTransfer.Items.Count
                ' Bar j is bound to row index j - 1.
                Me.listFileTransfer.AddProgressBar("Progressbar" & j _
                                                   , CType(j - 1, Short) _
                                                   , 4)
            Next
            rowCount = Me.listFileTransfer.Items.Count
            ' One slot more than there are rows is allocated and left Nothing. updateProgressBar
            ' and resetProgressBar loop to rowEntries.Count - 1, which equals rowCount only
            ' because of that extra slot.
            ReDim Me.rowEntries(0 To rowCount)
            i = 0
            ' rowEntries follows list order, so rowEntries(j - 1) is the entry in the row that
            ' carries bar "Progressbar" & j.
            For Each listviewItem As ListViewItem In Me.listFileTransfer.Items
                Me.rowEntries(i) = CType(listviewItem.Tag, DirEntry)
                i = i + 1
            Next
        End If
    End Sub
    Dim pathProject As String = ""

    ''' <summary>
    ''' Extracts icons and display names. A size argument of 0 goes with the 16-pixel list and -1
    ''' with the 32-pixel list throughout this class.
    ''' </summary>
    Dim m_iconExtractor As LMFTPUtilWRP.CLMSystem = New LMFTPUtilWRP.CLMSystemClass
    ''' <summary>
    ''' Maps a cache key (extension, "&lt;NONE&gt;", or a full path) to the image-list index already
    ''' holding that icon.
    ''' </summary>
    Dim colExtensions As New Collection
    Private imgIconsSmall As New ImageList
    Private imgIconsLarge As New ImageList
    ''' <summary>
    ''' Receives the display names returned alongside the first three fixed icons.
    ''' </summary>
    Private permanentDisplayNames(2) As String


    ''' <summary>
    ''' Describes a file by its registry class. The extension is looked up under HKEY_CLASSES_ROOT,
    ''' its default value names a class key, and that key's default value is the description. For
    ''' example, "archive.tar.gz" looks up ".gz". If the class key is missing, it returns Nothing.
    ''' </summary>
    Private Function GetFileType(filename As String) As String

        Dim fileext As String
        Dim extensionKey As Microsoft.Win32.RegistryKey
        Dim typeKey As Microsoft.Win32.RegistryKey
        Dim typeKeyName As String
        Dim parts As String()
        parts = filename.Split(New Char() {"."c})
        ' A single part means the name has no dot, so the generic "File" text is used.
        If UBound(parts) = 0 Then
            Return ResMan.GetString("File")
        Else
            fileext = "." & LCase(parts(UBound(parts)))
            extensionKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(fileext, False)
            If extensionKey Is Nothing Then
                Dim message As String = ResMan.GetString("UnknownExtension")
                ' The placeholder ZZZ becomes the extension in capitals without its dot, for
                ' example "GZ".
                message = message.Replace("ZZZ", UCase(Mid(fileext, 2)))
                Return message
            Else
                typeKeyName = extensionKey.GetValue(Nothing)
                extensionKey.Close()
                If typeKeyName = Nothing Then
                    Dim message As String = ResMan.GetString("UnknownExtension")
                    message = message.Replace("ZZZ", UCase(Mid(fileext, 2)))
                    Return message
                Else
                    typeKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(typeKeyName, False)
                    If typeKey Is Nothing Then
                        Return Nothing
                    Else
                        Using typeKey
                            Return typeKey.GetValue(Nothing)
                        End Using
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns a small-image index and, for local entries only, fills displayName. Remote entries
    ''' are looked up by bare file name and local ones by full path. Desktop, My Documents, My
    ''' Computer and directory entries get their fixed slots without touching the extractor.
    ''' </summary>
    Private Function GetLocalBitmap(ByVal entry As DirEntry, ByRef displayName As String, remote As Boolean) As Integer
        Dim fname As String
        If remote = True Then
            fname = entry.filename
        Else
            fname = entry.fullpath
        End If

        If entry.dType = DirEntryType.DET_DESKTOP Then
            If Not remote Then
                displayName = entry.filename
            End If
            Return IMAGE_INDEXES.IMG_DESKTOP

        ElseIf entry.dType = DirEntryType.DET_MY_DOCUMENTS Then
            If Not remote Then
                displayName = entry.filename
            End If
            Return IMAGE_INDEXES.IMG_MY_DOCUMENTS

        ElseIf entry.dType = DirEntryType.DET_MY_COMPUTER Then
            If Not remote Then
                displayName = entry.filename
            End If
            Return IMAGE_INDEXES.IMG_MY_COMPUTER

        ElseIf entry.dType = DirEntryType.DET_DIRECTORY Then
            If Not remote Then
                displayName = entry.filename
            End If
            Return IMAGE_INDEXES.IMG_FOLDER
        End If

        Dim fileInfo As New System.IO.FileInfo(fname)

        Dim hBitmap As Long
        Dim szExt As String = fileInfo.Extension.ToUpper()
        Dim szKey As String

        ' Files without an extension share one key. .EXE, .LNK and drive entries are keyed by
        ' their own path, so each gets a separate cache entry and icon. All other files share one
        ' entry per extension.
        If szExt = "" Then
            szKey = "<NONE>"
        ElseIf szExt = ".EXE" Then
            szKey = fname
        ElseIf szExt = ".LNK" Then
            szKey = fname
        Else
            szKey = fileInfo.Extension.ToUpper()
        End If

        If entry.dType = DirEntryType.DET_DRIVE Then
            szKey = fname
        End If

        Dim index As Integer = -1
        ' Collection.Item throws for a missing key, and the empty Catch turns that into a cache
        ' miss with index still -1.
        Try
            index = CType(colExtensions.Item(szKey), Integer)
        Catch
        End Try
        If index <> -1 Then
            If Not remote Then
                ' A cache hit reuses the icon, but local entries still need their own display
                ' name.
                m_iconExtractor.GetDisplayNameFromFilename(fname, displayName)
            End If
            Return index
        End If
        If remote Then
            m_iconExtractor.GetIconFromName(fname, 0, hBitmap)
        Else
            m_iconExtractor.GetIconFromFilename(fname, 0, hBitmap, displayName)
        End If

        'Add the icon to our list.
        imgIconsSmall.Images.Add(Image.FromHbitmap(New IntPtr(hBitmap)))
        ' The handle is released once the image list holds the image.
        m_iconExtractor.DeleteBitmap(hBitmap)

        If remote Then
            m_iconExtractor.GetIconFromName(fname, -1, hBitmap)
        Else
            m_iconExtractor.GetIconFromFilename(fname, -1, hBitmap, displayName)
        End If

        'Add the icon to our list.
        imgIconsLarge.Images.Add(Image.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)
        'Save index in our collection.
        colExtensions.Add(imgIconsSmall.Images.Count - 1, szKey)
        Return imgIconsSmall.Images.Count - 1
    End Function

    ''' <summary>
    ''' Rebuilds the rows in collection order and skips directory entries. The columns are name,
    ''' source, destination, size and a blank last column. On download, remote folder "/pub" and
    ''' name "sub\a.txt" give source "/pub/sub/a.txt", and the destination is the local directory
    ''' plus the name. Upload swaps the two.
    ''' </summary>
    Sub RefreshList()
        Dim i As Integer
        Me.listFileTransfer.Items.Clear()
        Me.listFileTransfer.removeAllBars()
        ' The fixed icons must occupy slots 0 to 4 before GetLocalBitmap appends anything.
        If imgIconsSmall.Images.Count = 0 Then
            InitBitmaps()
        End If
        Dim colFilesToTransfer As Collection = m_frmMain.GetColFilesToTransfer()
        For i = 1 To colFilesToTransfer.Count

            Dim curEntry As DirEntry = colFilesToTransfer.Item(i)
            If curEntry.dType <> DirEntryType.DET_DIRECTORY Then
                Dim fileDispName As String = ""
                Dim imageIndex As Integer
                If action = Actions.Upload Then
                    imageIndex = GetLocalBitmap(curEntry, fileDispName, False)
                Else
                    imageIndex = GetLocalBitmap(curEntry, fileDispName, True)
                End If

                ' The row text is the part after the last backslash. A name without one gives
                ' LastIndexOf = -1, so the substring starts at 0 and keeps the whole name.
                Dim lvItem As New ListViewItem(curEntry.filename.Substring(curEntry.filename.LastIndexOf("\") + 1), imageIndex)
                If action <> Actions.Upload Then
                    Dim currentDir As String = m_frmMain.multiXceed.GetCurrentFolder()
                    ' At the root, the folder "/" already ends in a slash, so none is added.
                    If currentDir <> "/" Then
                        currentDir = currentDir & "/"
                    End If
                    lvItem.SubItems.Add(currentDir & curEntry.filename.Replace("\", "/"))
                    lvItem.SubItems.Add(m_frmMain.GetLocalDirectory() & curEntry.filename)
                Else
                    lvItem.SubItems.Add(curEntry.fullpath)
                    Dim currentDir As String = m_frmMain.multiXceed.GetCurrentFolder()
                    If currentDir <> "/" Then
                        currentDir = currentDir & "/"
                    End If
                    lvItem.SubItems.Add(currentDir & curEntry.filename.Replace("\", "/"))
                End If

                If curEntry.dType = DirEntryType.DET_DIRECTORY Then
                    lvItem.SubItems.Add("")
                ElseIf curEntry.dType = DirEntryType.DET_FILE Then
                    ' Adding 0.5 rounds up halves before the Long conversion. 1536 bytes gives
                    ' 2.0, so "2 KB". 500 bytes gives 0.99, so 1. 0 bytes gives 0.5, which the
                    ' conversion rounds to even, so 0.
                    lvItem.SubItems.Add(FormatBigNum(CType(curEntry.lSize / 1024.0 + 0.5, Long)) + " " + ResMan.GetString("KB"))
                End If
                lvItem.SubItems.Add("")
                lvItem.Tag = curEntry
                Me.listFileTransfer.Items.Add(lvItem)
            End If
        Next
        ' Clears any custom comparer so rows are not reordered by one. The bar names and
        ' rowEntries assume insertion order.
        Me.listFileTransfer.ListViewItemSorter = Nothing
    End Sub

    ''' <summary>
    ''' Runs once per form, guarded by the small list being empty. It adds five fixed icon pairs in
    ''' IMAGE_INDEXES order, then attaches both lists to the ListView.
    ''' </summary>
    Public Sub InitBitmaps()
        Dim hBitmap As Long
        Dim displayName As String = ""

        If imgIconsSmall.Images.Count > 0 Then
            Return
        End If
        With imgIconsSmall
            .ColorDepth = ColorDepth.Depth32Bit
            .ImageSize = New Size(16, 16)
            .TransparentColor = Color.FromArgb(255, 255, 255)
        End With
        With imgIconsLarge
            .ColorDepth = ColorDepth.Depth32Bit
            .ImageSize = New Size(32, 32)
            .TransparentColor = Color.FromArgb(255, 255, 255)
        End With

        ' The first pair added lands at index 0, IMG_DESKTOP.
        Me.m_iconExtractor.GetIconFromCLSID(0, 0, hBitmap, Me.permanentDisplayNames(0))

        'Add the icon to our list.
        imgIconsSmall.Images.Add(Image.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        Me.m_iconExtractor.GetIconFromCLSID(0, -1, hBitmap, Me.permanentDisplayNames(0))

        'Add the icon to our list.
        imgIconsLarge.Images.Add(Image.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        'My Documents.
        m_iconExtractor.GetIconFromCLSID(5, 0, hBitmap, Me.permanentDisplayNames(1))

        'Add the icon to our list.
        imgIconsSmall.Images.Add(Image.FromHbitmap(New IntPtr(hBitmap)))

        m_iconExtractor.DeleteBitmap(hBitmap)

        Me.m_iconExtractor.GetIconFromCLSID(5, -1, hBitmap, Me.permanentDisplayNames(1))

        'Add the icon to our list.
        imgIconsLarge.Images.Add(Image.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        'My Computer.
        m_iconExtractor.GetIconFromCLSID(17, 0, hBitmap, Me.permanentDisplayNames(2))

        'Add the icon to our list.
        imgIconsSmall.Images.Add(Image.FromHbitmap(New IntPtr(hBitmap)))

        m_iconExtractor.DeleteBitmap(hBitmap)

        m_iconExtractor.GetIconFromCLSID(17, -1, hBitmap, Me.permanentDisplayNames(2))

        'Add the icon to our list.
        imgIconsLarge.Images.Add(Image.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        'folder 
        m_iconExtractor.GetIconFromFilename(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), _
                                                 0, hBitmap, displayName)

        'Add the icon to our list.
        imgIconsSmall.Images.Add(Image.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        m_iconExtractor.GetIconFromFilename(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), _
                             -1, hBitmap, displayName)

        'Add the icon to our list.
        imgIconsLarge.Images.Add(Image.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        'Internet connection.
        m_iconExtractor.GetIconFromCLSID(18, 0, hBitmap, displayName)

        'Add the icon to our list.
        imgIconsSmall.Images.Add(Image.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        m_iconExtractor.GetIconFromCLSID(18, -1, hBitmap, displayName)

        'Add the icon to our list.
        imgIconsLarge.Images.Add(Image.FromHbitmap(New IntPtr(hBitmap)))
        m_iconExtractor.DeleteBitmap(hBitmap)

        ' Attached after seeding. Icons that GetLocalBitmap adds later show up through the same
        ' list objects.
        listFileTransfer.SmallImageList = imgIconsSmall
        listFileTransfer.LargeImageList = imgIconsLarge


    End Sub

End Class
