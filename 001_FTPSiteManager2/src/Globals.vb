Imports Microsoft.Win32
Imports Xceed

Public Module Globals
    ''' <summary>
    ''' Returns the number of milliseconds since windows last started.
    ''' Synonomous to Environment.TickCount but compatible with Framework 0.9 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Declare Function GetTickCount Lib "Kernel32" Alias "GetTickCount" () As Int32

    ''' <summary>
    ''' Store all FTP connection (copied from the registry)
    ''' </summary>
    ''' <remarks></remarks>
    Public g_connections As New Collection

    ''' <summary>
    ''' Custom application configuration
    ''' </summary>
    ''' <remarks></remarks>
    Public g_ftpConfig As FtpConfig

    Public g_crypto As New Crypto(Crypto.Providers.DES)

    Public g_ftpOperationInProgress As Int64 = 0

    Public ResMan As System.Resources.ResourceManager

    Public Const DATE_FORMAT As String = "yyyy-MM-dd HH:mm:ss"

    Enum DirEntryType
        DET_FILE = 0
        DET_DIRECTORY
        ''' <summary>
        ''' Value 2 is not assigned, so the members after DET_DESKTOP take the values 4 to 7.
        ''' </summary>
        DET_DESKTOP = 3
        DET_MY_COMPUTER
        DET_MY_DOCUMENTS
        DET_DRIVE
        DET_SYMBOLIC_LINK
    End Enum

    Structure DirEntry
        Dim filename As String
        Dim fullpath As String
        Dim sDate As String
        Dim lSize As Long
        Dim dType As DirEntryType

        Public Sub New(ByVal entry As DirEntry)
            filename = entry.filename
            fullpath = entry.fullpath
            sDate = entry.sDate
            lSize = entry.lSize
            dType = entry.dType
        End Sub

        Public Sub New(ByVal type As DirEntryType, ByVal path As String)
            dType = type
            fullpath = path
            filename = IO.Path.GetFileName(path)
            If type = DirEntryType.DET_FILE AndAlso IO.File.Exists(path) Then
                lSize = FileLen(path)
                sDate = Format(FileDateTime(path), DATE_FORMAT)
            End If
        End Sub
    End Structure

    Enum ServerType
        FTP_SERVER = FtpConnection.ConnectionType.FTP
    End Enum

    ''' <summary>
    ''' Program entry point
    ''' </summary>
    ''' <param name="params"></param>
    ''' <remarks></remarks>
    Public Sub Main(ByVal params As String())
        ' Any "/init" argument runs only the licence setup and never opens the main form.
        If Array.LastIndexOf(params, "/init") >= 0 Then
            ' The resource base name must match the embedded "strings" resources, because the
            ' licence step reads the application name and serial key from them.
            ResMan = New System.Resources.ResourceManager("FTPSiteManager2.strings", System.Reflection.Assembly.GetCallingAssembly)

#If Not TRIAL Then
            Dim lic As LMFTPUtilWRP.CLMLicence = New LMFTPUtilWRP.CLMLicenceClass
            lic.Initialise(Application.ExecutablePath, ResMan.GetString("RES_APPNAME"), ResMan.GetString("RES_SERIALKEY"), "{00000000-0000-0000-0000-000000000000}")

            ' write result
            lic.isExpired()
#End If
        Else
            ' start application
            Application.Run(New FormMain)

            ' one day it will be allowed for the user to use multiple sessions
            g_ftpConfig.nbTransferString = "1"
        End If
    End Sub

    ''' <summary>
    ''' Appends connections from the older version's settings section after the entries already
    ''' under Software\DALSATIX\LMFTP. A legacy count of zero copies nothing and leaves the key
    ''' untouched.
    ''' </summary>
    Private Sub ConvertLegacyConnections()
        Dim origCount As Integer = CInt(GetSetting("DALSATIX FTP Site Manager", "Connections", "count", "-1"))
        If origCount = -1 Then
            ' If the current set is already migrated then don't try again
            Exit Sub
        ElseIf origCount <> 0 Then
            Dim rootKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\DALSATIX\LMFTP")

            ' A missing count is read as 0, so an empty key starts the numbering at Connection1.
            Dim newCount As Integer = CInt(rootKey.GetValue("count", 0))
            ' Special case for all connection names which were 
            ' starting from a number other than 1
            Dim connIndex As Integer
            For i As Integer = 1 To origCount
                ' New keys follow the existing ones: with 3 existing entries and 2 legacy ones,
                ' they are written to Connection4 and Connection5.
                Dim connection As RegistryKey = rootKey.CreateSubKey("Connection" & (i + newCount))

                connection.SetValue("creationDate", "0001-01-01")
                connection.SetValue("defaultFolder", "public_html")

                ' display name
                ' -------------
                Dim entryName As String = GetSetting("DALSATIX FTP Site Manager", "Connections\Connection" & i, "EntryName")
                Dim displayName As String = entryName
                ' A duplicate name gets a suffix starting at " (2)". Each rename rescans the
                ' existing entries, so "Site" becomes "Site (3)" when "Site" and "Site (2)" are
                ' both taken. Only entries that existed before this migration are compared.
                connIndex = 2
                Do
                    Dim forbidden As Boolean = False
                    For j As Integer = 1 To newCount
                        Using subkey As RegistryKey = rootKey.OpenSubKey("Connection" & j)
                            If displayName = subkey.GetValue("displayName") Then
                                forbidden = True
                                displayName = entryName & " (" & connIndex & ")"
                                Exit For
                            End If
                        End Using
                    Next
                    If Not forbidden Then Exit Do
                    connIndex += 1
                Loop While connIndex <= Integer.MaxValue

                connection.SetValue("displayName", displayName)
                connection.SetValue("domain", "")
                connection.SetValue("folder", GetSetting("DALSATIX FTP Site Manager", "Connections\Connection" & i, "RemoteDir"))
                connection.SetValue("host", GetSetting("DALSATIX FTP Site Manager", "Connections\Connection" & i, "HostName"))
                ' The password is decrypted with the legacy key string and encrypted again with
                ' the key string SaveConnections uses, so both writers store it the same way.
                connection.SetValue("password", g_crypto.Encrypt( _
                                                g_crypto.Decrypt( _
                                                    GetSetting("DALSATIX FTP Site Manager", "Connections\Connection" & i, "Password") _
                                                , "DalsaTix.LMFtp.Globals") _
                                            , "Password"))
                connection.SetValue("port", CInt(GetSetting("DALSATIX FTP Site Manager", "Connections\Connection" & i, "Port")))
                connection.SetValue("type", CInt(FtpConnection.ConnectionType.FTP))
                connection.SetValue("username", GetSetting("DALSATIX FTP Site Manager", "Connections\Connection" & i, "Username"))
                connection.SetValue("localDir", GetSetting("DALSATIX FTP Site Manager", "Connections\Connection" & i, "LocalDir"))
                connection.SetValue("passiveMode", CInt(GetSetting("DALSATIX FTP Site Manager", "Connections\Connection" & i, "PassiveMode")))
                connection.SetValue("startPage", GetSetting("DALSATIX FTP Site Manager", "Connections\Connection" & i, "StartPage"))
                connection.SetValue("useFirewall", CInt(GetSetting("DALSATIX FTP Site Manager", "Connections\Connection" & i, "UseFirewall")))
                connection.Close()
            Next
            ' The count is written after all keys, so it covers the old entries and the appended
            ' ones.
            rootKey.SetValue("count", origCount + newCount)
        End If
    End Sub

    ''' <summary>
    ''' A remote dir should be convert antislashes (/) by slashes (/)
    ''' and should start with an antislash.
    ''' </summary>
    ''' <param name="dir"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FixRemoteDir(ByVal dir As String) As String
        ' TrimEnd removes every trailing slash. For example, "a\b\" gives "/a/b", and both "" and
        ' "/" give "/".
        FixRemoteDir = dir.Replace("\", "/").TrimEnd("/")
        If FixRemoteDir.Length = 0 OrElse FixRemoteDir.Chars(0) <> "/" Then FixRemoteDir = "/" & FixRemoteDir
    End Function

    ''' <summary>
    ''' Fills g_connections, keyed by entry name, from the key SaveConnections writes. The older
    ''' version's connections are imported once, on the first start.
    ''' </summary>
    Public Sub LoadConnections()
        Dim keyLMFTP As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\DALSATIX\LMFTP")
        If Not CBool(keyLMFTP.GetValue("scannedFTP1Connections", False)) Then
            ConvertLegacyConnections()
            keyLMFTP.SetValue("scannedFTP1Connections", True)
        End If

        For i As Integer = 1 To CInt(keyLMFTP.GetValue("count", 0))
            Dim key As RegistryKey = keyLMFTP.OpenSubKey("Connection" & i)
            If key Is Nothing Then Continue For
            Dim connection As New FtpConnection
            connection.creationDate = CDate(key.GetValue("creationDate", Now))
            connection.defaultFolder = key.GetValue("defaultFolder", "")
            connection.entryName = key.GetValue("displayName", "")
            connection.domain = key.GetValue("domain", "")
            connection.remoteDir = key.GetValue("folder", "/")
            connection.hostName = key.GetValue("host", "")
            connection.localDir = key.GetValue("localDir", "")
            connection.passiveMode = key.GetValue("passiveMode", 0)
            connection.password = g_crypto.Decrypt(key.GetValue("password", ""), "Password")
            connection.port = key.GetValue("port", 21)
            connection.startPage = key.GetValue("startPage", "")
            connection.type = key.GetValue("type", CInt(FtpConnection.ConnectionType.FTP))
            connection.useFirewall = key.GetValue("useFirewall", 0)
            connection.username = key.GetValue("username", "")
            ' A repeated name would make Collection.Add throw; the first entry wins.
            If Not g_connections.Contains(connection.entryName) Then g_connections.Add(connection, connection.entryName)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the whole LMFTP key from g_connections as Connection1..N, in collection order.
    ''' </summary>
    Public Sub SaveConnections()
        ' Save connections
        ' I decided to list in file system order. When the user create a connection,
        ' then rename a connection and then add another connection, the order of the 
        'new connection which should immediately appear is at the end of the list. the
        ' New connection are loaded by reading the windows registry
        ' Temp variables for reading each connections
        Dim connection As FtpConnection
        Dim keyLMFTP As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\DALSATIX\LMFTP")
        ' The flag is read before the key tree is deleted so that its value can be written back
        ' afterwards.
        Dim scannedFTP1Connections As Boolean = CBool(keyLMFTP.GetValue("scannedFTP1Connections", False))
        keyLMFTP.SetValue("scannedFTP1Connections", True)

        ' Save the connections in the file system
        Dim keyDalsatix As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\DALSATIX")

        ' Empty the LMFTP
        ' ---------------
        keyDalsatix.DeleteSubKeyTree("LMFTP", False)
        Dim keyRoot As RegistryKey = keyDalsatix.CreateSubKey("LMFTP")
        Dim keyConnection As RegistryKey

        ' Rewrite
        ' ---------------
        keyRoot.SetValue("count", g_connections.Count)
        ' g_connections is a 1-based Collection.
        For i As Integer = 1 To g_connections.Count
            connection = g_connections(i)
            keyConnection = keyRoot.CreateSubKey("Connection" & i)
            keyConnection.SetValue("creationDate", connection.creationDate.ToString("yyyy-MM-dd"))
            keyConnection.SetValue("defaultFolder", connection.defaultFolder)
            keyConnection.SetValue("displayName", connection.entryName)
            keyConnection.SetValue("domain", connection.domain)
            keyConnection.SetValue("folder", connection.remoteDir)
            keyConnection.SetValue("host", connection.hostName)
            keyConnection.SetValue("localDir", connection.localDir)
            keyConnection.SetValue("passiveMode", connection.passiveMode)
            keyConnection.SetValue("password", g_crypto.Encrypt(connection.password, "Password"))
            keyConnection.SetValue("port", connection.port)
            keyConnection.SetValue("startPage", connection.startPage)
            keyConnection.SetValue("type", connection.type)
            keyConnection.SetValue("useFirewall", connection.useFirewall)
            keyConnection.SetValue("username", connection.username)
        Next

        ' The key is opened again because the earlier handle refers to the deleted tree.
        keyLMFTP = Registry.CurrentUser.CreateSubKey("Software\DALSATIX\LMFTP")
        keyLMFTP.SetValue("scannedFTP1Connections", scannedFTP1Connections)
    End Sub

    Function FormatBigNum(ByVal num As Long) As String
        ' "Standard" adds group separators and two decimals, for example "1,234,567.00". Cutting
        ' the last three characters gives "1,234,567", which holds only when the decimal separator
        ' is a single character.
        FormatBigNum = Format(num, "Standard")
        ' delete ".00" from end of string
        FormatBigNum = Mid(FormatBigNum, 1, Len(FormatBigNum) - 3)
    End Function

    Function ValidatePort(ByVal port As String) As Boolean
        Dim portNumber As Integer
        Try
            ' CInt rounds fractional text, so "80.6" becomes 81. Empty or non-numeric text throws
            ' and returns False.
            portNumber = CInt(port)
        Catch
            Return False
        End Try

        ' The accepted port range is 1 to 65535.
        If portNumber < 1 Or portNumber > 65535 Then Return False Else Return True
    End Function

    ''' <summary>
    ''' Returns Ascii when the name ends with "." plus any configured text extension. For example,
    ''' "readme.txt" matches "txt". Otherwise the configured default mode is returned.
    ''' </summary>
    Function GetRepresentationType(ByVal filename As String) As Ftp.RepresentationType
        Try
            Dim suffix As String
            Dim i As Integer

            For i = 1 To g_ftpConfig.colTextExt.Count
                suffix = "." + g_ftpConfig.colTextExt.Item(i)

                ' Right gives the whole name when it is shorter than the extension, so such a name
                ' simply does not match and the remaining extensions are still checked.
                If Right(filename, Len(suffix)) = suffix Then
                    Return Ftp.RepresentationType.Ascii
                End If
            Next
        Catch
        End Try

        Return g_ftpConfig.defTransferMode
    End Function

    ''' <summary>
    ''' Copies the indices into a 1-based Collection so they no longer depend on the list view's
    ''' live selection.
    ''' </summary>
    Function CopySelectedIndexCollection(ByVal indices As ListView.SelectedIndexCollection) As Collection
        Dim ret As New Collection
        For i As Integer = 0 To indices.Count - 1
            ret.Add(indices.Item(i))
        Next
        Return ret
    End Function

    Sub WriteInitLogMessage(ByVal msg As String, ByVal reset As Boolean)
    End Sub
End Module
