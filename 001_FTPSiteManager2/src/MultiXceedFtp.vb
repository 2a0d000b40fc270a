' Runs FTP work over ten client connections to one server so that transfers can proceed in
' parallel while slot 0 handles browsing, renaming and deleting. Each slot has a one-count
' semaphore: it is signalled only while the slot is logged in and idle, so taking it reserves the
' client and `Release` gives it back. `Connect` logs in slot 0, `SetConnectionAmount` brings up
' more slots, and the upload and download loops hand files to whichever slot frees first. Client
' events feed back into the shared `connected` flags, and a lost connection leads to `Dropped`,
' which tears the whole session down and tells the form.
Imports System.Collections.Generic
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Xceed
Imports Xceed.Ftp

Public Class MultiXceedFtp

    Const MAX_RETRIES As Integer = 1
    Const MAX_RECONNECTS As Integer = 3
    Const RECONNECT_DELAY As Integer = 1500
    Const TIMEOUT As Integer = 15

    Private ReadOnly _frmMain As FormMain
    ''' <summary>
    ''' Bounds of 9 give indices 0 to 9, so ten slots; _clientSlots maps each client back to its
    ''' index because all ten share the same event handlers.
    ''' </summary>
    Private ReadOnly _clients(9) As AsyncFtpClient
    Private ReadOnly _clientSlots As New Dictionary(Of AsyncFtpClient, Integer)
    ''' <summary>
    ''' True while a slot holds a logged-in session; `Release` only signals a slot's semaphore when
    ''' this is set, so a dead slot can never be handed out.
    ''' </summary>
    Private ReadOnly connected(9) As Boolean
    Private semaphores(9) As Semaphore
    ''' <summary>
    ''' Session-wide flag, separate from the per-slot flags; it ends the wait loop in
    ''' `GetAvailableXceed` and stops `Disconnected` from starting a second teardown.
    ''' </summary>
    Private _connected As Boolean = False
    Private _connection As FtpConnection
    Private _abort As Boolean = False
    ''' <summary>
    ''' Set when the connection was lost rather than closed by the user, so errors from operations
    ''' cut off by the loss are not shown.
    ''' </summary>
    Private _dropped As Boolean = False
    Private _currentFolder As String = "/"
    Private ReadOnly _connectionMutex As New Semaphore(1, 1)
    Private ReadOnly _timeoutMutex As New Semaphore(1, 1)

    Public Sub New(ByRef frmMain As FormMain)

        Licenser.LicenseKey = "<XCEED_FTP_LICENSE_KEY>"

        _frmMain = frmMain
        ' Creates a nested log folder under the user's application data folder, one level at a
        ' time, so each client can write its own trace file there.
        Dim logPath As String = System.Environment.GetFolderPath(
            Environment.SpecialFolder.ApplicationData)
        logPath = logPath & "\DALSATIX\"
        If Not Directory.Exists(logPath) Then Directory.CreateDirectory(logPath)
        logPath = logPath & "FTPSiteManager2\"
        If Not Directory.Exists(logPath) Then Directory.CreateDirectory(logPath)

        For i As Integer = 0 To 9
            _clients(i) = New AsyncFtpClient
            _clientSlots.Add(_clients(i), i)
            ' Every slot starts unavailable (count 0, max 1) and becomes usable only after a login
            ' releases it.
            semaphores(i) = New Semaphore(0, 1)
            connected(i) = False
            Try
                ' One trace log per slot, FtpLog1.log to FtpLog10.log; if the file cannot be
                ' opened the client simply runs without tracing.
                _clients(i).TraceWriter =
                    New System.IO.StreamWriter(logPath & "FtpLog" & (i + 1) & ".log") With {.AutoFlush = True}
            Catch
                'DO NOTHING
            End Try
            _clients(i).Timeout = TIMEOUT
            _clients(i).KeepAliveInterval = 0
            AddHandler _clients(i).FileTransferStatus, AddressOf Me.FileTransferStatus
            AddHandler _clients(i).Disconnected, AddressOf Me.Disconnected
            AddHandler _clients(i).ReplyReceived, AddressOf Me.ReplyReceived
        Next

    End Sub

    Private Sub ReplyReceived(sender As Object, e As ReplyReceivedEventArgs)

        Dim xceed As AsyncFtpClient = DirectCast(sender, AsyncFtpClient)
        Dim key As Integer = _clientSlots(xceed)

        ' FTP reply 421 means the server is closing the control connection; the check runs on a
        ' pool thread so the client's event is not blocked.
        If e.Reply.ReplyCode = 421 Then
            Task.Run(Sub() TimedOut(key))
        End If

    End Sub

    Private Async Sub TimedOut(key As Integer)

        Await CheckConnection(key)

    End Sub

    Private Sub FileTransferStatus(ByVal sender As System.Object,
                                   ByVal e As Xceed.Ftp.FileTransferStatusEventArgs)

        Dim key As Integer = _clientSlots(DirectCast(sender, AsyncFtpClient))
        ' Passes the slot index along so the form can tell the parallel transfers apart.
        _frmMain.FileTransfer(DirectCast(sender, AsyncFtpClient), key, e)

    End Sub

    Private Sub Disconnected(ByVal sender As System.Object,
                             ByVal e As System.EventArgs)

        Dim xceed As AsyncFtpClient = DirectCast(sender, AsyncFtpClient)
        Dim key As Integer = _clientSlots(xceed)


        ' `WaitOne(0)` takes the idle count without blocking if the slot was free, so
        ' `GetAvailableXceed` cannot pick the dead client; clearing the flag then makes later
        ' `Release` calls on it do nothing.
        If connected(key) Then
            semaphores(key).WaitOne(0)
            connected(key) = False
            If _connected Then CheckConnection()
        End If

    End Sub

    Public Property Aborted() As Boolean
        Get
            Return _abort
        End Get
        Set(ByVal Value As Boolean)
            _abort = Value
        End Set
    End Property

    Private Sub Release(key As Integer)

        ' Guarding on the flag keeps a disconnected slot's semaphore at 0 and also avoids
        ' releasing past its maximum of 1.
        If connected(key) Then semaphores(key).Release()

    End Sub

    Public Async Function SetConnectionAmount(count As Integer) As Task

        ' Slots are connected one after another, not in parallel.
        For i As Integer = 0 To count - 1
            Await Connect(i).ConfigureAwait(False)
        Next

    End Function

    Private Function GetConnectionCount() As Integer

        GetConnectionCount = 0
        ' Counts every connected slot.
        For i As Integer = 0 To 9
            If connected(i) Then GetConnectionCount += 1
        Next

    End Function

    Public Function GetCurrentFolder() As String

        Return _currentFolder

    End Function

    Public Function SetCurrentFolder(
        ByVal folder As String) As Boolean

        ' Changes are made on slot 0 only; the other slots are brought to the same folder by
        ' `ChangeToCurrentFolder` before a transfer.
        If _connected Then
            semaphores(0).WaitOne()
            Try
                _clients(0).ChangeCurrentFolder(folder)
                ' Absolute paths replace the stored folder, while relative ones are appended:
                ' current "/pub" with "docs" gives "/pub/docs", and current "/" with "docs" gives
                ' "/docs" with no doubled slash.
                If folder(0) = "/" Then
                    _currentFolder = folder
                Else
                    If _currentFolder <> "/" Then _currentFolder += "/"
                    _currentFolder += folder
                End If
                Return True
            Catch x As Exception
                MsgBox(ResMan.GetString("ChrDirFailed"), MsgBoxStyle.Exclamation, "")
            Finally
                Release(0)
            End Try
        End If

        Return False

    End Function

    Public Function ChangeToParentFolder() As Boolean

        If _connected Then

            ' At the root the call returns False without contacting the server.
            If _currentFolder = "/" Then Return False

            semaphores(0).WaitOne()
            Try
                _clients(0).ChangeToParentFolder()
                ' Removes the last segment: "/pub/docs" becomes "/pub", and "/pub" becomes "",
                ' which the next line turns back into "/".
                _currentFolder = _currentFolder.Remove(_currentFolder.LastIndexOf("/",
                    StringComparison.Ordinal))
                If _currentFolder = "" Then _currentFolder = "/"
                Return True
            Catch x As Exception
                MsgBox(ResMan.GetString("ChrDirFailed"), MsgBoxStyle.Exclamation, "")
            Finally
                Release(0)
            End Try

        End If

        Return False

    End Function

    Public ReadOnly Property IsBusy() As Boolean
        Get
            ' True if any of the ten clients, connected or not, is running an operation.
            Return _clients.Any(Function(x) x.Busy)
        End Get
    End Property

    Public ReadOnly Property GetMainConnection() As Integer
        Get
            Dim key As Integer = 0
            ' Returns the first connected slot that is busy, or 0 when none is.
            For key = 0 To 9
                If connected(key) Then
                    If _clients(key).Busy Then Return key
                End If
            Next
            Return 0
        End Get
    End Property

    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return _connected
        End Get
    End Property

    Public ReadOnly Property ServerAddress() As String
        Get
            ' Nothing until slot 0 has a server address, so callers get Nothing before the first
            ' connection.
            If _clients(0).ServerAddress Is Nothing Then Return Nothing
            Return _clients(0).ServerAddress.Address.ToString
        End Get
    End Property

    Private Sub ChangeToCurrentFolder()

        ' Slot 0 already sits in `_currentFolder`; the others must match it because transfers use
        ' bare file names relative to each client's folder.
        For i As Integer = 1 To 9
            If connected(i) Then
                semaphores(i).WaitOne()
                Try
                    _clients(i).ChangeCurrentFolder(_currentFolder)
                Catch x As Exception
                    ' The first failure aborts all work and reports it; the remaining slots are
                    ' not changed.
                    Abort()
                    _frmMain.Exception(x)
                    Exit For
                Finally
                    Release(i)
                End Try
            End If
        Next

    End Sub

    Private Sub SendFile(ByVal localFileName As String,
                         ByVal remoteFileName As String,
                         ByVal entry As DirEntry)

        ' Blocks until a slot is free and keeps it reserved for the background transfer started
        ' below.
        Dim key As Integer = GetAvailableXceed()
        _clients(key).RepresentationType = GetRepresentationType(localFileName)

        Task.Factory.StartNew(
            Function() TransferFile(
                localFileName, remoteFileName, entry, key, True, 0),
                System.Threading.CancellationToken.None,
                TaskCreationOptions.AttachedToParent,
                TaskScheduler.Default)

    End Sub

    Public Sub ReceiveFile(ByVal remoteFileName As String,
                           ByVal localFileName As String,
                           ByVal entry As DirEntry)

        ' Same flow as `SendFile`, with the direction flag set to False.
        Dim key As Integer = GetAvailableXceed()
        _clients(key).RepresentationType = GetRepresentationType(remoteFileName)

        Task.Factory.StartNew(
            Function() TransferFile(
                localFileName, remoteFileName, entry, key, False, 0),
                System.Threading.CancellationToken.None,
                TaskCreationOptions.AttachedToParent,
                TaskScheduler.Default)

    End Sub

    Public Function RenameFile(
        ByVal fileName As String,
        ByVal newFileName As String) As Boolean

        semaphores(0).WaitOne()
        Try
            _clients(0).RenameFile(fileName, newFileName)
            Return True
        Catch x As Exception
            ' Once the connection is known to be lost, the failure is not shown, because `Dropped`
            ' has already told the form.
            If _dropped = False Then _frmMain.Exception(x)
            Return False
        Finally
            Release(0)
        End Try

    End Function

    Public Sub ListFolderContents(
        ByVal folderMask As String)

        semaphores(0).WaitOne()
        Try
            ' Slot 0 is held for both the listing and the hand-off to the form.
            _frmMain.SetRemoteFiles(_clients(0).GetFolderContents(folderMask))
        Catch x As Exception
            If _dropped = False Then _frmMain.Exception(x)
        Finally
            Release(0)
        End Try

    End Sub

    Public Function GetFolderContents(
        ByVal folderMask As String) As FtpItemInfoList

        semaphores(0).WaitOne()
        Try
            Return _clients(0).GetFolderContents(folderMask)
        Catch
            ' Any failure gives Nothing instead of an exception, so callers must check for it.
            Return Nothing
        Finally
            Release(0)
        End Try

    End Function

    Public Sub Abort()

        ' The flag is read by the delete, upload and download loops, which stop at their next
        ' item.
        _abort = True

        For Each xceed As AsyncFtpClient In _clients
            If xceed.Busy Then
                Try
                    ' Errors from aborting one client are swallowed so the remaining busy clients
                    ' still get aborted.
                    xceed.Abort()
                Catch x As Exception
                    printException(x)
                End Try
            End If
        Next

    End Sub

    Public Function CreateFolder(
        ByVal newFolder As String) As Boolean
        Dim key As Integer = 0

        ' During a transfer slot 0 may be busy, so any free slot is used instead; otherwise the
        ' call waits for slot 0 itself.
        If _frmMain.TransferInProgress Then
            key = GetAvailableXceed()
        Else
            semaphores(0).WaitOne()
        End If

        Try
            _clients(key).CreateFolder(newFolder)
            Return True
        Catch x As Exception
            ' A failed folder creation during a transfer stops the whole transfer.
            If _frmMain.TransferInProgress Then Abort()
            If _dropped = False Then _frmMain.Exception(x)
            Return False
        Finally
            Release(key)
        End Try

    End Function

    Private Sub Delete(
        ByVal fileName As String,
        ByVal folder As Boolean)

        _frmMain.SetLabelText(_frmMain.m_frmDeleteProgress.lblFile,
            ResMan.GetString("Deleting") & " " & fileName & "...")
        ' Slot 0 is taken once and held across every retry and prompt, until the `Release` after
        ' the loop.
        semaphores(0).WaitOne()

        Dim deleted As Boolean = False

        While Not deleted
            Try
                If folder Then
                    _clients(0).DeleteFolder(fileName)
                Else
                    _clients(0).DeleteFile(fileName)
                End If
                deleted = True
            Catch x As Exception
                If _abort Then
                    deleted = True
                Else
                    ' The choice comes from the UI thread. Abort ends the whole run, Retry tries
                    ' the same item again, and any other value skips it. Slot 0 stays held across
                    ' all retries and prompts.
                    Dim action As Integer _
                        = CInt(_frmMain.Invoke(Function() _frmMain.DeleteFailure(fileName)))
                    Select Case action
                        Case MsgBoxResult.Abort
                            _abort = True
                            deleted = True
                        Case MsgBoxResult.Retry
                        Case Else
                            deleted = True
                    End Select
                End If
            End Try
        End While

        Release(0)

    End Sub

    Private Sub CheckConnection()

        Dim conCount As Integer = 0
        ' Stops at the first connected slot, since only whether any slot is left matters.
        For i As Integer = 0 To 9
            If connected(i) Then
                conCount += 1
                Exit For
            End If
        Next

        If conCount > 0 Then
            ' While a transfer runs, losing some slots is tolerated and the rest carry on; with no
            ' slot left the session is dropped in all cases.
            If Not _frmMain.TransferInProgress Then Dropped()
        Else
            Dropped()
        End If

    End Sub

    Public Sub Dropped()

        ' Acts only if the session is still marked connected and slot 0, which serves browsing, is
        ' gone.
        If _connected AndAlso (Not connected(0)) Then

            ' Set before `Disconnect` so errors from operations it interrupts are not reported.
            _dropped = True
            Disconnect()
            ' Called from pool threads and client events, so the form update is marshalled to the
            ' UI thread when needed.
            If _frmMain.InvokeRequired Then
                _frmMain.Invoke(Sub() _frmMain.Disconnected())
            Else
                _frmMain.Disconnected()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Logs in slot 0 only. The key tells the outcome: 0 with an empty message on success, 1 when
    ''' the server could not be reached, and 2 when login failed, using the inner exception's
    ''' message if there is one.
    ''' </summary>
    Public Function Connect() As KeyValuePair(Of Integer, String)

        Try
            _clients(0).Connect(_connection.hostName, _connection.port)
        Catch x As Exception
            Return New KeyValuePair(Of Integer, String)(1, x.Message)
        End Try

        Try
            If _connection.username <> "" Then
                _clients(0).Login(_connection.username, _connection.password)
            Else
                ' An empty user name uses the client's login without credentials.
                _clients(0).Login()
            End If
        Catch x As Exception
            _clients(0).Disconnect()
            If x.InnerException IsNot Nothing Then x = x.InnerException
            Return New KeyValuePair(Of Integer, String)(2, x.Message)
        End Try

        ' The slot is marked connected before it is released, since `Release` does nothing for an
        ' unconnected slot.
        connected(0) = True
        Release(0)
        _abort = False
        _currentFolder = "/"
        _connected = True
        _dropped = False

        Return New KeyValuePair(Of Integer, String)(0, "")

    End Function

    Private Sub Disconnect(key As Integer)

        ' Blocks until the slot is idle, so a slot is never closed in the middle of an operation;
        ' the count is kept at 0 afterwards, so the slot stays unavailable.
        semaphores(key).WaitOne()

        connected(key) = False

        Try
            _clients(key).Disconnect()
        Catch
        End Try

    End Sub

    Public Sub Disconnect()

        ' Cleared first so that wait loops end and the `Disconnected` events raised below do not
        ' start another teardown.
        _connected = False

        ' Busy clients are aborted first so that `Disconnect(key)` can take their semaphores
        ' instead of waiting for long transfers.
        Abort()

        For i As Integer = 0 To 9
            If connected(i) Then
                Disconnect(i)
            End If
            ' Also closes clients that still have a socket open though their slot was never marked
            ' connected.
            If _clients(i).Connected Then
                Try
                    _clients(i).Disconnect()
                Catch
                End Try
            End If

        Next

    End Sub

    Public Sub SetConnection(ByVal c As FtpConnection)

        _connection = c

        Dim proxy As HttpProxyClient = Nothing

        ' The HTTP proxy is used only when both the global setting and this connection ask for it.
        If g_ftpConfig.useFirewall AndAlso c.useFirewall Then
            proxy = New HttpProxyClient(
                g_ftpConfig.firewallAddress,
                g_ftpConfig.firewallPort,
                g_ftpConfig.firewallUsername,
                g_ftpConfig.firewallPassword)
        End If

        For Each xceed As AsyncFtpClient In _clients
            xceed.PassiveTransfer = (_connection.passiveMode)
            ' Passive mode is set on every client, but the proxy only on those not connected yet.
            If Not xceed.Connected Then xceed.Proxy = proxy
        Next

    End Sub

    Private Function GetAvailableXceed() As Integer

        Do While _connected
            ' `WaitAny` takes the first signalled semaphore, so the lowest free index wins; the
            ' 5-second timeout lets the loop notice when the session ends.
            Dim key As Integer = WaitHandle.WaitAny(semaphores, 5000)
            If key <> WaitHandle.WaitTimeout Then Return key
        Loop
        ' Returned when disconnected, without reserving slot 0.
        Return 0

    End Function

    Public Sub DeleteFiles(
        ByVal items As Collection,
        ByVal olderThan As String)

        ' Runs on a worker thread, so it takes the form's culture for its localized strings.
        Thread.CurrentThread.CurrentCulture = _frmMain.m_cultureInfo
        Thread.CurrentThread.CurrentUICulture = _frmMain.m_cultureInfo

        Dim entry As DirEntry
        Dim branchEntry As DirEntry
        Dim remoteList As Collection
        _abort = False

        For i As Integer = 1 To items.Count

            If _abort Then Exit Sub
            entry = DirectCast(items.Item(i).Tag, DirEntry)

            If entry.dType = DirEntryType.DET_FILE Then

                ' VB compares a string with Nothing as if it were empty, so both Nothing and ""
                ' turn the date filter off. Dates are compared as strings.
                If olderThan = Nothing Or entry.sDate < olderThan Then
                    Delete(entry.filename, False)
                End If

            ElseIf entry.dType = DirEntryType.DET_DIRECTORY Then

                _frmMain.SetLabelText(_frmMain.m_frmDeleteProgress.lblFile,
                                    Globals.ResMan.GetString("FtpRemoteListing"))

                Try
                    ' If a folder's branch cannot be listed, the whole run stops, not just that
                    ' folder.
                    remoteList = _frmMain.GetRemoteBranch(entry.filename)
                Catch x As Exception
                    Exit For
                End Try

                ' Goes through the branch from its end to its start.
                For j = remoteList.Count To 1 Step -1

                    If _abort Then Exit Sub
                    branchEntry = DirectCast(remoteList.Item(j), DirEntry)

                    If branchEntry.dType = DirEntryType.DET_FILE Then

                        If olderThan = Nothing Or branchEntry.sDate < olderThan Then
                            Delete(entry.filename & "/" & branchEntry.filename, False)
                        End If

                    ElseIf branchEntry.dType = DirEntryType.DET_DIRECTORY Then

                        ' Folders are removed only when no date filter is set, since a filtered
                        ' folder may still hold files that are kept.
                        If olderThan = Nothing Then
                            Delete(entry.filename & "/" & branchEntry.filename, True)
                        End If

                    End If

                Next

                If olderThan = Nothing Then Delete(entry.filename, True)

            End If

        Next

    End Sub

    Public Sub UploadFiles(
        ByVal entries As Collection,
        renames As Dictionary(Of String, String))

        Dim entry As DirEntry
        Dim remoteFilename As String
        _abort = False
        ' Slots 1 to 9 must be in the current remote folder before any file is handed to them.
        ChangeToCurrentFolder()

        For i As Integer = 1 To entries.Count

            If _abort Then Exit Sub
            entry = DirectCast(entries.Item(i), DirEntry)
            If entry.dType = DirEntryType.DET_FILE Then
                remoteFilename = entry.filename
                ' Renames are keyed by the local file name and change only the remote name.
                If renames.ContainsKey(remoteFilename) Then remoteFilename = renames(remoteFilename)
                ' Does not wait for the transfer; the next file blocks in `GetAvailableXceed`
                ' until a slot frees, so at most one transfer runs per connected slot.
                SendFile(entry.fullpath, remoteFilename, entry)
            ElseIf entry.dType = DirEntryType.DET_DIRECTORY Then
                CreateFolder(entry.filename)
            End If

        Next

    End Sub

    Public Sub DownloadFiles(
        ByVal entries As Collection,
        renames As Dictionary(Of String, String),
        ByVal localDir As String)

        Dim entry As DirEntry
        Dim localFilename As String
        _abort = False
        ChangeToCurrentFolder()

        For i As Integer = 1 To entries.Count

            If _abort Then Exit Sub
            entry = DirectCast(entries.Item(i), DirEntry)
            If entry.dType = DirEntryType.DET_FILE Then
                localFilename = entry.filename
                If renames.ContainsKey(localFilename) Then localFilename = renames(localFilename)
                ' `localDir` is joined to the name by plain concatenation, so it must end with a
                ' separator. Names that resolve outside it are skipped: with "C:\dl\" and
                ' "..\x.txt" the full path is "C:\x.txt", which does not start with "C:\dl\".
                If Not IsInsideFolder(localDir, localDir & localFilename) Then Continue For
                ReceiveFile(entry.filename, localDir & localFilename, entry)
            ElseIf entry.dType = DirEntryType.DET_DIRECTORY Then
                If Not IsInsideFolder(localDir, localDir & entry.filename) Then Continue For
                Try
                    ' Folder creation runs at once on this thread; only an access error stops the
                    ' run.
                    My.Computer.FileSystem.CreateDirectory(localDir & entry.filename)
                Catch ex As UnauthorizedAccessException
                    Abort()
                    _frmMain.Exception(ex)
                End Try
            End If

        Next

    End Sub

    Friend Shared Function IsInsideFolder(ByVal baseDir As String, ByVal target As String) As Boolean

        Try
            Dim root As String = Path.GetFullPath(If(String.IsNullOrEmpty(baseDir), ".", baseDir))
            ' A trailing separator is added so "C:\dl" does not match "C:\dl2\file".
            If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) AndAlso
                Not root.EndsWith(Path.AltDirectorySeparatorChar.ToString()) Then
                root &= Path.DirectorySeparatorChar
            End If
            Dim full As String = Path.GetFullPath(If(String.IsNullOrEmpty(target), ".", target))
            ' The length test rejects a target that equals the folder itself. The match ignores
            ' case, and any path that cannot be resolved gives False.
            Return full.Length > root.Length AndAlso
                full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try

    End Function

    Private Sub printException(ByVal ex As Exception)

        ex = ex.InnerException

        While ex IsNot Nothing
            ex = ex.InnerException
        End While

    End Sub

End Class
