''' <summary>
''' OK and Cancel end the dialog without disposing it, so the caller can still read blnOkPressed
''' and the pickers afterwards.
''' </summary>
Public Class FormOlderThan
    ''' <summary>
    ''' The main form is used here only to open help topic 5.
    ''' </summary>
    Dim m_frmmain As FormMain

    Private Sub New()
        InitializeComponent()
    End Sub


    Public Sub New(frmmain As FormMain)
        InitializeComponent()
        m_frmmain = frmmain
    End Sub

    ''' <summary>
    ''' This is set by OK and Cancel, including through the Enter and Escape keys, for the caller to
    ''' read after the dialog closes.
    ''' </summary>
    Public blnOkPressed As Boolean = False

    Private Sub FormOlderThan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both pickers start at the current date and time.
        dtDate.Value = Now()
        dtTime.Value = Now()
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        blnOkPressed = True
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click

        blnOkPressed = False
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub HelpDlg()
        m_frmmain.OpenHelp(5)
    End Sub

    Private Sub ButHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButHelp.Click
        HelpDlg()
    End Sub

    Private Sub FormOlderThan_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        HelpDlg()

    End Sub

    ''' <summary>
    ''' Enter and Escape are caught before any child control sees them. Enter always confirms and
    ''' Escape always cancels, whichever control has focus. The handlers are passed Nothing because
    ''' they ignore their arguments.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.Escape Then
            butCancel_Click(Nothing, Nothing)
            Return True
        ElseIf keyData = Keys.Enter Then
            butOK_Click(Nothing, Nothing)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function
End Class
