Imports System.IO

''' <summary>
''' Folder tree of the local disk for the "browse" tab of the open-project page. The roots are the
''' user's home folder and the drives ("/" here); sub-folders load when a node is first expanded.
''' Selecting a folder raises SelectionChanged; GetProjects lists the project files in it.
''' </summary>
Public Class UCExplorerBrowser
    Public Event SelectionChanged(ByVal newFolder As String)

    Private Shared ReadOnly ProjectPatterns() As String = {"*.wcp", "*.xsc"}

    Public Sub New()
        InitializeComponent()
        AddNode(tvFolders.Nodes, Environment.GetFolderPath(Environment.SpecialFolder.Personal), Nothing)
        For Each drive As String In Directory.GetLogicalDrives()
            AddNode(tvFolders.Nodes, drive, drive)
        Next
    End Sub

    ''' <summary>
    ''' The node gets an empty placeholder child (no Tag) so it can be expanded before it is
    ''' loaded.
    ''' </summary>
    Private Shared Sub AddNode(ByVal nodes As TreeNodeCollection, ByVal folder As String, ByVal text As String)
        If folder = "" OrElse Not Directory.Exists(folder) Then Return
        Dim node As TreeNode = nodes.Add(If(text, folder))
        node.Tag = folder
        node.Nodes.Add(New TreeNode())
    End Sub

    Private Sub tvFolders_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles tvFolders.BeforeExpand
        If e.Node.Nodes.Count <> 1 OrElse e.Node.Nodes(0).Tag IsNot Nothing Then Return
        e.Node.Nodes.Clear()
        Try
            Dim subFolders As String() = Directory.GetDirectories(CStr(e.Node.Tag))
            Array.Sort(subFolders, StringComparer.OrdinalIgnoreCase)
            For Each subFolder As String In subFolders
                Dim name As String = Path.GetFileName(subFolder)
                ' Hidden folders are left out.
                If Not name.StartsWith(".") Then AddNode(e.Node.Nodes, subFolder, name)
            Next
        Catch ex As Exception
            ' An unreadable folder stays empty.
        End Try
    End Sub

    Private Sub tvFolders_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvFolders.AfterSelect
        RaiseEvent SelectionChanged(CStr(e.Node.Tag))
    End Sub

    ''' <summary>
    ''' Full paths of the project files in the selected folder; empty when none is selected.
    ''' </summary>
    Public Function GetProjects() As String()
        Dim result As New List(Of String)
        If tvFolders.SelectedNode IsNot Nothing Then
            Try
                For Each pattern As String In ProjectPatterns
                    result.AddRange(Directory.GetFiles(CStr(tvFolders.SelectedNode.Tag), pattern))
                Next
            Catch ex As Exception
            End Try
        End If
        result.Sort(StringComparer.OrdinalIgnoreCase)
        Return result.ToArray()
    End Function
End Class
