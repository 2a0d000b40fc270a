' Keeps a pool of numbered FtpClient slots in _clients, with per-slot connected flags, and moves
' files through them. Connect opens a slot, logs in, enters _currentFolder and calls Release on
' the slot. The wrappers run TransferFile on the thread pool, and TransferFile calls Release on
' its slot when it is done. On a timeout, TransferFile reconnects and retries on another slot.
' _connectionMutex serializes changes to the slot count and closing. _timeoutMutex serializes
' CheckConnection. Both _connected and _abort stop the long loops.
Imports Xceed.Ftp



Partial Public Class MultiXceedFtp


#Region "Connect"
    Public Async Function CheckConnection(ByVal nb As Integer) As Task
        _timeoutMutex.WaitOne()
        ' WaitOne(0) does not wait, so a slot whose semaphore is taken, such as one mid-transfer,
        ' is left alone rather than reconnected.
        If _connected AndAlso semaphores(nb).WaitOne(0) Then
            connected(nb) = False
            Try
                _clients(nb).Disconnect()
            Catch
            End Try
            ' Slot 0 is handed to the parameterless CheckConnection overload instead of being
            ' reconnected here.
            If nb = 0 Then
                CheckConnection()
            Else
                Await Connect(nb)
            End If
        End If
        _timeoutMutex.Release()
    End Function

    Public Async Function Connect(ByVal nb As Integer) As Task(Of Boolean)
        If Not _connected Then
            Return False
        End If
        ' The delay only separates failed attempts, because a successful connect exits before
        ' reaching it. After the last failure the parameterless CheckConnection runs.
        For attempt As Integer = 1 To MAX_RECONNECTS
            Try
                _clients(nb).Connect(_connection.hostName, _connection.port)
                Exit For
            Catch ex As Exception
                If attempt = MAX_RECONNECTS Then
                    CheckConnection()
                    Return False
                End If
            End Try
            Await Task.Delay(RECONNECT_DELAY)
        Next
        Try
            ' An empty username means an anonymous Login with no arguments.
            If _connection.username <> "" Then
                _clients(nb).Login(_connection.username, _connection.password)
            Else
                _clients(nb).Login()
            End If
        Catch ex As Exception
            Try : _clients(nb).Disconnect() : Catch : End Try
            CheckConnection()
            Return False
        End Try
        ' A new slot must sit in the same folder as the others. If it can't change to it, it is
        ' disconnected and reported as failed.
        If _currentFolder <> "/" Then
            Try
                _clients(nb).ChangeCurrentFolder(_currentFolder)
            Catch ex As Exception
                Try : _clients(nb).Disconnect() : Catch : End Try
                CheckConnection()
                Return False
            End Try
        End If
        ' The flag is set only after connecting, logging in and changing folder have all
        ' succeeded.
        connected(nb) = True
        Release(nb)
        Return True
    End Function
#End Region


#Region "Close"

    Public Sub Close(nb As Integer)
        Try
            ' Running transfers are aborted before taking the mutex, so Disconnect is not called
            ' on a busy client.
            Abort()
            _connectionMutex.WaitOne()
            For i As Integer = 0 To _connection.maxConnections - 1
                If connected(i) Then
                    Try
                        _clients(i).Disconnect()
                    Catch ex As Exception
                    End Try
                End If
            Next
            _connectionMutex.Release()
        Catch ex As Exception
        End Try
    End Sub
#End Region


#Region "adjustConnectionNumber"
    Public Async Function AdjustConnectionNumber() As Task

        If _connected Then ' Only adjust connection if something is loaded
            _connectionMutex.WaitOne()
            Dim i As Integer
            i = 0
            ' A failed Connect ends the whole adjustment with the mutex released. No other slots
            ' are tried.
            While _connected AndAlso Not _abort AndAlso i < GetConnectionCount()
                If Not connected(i) Then
                    If Await Connect(i) Then
                        ' After a successful connect the scan restarts. With the increment below
                        ' it resumes at slot 1, not slot 0.
                        i = 0
                    Else
                        _connectionMutex.Release()
                        Return
                    End If
                End If
                i += 1
            End While
            ' Slots 9 down to the configured count are closed. With nbTransferString "3", slots 9
            ' to 3 are checked. After each disconnect the scan restarts at 8.
            i = 9
            While i >= CInt(g_ftpConfig.nbTransferString) ' Slots from the allowed number of transfers up are closed
                If _connected AndAlso Not _abort Then
                    If connected(i) Then
                        Disconnect(i)
                        i = 9
                    End If
                Else
                    _connectionMutex.Release()
                    Return
                End If

                i -= 1
            End While
            _connectionMutex.Release()
        End If
    End Function
