' Collects the options for uploading a site: a source directory that must exist, a destination
' directory, and a date and time used when the by-date option is chosen. The constructor fills the
' directory boxes from the registry. LoadPreviousDateTime can restore the last date and time, and
' SetSourceDir can replace the source. OK validates the input, writes all four values back and
' sets DialogResult, which ends the modal loop. Enter and Escape go to the same handlers as the
' buttons.
Imports System.IO
Imports System.Windows.Forms
''' <summary>
''' Upload options dialog. OK and Cancel end it without disposing it, so the caller reads
''' blnOkPressed and the controls after ShowDialog returns.
''' </summary>
Public Class FormUploadSite
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set True only after butOK_Click has validated and saved the input. It stays False on Cancel,
    ''' on Escape or when the window is closed.
    ''' </summary>
    Public blnOkPressed As Boolean
    Public m_frmmain As FormMain

    Public Sub New(ByVal frmmain As FormMain)
        blnOkPressed = False

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_frmmain = frmmain

        txtSourceDir.Text = GetSetting("DALSATIX FTP Site Manager", "SiteUpload", "SrcDir", "")
        txtDestDir.Text = GetSetting("DALSATIX FTP Site Manager", "SiteUpload", "DestDir", "")
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click

        ' A failed check returns without setting DialogResult, so the dialog stays open and
        ' nothing is saved.
        If txtSourceDir.Text = "" Then
            MsgBox(ResMan.GetString("NoSourceDir"), MsgBoxStyle.Exclamation, "")
            Return
        End If

        Dim objDir As DirectoryInfo
        objDir = New DirectoryInfo(txtSourceDir.Text)
        If objDir.Exists = False Then
            MsgBox(ResMan.GetString("InvalidSourceDir"), MsgBoxStyle.Exclamation, "")
            Return
        End If

        ' Date and time are stored as two values with the unused part fixed. The date keeps
        ' midnight and the time keeps the day 2000-01-01, so a time of 14:30:05 is saved as
        ' 2000-01-01 14:30:05.
        SaveSetting("DALSATIX FTP Site Manager", "SiteUpload", "LastDate", Format(dtDate.Value, "yyyy-MM-dd 00:00:00"))
        SaveSetting("DALSATIX FTP Site Manager", "SiteUpload", "LastTime", Format(dtTime.Value, "2000-01-01 HH:mm:ss"))
        SaveSetting("DALSATIX FTP Site Manager", "SiteUpload", "SrcDir", txtSourceDir.Text)
        SaveSetting("DALSATIX FTP Site Manager", "SiteUpload", "DestDir", txtDestDir.Text)
        blnOkPressed = True
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        blnOkPressed = False
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Public Sub LoadPreviousDateTime()
        Dim storedDate As Date
        ' The stored strings convert implicitly to Date. When nothing was saved yet, both pickers
        ' get the current moment.
        storedDate = GetSetting("DALSATIX FTP Site Manager", "SiteUpload", "LastDate", Now)
        dtDate.Value = storedDate
        storedDate = GetSetting("DALSATIX FTP Site Manager", "SiteUpload", "LastTime", Now)
        dtTime.Value = storedDate

        Dim storedDir As String

        ' An empty stored directory leaves its box alone. So a directory given to SetSourceDir
        ' before this call survives only if no source directory was saved.
        storedDir = GetSetting("DALSATIX FTP Site Manager", "SiteUpload", "SrcDir", "")
        If storedDir <> "" Then
            txtSourceDir.Text = storedDir
        End If

        storedDir = GetSetting("DALSATIX FTP Site Manager", "SiteUpload", "DestDir", "")
        If storedDir <> "" Then
            txtDestDir.Text = storedDir
        End If
    End Sub

    Public Sub SetSourceDir(ByVal dir As String)
        txtSourceDir.Text = dir
    End Sub

    Private Sub butBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowse.Click
        Dim theFolder As FolderDialog
        theFolder = New FolderDialog

        If theFolder.DisplayDialog("Select directory") = DialogResult.OK Then txtSourceDir.Text = theFolder.Path
    End Sub

    ''' <summary>
    ''' The date and time pickers can be edited only while the by-date option is selected.
    ''' </summary>
    Private Sub radByDateTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radByDateTime.CheckedChanged
        dtDate.Enabled = radByDateTime.Checked
        dtTime.Enabled = radByDateTime.Checked
    End Sub

    Private Sub HelpDlg()
        m_frmmain.OpenHelp(4)
    End Sub
    Private Sub ButHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButHelp.Click
        HelpDlg()
    End Sub
    Private Sub FormUploadSite_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        HelpDlg()
    End Sub
    ''' <summary>
    ''' Enter and Escape call the button handlers directly with Nothing arguments, so they act
    ''' whichever control has focus. Enter on invalid input shows the message and keeps the dialog
    ''' open.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        If keyData = Keys.Escape Then
            butCancel_Click(Nothing, Nothing)
            Return True
        End If
        If keyData = Keys.Enter Then
            butOK_Click(Nothing, Nothing)
            Return True
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function
End Class
