Partial Public Class FormProgress
    Inherits Form

    Private m_started As Boolean

    ''' <summary>
    ''' Any action other than Download or Upload runs Execute.
    ''' </summary>
    Public Async Function StartProgress() As Task
        If action = Actions.Download Then
            Await m_frmMain.StartDownload
        ElseIf action = Actions.Upload Then
            Await m_frmMain.StartUpload
        Else
            Await m_frmMain.StartExecute
        End If
    End Function

    ''' <summary>
    ''' Each showing of the modal window runs its transfer once, then marks the transfer complete,
    ''' also when the start method already hid the window.
    ''' </summary>
    Private Async Sub FormProgress_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If m_started Then Return
        m_started = True
        Try
            Await StartProgress()
        Finally
            m_started = False
        End Try
        m_frmMain.TransferInProgress = False
    End Sub

    ''' <summary>
    ''' Mono enables again the windows a modal showing disabled only when the window closes with a
    ''' result, so a modal showing that ends by hiding the window closes it with one.
    ''' </summary>
    Private Sub FormProgress_Hidden(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible AndAlso Me.Modal Then Me.DialogResult = DialogResult.OK
    End Sub
End Class