#End Region

    ''' <summary>
    ''' Opens slots 1 to n - 1 and closes the others, n being the configured number of transfers
    ''' (1 to 10); slot 0 is left as it is. The first failed connect ends the pass.
    ''' </summary>
    Public Async Function LaunchChangeNbQueue() As Task
        ' The value is clamped to between 1 and 10, so "0" gives 1 and "12" gives 10.
        Dim n As Integer = Math.Min(Math.Max(CInt(g_ftpConfig.nbTransferString), 1), 10)
        _connectionMutex.WaitOne()
        Try
            For i As Integer = 1 To 9
                If Not _connected Then Exit For
                If i < n Then
                    ' During a transfer a dropped slot may still be held by its caller, whose own
                    ' Release would follow Connect's: it waits for a pass after the transfer.
                    If Not connected(i) AndAlso Not _frmMain.TransferInProgress AndAlso Not (Await Connect(i)) Then Exit For
                ElseIf connected(i) Then
                    Disconnect(i)
                End If
            Next
        Finally
            ' The Finally releases the mutex even when Connect throws or the loop exits early.
            _connectionMutex.Release()
        End Try
    End Function

#Region "Transfer"
    Public Async Function TransferFile(ByVal source As String, ByVal dest As String, ByVal filename As Object, Optional ByVal nb As Integer = 0, Optional upload As Boolean = True, Optional count As Integer = 0) As Task(Of Boolean)
        ' An aborted queue still releases the slot it was handed, so callers waiting on it are not
        ' stuck.
        If _abort Then
            Release(nb)
            Return False
        End If
        Dim lastFtpException As FtpException = Nothing
        Try
            If upload Then
                _clients(nb).SendFile(source, dest, False) 'This call blocks until the transfer is done
            Else
                ' ReceiveFile takes the two paths in the opposite order from SendFile.
                _clients(nb).ReceiveFile(dest, source) 'This call blocks until the transfer is done
            End If
            _frmMain.FileTransfered()
            Release(nb)
            Return True
        Catch abortException As FtpAbortException

        Catch ex As FtpException
            lastFtpException = ex
        Catch ex As Exception
            _frmMain.m_frmLog.PushDirEntry(filename, ex.Message)

        End Try
        Dim reconnect As Boolean = False
        If lastFtpException IsNot Nothing Then
            ' Only a timeout wrapped inside an FtpException leads to a reconnect. Any other
            ' FtpException is just logged.
            If lastFtpException.InnerException IsNot Nothing AndAlso TypeOf lastFtpException.InnerException Is FtpTimeoutException Then
                connected(nb) = False
                Try
                    _clients(nb).Abort()
                Catch
                End Try
                Try
                    _clients(nb).Disconnect()
                Catch
                End Try
                If Await Connect(nb) Then
                    ' When Connect succeeds it has already released the slot, so the Release at
                    ' the end is skipped.
                    reconnect = True
                End If
                ' count caps the retry: the first call passes count 0, so a second timeout is not
                ' retried.
                If _connected AndAlso count < MAX_RETRIES Then
                    ' The retry can run on a different slot, so its representation type is set
                    ' from the source name before the call.
                    nb = GetAvailableXceed()
                    _clients(nb).RepresentationType = Globals.GetRepresentationType(source)
                    Return Await TransferFile(source, dest, filename, nb, upload, count + 1)
                End If
            End If
            If lastFtpException.InnerException IsNot Nothing Then
                ' An IOException two levels down aborts every slot's transfer, not just this one.
                If TypeOf lastFtpException.InnerException.InnerException Is IO.IOException Then
                    Abort()
                End If
                _frmMain.m_frmLog.PushDirEntry(filename, lastFtpException.InnerException.Message)
            Else
                _frmMain.m_frmLog.PushDirEntry(filename, lastFtpException.Message)


            End If
        End If
        ' A failed reconnect leaves reconnect False, so the slot is released here.
        If Not reconnect Then Release(nb)

        Return False
    End Function

    Public Function TransferFile(ByVal source As String, ByVal dest As String, ByVal md5 As String, ByVal filename As String, Optional ByVal nb As Integer = 0) As Task(Of Boolean)
        ' SendFile and ReceiveFile block until the transfer is done, so the transfer runs on the
        ' thread pool. It is a download, with upload False and the retry count starting at 0.
        Return Task.Run(Async Function()
                            Return Await TransferFile(source, dest, filename, nb, False, 0)
                        End Function)
    End Function

    Public Function UploadFile(ByVal source As String, ByVal dest As String, ByVal md5 As String, ByVal filename As String, Optional ByVal nb As Integer = 0) As Task(Of Boolean)
        ' The same thread-pool wrapper is used for uploads.
        Return Task.Run(Async Function()
                            Return Await TransferFile(source, dest, filename, nb, True, 0)
                        End Function)
    End Function

    Public Sub Abort(Optional nb As Integer = -1)
        Dim x As FtpClient
        ' An nb of -1 aborts every slot up to maxConnections. Any other value aborts only that
        ' slot. Either way, clients that are not transferring are skipped.
        If nb = -1 Then
            For i As Integer = 0 To _connection.maxConnections - 1
                x = _clients(i)
                If x.TransferState <> TransferState.NotTransferring Then
                    x.Abort()
                End If
            Next
        Else
            x = _clients(nb)
            If x.TransferState <> TransferState.NotTransferring Then
                x.Abort()
            End If
        End If


    End Sub
#End Region
End Class
