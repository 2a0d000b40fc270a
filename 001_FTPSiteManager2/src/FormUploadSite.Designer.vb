Partial Class FormUploadSite
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents dtDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents radAllFiles As System.Windows.Forms.RadioButton
    Friend WithEvents radByDateTime As System.Windows.Forms.RadioButton
    Friend WithEvents txtSourceDir As System.Windows.Forms.TextBox
    Friend WithEvents butBrowse As System.Windows.Forms.Button
    Friend WithEvents ButHelp As System.Windows.Forms.Button
    Friend WithEvents txtDestDir As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents radNewerFiles As System.Windows.Forms.RadioButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormUploadSite))
        Me.dtDate = New System.Windows.Forms.DateTimePicker()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butOK = New System.Windows.Forms.Button()
        Me.dtTime = New System.Windows.Forms.DateTimePicker()
        Me.radAllFiles = New System.Windows.Forms.RadioButton()
        Me.radByDateTime = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSourceDir = New System.Windows.Forms.TextBox()
        Me.butBrowse = New System.Windows.Forms.Button()
        Me.ButHelp = New System.Windows.Forms.Button()
        Me.txtDestDir = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.radNewerFiles = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'dtDate
        '
        resources.ApplyResources(Me.dtDate, "dtDate")
        Me.dtDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtDate.Name = "dtDate"
        Me.dtDate.Value = New Date(2001, 1, 11, 15, 56, 0, 0)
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
        'dtTime
        '
        resources.ApplyResources(Me.dtTime, "dtTime")
        Me.dtTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtTime.Name = "dtTime"
        Me.dtTime.ShowUpDown = True
        Me.dtTime.Value = New Date(2003, 6, 22, 13, 30, 12, 0)
        '
        'radAllFiles
        '
        resources.ApplyResources(Me.radAllFiles, "radAllFiles")
        Me.radAllFiles.Name = "radAllFiles"
        '
        'radByDateTime
        '
        resources.ApplyResources(Me.radByDateTime, "radByDateTime")
        Me.radByDateTime.Name = "radByDateTime"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'txtSourceDir
        '
        resources.ApplyResources(Me.txtSourceDir, "txtSourceDir")
        Me.txtSourceDir.Name = "txtSourceDir"
        '
        'butBrowse
        '
        resources.ApplyResources(Me.butBrowse, "butBrowse")
        Me.butBrowse.Name = "butBrowse"
        '
        'ButHelp
        '
        resources.ApplyResources(Me.ButHelp, "ButHelp")
        Me.ButHelp.Name = "ButHelp"
        '
        'txtDestDir
        '
        resources.ApplyResources(Me.txtDestDir, "txtDestDir")
        Me.txtDestDir.Name = "txtDestDir"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'radNewerFiles
        '
        resources.ApplyResources(Me.radNewerFiles, "radNewerFiles")
        Me.radNewerFiles.Checked = True
        Me.radNewerFiles.Name = "radNewerFiles"
        Me.radNewerFiles.TabStop = True
        Me.radNewerFiles.UseVisualStyleBackColor = True
        '
        'FormUploadSite
        '
        Me.AcceptButton = Me.butOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.butCancel
        Me.Controls.Add(Me.radNewerFiles)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtDestDir)
        Me.Controls.Add(Me.ButHelp)
        Me.Controls.Add(Me.butBrowse)
        Me.Controls.Add(Me.txtSourceDir)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.radByDateTime)
        Me.Controls.Add(Me.radAllFiles)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.dtDate)
        Me.Controls.Add(Me.dtTime)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormUploadSite"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
