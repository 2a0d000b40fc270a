Partial Class FormDeleteProgress
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents pbDelete As System.Windows.Forms.ProgressBar
    Friend WithEvents butCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblFile = New System.Windows.Forms.Label()
        Me.pbDelete = New System.Windows.Forms.ProgressBar()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblFile
        '
        Me.lblFile.AutoEllipsis = True
        Me.lblFile.Location = New System.Drawing.Point(12, 12)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(376, 18)
        '
        'pbDelete
        '
        Me.pbDelete.Location = New System.Drawing.Point(12, 38)
        Me.pbDelete.MarqueeAnimationSpeed = 50
        Me.pbDelete.Name = "pbDelete"
        Me.pbDelete.Size = New System.Drawing.Size(376, 18)
        Me.pbDelete.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(313, 66)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 25)
        Me.butCancel.Text = "Cancel"
        '
        'FormDeleteProgress
        '
        Me.ClientSize = New System.Drawing.Size(400, 103)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.pbDelete)
        Me.Controls.Add(Me.butCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "FormDeleteProgress"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Deleting"
        Me.ResumeLayout(False)
    End Sub
End Class
