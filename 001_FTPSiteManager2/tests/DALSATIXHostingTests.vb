Imports System.Diagnostics
Imports System.Globalization
Imports System.Net
Imports System.Threading
Imports Microsoft.Win32

' DALSATIXHosting against the bridge stand-in (stubs/bridge/bridge.py and its accounts.json), which each
' test starts on a free port and makes the proxy of WebRequest, so the code's URLs stay as written.
Public Class DALSATIXHostingTests
    Implements IDisposable

    ''' <summary>
    ''' The bridge process. The text after the last colon of its first output line is its port.
    ''' </summary>
    Private ReadOnly bridge As Process
    ''' <summary>
    ''' The proxy in place before the test, put back in Dispose.
    ''' </summary>
    Private ReadOnly savedProxy As IWebProxy = WebRequest.DefaultWebProxy

    Public Sub New()
        ' Standard output is redirected so that its first line, which carries the port, can be
        ' read.
        bridge = Process.Start(New ProcessStartInfo("/usr/bin/python3", """" & TestHost.InRepository("stubs/bridge/bridge.py") & """ 0") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & bridge.StandardOutput.ReadLine().Split(":"c).Last())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        WebRequest.DefaultWebProxy = savedProxy
        ' Killing the bridge frees its port; each test starts its own bridge.
        bridge.Kill() : bridge.Dispose()
    End Sub

    Private Shared Function Describe(ByVal c As FtpConnection) As String
        ' The fields are joined with "|" in a fixed order, and the creation date is formatted as
        ' yyyy-MM-dd. This lets a whole connection be compared in a single string.
        Return String.Join("|", c.entryName, c.domain, c.hostName, c.username, c.password, c.remoteDir, c.defaultFolder, c.port, c.type, c.creationDate.ToString("yyyy-MM-dd"))
    End Function

    <Fact>
    Public Sub AccountWebsites_KnownListedAndMerged_UnknownGivesMessage()
        Dim dxh As New DALSATIXHosting("FSM2-1001-7734", "K9QX2")
        dxh.LoadAllServers()
        Assert.Equal("", dxh.m_lastError)
        ' The known account yields exactly these two sites, in this order, with no error.
        Assert.Equal({"BAKERY-EXAMPLE.COM|bakery-example.com|ftp.bakery-example.com|bakery|crumb42|/public_html|/public_html|21|0|2023-03-14",
                      "MARIE.LMSOFTSITES.EXAMPLE|marie.lmsoftsites.example|ftp.lmsoftsites.example|marie_w|Rose-88|/www/marie|/www/marie|21|0|2024-11-02"},
                     dxh.m_servers.Cast(Of FtpConnection).Select(AddressOf Describe))

        ' A site the user keeps as his own FTP entry (same domain) is updated in place.
        Dim own As New FtpConnection With {.entryName = "Lumen", .domain = "studio-lumen.example", .type = FtpConnection.ConnectionType.FTP}
        ' A second account. The user's own entry is added before fetching, so the fetch can find
        ' it by its domain.
        dxh = New DALSATIXHosting("FSM2-2002-1408", "ZT4LM")
        dxh.m_servers.Add(own)
        dxh.FetchWebSolutions()
        ' No entry is added: the list still holds only the same object.
        Assert.Same(own, Assert.Single(dxh.m_servers))
        ' The entry name "Lumen" is kept, and the other fields are filled from the account's site.
        Assert.Equal("Lumen|studio-lumen.example|127.0.0.1|lumen|f0cus|/site|/site|21|3|2024-02-29", Describe(own))

        Dim saved As CultureInfo = Thread.CurrentThread.CurrentUICulture
        ' The error text follows the UI culture, so French is set to check the translated message.
        ' The Finally block restores the culture for the tests that follow.
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("fr-FR")
        Try
            dxh = New DALSATIXHosting("FSM2-1001-7734", "WRONG")
            dxh.LoadAllServers()
            Assert.Equal("Numéro de série ou clé inconnu.", dxh.m_lastError)
            ' A refused account leaves the list empty.
            Assert.Empty(dxh.m_servers)
        Finally
            Thread.CurrentThread.CurrentUICulture = saved
        End Try
    End Sub

    <Fact>
    Public Sub AccountWebsites_BridgeUnreachable_ErrorInLastError()
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        ' Binding to port 0 gets a free port, and stopping the listener closes it. The proxy then
        ' points at a port where nothing listens, so the request fails.
        listener.Start() : WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port) : listener.Stop()
        Dim dxh As New DALSATIXHosting("FSM2-1001-7734", "K9QX2")
        dxh.LoadAllServers()
        Assert.NotEqual("", dxh.m_lastError)
        Assert.Empty(dxh.m_servers)
    End Sub

    <Fact>
    Public Sub DemoHosting_CodeGivesTrialSite_SameCodeSameSite_BadCodeMessage()
        Dim dxh As New DALSATIXHosting("", "")
        dxh.FetchDemoHosting("Spring24")
        Assert.Equal("", dxh.m_lastError)
        Dim trial As FtpConnection = Assert.Single(dxh.m_servers)
        ' The password is generated, so the expected text takes it from the result. The creation
        ' date is today.
        Assert.Equal("SPRING24.LMSOFTSITES.EXAMPLE|spring24.lmsoftsites.example|ftp.lmsoftsites.example|trial_spring24|" & trial.password & "|/www/spring24|/www/spring24|21|2|" & Date.Today.ToString("yyyy-MM-dd"), Describe(trial))
        Assert.NotEqual("", trial.password)

        dxh = New DALSATIXHosting("", "")
        ' The lowercase code on a new object gives the same site, password included.
        dxh.FetchDemoHosting("spring24")
        Assert.Equal(Describe(trial), Describe(Assert.Single(dxh.m_servers)))

        ' A bad code sets the message and keeps the site already in the list.
        dxh.FetchDemoHosting("x")
        Assert.Equal("This trial code is not valid.", dxh.m_lastError)
        Assert.Single(dxh.m_servers)
    End Sub

    <Fact>
    Public Sub LegacyImport_ReadsFTPCopyDirKey()
        ' The registry path under HKCU that the import reads. The test writes it and deletes it
        ' afterward.
        Const legacy As String = "Software\DalsaTix\FTPCoyDirConfiguration"
        Using k As RegistryKey = Registry.CurrentUser.CreateSubKey(legacy)
            k.SetValue("Server", "ftp.legacy.example") : k.SetValue("Login", "copydir") : k.SetValue("Password", "s3cret") : k.SetValue("ServerPath", "/htdocs")
        End Using
        Try
            Dim dxh As New DALSATIXHosting("", "")
            dxh.LoadFTPCopyDirConnection()
            ' The entry name is fixed, the domain is empty and the port is 21. ServerPath fills
            ' both the remote folder and the default folder.
            Assert.Equal("DALSATIX FTPCopyDir||ftp.legacy.example|copydir|s3cret|/htdocs|/htdocs|21|0|" & Date.Today.ToString("yyyy-MM-dd"), Describe(Assert.Single(dxh.m_servers)))
        Finally
            Registry.CurrentUser.DeleteSubKeyTree(legacy)
        End Try
        Dim none As New DALSATIXHosting("", "")
        ' Without the key, nothing is added.
        none.LoadFTPCopyDirConnection()
        Assert.Empty(none.m_servers)
    End Sub
End Class
