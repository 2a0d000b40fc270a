''' <summary>
''' Asks what to do with a file that already exists at the destination. The caller fills the four
''' labels, calls ShowDialog and reads the flags; applyToAll (the check box) means the same answer is
''' used for the remaining files without asking again. Closing the window counts as cancel.
''' </summary>
Public Class FormFileAlreadyExists
    Private m_frmMain As FormMain
    Public applyToAll As Boolean = False
    Public canceled As Boolean = False
    Public overwrite As Boolean = False
    Public overwriteNewer As Boolean = False
    Public rename As Boolean = False
    Public skip As Boolean = False

    Public Sub New(ByVal frmMain As FormMain)
        InitializeComponent()
        m_frmMain = frmMain
    End Sub

    Private Sub SetChoice(ByVal choice As Button)
        overwrite = choice Is butOverwrite
        overwriteNewer = choice Is butOverwriteNewer
        rename = choice Is butRename
        skip = choice Is butSkip
        canceled = choice Is butCancel
        applyToAll = chkAll.Checked AndAlso Not canceled
    End Sub

    Private Sub FormFileAlreadyExists_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible Then
            chkAll.Checked = False
            SetChoice(butCancel)
        End If
    End Sub

    Private Sub Choice_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butOverwrite.Click, butOverwriteNewer.Click, butRename.Click, butSkip.Click, butCancel.Click
        SetChoice(DirectCast(sender, Button))
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
