' Handles the search box, drag and drop between the local and server file lists, and transfer
' progress reporting on the progress window. A drag from one list carries only a fixed marker
' string, and the other list's DragEnter accepts a drop only when it sees the matching marker; the
' server list also accepts file drops from outside the program. Drops on the server list store
' their DirEntry collection in TimerRemoteDropColde and enable TimerRemoteDrop, and the upload
' starts from the timer tick. During a transfer, FileTransfer adds each status event's byte
' increase to a running total under a mutex, then queues FileTransferStatus onto the UI thread.
' ClearTransferData and then CountTransferTotals must run before a batch, so that the per-file
' counters, speed samples and totals start from zero.
Imports Xceed.Ftp
Imports Xceed.FileSystem
Imports System.Threading
Imports Elegant.Ui
Imports System.Runtime.CompilerServices

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An empty search box restores the full listings, including the server's only when connected,
    ''' and clears the search flag. Any other text filters the local list, and also the server list
    ''' when connected. The box then gets focus back with the caret at the end, so typing continues
    ''' after the lists refresh.
    ''' </summary>
    Private Sub searchText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles searchText.TextChanged
        If searchText.Text = "" Then
            If CurrentlyConnected() Then
                RefreshRemoteFiles()
                RefreshLocalFiles()
                search = False
            Else
                RefreshLocalFiles()
                search = False
            End If
        Else
            If CurrentlyConnected() Then

                SearchLocal()
                SearchServer()

                SaveConnections()
                search = True
                searchText.Focus()
                searchText.SelectionStart = searchText.Text.Length
            Else
                SearchLocal()
                SaveConnections()
                search = True
                searchText.Focus()
                searchText.SelectionStart = searchText.Text.Length
            End If
        End If

    End Sub
    Private Sub listLocal_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles listLocal.DragEnter
        ' Accepts only the exact download marker set by listServer_ItemDrag, and only when
        ' LmSystemCombo1 is not at LMSystemCombo.VD_MY_COMPUTER.
        If e.Data.GetDataPresent(DataFormats.Text) And (e.Data.GetData(DataFormats.Text, True) = "DALSATIX.DOWNLOAD") And LmSystemCombo1.CurrentDir <> LMSystemCombo.VD_MY_COMPUTER Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' The drop data is not read here; what gets downloaded comes from the server selection.
    ''' </summary>
    Private Async Sub listLocal_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles listLocal.DragDrop
        'Here filenames are used.
        DropToLocalFolder(sender, e, -1)
    End Sub

    ''' <summary>
    ''' Downloads the server selection into the current local folder (index -1, the only value
    ''' passed), once the drag has ended.
    ''' </summary>
    Private Async Sub DropToLocalFolder(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs, ByVal index As Integer)
        ' Yielding posts the rest of this method back to the UI message loop, so the DragDrop
        ' handler returns before the download begins.
        Await Task.Yield()
        Await DownloadFilesWrapped(False)
    End Sub

    Private Sub listServer_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles listServer.DragEnter
        ' While disconnected, every drop is refused, including files dragged in from outside.
        If Not CurrentlyConnected() Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If
        ' Accepts either outside file drops (FileDrop format) or the upload marker set by
        ' listLocal_ItemDrag.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Or (e.Data.GetDataPresent(DataFormats.Text) And _
           e.Data.GetData(DataFormats.Text, True) = "DALSATIX.UPLOAD") Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub listServer_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles listServer.DragDrop
        ' Outside file paths are turned into DirEntry items. Any other accepted drop came from
        ' listLocal, so its current selection is uploaded instead.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' The upload does not start here; the timer tick runs it after this handler has
            ' returned.
            TimerRemoteDropColde = CreateDirEntryCollectionFromFilenames(e.Data.GetData(DataFormats.FileDrop))
            TimerRemoteDrop.Enabled = True
            Exit Sub
        End If
        ' The indices are copied into a 1-based Collection, which is why the loop runs 1 To Count;
        ' each item's Tag holds its DirEntry.
        Dim selectedIndices As Collection = CopySelectedIndexCollection(listLocal.SelectedIndices)
        Dim dropped As New Collection
        For i As Integer = 1 To selectedIndices.Count
            Dim entry As Globals.DirEntry = listLocal.Items(selectedIndices(i)).Tag
            dropped.Add(entry)
        Next i
        TimerRemoteDropColde = dropped

        TimerRemoteDrop.Enabled = True
    End Sub

    Private Sub listLocal_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles listLocal.ItemDrag
        ' No drag starts without a local selection or a connection, so the server list only
        ' receives the upload marker when it can act on it.
        If LocalSelection() = LMFTP_SELECTION_TYPE.NONE Or Not CurrentlyConnected() Then
            Exit Sub
        End If
        ' The payload is only a marker; the drop target reads the selection itself. DoDragDrop
        ' returns once the drag ends.
        listLocal.DoDragDrop("DALSATIX.UPLOAD", DragDropEffects.Copy)
    End Sub

    Private Sub listServer_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles listServer.ItemDrag
        If RemoteSelection() = LMFTP_SELECTION_TYPE.NONE Or Not CurrentlyConnected() Then
            Exit Sub
        End If
        listServer.DoDragDrop("DALSATIX.DOWNLOAD", DragDropEffects.Copy)
    End Sub

    Private Async Sub TimerRemoteDrop_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRemoteDrop.Tick
        RemoteDropCollection(TimerRemoteDropColde)
    End Sub

    ''' <summary>
    ''' Uploads the dropped DirEntry items. The timer is stopped first so the drop runs once.
    ''' </summary>
    Private Sub RemoteDropCollection(ByVal coll As Collection)
        TimerRemoteDrop.Enabled = False
        RemoteUploadFilesAsync(coll, "", 0)
    End Sub

    ''' <summary>
    ''' Splits a second count into hours, minutes and seconds using integer division, then clamps
    ''' each part to 0..59. For example, 3725 gives 1 h, leaving 125 s, which gives 2 m 5 s. For
    ''' -90, minutes comes out -1 and seconds -30, and both are clamped to 0. For 250000, hours
    ''' would be 69 but is shown as 59.
    ''' </summary>
    Private Sub distributeSeconds(ByRef hours As Long, ByRef minutes As Int16, ByRef seconds As Long)
        hours = seconds \ 3600
        seconds = seconds - (hours * 3600)

        minutes = seconds \ 60
        seconds = seconds - (minutes * 60)
        If hours < 0 Then
            hours = 0
        End If

        If minutes < 0 Then
            minutes = 0
        End If

        If seconds < 0 Then
            seconds = 0
        End If
        If hours > 59 Then
            hours = 59
        End If

        If minutes > 59 Then
            minutes = 59
        End If

        If seconds > 59 Then
            seconds = 59
        End If
    End Sub

    ''' <summary>
    ''' These delegates carry calls across to the thread that owns a control.
    ''' </summary>
    Delegate Sub UpdateFilesNumber()
    Delegate Sub DoFileTrans(ByVal client As Xceed.Ftp.FtpClient, ByVal key As Integer, ByVal e As Xceed.Ftp.FileTransferStatusEventArgs)

    Delegate Sub SetLabelTextDelegate(ByVal LabelObject As System.Windows.Forms.Label, ByVal Value As String)

    ''' <summary>
    ''' Called off the UI thread, this re-invokes itself through Control.Invoke, which blocks until
    ''' the label's thread has run the second pass that sets the text.
    ''' </summary>
    Public Sub SetLabelText(ByVal LabelObject As System.Windows.Forms.Label, ByVal Value As String)
        If LabelObject.InvokeRequired Then
            Dim d As New SetLabelTextDelegate(AddressOf SetLabelText)
            LabelObject.Invoke(d, New Object() {LabelObject, Value})
        Else
            LabelObject.Text = Value
        End If
    End Sub

    Delegate Sub SetProgressBarValueDelegate(ByVal progressBarObject As System.Windows.Forms.ProgressBar, ByVal value As Integer)

    ''' <summary>
    ''' The value must lie within the bar's Minimum..Maximum, or ProgressBar.Value throws; the
    ''' callers here clamp to 0..100 first.
    ''' </summary>
    Public Sub SetProgressBarValue(ByVal progressBarObject As System.Windows.Forms.ProgressBar, ByVal value As Integer)
        If progressBarObject.InvokeRequired Then
            Dim d As New SetProgressBarValueDelegate(AddressOf SetProgressBarValue)
            progressBarObject.Invoke(d, New Object() {progressBarObject, value})
        Else
            progressBarObject.Value = value
        End If
    End Sub

    Delegate Sub RefreshProgressBarValueDelegate(ByVal progressBarObject As System.Windows.Forms.ProgressBar)

    Public Sub RefreshProgressBarValue(ByVal progressBarObject As System.Windows.Forms.ProgressBar)
        If progressBarObject.InvokeRequired Then
            Dim d As New RefreshProgressBarValueDelegate(AddressOf RefreshProgressBarValue)
            progressBarObject.Invoke(d, New Object() {progressBarObject})
        Else
            progressBarObject.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Status events report the cumulative bytes for each file; this turns them into the increase
    ''' since that file's last event. For example, events of 4096 and then 10240 give 4096 and then
    ''' 6144. The first event for a name returns its full value.
    ''' </summary>
    Private Function getStatusDifference(ByVal fileName As String, ByVal newValue As Long) As Long
        Dim result As Long

        If statuses.ContainsKey(fileName) Then
            result = newValue - statuses(fileName)
        Else
            result = newValue
        End If

        statuses(fileName) = newValue

        Return result
    End Function

    ''' <summary>
    ''' Parallel connections can finish files at once, so the counter is changed under the mutex;
    ''' the label update then runs synchronously on the progress window's thread. Nothing happens
    ''' when execServer is True.
    ''' </summary>
    Public Sub FileTransfered()
        If execServer = False Then
            _nbTransferedLock.WaitOne()
            m_nbTransfered += 1
            _nbTransferedLock.ReleaseMutex()
            m_frmProgress.lblAllFiles.Invoke(New UpdateFilesNumber(AddressOf m_frmProgress.UpdateFilesNumbers))
        End If
    End Sub
    ''' <summary>
    ''' Adds up the latest bytes-per-second figure of each FtpClient, giving the combined speed of
    ''' the parallel connections.
    ''' </summary>
    Private Function GetTransferSpeed() As Long
        Dim result As Long = 0

        For Each value As Long In _speeds.Values
            result += value
        Next

        Return result
    End Function
    ''' <summary>
    ''' Appends the sample and returns the mean of all samples since ClearTransferData. For example,
    ''' 100, 200 and 300 give 200. The count is never zero here because the sample is added first.
    ''' </summary>
    Private Function GetAverageSpeed(ByVal current As Long) As Long
        Dim result As Long = 0

        _avgSpeed.Add(current)
        For Each value As Long In _avgSpeed
            result += value
        Next

        result = result / _avgSpeed.Count

        Return result
    End Function

    ''' <summary>
    ''' Resets state between batches. If statuses were left over, getStatusDifference would subtract
    ''' the previous batch's counts. Setting m_lastUpdate to 0 lets the first status event refresh
    ''' the time labels at once.
    ''' </summary>
    Private Sub ClearTransferData()
        m_frmFileAlreadyExists.applyToAll = False
        m_frmFileAlreadyExists.rename = False
        m_frmFileAlreadyExists.canceled = False
        m_frmFileAlreadyExists.skip = False
        m_frmFileAlreadyExists.overwrite = False
        renames.Clear()
        statuses.Clear()
        _speeds.Clear()
        _avgSpeed.Clear()

        m_lastUpdate = 0
        m_frmLog.clear()

        m_nbTransfered = 0
        m_nbTotalFiles = 0
        m_totalTransfered = 0
        m_totalSize = 0
    End Sub

    ''' <summary>
    ''' Sets the totals the progress window reads from the files in colFilestoTransfer.
    ''' </summary>
    Private Sub CountTransferTotals()
        ' Only DET_FILE entries count; directories add neither size nor file count.
        For Each de As DirEntry In colFilestoTransfer
            If de.dType = DirEntryType.DET_FILE Then
                m_totalSize += de.lSize
                m_nbTotalFiles += 1
            End If
        Next
        m_frmProgress.lblAllFiles.Invoke(New UpdateFilesNumber(AddressOf m_frmProgress.UpdateFilesNumbers))
    End Sub

    ''' <summary>
    ''' Runs the queued transfer in the progress window. Modal: the window runs StartUpload or
    ''' StartDownload and this returns once it is hidden.
    ''' </summary>
    Private Sub ShowTransferProgress(ByVal action As FormProgress.Actions)
        m_frmProgress.action = action
        m_frmProgress.chkCloseWhenDone.Visible = True
        ' The Finally block clears FtpOperationInProgress even if setting TransferInProgress
        ' throws.
        FtpOperationInProgress = True
        Try
            TransferInProgress = True
        Finally
            FtpOperationInProgress = False
        End Try
    End Sub

    ''' <summary>
    ''' Several connections can call this; the shared byte total is updated under the mutex, and
    ''' BeginInvoke queues the UI work without making the caller wait.
    ''' </summary>
    Public Sub FileTransfer(ByVal client As Xceed.Ftp.FtpClient, ByVal key As Integer, ByVal e As Xceed.Ftp.FileTransferStatusEventArgs)

        _totalTransferedLock.WaitOne()
        m_totalTransfered += getStatusDifference(e.RemoteFilename, e.BytesTransferred)
        _totalTransferedLock.ReleaseMutex()
        Me.BeginInvoke(New DoFileTrans(AddressOf FileTransferStatus), client, key, e)
    End Sub
    Private Sub FileTransferStatus(ByVal client As Xceed.Ftp.FtpClient, ByVal key As Integer, ByVal e As Xceed.Ftp.FileTransferStatusEventArgs)
        Dim bytesTotal As Long = 0
        Dim percent As Short = 0
        ' Slashes become backslashes so the name can be compared with DirEntry.filename in
        ' colFilestoTransfer.
        Dim name As String = Replace(e.RemoteFilename, "/", "\")
        Dim elem As Globals.DirEntry
        _speeds(client) = e.BytesPerSecond


        ''''''''''''''''''''''''''''''''''''''''''
        ' For listings, BytesTotal always equal 0 ',
        'and we compute the percent ourself       ',
        ''''''''''''''''''''''''''''''''''''''''''

        If e.BytesTotal = 0 And e.BytesTransferred > 0 Then
            ' When no total is reported, the size comes from the queued entry. For example, 512 of
            ' 2048 bytes gives 25%. If no entry matches, bytesTotal stays 0 and the bar shows
            ' full.
            For Each elem In colFilestoTransfer
                If elem.filename = name Then
                    bytesTotal = elem.lSize
                    Exit For
                End If
            Next
            If bytesTotal > 0 Then
                percent = CShort((e.BytesTransferred / bytesTotal) * 100)
            End If
        Else
            bytesTotal = e.BytesTotal
            percent = CShort(e.BytesPercent)
        End If

        ' The percentage is clamped here because it feeds ProgressBar.Value, which rejects values
        ' outside its range.
        If percent > 100 Then
            percent = 100
        ElseIf percent < 0 Then
            percent = 0
        End If

        If bytesTotal = 0 Then
            m_frmProgress.updateProgressBar(100, name)
        Else
            m_frmProgress.updateProgressBar(percent, name)
        End If

        ' The overall percentage defaults to 100 when the queued size is 0. For example, 3 MB of
        ' 12 MB gives 25.
        Dim globalpercent As Integer = 100
        If m_totalSize > 0 Then
            globalpercent = CInt((m_totalTransfered / m_totalSize) * 100)
            If globalpercent > 100 Then
                globalpercent = 100
            End If
        End If

        m_frmProgress.lblAllBytes.Text = CStr((m_totalTransfered \ 1024)) & " / " & CStr((m_totalSize \ 1024)) _
                                         & " " & resMAN.GetString("KB") & " (" & CStr(globalpercent) & "%)"
        SetProgressBarValue(m_frmProgress.pbAll, globalpercent)


        ' Per-file labels follow only the main connection, while the overall figures above update
        ' for every connection.
        If key = multiXceed.GetMainConnection Then
            SetLabelText(m_frmProgress.lblFilename, name)
            SetLabelText(m_frmProgress.lblCurrentBytes, (CStr((e.BytesTransferred \ 1024)) & " / " & CStr((bytesTotal \ 1024)) & " " & resMAN.GetString("KB") & " (" & CStr(percent) & "%)"))
            SetProgressBarValue(m_frmProgress.pbCurrent, percent)

            ' GetTickCount is in milliseconds, so the speed and time labels refresh at most about
            ' once per second.
            If GetTickCount - m_lastUpdate > 1000 Then
                Dim timeSecAll As Long
                Dim timeHoursAll As Long
                Dim timeMinutesAll As Int16
                'Speed
                Dim allSpeed As Long = GetTransferSpeed()
                If e.BytesPerSecond > 0 Then
                    Dim timeSec As Long
                    Dim timeHours As Long
                    Dim timeMinutes As Int16
                    ' Remaining bytes divided by the current rate. For example, 1,000,000 bytes
                    ' left at 50,000 B/s gives 20 s, shown as 0 h 0 m 20 s.
                    timeSec = ((bytesTotal - e.BytesTransferred) / e.BytesPerSecond)
                    distributeSeconds(timeHours, timeMinutes, timeSec)
                    SetLabelText(m_frmProgress.lblCurrentTime, CStr(timeHours) & " " & resMAN.GetString("Hours") & " " & _
                                 CStr(timeMinutes) & " " & resMAN.GetString("Minutes") & " " & _
                                 CStr(timeSec) & " " & resMAN.GetString("Seconds"))
                End If
                If allSpeed > 0 Then
                    ' The overall time estimate uses the combined speed of all connections.
                    timeSecAll = (m_totalSize - m_totalTransfered) / allSpeed
                    distributeSeconds(timeHoursAll, timeMinutesAll, timeSecAll)
                    SetLabelText(m_frmProgress.lblAllTime, CStr(timeHoursAll) & " " & resMAN.GetString("Hours") & " " & _
                                 CStr(timeMinutesAll) & " " & resMAN.GetString("Minutes") & " " & _
                                 CStr(timeSecAll) & " " & resMAN.GetString("Seconds"))
                End If
                SetLabelText(m_frmProgress.lblCurrentSpeed, CStr(CInt(allSpeed / 1024)) & " " & resMAN.GetString("KBS"))
                ' Each throttled refresh adds one sample, so every sample counts equally in the
                ' average, however far apart they are.
                SetLabelText(m_frmProgress.lblAvgSpeed, CStr(CInt(GetAverageSpeed(allSpeed) / 1024)) & " " & resMAN.GetString("KBS"))
                m_lastUpdate = GetTickCount()
            End If
        End If


    End Sub


End Class
