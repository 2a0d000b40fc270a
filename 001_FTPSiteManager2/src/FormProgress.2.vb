Imports Xceed.Ftp
Imports System.IO
Imports System.Threading
Imports System.ComponentModel
Partial Public Class FormProgress
    Inherits Form

    Public cts As CancellationTokenSource
    Private m_result As Boolean

    Public lFiles As List(Of FtpFile)
    Public builder As FileBuilder

    'file control
    Public filename As String
    Public srcpath, destpath, destfilename As String

    Public Enum Actions
        Download
        Upload
        Execute
    End Enum

    Private Sub BackgroundWorker1_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        If action = Actions.Download Then
            m_frmMain.StartDownload()
        ElseIf action = Actions.Upload Then
            m_frmMain.StartUpload()
        Else
            m_frmMain.StartExecute()
        End If

    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(sender As System.Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        For i As Integer = 0 To lbFiles.SelectedItems.Count - 1
            ' Only ever raises the byte count shown on the selected rows, so a late or smaller
            ' report never moves a row's count backward.
            If CInt(lbFiles.SelectedItems(i).SubItems(2).Text) < builder.completedBytes Then
                lbFiles.SelectedItems(i).SubItems(2).Text = builder.completedBytes
            End If
        Next

        ' Assumes the worker reports a percentage in the progress bar's range, 0 to 100 by
        ' default.
        pbTransfer.Value = CInt(e.ProgressPercentage)
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' The worker's result is read as Boolean and kept before the form closes.
        m_result = CBool(e.Result)
        Me.Close()
    End Sub

    Private Sub InitializeFilesList()
        ' Redraw is held until every row is added.
        lbFiles.BeginUpdate()
        For Each f As FtpFile In lFiles
            lbFiles.Items.Add(f.ToListViewItem)
        Next
        lbFiles.EndUpdate()
        builder.dirEntry.InitializeListView(lbFiles)
    End Sub

    ''' <summary>
    ''' Cancelling only signals cts. The running start method must watch the token to stop.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        cts.Cancel()
    End Sub

    ''' <summary>
    ''' Same dispatch as the worker. Any action other than Download or Upload runs Execute.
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

    Public Sub New(f As FormMain)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_frmMain = f
        InitializeFilesList()
        lblDestFile.Text = filename
        lblDestPath.Text = destpath
        lblSrcPath.Text = srcpath


    End Sub
End Class
