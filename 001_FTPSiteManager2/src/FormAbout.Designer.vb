Partial Class FormAbout
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblProduct As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblServicePack As System.Windows.Forms.Label
    Friend WithEvents lblLicence As System.Windows.Forms.Label
    Friend WithEvents butOK As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblProduct = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblServicePack = New System.Windows.Forms.Label()
        Me.lblLicence = New System.Windows.Forms.Label()
        Me.butOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblProduct
        '
        Me.lblProduct.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Me.lblProduct.Location = New System.Drawing.Point(12, 12)
        Me.lblProduct.Name = "lblProduct"
        Me.lblProduct.Size = New System.Drawing.Size(320, 20)
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(12, 40)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(320, 18)
        '
        'lblServicePack
        '
        Me.lblServicePack.Location = New System.Drawing.Point(12, 60)
        Me.lblServicePack.Name = "lblServicePack"
        Me.lblServicePack.Size = New System.Drawing.Size(320, 18)
        '
        'lblLicence
        '
        Me.lblLicence.Location = New System.Drawing.Point(12, 88)
        Me.lblLicence.Name = "lblLicence"
        Me.lblLicence.Size = New System.Drawing.Size(320, 36)
        '
        'butOK
        '
        Me.butOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butOK.Location = New System.Drawing.Point(257, 130)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(75, 25)
        Me.butOK.Text = "OK"
        '
        'FormAbout
        '
        Me.AcceptButton = Me.butOK
        Me.CancelButton = Me.butOK
        Me.ClientSize = New System.Drawing.Size(344, 167)
        Me.Controls.Add(Me.lblProduct)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblServicePack)
        Me.Controls.Add(Me.lblLicence)
        Me.Controls.Add(Me.butOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormAbout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About"
        Me.ResumeLayout(False)
    End Sub
End Class
