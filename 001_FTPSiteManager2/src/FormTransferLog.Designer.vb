Partial Class FormTransferLog
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents listLog As System.Windows.Forms.ListView
    Friend WithEvents columnName As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnPath As System.Windows.Forms.ColumnHeader
    Friend WithEvents columnReason As System.Windows.Forms.ColumnHeader
    Friend WithEvents butClose As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.listLog = New System.Windows.Forms.ListView()
        Me.columnName = New System.Windows.Forms.ColumnHeader()
        Me.columnPath = New System.Windows.Forms.ColumnHeader()
        Me.columnReason = New System.Windows.Forms.ColumnHeader()
        Me.butClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'listLog
        '
        Me.listLog.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom _
            Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.listLog.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.columnName, Me.columnPath, Me.columnReason})
        Me.listLog.FullRowSelect = True
        Me.listLog.Location = New System.Drawing.Point(12, 12)
        Me.listLog.Name = "listLog"
        Me.listLog.Size = New System.Drawing.Size(576, 240)
        Me.listLog.View = System.Windows.Forms.View.Details
        Me.columnName.Text = "File"
        Me.columnName.Width = 160
        Me.columnPath.Text = "Path"
        Me.columnPath.Width = 200
        Me.columnReason.Text = "Reason"
        Me.columnReason.Width = 210
        '
        'butClose
        '
        Me.butClose.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.butClose.Location = New System.Drawing.Point(513, 262)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(75, 25)
        Me.butClose.Text = "Close"
        '
        'FormTransferLog
        '
        Me.CancelButton = Me.butClose
        Me.ClientSize = New System.Drawing.Size(600, 299)
        Me.Controls.Add(Me.listLog)
        Me.Controls.Add(Me.butClose)
        Me.MinimizeBox = False
        Me.Name = "FormTransferLog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Failed transfers"
        Me.ResumeLayout(False)
    End Sub
End Class
