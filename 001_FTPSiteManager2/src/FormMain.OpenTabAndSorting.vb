' Drives the main form's Open dialog and its file-browser layout. The recent-projects list, the
' browse list and the tab switch each decide whether OK is enabled; OK then calls OpenProject.
' Choosing a folder rebuilds the browse list, drawing one thumbnail tile per project into a shared
' image list whose positions match the list items. Column clicks on the local and server lists
' update a comparer that persists between clicks, so a second click on the same column reverses
' the order. The splitter and ribbon-tab handlers keep panel sizes, button placement and keyboard
' focus in step.
Option Strict On
Imports Xceed.Ftp


Partial Public Class FormMain
    Inherits System.Windows.Forms.Form



#Region "Open dialog events"

    Private Sub ListViewRecent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListViewRecent.SelectedIndexChanged
        ' Tab 0 is the recent-projects page. OK is enabled only while that page is shown and
        ' exactly one recent item is selected. Pages are compared by name.
        If ribTabControlOpen.SelectedTabPage.Name = ribTabControlOpen.TabPages(0).Name And ListViewRecent.SelectedItems.Count = 1 Then
            ribButOpenOK.Enabled = True
        Else
            ribButOpenOK.Enabled = False
        End If
    End Sub


    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
        ' This is the mirror of the recent-list rule: any page other than tab 0 counts as the
        ' browse page.
        If ribTabControlOpen.SelectedTabPage.Name <> ribTabControlOpen.TabPages(0).Name And ListView1.SelectedItems.Count = 1 Then
            ribButOpenOK.Enabled = True
        Else
            ribButOpenOK.Enabled = False
        End If
    End Sub

    Private Sub ribButOpenOK_Click(sender As Object, e As EventArgs) Handles ribButOpenOK.Click
        OpenProject()
    End Sub

    Private Enum IMAGE_INDEXES
        IMG_DESKTOP = 0
        IMG_MY_DOCUMENTS
        IMG_MY_COMPUTER
        IMG_FOLDER
        IMG_CONNECTION
    End Enum
    Private Sub UcExplorerBrowser1_SelectionChanged(newFolder As String) Handles UcExplorerBrowser1.SelectionChanged
        ' The list and the image list are cleared together so each item's ImageIndex keeps
        ' pointing at its own tile. OK is disabled because the selection is gone.
        ListView1.Items.Clear()
        ImageListBrowse.Images.Clear()
        ribButOpenOK.Enabled = False
        If (newFolder Is Nothing) Then
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Dim modulePath As String
        ' Ends with a path separator so the fallback bitmap's file name can be appended directly.
        modulePath = New IO.FileInfo(Application.ExecutablePath).Directory.FullName & IO.Path.DirectorySeparatorChar

        Dim files As String()
        files = UcExplorerBrowser1.GetProjects()
        ListView1.BeginUpdate()
        Dim tile, img As Bitmap
        ' If neither the thumbnail nor the fallback bitmap can be loaded, the project is skipped,
        ' so no tile and no item is added for it.
        For Each projectFile As String In files
            Try
                Dim thumbnail As String

                thumbnail = GetThumbnailFilename(projectFile)
                If (thumbnail <> "") Then
                    img = New Bitmap(thumbnail)
                Else
                    img = New Bitmap(modulePath & "notfound.bmp")
                End If


            Catch ex As Exception
                Continue For
            End Try

            GC.WaitForPendingFinalizers()

            ' The best-fit rectangle is worked out for a 235x235 area and drawn shifted by 10
            ' pixels inside this 255x255 tile.
            tile = New Bitmap(255, 255, Imaging.PixelFormat.Format32bppArgb)

            Dim rect As Rectangle

            GetBmpBestFitRect(img, 235, 235, rect)

            Dim g As Graphics = Graphics.FromImage(tile)
            Dim gpath As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()

            AddRoundRect(gpath, 0, 0, 254, 254, 15)
            Dim brush As New SolidBrush(Drawing.Color.FromArgb(239, 246, 253))
            Dim pen As New Pen(Drawing.Color.FromArgb(139, 160, 188))
            g.FillPath(brush, gpath)
            g.DrawPath(pen, gpath)

            ' If drawing fails, the tile keeps only its background and border, and the item is
            ' still added.
            Try
                g.DrawImage(img, rect.X + 10, rect.Y + 10, rect.Width, rect.Height)
            Catch
            End Try
            img.Dispose() : g.Dispose() : gpath.Dispose() : brush.Dispose() : pen.Dispose()

            Me.ImageListBrowse.Images.Add(tile)

            Dim info As New IO.FileInfo(projectFile)
            ' The display text is the file name without its extension; for example, "Site.ftp"
            ' shows as "Site". The full path goes into the tooltip and the Tag.
            Dim li As ListViewItem = Me.ListView1.Items.Add(info.Name.Substring(0, info.Name.Length - info.Extension.Length))
            li.ToolTipText = info.FullName
            li.Tag = projectFile
            ' Tiles and items are added in the same order, one of each per project, so the last
            ' tile belongs to this item.
            li.ImageIndex = Me.ImageListBrowse.Images.Count - 1
        Next
        ListView1.EndUpdate()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ribTabControlOpen_SelectedTabPageChanged(sender As Object, e As Elegant.Ui.TabPageChangedEventArgs) Handles ribTabControlOpen.SelectedTabPageChanged
        ' The same enable rule is checked again on a tab switch, because each list keeps its own
        ' selection.
        If (ribTabControlOpen.SelectedTabPage Is TabPage1) Then
            If (ListViewRecent.SelectedItems.Count = 1) Then
                ribButOpenOK.Enabled = True

            Else
                ribButOpenOK.Enabled = False
            End If
        Else
            If (ListView1.SelectedItems.Count = 1) Then
                ribButOpenOK.Enabled = True

            Else
                ribButOpenOK.Enabled = False
            End If
        End If
    End Sub

    Private Sub contextualBoutonExecuteServer_Click(sender As Object, e As EventArgs) Handles contextualBoutonExecuteServer.Click
        openServer_click(sender, e)
    End Sub
