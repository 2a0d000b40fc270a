<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormConnection2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents chkDisableFirewall As System.Windows.Forms.CheckBox
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtLocalDir As System.Windows.Forms.TextBox
    Friend WithEvents txtRemoteDir As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtEntryName As System.Windows.Forms.TextBox
    Friend WithEvents chkPassiveMode As System.Windows.Forms.CheckBox
    Friend WithEvents cboStartPage As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cboProfile As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtHost As System.Windows.Forms.TextBox
    Friend WithEvents ButHelp As System.Windows.Forms.Button
    Friend WithEvents ButBrowse As System.Windows.Forms.Button
    Friend WithEvents butConnect As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormConnection2))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkDisableFirewall = New System.Windows.Forms.CheckBox()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtLocalDir = New System.Windows.Forms.TextBox()
        Me.txtRemoteDir = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butOK = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtEntryName = New System.Windows.Forms.TextBox()
        Me.chkPassiveMode = New System.Windows.Forms.CheckBox()
        Me.cboStartPage = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cboProfile = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtHost = New System.Windows.Forms.TextBox()
        Me.ButHelp = New System.Windows.Forms.Button()
        Me.ButBrowse = New System.Windows.Forms.Button()
        Me.butConnect = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'chkDisableFirewall
        '
        resources.ApplyResources(Me.chkDisableFirewall, "chkDisableFirewall")
        Me.chkDisableFirewall.Name = "chkDisableFirewall"
        '
        'txtPort
        '
        resources.ApplyResources(Me.txtPort, "txtPort")
        Me.txtPort.Name = "txtPort"
        '
        'txtUsername
        '
        resources.ApplyResources(Me.txtUsername, "txtUsername")
        Me.txtUsername.Name = "txtUsername"
        '
        'txtPassword
        '
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.Name = "txtPassword"
        '
        'txtLocalDir
        '
        resources.ApplyResources(Me.txtLocalDir, "txtLocalDir")
        Me.txtLocalDir.Name = "txtLocalDir"
        '
        'txtRemoteDir
        '
        resources.ApplyResources(Me.txtRemoteDir, "txtRemoteDir")
        Me.txtRemoteDir.Name = "txtRemoteDir"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'butCancel
        '
        resources.ApplyResources(Me.butCancel, "butCancel")
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Name = "butCancel"
        '
        'butOK
        '
        resources.ApplyResources(Me.butOK, "butOK")
        Me.butOK.Name = "butOK"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'txtEntryName
        '
        resources.ApplyResources(Me.txtEntryName, "txtEntryName")
        Me.txtEntryName.Name = "txtEntryName"
        '
        'chkPassiveMode
        '
        resources.ApplyResources(Me.chkPassiveMode, "chkPassiveMode")
        Me.chkPassiveMode.Checked = True
        Me.chkPassiveMode.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPassiveMode.Name = "chkPassiveMode"
        '
        'cboStartPage
        '
        resources.ApplyResources(Me.cboStartPage, "cboStartPage")
        Me.cboStartPage.Items.AddRange(New Object() {resources.GetString("cboStartPage.Items"), resources.GetString("cboStartPage.Items1"), resources.GetString("cboStartPage.Items2"), resources.GetString("cboStartPage.Items3")})
        Me.cboStartPage.Name = "cboStartPage"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'cboProfile
        '
        resources.ApplyResources(Me.cboProfile, "cboProfile")
        Me.cboProfile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProfile.Name = "cboProfile"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'txtHost
        '
        resources.ApplyResources(Me.txtHost, "txtHost")
        Me.txtHost.Name = "txtHost"
        '
        'ButHelp
        '
        resources.ApplyResources(Me.ButHelp, "ButHelp")
        Me.ButHelp.Name = "ButHelp"
        '
        'ButBrowse
        '
        resources.ApplyResources(Me.ButBrowse, "ButBrowse")
        Me.ButBrowse.Name = "ButBrowse"
        '
        'butConnect
        '
        resources.ApplyResources(Me.butConnect, "butConnect")
        Me.butConnect.Name = "butConnect"
        '
        'FormConnection2
        '
        Me.AcceptButton = Me.butOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.butCancel
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.txtEntryName)
        Me.Controls.Add(Me.cboProfile)
        Me.Controls.Add(Me.txtHost)
        Me.Controls.Add(Me.txtUsername)
        Me.Controls.Add(Me.txtLocalDir)
        Me.Controls.Add(Me.txtRemoteDir)
        Me.Controls.Add(Me.cboStartPage)
        Me.Controls.Add(Me.butConnect)
        Me.Controls.Add(Me.ButBrowse)
        Me.Controls.Add(Me.ButHelp)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.chkPassiveMode)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.chkDisableFirewall)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormConnection2"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
