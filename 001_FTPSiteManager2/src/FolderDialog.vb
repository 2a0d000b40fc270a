''' <summary>
''' Folder picker for the upload-site dialog. Path holds the chosen folder after OK, and is the
''' starting folder of the next DisplayDialog.
''' </summary>
Public Class FolderDialog
    Public Path As String = ""

    Public Function DisplayDialog(ByVal title As String) As DialogResult
        Using dlg As New FolderBrowserDialog()
            dlg.Description = title
            If Path <> "" Then dlg.SelectedPath = Path
            DisplayDialog = dlg.ShowDialog()
            If DisplayDialog = DialogResult.OK Then Path = dlg.SelectedPath
        End Using
    End Function
End Class
