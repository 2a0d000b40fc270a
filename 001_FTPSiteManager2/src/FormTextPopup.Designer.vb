Partial Class FormTextPopup
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblExists As System.Windows.Forms.Label
    Friend WithEvents newFileName As System.Windows.Forms.Label
    Friend WithEvents lblNewName As System.Windows.Forms.Label
    Friend WithEvents textName As System.Windows.Forms.TextBox
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblExists = New System.Windows.Forms.Label()
        Me.newFileName = New System.Windows.Forms.Label()
        Me.lblNewName = New System.Windows.Forms.Label()
        Me.textName = New System.Windows.Forms.TextBox()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblExists
        '
        Me.lblExists.Location = New System.Drawing.Point(12, 12)
        Me.lblExists.Name = "lblExists"
        Me.lblExists.Size = New System.Drawing.Size(336, 16)
        Me.lblExists.Text = "This name is already used:"
        '
        'newFileName
        '
        Me.newFileName.AutoEllipsis = True
        Me.newFileName.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Me.newFileName.Location = New System.Drawing.Point(12, 30)
        Me.newFileName.Name = "newFileName"
        Me.newFileName.Size = New System.Drawing.Size(336, 18)
        '
        'lblNewName
        '
        Me.lblNewName.Location = New System.Drawing.Point(12, 58)
        Me.lblNewName.Name = "lblNewName"
        Me.lblNewName.Size = New System.Drawing.Size(336, 16)
        Me.lblNewName.Text = "New name (the extension is kept):"
        '
        'textName
        '
        Me.textName.Location = New System.Drawing.Point(12, 76)
        Me.textName.Name = "textName"
        Me.textName.Size = New System.Drawing.Size(336, 20)
        Me.textName.TabIndex = 0
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(192, 108)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(75, 25)
        Me.butOK.TabIndex = 1
        Me.butOK.Text = "OK"
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(273, 108)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 25)
        Me.butCancel.TabIndex = 2
        Me.butCancel.Text = "Cancel"
        '
        'FormTextPopup
        '
        Me.AcceptButton = Me.butOK
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(360, 145)
        Me.Controls.Add(Me.lblExists)
        Me.Controls.Add(Me.newFileName)
        Me.Controls.Add(Me.lblNewName)
        Me.Controls.Add(Me.textName)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.butCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormTextPopup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Rename"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
