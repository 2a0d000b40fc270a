''' <summary>
''' Lists the items whose transfer failed, with the reason. It shows itself, owned by the main
''' window, when an entry arrives; closing it only hides it. PushDirEntry may be called from a
''' transfer thread.
''' </summary>
Public Class FormTransferLog
    Private m_frmMain As FormMain

    Public Sub New(ByVal frmMain As FormMain)
        InitializeComponent()
        m_frmMain = frmMain
        ' A handle made on the UI thread lets worker threads marshal before the first Show.
        Me.CreateHandle()
    End Sub

    Public Sub clear()
        listLog.Items.Clear()
    End Sub

    ''' <summary>
    ''' entry is a DirEntry (its name and path are shown) or any other item (its text is shown).
    ''' </summary>
    Public Sub PushDirEntry(ByVal entry As Object, ByVal msg As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of Object, String)(AddressOf PushDirEntry), entry, msg)
            Return
        End If
        Dim name As String = Convert.ToString(entry)
        Dim path As String = ""
        If TypeOf entry Is DirEntry Then
            name = DirectCast(entry, DirEntry).filename
            path = DirectCast(entry, DirEntry).fullpath
        End If
        listLog.Items.Add(New ListViewItem(New String() {name, path, msg}))
        If Not Me.Visible Then Me.Show(m_frmMain)
    End Sub

    Private Sub FormTransferLog_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    Private Sub butClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butClose.Click
        Me.Hide()
    End Sub
End Class
