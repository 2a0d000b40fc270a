''' <summary>
''' Options dialog over g_ftpConfig. OK writes the fields back to g_ftpConfig and closes; the caller
''' reads blnOkPressed and txtMaxTransfer, sets the transfer count and saves.
''' </summary>
Public Class FormConfig
    Private m_frmMain As FormMain
    Public blnOkPressed As Boolean = False

    Public Sub New(ByVal frmMain As FormMain)
        InitializeComponent()
        m_frmMain = frmMain
    End Sub

    Private Sub FormConfig_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Loading only copies g_ftpConfig into the controls; nothing is written back until OK.
        With g_ftpConfig
            radAscii.Checked = (.defTransferMode = Xceed.Ftp.RepresentationType.Ascii)
            radBinary.Checked = Not radAscii.Checked
            Dim ext As New List(Of String)
            For Each s As String In .colTextExt
                ext.Add(s)
            Next
            ' Extensions are shown ";"-joined, e.g. txt and htm give "txt;htm", the same form
            ' butOK_Click splits on.
            txtExtensions.Text = String.Join(";", ext)
            chkUseFirewall.Checked = .useFirewall
            txtFwAddress.Text = .firewallAddress
            ' Negative stored values are clamped to 0 before they reach the up-down controls.
            nudFwPort.Value = Math.Max(0, CInt(.firewallPort))
            txtFwUser.Text = .firewallUsername
            txtFwPassword.Text = .firewallPassword
            chkConfirmDisconnect.Checked = (.confirmDisconnect <> 0)
            nudWarningSize.Value = Math.Max(0, .warningFileSize)
            chkOpenOnDblClick.Checked = (.openOnLocalDblClick <> 0)
            txtMaxTransfer.Text = .nbTransferString
        End With
        ' Setting Checked raises CheckedChanged only when the value changes, so this direct call
        ' puts the firewall fields' Enabled state in step with the loaded check box even when it
        ' stays unchecked.
        chkUseFirewall_CheckedChanged(Nothing, Nothing)
    End Sub

    Private Sub chkUseFirewall_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUseFirewall.CheckedChanged
        For Each c As Control In New Control() {txtFwAddress, nudFwPort, txtFwUser, txtFwPassword}
            c.Enabled = chkUseFirewall.Checked
        Next
    End Sub

    Private Sub butOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butOK.Click
        ' Ten pooled connections exist; an empty field means one.
        Dim maxTransfers As Integer
        ' Empty text passes. Anything else must parse as an integer from 1 to 10, so "12" or "abc"
        ' shows the message, keeps the dialog open and saves nothing.
        If txtMaxTransfer.Text.Trim() <> "" AndAlso Not (Integer.TryParse(txtMaxTransfer.Text.Trim(), maxTransfers) AndAlso maxTransfers >= 1 AndAlso maxTransfers <= 10) Then
            MsgBox("The maximum number of transfers must be between 1 and 10.", MsgBoxStyle.Exclamation)
            txtMaxTransfer.Focus()
            Exit Sub
        End If
        ' The caller reads this box after OK, so it gets the trimmed text.
        txtMaxTransfer.Text = txtMaxTransfer.Text.Trim()

        With g_ftpConfig
            .defTransferMode = If(radAscii.Checked, Xceed.Ftp.RepresentationType.Ascii, Xceed.Ftp.RepresentationType.Binary)
            ' The list is rebuilt from scratch: " .txt; htm ;;" gives "txt" and "htm", empty
            ' pieces are dropped, and an empty box clears the list.
            .colTextExt = New Collection
            For Each s As String In txtExtensions.Text.Split(";"c)
                s = s.Trim().TrimStart("."c)
                If s <> "" Then .colTextExt.Add(s)
            Next
            .useFirewall = chkUseFirewall.Checked
            .firewallAddress = txtFwAddress.Text.Trim()
            .firewallPort = CShort(nudFwPort.Value)
            .firewallUsername = txtFwUser.Text
            .firewallPassword = txtFwPassword.Text
            ' Flags are stored as 1 or 0, which the load code reads back with <> 0.
            .confirmDisconnect = If(chkConfirmDisconnect.Checked, 1S, 0S)
            .warningFileSize = CLng(nudWarningSize.Value)
            .openOnLocalDblClick = If(chkOpenOnDblClick.Checked, 1L, 0L)
        End With
        blnOkPressed = True
        ' Setting DialogResult closes the modal dialog. blnOkPressed stays False when the window
        ' is closed any other way.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butCancel.Click
        blnOkPressed = False
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
