''' <summary>
''' Sorts list rows by the DirEntry in their Tag; rows without one ("..", saved connections) keep
''' their place before the others, and folders come before files.
''' </summary>
Public Class DirEntryComparer
    Implements IComparer

    Public Enum DirEntrySortOrder
        S_NAME
        S_SIZE
        S_TYPE
        S_DATE
    End Enum

    Public SortOrder As DirEntrySortOrder = DirEntrySortOrder.S_NAME
    Public Reverse As Boolean = False

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim itemX As ListViewItem = CType(x, ListViewItem)
        Dim itemY As ListViewItem = CType(y, ListViewItem)
        ' Untagged rows sort first. With x untagged and y tagged, False.CompareTo(True) gives -1.
        ' Two untagged rows compare equal, and this returns before Reverse, so they stay on top in
        ' both directions.
        If itemX.Tag Is Nothing OrElse itemY.Tag Is Nothing Then
            Return (itemY.Tag Is Nothing).CompareTo(itemX.Tag Is Nothing)
        End If
        Dim entryX As DirEntry = CType(itemX.Tag, DirEntry)
        Dim entryY As DirEntry = CType(itemY.Tag, DirEntry)
        ' False sorts before True, so folders come before files, and because this also returns
        ' before Reverse, folders stay first when reversed.
        Dim result As Integer = (entryX.dType = DirEntryType.DET_FILE).CompareTo(entryY.dType = DirEntryType.DET_FILE)
        If result <> 0 Then Return result
        Select Case SortOrder
            Case DirEntrySortOrder.S_SIZE : result = entryX.lSize.CompareTo(entryY.lSize)
            Case DirEntrySortOrder.S_TYPE : result = String.Compare(IO.Path.GetExtension(entryX.filename), IO.Path.GetExtension(entryY.filename), True)
            ' Dates compare as raw text. S_NAME has no case here and falls through to the name
            ' compare below, which also breaks ties case-insensitively.
            Case DirEntrySortOrder.S_DATE : result = String.CompareOrdinal(entryX.sDate, entryY.sDate)
        End Select
        If result = 0 Then result = String.Compare(entryX.filename, entryY.filename, True)
        If Reverse Then result = -result
        Return result
    End Function
End Class
