''' <summary>
''' Shown modally while remote items are deleted. Once visible it runs multiXceed.DeleteFiles with
''' the items and date from SetParameters off the UI thread, and hides when that returns. Cancel
''' (or closing the window) aborts the deletion. MultiXceedFtp writes lblFile from its thread.
''' </summary>
Public Class FormDeleteProgress
    Private m_frmMain As FormMain
    Private m_items As Collection
    Private m_olderThan As String
    Private m_running As Boolean = False
    Public DeleteComplete As Boolean = True

    Public Sub New(ByVal frmMain As FormMain)
        InitializeComponent()
        m_frmMain = frmMain
    End Sub

    ''' <summary>
    ''' items: ListViewItems with a DirEntry Tag. olderThan: Nothing, or "yyyy-MM-dd HH:mm:ss" to
    ''' delete only older files.
    ''' </summary>
    Public Sub SetParameters(ByVal items As Collection, ByVal olderThan As String)
        m_items = items
        m_olderThan = olderThan
    End Sub

    Private Async Sub FormDeleteProgress_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.VisibleChanged
        If Not Me.Visible OrElse m_running Then Return
        m_running = True
        butCancel.Enabled = True
        Try
            Await Task.Run(Sub() m_frmMain.multiXceed.DeleteFiles(m_items, m_olderThan))
        Catch ex As Exception
            m_frmMain.Exception(ex)
        End Try
        m_running = False
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butCancel.Click
        butCancel.Enabled = False
        m_frmMain.multiXceed.Abort()
    End Sub

    Private Sub FormDeleteProgress_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        If m_running AndAlso e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            If butCancel.Enabled Then butCancel_Click(Nothing, Nothing)
        End If
    End Sub
End Class
