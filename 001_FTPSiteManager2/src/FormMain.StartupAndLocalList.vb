' Builds and runs the main window's startup and its local file pane. The constructor reads the
' language from an INI file and applies it as the thread culture, then creates the helper dialogs
' and the resource manager, runs the licence checks, loads the FTP configuration and connections,
' and fills both panes. When no connection is saved, one is imported from registry values.
' Transfer and delete state is exposed through properties whose setters show modal progress
' dialogs. The transfer state is held in m_transferStart, which is nonzero while a transfer runs.
' Aborting runs on a background task and hands the final state change back to the UI thread.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports System.Runtime.CompilerServices
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Globalization
Imports System.Reflection
Imports System.Data.SqlClient
Imports LMFTPUtilWRP
Imports Microsoft.Win32
Imports Xceed.Ftp

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A transfer counts as running while m_transferStart is nonzero. Setting True resets every
    ''' progress label, bar and byte counter, then shows the progress form. Setting False zeroes the
    ''' start tick and marks the dialog complete.
    ''' </summary>
    Public Property TransferInProgress() As Boolean
        Get
            Return m_transferStart > 0
        End Get
        Set(bValue As Boolean)
            If bValue Then
                m_frmProgress.Hide()

                ' The start tick is both the running flag read by the getter and the baseline for
                ' m_lastUpdate.
                m_transferStart = GetTickCount()
                m_lastUpdate = m_transferStart

                m_frmProgress.lblFilename.Text = ResMan.GetString("NA")
                m_frmProgress.lblAllBytes.Text = ResMan.GetString("NA")
                m_frmProgress.lblAllFiles.Text = ResMan.GetString("NA")
                m_frmProgress.lblAllTime.Text = ResMan.GetString("NA")
                m_frmProgress.lblCurrentBytes.Text = ResMan.GetString("NA")
                m_frmProgress.lblCurrentTime.Text = ResMan.GetString("NA")
                m_frmProgress.pbCurrent.Value = 0
                m_frmProgress.pbAll.Value = 0

                m_totalTransfered = 0
                m_frmProgress.TransferComplete = False
                ' ShowDialog is modal, so setting True does not return to its caller until the
                ' progress form is closed.
                m_frmProgress.ShowDialog()
            Else
                m_transferStart = 0
                m_frmProgress.TransferComplete = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' The delete state is read from the dialog's visibility rather than kept in a field.
    ''' </summary>
    Private Property DeleteInProgress() As Boolean
        Get
            Return m_frmDeleteProgress.Visible
        End Get
        Set(bValue As Boolean)
            If bValue Then

                m_frmDeleteProgress.lblFile.Text = ResMan.GetString("NA")
                m_frmDeleteProgress.DeleteComplete = False
                m_frmDeleteProgress.ShowDialog()
            Else
                m_frmDeleteProgress.DeleteComplete = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter asks the FTP wrapper whether it is busy; it does not read the counter that the
    ''' setter maintains. The setter counts nested operations and calls CheckControlContext only on
    ''' the 0→1 and 1→0 transitions. For example, two overlapping starts raise the count to 2 with
    ''' one refresh, and two ends bring it back to 0 with one refresh. Ending when the count is
    ''' already 0 throws.
    ''' </summary>
    Private Property FtpOperationInProgress() As Boolean
        Get
            Return Me.multiXceed.IsBusy
        End Get
        Set(bValue As Boolean)
            If bValue Then
                g_ftpOperationInProgress += 1
                If g_ftpOperationInProgress = 1 Then
                    CheckControlContext()
                End If
            Else
                If g_ftpOperationInProgress = 0 Then
                    Throw New Exception("Abort requested but no operation is in progress")
                End If
                g_ftpOperationInProgress -= 1
                If g_ftpOperationInProgress = 0 Then
                    CheckControlContext()
                End If
            End If
        End Set
    End Property

    Dim m_iconExtractor As New LMFTPUtilWRP.CLMSystem()
    ''' <summary>
    ''' m_help, and m_util further down, are the same CLMSystem instance viewed through the
    ''' ILMSystem interface.
    ''' </summary>
    Dim m_help As ILMSystem = m_iconExtractor
    ''' <summary>
    ''' This sorter is attached only long enough to sort a fresh listing, then removed.
    ''' </summary>
    Private localSorter As New DirEntryComparer

    Public Sub New()

        Elegant.Ui.RibbonLicenser.LicenseKey = "YOUR-ELEGANT-UI-LICENSE-KEY"

        'Mise à jour de la langue
        Dim fichier As Integer = FreeFile()
        ' Input reads comma-delimited fields, and only the second field is kept. Mid(…, 6) drops
        ' its first five characters, so "lang=en-US" gives "en-US". Any failure, such as a missing
        ' file, is swallowed, and m_lang keeps its initializer value "fr-CA".
        Try
            Dim ligneFichier As String
            FileOpen(fichier, Application.StartupPath & "\FTPSiteManager2.INI", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
            ligneFichier = ""
            Input(fichier, ligneFichier)
            Input(fichier, ligneFichier)
            m_lang = Mid(ligneFichier, 6)
        Catch
        Finally
            ' FileClose runs even when FileOpen failed.
            FileClose(fichier)
        End Try
        ' The culture is set before ResMan exists. GetString reads CurrentUICulture at each call,
        ' so every string looked up afterwards is in this language. An unknown culture name throws
        ' here, outside the Try.
        m_cultureInfo = New CultureInfo(m_lang)
        System.Threading.Thread.CurrentThread.CurrentCulture = m_cultureInfo
        System.Threading.Thread.CurrentThread.CurrentUICulture = m_cultureInfo

        m_frmTextPopup = New FormTextPopup(Me)
        m_frmProgress = New FormProgress(Me)
        m_frmDeleteProgress = New FormDeleteProgress(Me)
        m_frmFileAlreadyExists = New FormFileAlreadyExists(Me)
        m_frmFileAlreadyExists.StartPosition = FormStartPosition.CenterParent
        m_frmLog = New FormTransferLog(Me)

        ' ResMan must exist before the licence setup, which looks up RES_APPNAME, and before any
        ' of the progress properties are set.
        ResMan = New System.Resources.ResourceManager("FTPSiteManager2.strings", Me.GetType().Assembly)

        m_licence = New CLMLicence()
        m_licence.SetActivationData(Application.ExecutablePath, ResMan.GetString("RES_APPNAME"), "{00000000-0000-0000-0000-000000000000}")

        ' End terminates the process at once, before InitializeComponent runs, so no window is
        ' ever built when either check rejects startup.
        If IsAppBatch() = False Then End
        If IsLimited() Then End

        'This call is required by the designer.
        InitializeComponent()

        ' The configuration is loaded before Form1_Load, because the registry import below writes
        ' firewall fields into g_ftpConfig.
        g_ftpConfig = New FtpConfig()
        g_ftpConfig.Load()

        Me.multiXceed = New MultiXceedFtp(Me)


        ' Form1_Load is called directly from the constructor rather than through the form's Load
        ' event.
        Me.Form1_Load()
        RibbonFile.CurrentTabPage = RibbonTabConnection

        'Add any initialization after the InitializeComponent() call.
        UpdateListViewRecent()

        Me.LmSystemCombo1.CurrentDir = My.Computer.FileSystem.SpecialDirectories.MyDocuments

    End Sub
    Private Sub Form1_Load()
        ' The ribbon commands and the two toolbar buttons share the same handlers.
        AddHandler ApplicationCommands.Disconnect.Executed, AddressOf contextualBoutonDisconnectServer_Click
        AddHandler ApplicationCommands.Upload.Executed, AddressOf contextualBoutonUploadLocal_Click
        AddHandler ApplicationCommands.Download.Executed, AddressOf downloadServer_click

        AddHandler butUploadXP.Click, AddressOf contextualBoutonUploadLocal_Click
        AddHandler butDownloadXP.Click, AddressOf downloadServer_click

        LoadConnections()

        Dim i As Integer
        ' Fills the 26 slots with drive roots: i = 2 gives Chr(67) & ":\" = "C:\".
        For i = 0 To 25
            DriveDirectory(i) = Chr(i + 65) & ":\"
        Next

        'convert if needed from registry based to xml

        If g_connections.Count = 0 Then
            Dim subReg As RegistryKey

            Dim importedConnection As FtpConnection

            ' The import runs only when no connection was loaded. The key is opened read-only, and
            ' each value sits in its own Try, so a bad value leaves that field at its default. A
            ' missing value comes back as Nothing.
            subReg = Registry.CurrentUser.OpenSubKey("Software\DalsaTix\FTPCoyDirConfiguration", False)
            If Not subReg Is Nothing Then

                importedConnection = New FtpConnection

                Try
                    importedConnection.hostName = subReg.GetValue("Server")
                Catch
                End Try

                Try
                    importedConnection.username = subReg.GetValue("Login")
                Catch
                End Try

                Try
                    importedConnection.password = subReg.GetValue("Password")
                Catch
                End Try

                Try
                    importedConnection.remoteDir = subReg.GetValue("ServerPath")
                Catch
                End Try

                Try
                    importedConnection.passiveMode = subReg.GetValue("Passive")
                Catch
                End Try

                importedConnection.entryName = "DALSATIX FTP"
                importedConnection.localDir = ""
                importedConnection.port = 21
                importedConnection.startPage = ""
                importedConnection.useFirewall = 0
                Try
                    g_ftpConfig.firewallAddress = subReg.GetValue("ProxyServer")
                Catch
                End Try
                Try
                    ' CInt(Nothing) yields 0 without throwing; a non-numeric value throws and the
                    ' catch sets 0.
                    g_ftpConfig.firewallPort = CInt(subReg.GetValue("ProxyPort"))
                Catch
                    g_ftpConfig.firewallPort = 0
                End Try
                Try
                    g_ftpConfig.firewallUsername = subReg.GetValue("FWLogin")
                Catch
                End Try
                Try
                    g_ftpConfig.firewallPassword = subReg.GetValue("FWPassword")
                Catch
                End Try

                Dim Message As String = ResMan.GetString("FtpCopyDirWarning")
                Try
                    ' A positive ProxyUnable value appends a second warning line to the message
                    ' shown below.
                    If CInt(subReg.GetValue("ProxyUnable")) > 0 Then
                        Message &= vbCrLf & ResMan.GetString("FtpCopyDirWarningProxy")
                    End If
                Catch
                End Try


                Elegant.Ui.MessageBox.Show(Me, Message, "", Elegant.Ui.MessageBoxButtons.OK, Elegant.Ui.MessageBoxIcon.Information)

                ' The imported connection is added to the list and saved straight away.
                g_connections.Add(importedConnection)

                SaveConnections()
            End If

        End If


        ' The refresh runs again once both view selectors are set to index 2, so the lists are
        ' rebuilt after that change.
        SwitchToRootRemote()
        RefreshRemoteFiles()
        RefreshLocalFiles()
        CheckControlContext()

        localViewStyle.SelectedIndex = 2
        serverViewStyle.SelectedIndex = 2

        RefreshLocalFiles()
        RefreshRemoteFiles()
        CheckControlContext()

    End Sub

    ''' <summary>
    ''' Paths starting with "&lt;" are virtual locations. My Computer lists the logical drives and
    ''' returns. Network Places returns without touching the list. Desktop falls through to the
    ''' normal listing and adds two fixed entries at the top. Each real entry then gets size, type
    ''' and date columns.
    ''' </summary>
    Private Sub RefreshLocalFiles()
        Dim entries As New Collection
        Dim i As Integer

        'Nouvelle methode pas de recherche 
        searchText.Text = ""

        If 0 = imgIconsSmall.Images.Count Then
            InitBitmaps()
        End If

        If Mid(Me.LmSystemCombo1.CurrentDir, 1, 1) = "<" Then

            Select Case Me.LmSystemCombo1.CurrentDir
                Case LMSystemCombo.VD_DESKTOP
                Case LMSystemCombo.VD_MY_COMPUTER
                    'Mounted drives
                    listLocal.Items.Clear()
                    Dim mountedVolumes() As String = Directory.GetLogicalDrives()
                    Dim listIndex As Integer = 0
                    For Each drive As String In mountedVolumes
                        Dim DispName As String = ""
                        Dim driveEntry As New DirEntry
                        driveEntry.dType = DirEntryType.DET_DRIVE
                        ' The entry's filename stays empty; DispName is passed to GetLocalBitmap
                        ' before it becomes the item text.
                        driveEntry.filename = DispName
                        driveEntry.fullpath = drive
                        driveEntry.lSize = 0
                        driveEntry.sDate = ""
                        Dim lIcon As Integer = GetLocalBitmap(driveEntry, DispName, False)
                        Dim listItem As ListViewItem = Me.listLocal.Items.Add(DispName)
                        listItem.ImageIndex = lIcon
                        listItem.Tag = driveEntry
                        listItem.SubItems.Add("")
                        listIndex += 1
                    Next
                Case LMSystemCombo.VD_MY_NETWORK_PLACES
            End Select
            ' Only Desktop goes on to the directory listing below.
            If Me.LmSystemCombo1.CurrentDir <> LMSystemCombo.VD_DESKTOP Then
                CheckControlContext()
                Return
            End If
        End If

        ' Entries are gathered before the list is cleared.
        GetLocalFiles(entries, GetLocalDirectory(), False)

        listLocal.Items.Clear()

        If GetLocalDirectory() = LMSystemCombo.VD_DESKTOP Then

            Dim DispName As String

            Dim myDocuments As New DirEntry()
            myDocuments.dType = DirEntryType.DET_MY_DOCUMENTS
            myDocuments.filename = permanentDisplayNames(1)
            myDocuments.fullpath = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "\"
            myDocuments.lSize = 0

            Dim myDocumentsInfo As DirectoryInfo
            myDocumentsInfo = New DirectoryInfo(myDocuments.fullpath)
            ' The date shown for My Documents is the folder's creation time.
            myDocuments.sDate = Format(myDocumentsInfo.CreationTime, DATE_FORMAT)
            myDocumentsInfo = Nothing

            DispName = permanentDisplayNames(1)
            Dim myDocumentsItem As ListViewItem = Me.listLocal.Items.Add(DispName)
            myDocumentsItem.ImageIndex = IMAGE_INDEXES.IMG_MY_DOCUMENTS
            myDocumentsItem.Tag = myDocuments
            myDocumentsItem.SubItems.Add("")
            myDocumentsItem.SubItems.Add(ResMan.GetString("SystemFolder"))

            Dim computer As New DirEntry()
            computer.dType = DirEntryType.DET_MY_COMPUTER
            computer.filename = permanentDisplayNames(2)
            computer.fullpath = ""
            computer.lSize = 0
            computer.sDate = ""

            DispName = permanentDisplayNames(2)
            Dim computerItem As ListViewItem = Me.listLocal.Items.Add(DispName)
            computerItem.ImageIndex = IMAGE_INDEXES.IMG_MY_COMPUTER
            computerItem.Tag = computer
            computerItem.SubItems.Add("")
            computerItem.SubItems.Add(ResMan.GetString("SystemFolder"))

        End If

        ' Collection is 1-based, so the loop runs from 1 to Count.
        For i = 1 To entries.Count

            Dim localItem As ListViewItem
            Dim entry As DirEntry = DirectCast(entries.Item(i), DirEntry)

            Dim fileType As String = ""

            Dim lIcon As Integer = GetLocalBitmap(entry, fileType, False)

            localItem = New ListViewItem(entry.filename, lIcon)

            If entry.dType = DirEntryType.DET_DIRECTORY Then
                localItem.SubItems.Add("")
            Else
                If entry.dType = DirEntryType.DET_FILE Then
                    ' Sizes round to the nearest KB: 1536 bytes gives 1.5 + 0.5 = 2.0, so 2. CLng
                    ' rounds halves to even, so 0 bytes gives CLng(0.5) = 0, and 512 bytes gives
                    ' CLng(1.0) = 1.
                    localItem.SubItems.Add(FormatBigNum(CLng(entry.lSize / 1024 + 0.5)) & " " & ResMan.GetString("KB"))
                End If
            End If

            If entry.dType = DirEntryType.DET_FILE Then
                localItem.SubItems.Add(GetFileType(entry.filename))
            Else
                localItem.SubItems.Add(ResMan.GetString("FileFolder"))
            End If
            localItem.SubItems.Add(entry.sDate)
            localItem.Tag = entry
            listLocal.Items.Add(localItem)
        Next

        ' Assigning a sorter sorts the items at once. Removing it straight after leaves later
        ' inserts, such as the ".." row, where they are placed.
        listLocal.ListViewItemSorter = localSorter
        listLocal.ListViewItemSorter = Nothing

        ' ".." is inserted at index 0 only when the directory and its parent exist. A root like
        ' "C:\" has a Nothing parent, so the check throws, and the catch skips the row. Any other
        ' exception skips it the same way.
        Try
            Dim info As New DirectoryInfo(Me.LmSystemCombo1.CurrentDir)
            If info.Exists AndAlso info.Parent.Exists Then
                Dim itemUp As ListViewItem
                itemUp = Me.listLocal.Items.Insert(0, "..")
                itemUp.ImageIndex = IMAGE_INDEXES.IMG_FOLDER
            End If
        Catch
        End Try

        CheckControlContext()

    End Sub

    ''' <summary>
    ''' The first listing is made before the list has a handle, when Mono ignores the sorter: it is
    ''' sorted once the handle exists.
    ''' </summary>
    Private Sub listLocal_HandleCreated(sender As Object, e As EventArgs) Handles listLocal.HandleCreated
        listLocal.ListViewItemSorter = localSorter
        listLocal.ListViewItemSorter = Nothing
    End Sub

    Dim m_util As ILMSystem = m_iconExtractor

    Private local_mdown As Boolean = False
    Private remote_mdown As Boolean = False

    Private compareBool As Boolean = False
    Private remoteSorter As New DirEntryComparer

    Private m_currentlySkipping As Boolean = False
    Private m_abortBatch As Boolean = False

    Private m_atRootRemote As Boolean = True
    Private m_totalTransfered As Long = 0

    Private m_totalSize As Long = 0
    Private m_checkForStartPage As Boolean = False

    ''' <summary>
    ''' This default stands whenever the INI read fails.
    ''' </summary>
    Private m_lang As String = "fr-CA"

    Private m_currentFileSize As Long = 0

    Private m_failSafeTransferActive As Boolean = False

    Dim m_nbTotalFiles As UInteger = 0
    Dim m_nbTransfered As UInteger = 0

    ''' <summary>
    ''' File counters read by FormProgress.UpdateFilesNumbers.
    ''' </summary>
    Friend ReadOnly Property NbTransfered As UInteger
        Get
            Return m_nbTransfered
        End Get
    End Property

    Friend ReadOnly Property NbTotalFiles As UInteger
        Get
            Return m_nbTotalFiles
        End Get
    End Property

    Dim nbrTransfer As String = "1"

    ''' <summary>
    ''' 26 slots, indexes 0 to 25, filled with the drive roots A to Z in Form1_Load.
    ''' </summary>
    Dim DriveDirectory(25) As String

    Private _lastFolder As New Stack
    Private _backed As Boolean = False

    Private execServer As Boolean = False

    Private renames As New Dictionary(Of String, String)
    Private statuses As New Dictionary(Of String, Long)
    Private _nbTransferedLock As New System.Threading.Mutex
    Private _speeds As New Dictionary(Of FtpClient, Long)
    Private _avgSpeed As New Collection
    Private _totalTransferedLock As New System.Threading.Mutex
    Private _lastServerFolder As New Stack

    ''' <summary>
    ''' With confirm set, any answer but Yes returns False and aborts nothing. Otherwise
    ''' m_abortBatch is set before the background abort starts. The function returns True at once,
    ''' without waiting for the clients to stop.
    ''' </summary>
    Public Function AbortFtpOperation(confirm As Boolean) As Boolean
        If confirm Then
            Dim answer As MsgBoxResult = MsgBox(ResMan.GetString("AbortConfirm"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "")
            If answer <> MsgBoxResult.Yes Then
                Return False
            End If
        End If
        m_abortBatch = True
        Task.Run(New Action(AddressOf RunAbortFtpOperation))
        Return True
    End Function

    ''' <summary>
    ''' Aborts every transfer, waits until no client is busy, then ends the transfer state on the UI
    ''' thread, unless a new transfer has started meanwhile.
    ''' </summary>
    Private Sub RunAbortFtpOperation()
        ' The start tick is captured before aborting. If a new transfer starts while this one is
        ' winding down, its tick differs and its state is left alone. The busy check polls every
        ' 100 ms. BeginInvoke moves the state change onto the UI thread, because the setter
        ' touches the progress form.
        Dim aborted As Long = m_transferStart
        multiXceed.Abort()
        While multiXceed.IsBusy
            Thread.Sleep(100)
        End While
        BeginInvoke(New MethodInvoker(Sub() If m_transferStart = aborted Then TransferInProgress = False))
    End Sub

End Class
