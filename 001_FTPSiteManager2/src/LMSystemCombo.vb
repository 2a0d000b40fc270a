Imports LMFTPUtilWRP
Imports Microsoft.Win32

''' <summary>
''' User control that wraps an owner-drawn drop-down list of local locations. CurrentDir holds the
''' selection, and every change rebuilds the whole list.
''' </summary>
Public Class LMSystemCombo

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'since we know which index goes where, we must now add them in from 0 to 2.
        Dim displayName As String = ""

        Dim hBitmap As Long

        ' These settings apply to the icons added below, including the per-folder icons added
        ' later by GetBitmap. Pure white pixels are drawn as transparent.
        imgSmallIcons.ColorDepth = Windows.Forms.ColorDepth.Depth32Bit
        imgSmallIcons.ImageSize = New Size(16, 16)
        imgSmallIcons.TransparentColor = Color.FromArgb(255, 255, 255)

        ' The order here must match IMAGE_INDEXES and permanentDisplayNames: desktop at 0,
        ' documents at 1, computer at 2. hBitmap receives a bitmap handle, not a list index.
        m_iconExtractor.GetIconFromCLSID(0, 0, hBitmap, displayName)
        imgSmallIcons.Images.Add(Drawing.Image.FromHbitmap(New IntPtr(hBitmap)))
        permanentDisplayNames(0) = displayName

        m_iconExtractor.GetIconFromCLSID(5, 0, hBitmap, displayName)
        imgSmallIcons.Images.Add(Drawing.Image.FromHbitmap(New IntPtr(hBitmap)))
        permanentDisplayNames(1) = displayName

        m_iconExtractor.GetIconFromCLSID(17, 0, hBitmap, displayName)
        imgSmallIcons.Images.Add(Drawing.Image.FromHbitmap(New IntPtr(hBitmap)))
        permanentDisplayNames(2) = displayName

        ' m_currentDir is still Nothing here, so no item matches and the list falls back to
        ' selecting index 0.
        RefreshComboItems()
    End Sub

    Public Enum LM_ENTRY_LEVEL As Integer
        DESKTOP = 0
        COMPUTER = 1
        DRIVES = 2
        FOLDER = 3
    End Enum

    Private Enum IMAGE_INDEXES As Integer
        IMG_DESKTOP = 0
        IMG_MY_DOCUMENTS = 1
        IMG_MY_COMPUTER = 2
    End Enum

    ''' <summary>
    ''' One list row. m_level is the indent depth; folder rows store depths beyond FOLDER as plain
    ''' integers.
    ''' </summary>
    Public Class LMSystemComboItem
        Public Sub New(ByVal text As String, ByVal imgIndex As Integer, ByVal level As LM_ENTRY_LEVEL, ByVal fullpath As String)
            m_text = text
            m_imgIndex = imgIndex
            m_level = level
            m_fullPath = LMSystemCombo.FixDirBackSlash(fullpath)
        End Sub
        Public m_text As String

        Public m_imgIndex As Integer

        Public m_level As LM_ENTRY_LEVEL

        Public m_fullPath As String


    End Class

    Dim imgSmallIcons As New ImageList
    Dim permanentDisplayNames(2) As String
    Private m_iconExtractor As CLMSystem = New CLMSystemClass 'use this function for FTP support.

    Public Event SelectionChanging(ByVal newSelection As String, ByRef cancel As Boolean)
    Public Event SelectionChanged()

    Public Const VD_DESKTOP As String = "<DESKTOP>"
    Public Const VD_MY_COMPUTER As String = "<MY.COMPUTER>"
    Public Const VD_MY_NETWORK_PLACES As String = "<MY.NETWORK.PLACES>"

    Public Shared Function FixDirBackSlash(ByVal directory As String) As String

        ' Virtual locations such as VD_DESKTOP are passed through unchanged.
        If Mid(directory, 1, 1) = "<" Then Return directory

        ' Mid with a start of 0 throws on an empty string. The Catch returns empty input
        ' unchanged.
        Try

            ' A root "/" ends as "C:\" does.
            If Not "\/".Contains(Mid(directory, Len(directory), 1)) Then
                directory = directory & "\"
            End If

            ' Only the first letter is upper-cased, so "c:\temp" becomes "C:\temp\" and compares
            ' equal to the "C:\" drive strings.
            directory = UCase(Mid(directory, 1, 1)) & Mid(directory, 2)

        Catch
        End Try

        Return directory

    End Function

    Private m_currentDir As String
    Private m_inCurrentDirFunction As Boolean = False


    Public Property CurrentDir() As String
        Get
            'return in fixedslash format.
            Return m_currentDir
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = VD_DESKTOP

            ' RefreshComboItems sets SelectedIndex. This flag stops SelectedIndexChanged from
            ' assigning CurrentDir again while this setter runs.
            m_inCurrentDirFunction = True

            Value = FixDirBackSlash(Value)
            Dim cancel As Boolean

            ' Handlers receive the normalized path, with its trailing backslash.
            RaiseEvent SelectionChanging(Value, cancel)

            ' m_currentDir is unchanged, so the rebuild reselects the previous entry, undoing the
            ' user's pick in the list.
            If cancel = True Then
                'restore.
                RefreshComboItems()
                m_inCurrentDirFunction = False
                Exit Property
            End If

            ' This must be assigned before the rebuild, because the rebuild selects the item whose
            ' m_fullPath equals m_currentDir.
            m_currentDir = Value
            RefreshComboItems()

            RaiseEvent SelectionChanged()

            m_inCurrentDirFunction = False

        End Set
    End Property

    Public Sub ChangeToParentDir()

        Dim item As LMSystemComboItem = ComboBox1.SelectedItem
        ' The Documents entry and desktop folders are tagged COMPUTER, so their parent is the
        ' desktop. m_level is the row's indent depth: from depth 2 on, a drive root is DRIVES and
        ' any other row is a folder under a drive, Documents or a desktop folder.
        Select Case If(item.m_level < LMSystemCombo.LM_ENTRY_LEVEL.DRIVES OrElse System.IO.Directory.GetLogicalDrives().Contains(item.m_fullPath), item.m_level, LMSystemCombo.LM_ENTRY_LEVEL.FOLDER)
            Case LMSystemCombo.LM_ENTRY_LEVEL.DESKTOP
                'do not change to parent from the desktop as it is already the root.
                Exit Sub
            Case LMSystemCombo.LM_ENTRY_LEVEL.COMPUTER
                Me.CurrentDir = VD_DESKTOP
            Case LMSystemCombo.LM_ENTRY_LEVEL.DRIVES
                Me.CurrentDir = VD_MY_COMPUTER
            Case LMSystemCombo.LM_ENTRY_LEVEL.FOLDER
                ' Drops the trailing backslash, then cuts after the last one: "C:\a\b\" gives
                ' "C:\a\". A "/" path is cut before its last "/", keeping a root "/": "/tmp/a\"
                ' gives "/tmp" and "/tmp\" gives "/".
                Dim locDir As String = Mid(Me.CurrentDir, 1, Len(Me.CurrentDir) - 1)
                locDir = Mid(locDir, 1, Math.Max(InStrRev(locDir, "\"), Math.Max(InStrRev(locDir, "/") - 1, 1)))
                Me.CurrentDir = locDir
        End Select
    End Sub

    Private Function GetBitmap(ByVal itemName As String, ByRef displayName As String) As Integer

        Dim hBitmap As Long
        m_iconExtractor.GetIconFromFilename(itemName, 0, hBitmap, displayName)
        imgSmallIcons.Images.Add(Drawing.Image.FromHbitmap(New IntPtr(hBitmap)))

        ' This index is valid only until the next RefreshComboItems trims the list back to three.
        Return imgSmallIcons.Images.Count - 1

    End Function

    Public Sub RefreshComboItems()

        ' The first three images are the permanent ones from the constructor. Everything after
        ' them belongs to the previous rebuild.
        While imgSmallIcons.Images.Count > 3
            imgSmallIcons.Images.RemoveAt(imgSmallIcons.Images.Count - 1)
        End While


        ComboBox1.Items.Clear()

        'first two entries are in registry somewhere.  DESKTOP.
        ComboBox1.Items.Add(New LMSystemComboItem(permanentDisplayNames(0), IMAGE_INDEXES.IMG_DESKTOP, LMSystemCombo.LM_ENTRY_LEVEL.DESKTOP, VD_DESKTOP))

        'PERSONAL
        ComboBox1.Items.Add(New LMSystemComboItem(permanentDisplayNames(1), IMAGE_INDEXES.IMG_MY_DOCUMENTS, LMSystemCombo.LM_ENTRY_LEVEL.COMPUTER, Environment.GetFolderPath(Environment.SpecialFolder.Personal)))

        'MY.COMPUTER
        ComboBox1.Items.Add(New LMSystemComboItem(permanentDisplayNames(2), IMAGE_INDEXES.IMG_MY_COMPUTER, LMSystemCombo.LM_ENTRY_LEVEL.COMPUTER, VD_MY_COMPUTER))

        'now that we have the drives under MY COMPUTER, we add the sub items of My Computer
        Dim dirDisplay As String = ""

        'then shared directories.
        Dim drive As String

        'Go into the document and settings and get into the desktop represented.
        Dim desktop As String = FixDirBackSlash(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))

        ' Dir$ with the Directory attribute also returns files, hence the GetAttr test below.
        Dim desktopDir As String = Dir$(desktop & "*.*", FileAttribute.Directory)

        While desktopDir <> ""
            ' A failing entry is skipped. Dir$() stays outside the Try so the loop always
            ' advances.
            Try
                If GetAttr(desktop & desktopDir) And FileAttribute.Directory Then
                    Dim imageIndex As Integer = Me.GetBitmap(desktop & desktopDir, dirDisplay)

                    ComboBox1.Items.Add(New LMSystemComboItem(dirDisplay, imageIndex, LMSystemCombo.LM_ENTRY_LEVEL.COMPUTER, desktop & desktopDir))

                    If Not m_currentDir Is Nothing AndAlso m_currentDir.StartsWith(desktop & desktopDir) Then
                        'parse it to get the extended parts and add those combobox items as well.
                        Dim remainItem As String = m_currentDir.Substring((desktop & desktopDir).Length)

                        ' remainItem starts and ends with "\", so both the first and last split
                        ' parts are empty. For "\src\lib\" the parts are {"", "src", "lib", ""}.
                        ' The loop takes 1 to UBound-1, adding src at level 2 and lib at level 3.
                        Dim remainParts() As String = remainItem.Split(New Char() {"\"})

                        Dim partCtr As Integer
                        Dim partialPath As String = desktop & desktopDir & "\"
                        For partCtr = 1 To UBound(remainParts) - 1
                            partialPath = FixDirBackSlash(partialPath & remainParts(partCtr))
                            imageIndex = Me.GetBitmap(partialPath, dirDisplay)

                            ComboBox1.Items.Add(New LMSystemComboItem(dirDisplay, imageIndex, partCtr + 1, partialPath))

                        Next
                    End If

                End If
            Catch
            End Try
            desktopDir = Dir$()
        End While

        Dim shellFolderKey As RegistryKey

        Try
            shellFolderKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", False)

            desktop = shellFolderKey.GetValue("Common Desktop") + "\"
            shellFolderKey.Close()
        Catch
            MsgBox("TODO")
        End Try

        desktopDir = Dir$(desktop & "*.*", FileAttribute.Directory)

        While desktopDir <> ""
            Try
                If GetAttr(desktop & desktopDir) And FileAttribute.Directory Then

                    Dim imageIndex As Integer = Me.GetBitmap(desktop & desktopDir, dirDisplay)

                    ComboBox1.Items.Add(New LMSystemComboItem(dirDisplay, imageIndex, LMSystemCombo.LM_ENTRY_LEVEL.COMPUTER, desktop & desktopDir))

                    If Not m_currentDir Is Nothing AndAlso m_currentDir.StartsWith(desktop & desktopDir) Then
                        'parse it to get the extended parts and add those combobox items as well.
                        Dim remainItem As String = m_currentDir.Substring((desktop & desktopDir).Length)

                        Dim remainParts() As String = remainItem.Split(New Char() {"\"})

                        Dim partCtr As Integer
                        Dim partialPath As String = desktop & desktopDir & "\"
                        For partCtr = 1 To UBound(remainParts) - 1
                            partialPath = FixDirBackSlash(partialPath & remainParts(partCtr))
                            imageIndex = Me.GetBitmap(partialPath, dirDisplay)

                            ComboBox1.Items.Add(New LMSystemComboItem(dirDisplay, imageIndex, partCtr + 1, partialPath))

                        Next
                    End If

                End If
            Catch
            End Try
            desktopDir = Dir$()
        End While

        'now we can add the folders under my computer. continue to look to see if there is still a match in the current dir.
        For idx As Integer = 0 To ComboBox1.Items.Count - 1
            Dim item As LMSystemComboItem = ComboBox1.Items(idx)
            If item.m_fullPath = m_currentDir Then
                'we have our match
                ComboBox1.SelectedIndex = idx
                Exit For
            End If
        Next

        'they were on desktop or personal level... add the specific directories to the list.
        'now we add the sub items of my computer to the combo item box.
        Dim subDirCtr As Integer = 1
        ' Folders under Documents are inserted right after the Documents entry: partCtr 1 goes to
        ' index 2, ahead of My Computer.
        If ComboBox1.SelectedIndex = -1 And Not m_currentDir Is Nothing AndAlso m_currentDir.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.Personal)) Then

            'parse it to get the extended parts and add those combobox items as well.
            Dim remainItem As String = m_currentDir.Substring(Environment.GetFolderPath(Environment.SpecialFolder.Personal).Length)

            Dim remainParts() As String = remainItem.Split(New Char() {"\"})

            Dim partCtr As Integer
            Dim partialPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\"
            For partCtr = 1 To UBound(remainParts) - 1
                partialPath = FixDirBackSlash(partialPath & remainParts(partCtr))
                Dim imageIndex As Integer = Me.GetBitmap(partialPath, dirDisplay)

                ComboBox1.Items.Insert(1 + partCtr, New LMSystemComboItem(dirDisplay, imageIndex, partCtr + 1, partialPath))
            Next

            ' After the loop, partCtr is one past the last inserted part. For {"", "a", "b", ""}
            ' it is 3, so drives start at index 5, after Desktop, Documents, a, b and My Computer.
            subDirCtr = partCtr
        End If

        Dim drivectr As Integer = subDirCtr - 1

        Dim myComputerDirs() As String = System.IO.Directory.GetLogicalDrives()
        For Each drive In myComputerDirs
            Dim driveImageIndex As Integer = Me.GetBitmap(drive, dirDisplay)

            ComboBox1.Items.Insert(3 + drivectr, New LMSystemComboItem(dirDisplay, driveImageIndex, LMSystemCombo.LM_ENTRY_LEVEL.DRIVES, drive))
            drivectr += 1

            ' Matches a path on this drive ("C:\" or "/") but not the drive root itself, which is
            ' the drive entry just inserted.
            If ComboBox1.SelectedIndex = -1 And Not m_currentDir = "" AndAlso (UCase(Mid(m_currentDir, 1, Len(drive))) = drive And Not UCase(m_currentDir) = drive) Then
                'we have our match
                Dim remainDir As String = m_currentDir
                Dim remainParts() As String = remainDir.Split(New Char() {"\", "/"})
                Dim idx As Integer
                ' remainParts(0) is the drive, e.g. "C:" of "C:\", or "" of "/". Each row is the
                ' current path up to the next part, with its own separators ("/tmp/a\" gives
                ' "/tmp\" and "/tmp/a\"). The loop stops at the empty part left by the trailing
                ' backslash.
                Dim partialPath As String = drive

                For idx = 1 To UBound(remainParts)
                    If remainParts(idx) = "" Then Exit For
                    partialPath = FixDirBackSlash(Mid(m_currentDir, 1, Len(partialPath) + Len(remainParts(idx))))
                    Dim imageIndex As Integer = Me.GetBitmap(partialPath, dirDisplay)

                    ' Each subfolder goes right after its drive and before the next drive. The
                    ' first level is depth 3.
                    ComboBox1.Items.Insert(3 + drivectr, New LMSystemComboItem(dirDisplay, imageIndex, idx + 2, partialPath))
                    drivectr += 1

                Next

            End If
        Next

        ' Second pass, now including Documents subfolders and drive subfolders.
        For idx As Integer = 0 To ComboBox1.Items.Count - 1
            Dim item As LMSystemComboItem = ComboBox1.Items(idx)
            If m_currentDir = item.m_fullPath Then
                'we have our match
                ComboBox1.SelectedIndex = idx
                Exit For
            End If
        Next

        'When you close a folder in Windows it always seems to set the Explorer bar to the Desktop
        'and if you go to select the Desktop it's highlighted.  To affect this user behaviour you
        'can make the combobox default to the root of the explorer (i.e. the first item in the
        'list) should the currently viewed folder be unable to be matched.

        'This snippet of code will do just that.

        If ComboBox1.SelectedIndex = -1 Then
            ' When nothing matches, the desktop is selected. Outside the CurrentDir setter this
            ' raises SelectedIndexChanged, which assigns CurrentDir.
            ComboBox1.SelectedIndex = 0
        End If


    End Sub

    Private Sub LMSystemCombo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'resize the combobox to match exactly what we want.
        Me.Height = ComboBox1.Height
        ComboBox1.Left = 0
        ComboBox1.Top = 0
        ComboBox1.Width = Me.Width
    End Sub

    Private Sub ComboBox1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ComboBox1.DrawItem

        ' Index is -1 when the list is empty.
        If e.Index = -1 Then Exit Sub
        Dim item As LMSystemComboItem = ComboBox1.Items(e.Index)


        Dim Selected As Boolean = (e.State And DrawItemState.Selected) <> 0
        Dim blnDrawBox As Boolean
        ' The ComboBoxEdit state marks the closed box. blnDrawBox is true only for rows in the
        ' open list.
        blnDrawBox = (e.State And DrawItemState.ComboBoxEdit) <> 0
        blnDrawBox = Not (blnDrawBox)

        Dim itemDisplay As String
        ' In the closed box, folder rows show their full path without indent.
        If Not blnDrawBox And item.m_level >= LMSystemCombo.LM_ENTRY_LEVEL.FOLDER Then
            itemDisplay = item.m_fullPath
        Else
            itemDisplay = item.m_text
        End If

        Dim leftmargin As Integer

        If Not blnDrawBox Then
            leftmargin = 0
        Else
            ' 10 pixels per level, so level 2 is indented 20.
            leftmargin = item.m_level * 10
        End If

        Dim textSize As SizeF = e.Graphics.MeasureString(itemDisplay, ComboBox1.Font)

        Dim textBrush As Brush
        Dim focusRect As Rectangle = New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)

        If ComboBox1.Enabled Then
            e.Graphics.FillRectangle(SystemBrushes.Window, focusRect)
        Else
            e.Graphics.FillRectangle(SystemBrushes.Control, focusRect)
        End If

        If Selected Then
            'draw selected
            textBrush = SystemBrushes.HighlightText
        Else
            textBrush = SystemBrushes.ControlText
        End If

        If Selected Then
            ' The highlight covers only the text, starting past the 16-pixel icon and a 5-pixel
            ' gap.
            focusRect = New Rectangle(leftmargin + e.Bounds.Left + imgSmallIcons.ImageSize.Width + 5, e.Bounds.Top + 1, CInt(textSize.Width), CInt(textSize.Height))
            e.Graphics.FillRectangle(SystemBrushes.Highlight, focusRect)
        End If

        e.Graphics.DrawImage(imgSmallIcons.Images(item.m_imgIndex), leftmargin + e.Bounds.Left + 2, e.Bounds.Top)

        e.Graphics.DrawString(itemDisplay, ComboBox1.Font, textBrush, leftmargin + e.Bounds.Left + imgSmallIcons.ImageSize.Width + 5, e.Bounds.Top + 1)

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        'we need to update our values in the FileSystem class.
        If m_inCurrentDirFunction Then Return

        ' Selecting a row routes through CurrentDir, so SelectionChanging can veto it.
        Dim curItem As LMSystemComboItem = ComboBox1.Items(ComboBox1.SelectedIndex)

        Me.CurrentDir = curItem.m_fullPath

    End Sub

    Public Overloads Property Enabled() As Boolean
        Get
            Return ComboBox1.Enabled
        End Get
        Set(ByVal Value As Boolean)
            ComboBox1.Enabled = Value
            ' Repaints the rows so the background switches between the Window and Control brushes.
            ComboBox1.Refresh()
        End Set
    End Property
End Class
