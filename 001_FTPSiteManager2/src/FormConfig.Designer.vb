Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpTransfer As System.Windows.Forms.GroupBox
    Friend WithEvents radBinary As System.Windows.Forms.RadioButton
    Friend WithEvents radAscii As System.Windows.Forms.RadioButton
    Friend WithEvents lblExtensions As System.Windows.Forms.Label
    Friend WithEvents txtExtensions As System.Windows.Forms.TextBox
    Friend WithEvents grpFirewall As System.Windows.Forms.GroupBox
    Friend WithEvents chkUseFirewall As System.Windows.Forms.CheckBox
    Friend WithEvents lblFwAddress As System.Windows.Forms.Label
    Friend WithEvents txtFwAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblFwPort As System.Windows.Forms.Label
    Friend WithEvents nudFwPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblFwUser As System.Windows.Forms.Label
    Friend WithEvents txtFwUser As System.Windows.Forms.TextBox
    Friend WithEvents lblFwPassword As System.Windows.Forms.Label
    Friend WithEvents txtFwPassword As System.Windows.Forms.TextBox
    Friend WithEvents grpGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents chkConfirmDisconnect As System.Windows.Forms.CheckBox
    Friend WithEvents chkOpenOnDblClick As System.Windows.Forms.CheckBox
    Friend WithEvents lblWarningSize As System.Windows.Forms.Label
    Friend WithEvents nudWarningSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMaxTransfer As System.Windows.Forms.Label
    Friend WithEvents txtMaxTransfer As System.Windows.Forms.TextBox
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpTransfer = New System.Windows.Forms.GroupBox()
        Me.radBinary = New System.Windows.Forms.RadioButton()
        Me.radAscii = New System.Windows.Forms.RadioButton()
        Me.lblExtensions = New System.Windows.Forms.Label()
        Me.txtExtensions = New System.Windows.Forms.TextBox()
        Me.grpFirewall = New System.Windows.Forms.GroupBox()
        Me.chkUseFirewall = New System.Windows.Forms.CheckBox()
        Me.lblFwAddress = New System.Windows.Forms.Label()
        Me.txtFwAddress = New System.Windows.Forms.TextBox()
        Me.lblFwPort = New System.Windows.Forms.Label()
        Me.nudFwPort = New System.Windows.Forms.NumericUpDown()
        Me.lblFwUser = New System.Windows.Forms.Label()
        Me.txtFwUser = New System.Windows.Forms.TextBox()
        Me.lblFwPassword = New System.Windows.Forms.Label()
        Me.txtFwPassword = New System.Windows.Forms.TextBox()
        Me.grpGeneral = New System.Windows.Forms.GroupBox()
        Me.chkConfirmDisconnect = New System.Windows.Forms.CheckBox()
        Me.chkOpenOnDblClick = New System.Windows.Forms.CheckBox()
        Me.lblWarningSize = New System.Windows.Forms.Label()
        Me.nudWarningSize = New System.Windows.Forms.NumericUpDown()
        Me.lblMaxTransfer = New System.Windows.Forms.Label()
        Me.txtMaxTransfer = New System.Windows.Forms.TextBox()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.grpTransfer.SuspendLayout()
        Me.grpFirewall.SuspendLayout()
        Me.grpGeneral.SuspendLayout()
        CType(Me.nudFwPort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudWarningSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpTransfer
        '
        Me.grpTransfer.Controls.Add(Me.radBinary)
        Me.grpTransfer.Controls.Add(Me.radAscii)
        Me.grpTransfer.Controls.Add(Me.lblExtensions)
        Me.grpTransfer.Controls.Add(Me.txtExtensions)
        Me.grpTransfer.Location = New System.Drawing.Point(12, 12)
        Me.grpTransfer.Name = "grpTransfer"
        Me.grpTransfer.Size = New System.Drawing.Size(396, 100)
        Me.grpTransfer.Text = "Default transfer mode"
        Me.radBinary.Location = New System.Drawing.Point(12, 20)
        Me.radBinary.Name = "radBinary"
        Me.radBinary.Size = New System.Drawing.Size(100, 22)
        Me.radBinary.Text = "Binary"
        Me.radAscii.Location = New System.Drawing.Point(120, 20)
        Me.radAscii.Name = "radAscii"
        Me.radAscii.Size = New System.Drawing.Size(100, 22)
        Me.radAscii.Text = "ASCII"
        Me.lblExtensions.Location = New System.Drawing.Point(12, 48)
        Me.lblExtensions.Name = "lblExtensions"
        Me.lblExtensions.Size = New System.Drawing.Size(372, 16)
        Me.lblExtensions.Text = "Extensions always sent as text (separated by ;):"
        Me.txtExtensions.Location = New System.Drawing.Point(12, 66)
        Me.txtExtensions.Name = "txtExtensions"
        Me.txtExtensions.Size = New System.Drawing.Size(372, 20)
        '
        'grpFirewall
        '
        Me.grpFirewall.Controls.Add(Me.chkUseFirewall)
        Me.grpFirewall.Controls.Add(Me.lblFwAddress)
        Me.grpFirewall.Controls.Add(Me.txtFwAddress)
        Me.grpFirewall.Controls.Add(Me.lblFwPort)
        Me.grpFirewall.Controls.Add(Me.nudFwPort)
        Me.grpFirewall.Controls.Add(Me.lblFwUser)
        Me.grpFirewall.Controls.Add(Me.txtFwUser)
        Me.grpFirewall.Controls.Add(Me.lblFwPassword)
        Me.grpFirewall.Controls.Add(Me.txtFwPassword)
        Me.grpFirewall.Location = New System.Drawing.Point(12, 120)
        Me.grpFirewall.Name = "grpFirewall"
        Me.grpFirewall.Size = New System.Drawing.Size(396, 134)
        Me.grpFirewall.Text = "Firewall"
        Me.chkUseFirewall.Location = New System.Drawing.Point(12, 20)
        Me.chkUseFirewall.Name = "chkUseFirewall"
        Me.chkUseFirewall.Size = New System.Drawing.Size(372, 22)
        Me.chkUseFirewall.Text = "Use a firewall"
        Me.lblFwAddress.Location = New System.Drawing.Point(12, 50)
        Me.lblFwAddress.Name = "lblFwAddress"
        Me.lblFwAddress.Size = New System.Drawing.Size(76, 16)
        Me.lblFwAddress.Text = "Address:"
        Me.txtFwAddress.Location = New System.Drawing.Point(90, 47)
        Me.txtFwAddress.Name = "txtFwAddress"
        Me.txtFwAddress.Size = New System.Drawing.Size(180, 20)
        Me.lblFwPort.Location = New System.Drawing.Point(280, 50)
        Me.lblFwPort.Name = "lblFwPort"
        Me.lblFwPort.Size = New System.Drawing.Size(36, 16)
        Me.lblFwPort.Text = "Port:"
        Me.nudFwPort.Location = New System.Drawing.Point(318, 47)
        Me.nudFwPort.Maximum = New Decimal(32767)
        Me.nudFwPort.Name = "nudFwPort"
        Me.nudFwPort.Size = New System.Drawing.Size(66, 20)
        Me.lblFwUser.Location = New System.Drawing.Point(12, 78)
        Me.lblFwUser.Name = "lblFwUser"
        Me.lblFwUser.Size = New System.Drawing.Size(76, 16)
        Me.lblFwUser.Text = "User name:"
        Me.txtFwUser.Location = New System.Drawing.Point(90, 75)
        Me.txtFwUser.Name = "txtFwUser"
        Me.txtFwUser.Size = New System.Drawing.Size(294, 20)
        Me.lblFwPassword.Location = New System.Drawing.Point(12, 106)
        Me.lblFwPassword.Name = "lblFwPassword"
        Me.lblFwPassword.Size = New System.Drawing.Size(76, 16)
        Me.lblFwPassword.Text = "Password:"
        Me.txtFwPassword.Location = New System.Drawing.Point(90, 103)
        Me.txtFwPassword.Name = "txtFwPassword"
        Me.txtFwPassword.PasswordChar = "*"c
        Me.txtFwPassword.Size = New System.Drawing.Size(294, 20)
        '
        'grpGeneral
        '
        Me.grpGeneral.Controls.Add(Me.chkConfirmDisconnect)
        Me.grpGeneral.Controls.Add(Me.chkOpenOnDblClick)
        Me.grpGeneral.Controls.Add(Me.lblWarningSize)
        Me.grpGeneral.Controls.Add(Me.nudWarningSize)
        Me.grpGeneral.Controls.Add(Me.lblMaxTransfer)
        Me.grpGeneral.Controls.Add(Me.txtMaxTransfer)
        Me.grpGeneral.Location = New System.Drawing.Point(12, 262)
        Me.grpGeneral.Name = "grpGeneral"
        Me.grpGeneral.Size = New System.Drawing.Size(396, 128)
        Me.grpGeneral.Text = "General"
        Me.chkConfirmDisconnect.Location = New System.Drawing.Point(12, 20)
        Me.chkConfirmDisconnect.Name = "chkConfirmDisconnect"
        Me.chkConfirmDisconnect.Size = New System.Drawing.Size(372, 22)
        Me.chkConfirmDisconnect.Text = "Confirm before disconnecting"
        Me.chkOpenOnDblClick.Location = New System.Drawing.Point(12, 44)
        Me.chkOpenOnDblClick.Name = "chkOpenOnDblClick"
        Me.chkOpenOnDblClick.Size = New System.Drawing.Size(372, 22)
        Me.chkOpenOnDblClick.Text = "Open local files on double-click (otherwise upload them)"
        Me.lblWarningSize.Location = New System.Drawing.Point(12, 74)
        Me.lblWarningSize.Name = "lblWarningSize"
        Me.lblWarningSize.Size = New System.Drawing.Size(236, 16)
        Me.lblWarningSize.Text = "Warning file size:"
        Me.nudWarningSize.Location = New System.Drawing.Point(250, 71)
        Me.nudWarningSize.Maximum = New Decimal(Long.MaxValue)
        Me.nudWarningSize.Name = "nudWarningSize"
        Me.nudWarningSize.Size = New System.Drawing.Size(134, 20)
        Me.lblMaxTransfer.Location = New System.Drawing.Point(12, 100)
        Me.lblMaxTransfer.Name = "lblMaxTransfer"
        Me.lblMaxTransfer.Size = New System.Drawing.Size(236, 16)
        Me.lblMaxTransfer.Text = "Maximum simultaneous transfers (1-10):"
        Me.txtMaxTransfer.Location = New System.Drawing.Point(250, 97)
        Me.txtMaxTransfer.Name = "txtMaxTransfer"
        Me.txtMaxTransfer.Size = New System.Drawing.Size(60, 20)
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(252, 400)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(75, 25)
        Me.butOK.Text = "OK"
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(333, 400)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 25)
        Me.butCancel.Text = "Cancel"
        '
        'FormConfig
        '
        Me.AcceptButton = Me.butOK
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(420, 437)
        Me.Controls.Add(Me.grpTransfer)
        Me.Controls.Add(Me.grpFirewall)
        Me.Controls.Add(Me.grpGeneral)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.butCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormConfig"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.grpTransfer.ResumeLayout(False)
        Me.grpTransfer.PerformLayout()
        Me.grpFirewall.ResumeLayout(False)
        Me.grpFirewall.PerformLayout()
        Me.grpGeneral.ResumeLayout(False)
        Me.grpGeneral.PerformLayout()
        CType(Me.nudFwPort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudWarningSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
End Class
