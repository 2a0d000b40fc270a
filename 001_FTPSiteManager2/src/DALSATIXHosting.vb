Imports System.Text
Imports System.Net
Imports System.IO
Imports Microsoft.Win32

Public Class DALSATIXHosting
    Public m_lastError As String = ""
    Public m_servers As New ArrayList
    Private m_serial As String
    Private m_key As String

    Public Sub New(ByVal serial As String, ByVal key As String)
        m_serial = serial
        m_key = key
    End Sub

    Public Sub LoadAllServers()
        m_servers = New ArrayList
        FetchWebSolutions()
    End Sub

    Public Sub LoadFTPCopyDirConnection()
        Dim key As RegistryKey
        key = Registry.CurrentUser.OpenSubKey("Software\DalsaTix\FTPCoyDirConfiguration", False)
        If key IsNot Nothing Then
            Dim ftp As New FtpConnection
            Try : ftp.hostName = key.GetValue("Server") : Catch : End Try
            Try : ftp.username = key.GetValue("Login") : Catch : End Try
            Try : ftp.password = key.GetValue("Password") : Catch : End Try
            Try : ftp.remoteDir = key.GetValue("ServerPath") : ftp.defaultFolder = ftp.remoteDir : Catch : End Try
            ftp.domain = "" : ftp.entryName = "DALSATIX FTPCopyDir" : ftp.port = 21
            m_servers.Add(ftp)
        End If
    End Sub

    Public Sub FetchWebSolutions()
        Dim w As New FormWait
        w.Show() : Application.DoEvents()
        Try
            m_lastError = ""
            Dim lang As String = "en"
            Select Case System.Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName
                Case "fr" : lang = "fr"
                Case "es" : lang = "es"
                Case "nl" : lang = "nl"
                Case "de" : lang = "de"
                Case Else : lang = "en"
            End Select

            Dim url As String = "http://bridge.dalsatix.example/dalsatix/bridge/wc/getAccountWebsites/" & lang & "/" & m_serial & "/" & m_key
            Dim wr As WebRequest = WebRequest.Create(url)
            wr.Timeout = 10000
            Try
                Dim answer As String
                Using resp As WebResponse = wr.GetResponse, sr As New StreamReader(resp.GetResponseStream)
                    answer = sr.ReadToEnd
                End Using
                Dim r As New System.Text.RegularExpressions.Regex("\\[uU]([0-9A-Fa-f]{4})")
                answer = r.Replace(answer, New System.Text.RegularExpressions.MatchEvaluator(Function(match As System.Text.RegularExpressions.Match) ChrW(Int32.Parse(match.Value.Substring(2), System.Globalization.NumberStyles.HexNumber)).ToString))
                Dim sa As New StringArray(answer)
                Dim idx As Integer = sa.LocateTag("success")
                Dim success As String = sa(idx)
                If success.Contains("true") Then
                    'load connections from JSON code
                    Dim arr As ArrayList = ParseJSON(sa, FtpConnection.ConnectionType.WEBSOLUTION)
                    For Each co As FtpConnection In arr
                        Dim updated As Boolean = False
                        For Each co2 As FtpConnection In m_servers
                            If co.domain = co2.domain And co2.type = FtpConnection.ConnectionType.FTP Then
                                updated = True
                                co2.hostName = co.hostName
                                co2.port = co.port
                                co2.username = co.username
                                co2.password = co.password
                                co2.remoteDir = co.remoteDir : co2.defaultFolder = co.defaultFolder
                                co2.creationDate = co.creationDate
                            End If
                        Next
                        If updated = False Then m_servers.Add(co)
                    Next
                Else
                    Dim msg As String = sa(idx + 1)
                    msg = msg.Replace("""message"": ", "")
                    msg = msg.Trim("""")
                    m_lastError = msg
                End If
            Catch ex As WebException
                m_lastError = ex.Message
            End Try
        Finally
            w.Close()
        End Try
    End Sub

    Public Sub FetchDemoHosting(ByVal code As String)
        Dim w As New FormWait
        w.Show() : Application.DoEvents()
        Try
            m_lastError = ""
            Dim lang As String = "en"
            Select Case System.Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName
                Case "fr" : lang = "fr"
                Case "es" : lang = "es"
                Case "nl" : lang = "nl"
                Case "de" : lang = "de"
                Case Else : lang = "en"
            End Select

            Dim url As String = "http://bridge.dalsatix.example/dalsatix/bridge/wcdemo/activatehostingtrial/" & lang & "/" & code.ToLower
            Dim wr As WebRequest = WebRequest.Create(url)
            wr.Timeout = 10000
            Try
                Dim answer As String
                Using resp As WebResponse = wr.GetResponse, sr As New StreamReader(resp.GetResponseStream)
                    answer = sr.ReadToEnd
                End Using
                Dim r As New System.Text.RegularExpressions.Regex("\\[uU]([0-9A-Fa-f]{4})")
                answer = r.Replace(answer, New System.Text.RegularExpressions.MatchEvaluator(Function(match As System.Text.RegularExpressions.Match) ChrW(Int32.Parse(match.Value.Substring(2), System.Globalization.NumberStyles.HexNumber)).ToString))
                Dim sa As New StringArray(answer)
                Dim idx As Integer = sa.LocateTag("success")
                Dim success As String = sa(idx)
                If success.Contains("true") Then
                    'load connections from JSON code
                    Dim arr As ArrayList = ParseJSON(sa, FtpConnection.ConnectionType.TRIAL)
                    For Each co As FtpConnection In arr
                        Dim updated As Boolean = False
                        For Each co2 As FtpConnection In m_servers
                            If co.domain = co2.domain And co2.type = FtpConnection.ConnectionType.FTP Then
                                updated = True
                                co2.hostName = co.hostName
                                co2.port = co.port
                                co2.username = co.username
                                co2.password = co.password
                                co2.remoteDir = co.remoteDir : co2.defaultFolder = co.defaultFolder
                                co2.creationDate = co.creationDate
                            End If
                        Next
                        If updated = False Then m_servers.Add(co)
                    Next
                Else
                    Dim msg As String = sa(idx + 1)
                    msg = msg.Replace("""message"": ", "")
                    msg = msg.Trim("""")
                    m_lastError = msg
                End If
            Catch ex As WebException
                m_lastError = ex.Message
            End Try
        Finally
            w.Close()
        End Try
    End Sub

    Private Function ParseJSON(ByRef sa As StringArray, ByVal contype As FtpConnection.ConnectionType) As ArrayList
        Dim ftp As FtpConnection
        Dim arr As New ArrayList
        Dim x As Integer = 0, y As Integer = 0
        For x = 0 To sa.Count - 1
            Dim line As String = sa(x)
            If line.EndsWith(": {") And Not line.Contains("dalsatix.request") Then
                Dim key As String = line.Trim("""", " ", ":", "{")
                Dim user, password, host, defaultDir As String
                user = "" : password = "" : host = "" : defaultDir = ""
                Dim createdDate As Date
                For y = x + 1 To sa.Count - 1
                    line = sa(y)
                    If line.Contains("}") Then
                        x = y
                        If user = "" Then Exit For
                        ftp = New FtpConnection
                        ftp.entryName = key.ToUpper
                        ftp.domain = key
                        ftp.hostName = host
                        ftp.username = user
                        ftp.password = password
                        ftp.remoteDir = defaultDir : ftp.defaultFolder = defaultDir : ftp.port = 21
                        ftp.type = contype
                        ftp.creationDate = createdDate
                        arr.Add(ftp)
                        Exit For
                    ElseIf line.Contains("username"": ") Then
                        user = sa.ParseValue(line)
                    ElseIf line.Contains("password"": ") Then
                        password = sa.ParseValue(line)
                    ElseIf line.Contains("host"": ") Or line.Contains("server"": ") Then
                        host = sa.ParseValue(line)
                    ElseIf line.Contains("folder"": ") Or line.Contains("remotefolder"": ") Then
                        defaultDir = sa.ParseValue(line)
                        defaultDir = defaultDir.Replace("\/", "/")
                    ElseIf line.Contains("created_date"": ") Or line.Contains("createdDate"": ") Then
                        Dim datestr As String = sa.ParseValue(line)
                        Dim idx As Integer = datestr.IndexOf(" ")
                        If idx <> -1 Then datestr = datestr.Substring(0, idx)
                        Dim parts() As String = datestr.Split("-")
                        createdDate = New Date(CInt(parts(2)), CInt(parts(1)), CInt(parts(0)))
                    ElseIf line.Contains("subdomain"": ") Then
                        key = sa.ParseValue(line)
                        key &= ".lmsoftsites.example"
                    End If
                Next
            End If
        Next
        Return arr
    End Function

End Class
