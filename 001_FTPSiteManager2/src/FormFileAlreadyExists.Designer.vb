Partial Class FormFileAlreadyExists
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblQuestion As System.Windows.Forms.Label
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents sourceNameLabel As System.Windows.Forms.Label
    Friend WithEvents sourceSizeLabel As System.Windows.Forms.Label
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents targetNameLabel As System.Windows.Forms.Label
    Friend WithEvents targetSizeLabel As System.Windows.Forms.Label
    Friend WithEvents chkAll As System.Windows.Forms.CheckBox
    Friend WithEvents butOverwrite As System.Windows.Forms.Button
    Friend WithEvents butOverwriteNewer As System.Windows.Forms.Button
    Friend WithEvents butRename As System.Windows.Forms.Button
    Friend WithEvents butSkip As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblQuestion = New System.Windows.Forms.Label()
        Me.lblSource = New System.Windows.Forms.Label()
        Me.sourceNameLabel = New System.Windows.Forms.Label()
        Me.sourceSizeLabel = New System.Windows.Forms.Label()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.targetNameLabel = New System.Windows.Forms.Label()
        Me.targetSizeLabel = New System.Windows.Forms.Label()
        Me.chkAll = New System.Windows.Forms.CheckBox()
        Me.butOverwrite = New System.Windows.Forms.Button()
        Me.butOverwriteNewer = New System.Windows.Forms.Button()
        Me.butRename = New System.Windows.Forms.Button()
        Me.butSkip = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblQuestion
        '
        Me.lblQuestion.Location = New System.Drawing.Point(12, 12)
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.Size = New System.Drawing.Size(456, 18)
        Me.lblQuestion.Text = "A file with this name already exists at the destination."
        '
        'lblSource, sourceNameLabel, sourceSizeLabel
        '
        Me.lblSource.Location = New System.Drawing.Point(12, 40)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(60, 18)
        Me.lblSource.Text = "Source:"
        Me.sourceNameLabel.AutoEllipsis = True
        Me.sourceNameLabel.Location = New System.Drawing.Point(76, 40)
        Me.sourceNameLabel.Name = "sourceNameLabel"
        Me.sourceNameLabel.Size = New System.Drawing.Size(392, 18)
        Me.sourceSizeLabel.Location = New System.Drawing.Point(76, 58)
        Me.sourceSizeLabel.Name = "sourceSizeLabel"
        Me.sourceSizeLabel.Size = New System.Drawing.Size(392, 18)
        '
        'lblTarget, targetNameLabel, targetSizeLabel
        '
        Me.lblTarget.Location = New System.Drawing.Point(12, 84)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(60, 18)
        Me.lblTarget.Text = "Target:"
        Me.targetNameLabel.AutoEllipsis = True
        Me.targetNameLabel.Location = New System.Drawing.Point(76, 84)
        Me.targetNameLabel.Name = "targetNameLabel"
        Me.targetNameLabel.Size = New System.Drawing.Size(392, 18)
        Me.targetSizeLabel.Location = New System.Drawing.Point(76, 102)
        Me.targetSizeLabel.Name = "targetSizeLabel"
        Me.targetSizeLabel.Size = New System.Drawing.Size(392, 18)
        '
        'chkAll
        '
        Me.chkAll.Location = New System.Drawing.Point(12, 128)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(456, 22)
        Me.chkAll.Text = "Do the same for the remaining files"
        '
        'buttons
        '
        Me.butOverwrite.Location = New System.Drawing.Point(12, 160)
        Me.butOverwrite.Name = "butOverwrite"
        Me.butOverwrite.Size = New System.Drawing.Size(84, 25)
        Me.butOverwrite.Text = "Overwrite"
        Me.butOverwriteNewer.Location = New System.Drawing.Point(100, 160)
        Me.butOverwriteNewer.Name = "butOverwriteNewer"
        Me.butOverwriteNewer.Size = New System.Drawing.Size(124, 25)
        Me.butOverwriteNewer.Text = "Overwrite if newer"
        Me.butRename.Location = New System.Drawing.Point(228, 160)
        Me.butRename.Name = "butRename"
        Me.butRename.Size = New System.Drawing.Size(76, 25)
        Me.butRename.Text = "Rename"
        Me.butSkip.Location = New System.Drawing.Point(308, 160)
        Me.butSkip.Name = "butSkip"
        Me.butSkip.Size = New System.Drawing.Size(76, 25)
        Me.butSkip.Text = "Skip"
        Me.butCancel.Location = New System.Drawing.Point(392, 160)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(76, 25)
        Me.butCancel.Text = "Cancel"
        '
        'FormFileAlreadyExists
        '
        Me.AcceptButton = Me.butOverwrite
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(480, 197)
        Me.Controls.Add(Me.lblQuestion)
        Me.Controls.Add(Me.lblSource)
        Me.Controls.Add(Me.sourceNameLabel)
        Me.Controls.Add(Me.sourceSizeLabel)
        Me.Controls.Add(Me.lblTarget)
        Me.Controls.Add(Me.targetNameLabel)
        Me.Controls.Add(Me.targetSizeLabel)
        Me.Controls.Add(Me.chkAll)
        Me.Controls.Add(Me.butOverwrite)
        Me.Controls.Add(Me.butOverwriteNewer)
        Me.Controls.Add(Me.butRename)
        Me.Controls.Add(Me.butSkip)
        Me.Controls.Add(Me.butCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormFileAlreadyExists"
        Me.ShowInTaskbar = False
        Me.Text = "File already exists"
        Me.ResumeLayout(False)
    End Sub
End Class
