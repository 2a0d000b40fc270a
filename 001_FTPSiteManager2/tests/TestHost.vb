Imports System.Net.Sockets
Imports Microsoft.Win32

' Set-up shared by the program's tests: the licence stand-in's test switch, the host's shell
' folder value, a real FTP server (Debian's pyftpdlib, scripts/ftp-server.sh) on 127.0.0.1 with
' its own folder, and the main window opened as the program opens it.
<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of TestHost)
End Class

Public Class TestHost
    Implements IDisposable

    Public Const User As String = "tester"
    Public Const Password As String = "s3cret"
    Public ReadOnly ServerRoot As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "fsm2-ftp-" & Guid.NewGuid().ToString("N"))).FullName
    Public ReadOnly Port As Integer
    Public ReadOnly Server As Process

    Public Sub New()
        LMFTPUtilWRP.CLMLicence.TestLicensed = True
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders").SetValue("Common Desktop", Path.Combine(Path.GetTempPath(), "fsm2-common-desktop"))
        Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "fsm2-common-desktop"))
        SaveSetting("DALSATIX FTP Site Manager", "Config", "CloseWhenDone", "1")
        Server = StartServer(ServerRoot, Port)
    End Sub

    ''' <summary>The full path of a file of the repository, found above the test's folder.</summary>
    Public Shared Function InRepository(ByVal relative As String) As String
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(root, relative))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        Return Path.Combine(root, relative)
    End Function

    ''' <summary>
    ''' Starts scripts/ftp-server.sh on a free port over the folder and waits until it answers.
    ''' </summary>
    Public Shared Function StartServer(ByVal folder As String, ByRef port As Integer) As Process
        Dim listener As New TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start() : port = CType(listener.LocalEndpoint, Net.IPEndPoint).Port : listener.Stop()
        StartServer = Process.Start(New ProcessStartInfo("/bin/bash", String.Join(" ", InRepository("scripts/ftp-server.sh"), port, User, Password, folder)) With {.UseShellExecute = False, .RedirectStandardError = True})
        ' The server logs each command; the log is read and dropped, so a full pipe never stops it.
        StartServer.BeginErrorReadLine()
        For tries As Integer = 1 To 100
            Try
                Using New TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Function

    ''' <summary>A saved connection to the test server, as the connection dialog stores it.</summary>
    Public Function SaveConnection(ByVal name As String) As FtpConnection
        Dim con As New FtpConnection With {.entryName = name, .hostName = "127.0.0.1", .port = Port, .username = User, .password = Password, .remoteDir = "/", .localDir = "", .startPage = "", .type = ServerType.FTP_SERVER, .passiveMode = 1}
        g_connections.Add(con, name)
        SaveConnections()
        Return con
    End Function

    ''' <summary>Opens the main window as Globals.Main does, with the saved connections reloaded.</summary>
    Public Function OpenMain() As FormMain
        g_connections.Clear()
        Dim form As New FormMain()
        form.Show()
        Pump()
        Return form
    End Function

    ''' <summary>Lets the window handle its pending messages for a while.</summary>
    Public Shared Sub Pump(Optional ByVal milliseconds As Integer = 200)
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Now < until
    End Sub

    ''' <summary>Pumps messages until the condition holds, or fails after the time-out.</summary>
    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 20)
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > until Then Throw New TimeoutException()
            Pump(50)
        Loop
    End Sub

    ''' <summary>
    ''' Runs answer on the first visible form of type T that opens from now on (a modal dialog or a
    ''' message box, whose type name is given), inside the dialog's own message loop.
    ''' </summary>
    Public Shared Sub OnDialog(Of T As Form)(ByVal answer As Action(Of T))
        OnDialog(Of T)(Nothing, answer)
    End Sub

    Public Shared Sub OnDialog(Of T As Form)(ByVal typeName As String, ByVal answer As Action(Of T))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso (typeName Is Nothing OrElse f.GetType().Name = typeName))
                                   If dialog Is Nothing Then Return
                                   timer.Dispose()
                                   answer(dialog)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Answers the next message box with the given button and hands back its text.</summary>
    Public Shared Function AnswerMessageBox(ByVal result As DialogResult) As Func(Of String)
        Dim text As String = Nothing
        OnDialog(Of Form)("MessageBoxForm", Sub(box)
                                                text = String.Join(" ", box.Controls.Cast(Of Control).Select(Function(c) c.Text)) & " " & CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                                                box.DialogResult = result
                                            End Sub)
        Return Function() text
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill() : Server.Dispose()
    End Sub
End Class
