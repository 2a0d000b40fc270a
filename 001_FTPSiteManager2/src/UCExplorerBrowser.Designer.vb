Partial Class UCExplorerBrowser
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents tvFolders As System.Windows.Forms.TreeView

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.tvFolders = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'tvFolders
        '
        Me.tvFolders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvFolders.HideSelection = False
        Me.tvFolders.Name = "tvFolders"
        '
        'UCExplorerBrowser
        '
        Me.Controls.Add(Me.tvFolders)
        Me.Name = "UCExplorerBrowser"
        Me.Size = New System.Drawing.Size(250, 300)
        Me.ResumeLayout(False)
    End Sub
End Class
