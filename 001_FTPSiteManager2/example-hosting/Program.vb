' Runs each public call of DALSATIXHosting against the bridge stand-in (stubs/bridge) and prints
' m_servers and m_lastError after each. Usage, with the bridge running on PORT:
'   http_proxy=http://127.0.0.1:PORT xvfb-run -a mono Hosting.Example.exe SERIAL KEY TRIALCODE
' The legacy import reads HKCU\Software\DalsaTix\FTPCoyDirConfiguration; a sample one is written
' in Mono's registry for the run when there is none, and removed after.
Imports System
Imports FTPSiteManager2
Imports Microsoft.Win32

Module Program
    Const Legacy As String = "Software\DalsaTix\FTPCoyDirConfiguration"

    Sub Main(ByVal args() As String)
        Dim hosting As New DALSATIXHosting(args(0), args(1))
        hosting.LoadAllServers() : Show("LoadAllServers", hosting)
        hosting.FetchDemoHosting(args(2)) : Show("FetchDemoHosting " & args(2), hosting)
        Dim sample As Boolean = Registry.CurrentUser.OpenSubKey(Legacy) Is Nothing
        If sample Then
            With Registry.CurrentUser.CreateSubKey(Legacy)
                .SetValue("Server", "ftp.legacy.example") : .SetValue("Login", "copydir") : .SetValue("Password", "s3cret") : .SetValue("ServerPath", "/htdocs") : .Close()
            End With
        End If
        hosting.LoadFTPCopyDirConnection() : Show("LoadFTPCopyDirConnection", hosting)
        If sample Then Registry.CurrentUser.DeleteSubKeyTree(Legacy)
    End Sub

    Sub Show(ByVal what As String, ByVal hosting As DALSATIXHosting)
        Console.WriteLine(what & ": m_lastError = """ & hosting.m_lastError & """")
        For Each connection As FtpConnection In hosting.m_servers
            Console.WriteLine("  " & String.Join(" | ", connection.entryName, connection.hostName, connection.port, connection.username, connection.password, connection.defaultFolder, connection.type, connection.creationDate.ToString("yyyy-MM-dd")))
        Next
    End Sub
End Module
