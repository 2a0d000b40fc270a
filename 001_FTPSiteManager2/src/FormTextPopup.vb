''' <summary>
''' Asks for a new name for a file whose name already exists at the destination. The caller sets
''' newFileName (the name in use) and textName (the editable new name), both without extension;
''' after ShowDialog, canceled tells whether OK was pressed and getnameText gives the new name.
''' </summary>
Public Class FormTextPopup
    Private m_frmMain As FormMain
    Public canceled As Boolean = True

    Public Sub New(ByVal frmMain As FormMain)
        InitializeComponent()
        m_frmMain = frmMain
    End Sub

    ''' <summary>
    ''' The new name, without extension: the caller appends the original one.
    ''' </summary>
    Public Function getnameText() As String
        Return textName.Text.Trim()
    End Function

    Private Sub FormTextPopup_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.VisibleChanged
        ' Closing the window counts as cancel.
        If Me.Visible Then
            canceled = True
            textName.SelectAll()
            textName.Focus()
        End If
    End Sub

    Private Sub textName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles textName.TextChanged
        butOK.Enabled = (getnameText() <> "")
    End Sub

    Private Sub butOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butOK.Click
        canceled = False
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butCancel.Click
        canceled = True
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