#End Region

#Region "Ribbon file tab events "

    Private Sub RibbonTabPage1_MouseDown(sender As Object, e As EventArgs) Handles RibbonTabPage1.MouseDown
        If listLocal.Focused = False Then
            listLocal.Focus()
        End If
    End Sub

    Private Sub RibbonFile_CurrentTabPageChanged(sender As Object, e As EventArgs) Handles RibbonFile.CurrentTabPageChanged
        If RibbonFile.CurrentTabPage Is RibbonTabPage1 Then
            listLocal.Focus()
        ElseIf RibbonFile.CurrentTabPage Is RibbonTabPage2 Then
            listServer.Focus()
        End If
    End Sub

    Private Sub SplitContainer3_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer3.SplitterMoved
        ' When the splitter is dragged past Panel2MinSize, the extra width goes to SplitContainer1
        ' and this splitter snaps back. For example, with Panel1MinSize 100 and SplitX 160,
        ' SplitContainer1 grows by 60.
        If (e.SplitX > SplitContainer3.Panel2MinSize) Then
            SplitContainer1.SplitterDistance += e.SplitX - SplitContainer3.Panel1MinSize
            SplitContainer3.SplitterDistance = SplitContainer3.Panel1MinSize
        End If
    End Sub

    Private Sub SplitContainer3_Panel1_SizeChanged(sender As Object, e As EventArgs) Handles SplitContainer3.Panel1.SizeChanged
        ' This centres the action buttons vertically. For example, a 400-pixel panel and a
        ' 120-pixel button strip give a Top of 140.
        panelBtnsActionsXP.Top = CInt((SplitContainer1.Panel1.Height - (panelBtnsActionsXP.Height)) / 2)
    End Sub

    Private Sub listServer_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles listServer.ColumnClick

        Dim SortOrder As DirEntryComparer.DirEntrySortOrder
        Select Case e.Column
            Case 0 : SortOrder = DirEntryComparer.DirEntrySortOrder.S_NAME
            Case 1 : SortOrder = DirEntryComparer.DirEntrySortOrder.S_SIZE
            Case 2 : SortOrder = DirEntryComparer.DirEntrySortOrder.S_TYPE
            Case 3 : SortOrder = DirEntryComparer.DirEntrySortOrder.S_DATE
        End Select

        ' Apply current sort column (reverse column order if already sorting on this column)
        If SortOrder <> remoteSorter.SortOrder Then
            remoteSorter.SortOrder = SortOrder
        Else
            remoteSorter.Reverse = Not remoteSorter.Reverse
        End If
        ' Assigning the sorter sorts the list once. Clearing it right after keeps that order
        ' without re-sorting on later inserts, while remoteSorter keeps its column and direction
        ' for the next click.
        listServer.ListViewItemSorter = remoteSorter
        listServer.ListViewItemSorter = Nothing
    End Sub

    Private Sub listLocal_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles listLocal.ColumnClick

        Dim SortOrder As DirEntryComparer.DirEntrySortOrder
        Select Case e.Column
            Case 0 : SortOrder = DirEntryComparer.DirEntrySortOrder.S_NAME
            Case 1 : SortOrder = DirEntryComparer.DirEntrySortOrder.S_SIZE
            Case 2 : SortOrder = DirEntryComparer.DirEntrySortOrder.S_TYPE
            Case 3 : SortOrder = DirEntryComparer.DirEntrySortOrder.S_DATE
        End Select

        ' Apply current sort column (reverse column order if already sorting on this column)
        If SortOrder <> localSorter.SortOrder Then
            localSorter.SortOrder = SortOrder
        Else
            localSorter.Reverse = Not localSorter.Reverse
        End If
        ' This follows the same one-shot sort pattern as the server list, using localSorter's
        ' saved state.
        listLocal.ListViewItemSorter = localSorter
        listLocal.ListViewItemSorter = Nothing
    End Sub

    Private Enum LMFTP_SELECTION_TYPE
        NONE
        SINGLE_FILE
        SINGLE_DIR
        MULTIPLE_FILE
        MULTIPLE_DIR
        MULTIPLE_FILE_AND_DIR
    End Enum

#End Region

    Private Enum EXISTING_FILE_ACTIONS
        ASK = 0
        REPLACE_ALL
        SKIL_ALL
    End Enum

End Class
