' Extends ListView to overlay ProgressBar child controls on cells, each stored in a dictionary
' keyed by the bar's name and column. AddProgressBar places a bar from the current item and
' subitem bounds. Column resizing and reordering recompute left and width, and message 277 in
' WndProc recomputes top from the first visible item. Values are set by bar name and marshalled to
' the bar's thread when needed.
Imports System.Drawing
Imports System.Data
Imports System.Windows.Forms

Public Class nListView 'Version 2015.01.15
    Inherits ListView

#Region "Progress Bar"
    Private Structure PbarData
        Dim Tag As String
        Dim Column As Integer
    End Structure
    ''' <summary>
    ''' The key holds both the name and the column, so lookups by name scan every key rather than
    ''' indexing directly.
    ''' </summary>
    Dim Pbar As New Dictionary(Of PbarData, ProgressBar)
    Delegate Sub SetProgressBarValueDelegate(ByVal ProgressBarObject As ProgressBar, ByVal Value As Integer)

    Protected Overrides Sub OnColumnWidthChanged(ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs)
        MyBase.OnColumnWidthChanged(e)
        PbarSize_changed()
    End Sub
    Protected Overrides Sub OnColumnWidthChanging(ByVal e As System.Windows.Forms.ColumnWidthChangingEventArgs)
        MyBase.OnColumnWidthChanging(e)
        PbarSize_changed()
    End Sub
    Protected Overrides Sub OnColumnReordered(ByVal e As System.Windows.Forms.ColumnReorderedEventArgs)
        MyBase.OnColumnReordered(e)
        PbarSize_changed()
    End Sub
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If m.Msg = 277 Then
            Dim topItem As ListViewItem = Me.TopItem
            For Each row As PbarData In Pbar.Keys
                ' The first 11 characters of the name are dropped and the rest is parsed as the
                ' row index, so names must follow that pattern or CType throws. For row 5, top
                ' item 2 and item height 17, the top is (5-2)*17+7 = 58. Bars whose top falls
                ' above 24 are hidden instead of moved.
                Dim barTop As Integer = (CType(row.Tag.Remove(0, 11), Integer) - topItem.Index) * topItem.Bounds.Height + 7
                If barTop < 24 Then
                    Pbar(row).Visible = False
                Else
                    Pbar(row).Visible = True
                    Pbar(row).Top = barTop
                End If
            Next
        End If
    End Sub

    Public Sub New()
        DoubleBuffered = True
    End Sub
    Public Sub AddProgressBar(ByVal ProgressBarName As String, ByVal Row As Integer, ByVal Column As Integer)
        ' A repeated name throws before any control is created, so the dictionary never holds two
        ' bars with the same name.
        For Each existing As PbarData In Pbar.Keys ' optional: check Tag dupplicate
            If (existing.Tag = ProgressBarName) Then
                Throw New System.Data.DuplicateNameException()
            End If
        Next

        Dim Pb As New ProgressBar
        Pb.Tag = ProgressBarName
        ' Row and Column must be valid indexes or the Items and SubItems lookups throw. The
        ' position is taken once here, and later changes come only from the resize and scroll
        ' handlers.
        Pb.Top = Items(Row).Bounds.Top
        Pb.Left = Items(Row).SubItems(Column).Bounds.Left
        Pb.Width = Columns(Column).Width
        Pb.Height = Items(Row).SubItems(Column).Bounds.Height

        Dim key As New PbarData
        key.Tag = ProgressBarName
        key.Column = Column
        Me.Controls.Add(Pb)
        Pbar.Add(key, Pb)

    End Sub
    Public Sub removeAllBars()
        ' This removes every child control, not only the bars; the bars are disposed.
        For Each bar As ProgressBar In Pbar.Values
            bar.Dispose()
        Next
        Me.Controls.Clear()
        Pbar.Clear()
    End Sub
    Public Function getPB(name As String) As ProgressBar
        For Each key As PbarData In Pbar.Keys
            If name = key.Tag Then
                Return Pbar(key)
            End If
        Next
        Return Nothing
    End Function
    Public Sub RemoveProgressBar(ByVal ProgressBarName As String)
        For Each child As Control In Me.Controls
            If child.Tag = ProgressBarName Then
                Me.Controls.Remove(child)
                child.Dispose()

                ' The matching dictionary entry is found by name, and the scan stops after the
                ' first match.
                For Each row As PbarData In Pbar.Keys
                    If row.Tag = ProgressBarName Then
                        Pbar.Remove(row)
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub
    Public Sub SetProgressBarValue(ByVal ProgressBarObject As ProgressBar, ByVal Value As Integer)
        ' When called off the UI thread, the method re-invokes itself on the bar's own thread
        ' through the delegate, so worker threads can call it directly.
        If ProgressBarObject.InvokeRequired Then
            Dim d As New SetProgressBarValueDelegate(AddressOf SetProgressBarValue)
            ProgressBarObject.Invoke(d, ProgressBarObject, Value)
        Else
            ProgressBarObject.Value = Value
        End If
    End Sub
    Public Sub UpdateProgressBar(ByVal ProgressBarName As String, ByVal Value As Integer)
        ' Every bar with this name is updated, and an unknown name does nothing.
        For Each row As PbarData In Pbar.Keys
            If ProgressBarName = row.Tag Then
                SetProgressBarValue(Pbar(row), Value)
            End If
        Next
    End Sub
    Private Sub PbarSize_changed()
        For Each row As PbarData In Pbar.Keys
            Dim barLeft As Integer
            Dim i As Integer
            ' Left is the sum of the widths of the columns before the bar's column, in index
            ' order. For widths 100 and 80 with the bar in column 2, left is 180 and the width is
            ' column 2's width.
            For i = 0 To Columns.Count - 1
                If i <> row.Column Then
                    barLeft += Columns(i).Width
                Else
                    Pbar(row).Left = barLeft
                    Pbar(row).Width = Columns(i).Width
                    Exit For
                End If
            Next
            ' barLeft is declared inside the loop but keeps its value across passes, so it must be
            ' reset for each bar.
            barLeft = 0
        Next
    End Sub
#End Region
End Class
