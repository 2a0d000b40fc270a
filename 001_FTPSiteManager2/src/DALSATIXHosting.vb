Imports System.Text
Imports System.Net
Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Keeps one shared connection list that the fetch methods fill and merge into, plus the last error
''' text for callers to read after a fetch. The serial and key given to the constructor go into the
''' account-websites request path.
''' </summary>
Public Class DALSATIXHosting
    ''' <summary>
    ''' Cleared at the start of each fetch, then set to the service's message or the network
    ''' exception's message on failure. An empty value after a fetch means no error was recorded.
    ''' </summary>
    Public m_lastError As String = ""
    ''' <summary>
    ''' Holds FtpConnection objects. Entries pile up across calls and are only discarded when
    ''' LoadAllServers replaces the list.
    ''' </summary>
    Public m_servers As New ArrayList
    Private m_serial As String
    Private m_key As String

    Public Sub New(ByVal serial As String, ByVal key As String)
        m_serial = serial
        m_key = key
    End Sub

    Public Sub LoadAllServers()
        ' A fresh list drops entries from earlier fetches and from the registry before the web
        ' fetch merges its results in.
        m_servers = New ArrayList
        FetchWebSolutions()
    End Sub

    Public Sub LoadFTPCopyDirConnection()
        Dim key As RegistryKey
        ' The key is opened read-only. When it is absent, nothing is added to the list.
        key = Registry.CurrentUser.OpenSubKey("Software\DalsaTix\FTPCoyDirConfiguration", False)
        If key IsNot Nothing Then
            Dim connection As New FtpConnection
            ' Each value is read inside its own Try. A missing or unconvertible value leaves just
            ' that field unset and the entry is still added.
            Try : connection.hostName = key.GetValue("Server") : Catch : End Try
            Try : connection.username = key.GetValue("Login") : Catch : End Try
            Try : connection.password = key.GetValue("Password") : Catch : End Try
            ' The default folder copies the remote directory only if that read succeeded. If the
            ' read throws, both fields stay unset.
            Try : connection.remoteDir = key.GetValue("ServerPath") : connection.defaultFolder = connection.remoteDir : Catch : End Try
            connection.domain = "" : connection.entryName = "DALSATIX FTPCopyDir" : connection.port = 21
            m_servers.Add(connection)
        End If
    End Sub

    Public Sub FetchWebSolutions()
        ' The wait form is shown and DoEvents runs so it can paint before the blocking request.
        ' The outer Finally closes it on every path, including exceptions that propagate to the
        ' caller.
        Dim waitForm As New FormWait
        waitForm.Show() : Application.DoEvents()
        Try
            m_lastError = ""
            Dim lang As String = "en"
            ' Only French, Spanish, Dutch and German pass through unchanged. Any other UI
            ' language, for example "it", is sent as "en".
            Select Case System.Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName
                Case "fr" : lang = "fr"
                Case "es" : lang = "es"
                Case "nl" : lang = "nl"
                Case "de" : lang = "de"
                Case Else : lang = "en"
            End Select

            Dim url As String = "http://bridge.dalsatix.example/dalsatix/bridge/wc/getAccountWebsites/" & lang & "/" & m_serial & "/" & m_key
            Dim request As WebRequest = WebRequest.Create(url)
            ' The timeout is in milliseconds, so the request gives up after 10 seconds and raises
            ' a WebException.
            request.Timeout = 10000
            Try
                Dim answer As String
                Using resp As WebResponse = request.GetResponse, sr As New StreamReader(resp.GetResponseStream)
                    answer = sr.ReadToEnd
                End Using
                Dim unicodeEscape As New System.Text.RegularExpressions.Regex("\\[uU]([0-9A-Fa-f]{4})")
                answer = unicodeEscape.Replace(answer, New System.Text.RegularExpressions.MatchEvaluator(Function(match As System.Text.RegularExpressions.Match) ChrW(Int32.Parse(match.Value.Substring(2), System.Globalization.NumberStyles.HexNumber)).ToString))
                ' The reply is handled as lines of text, not as a parsed object. Every later
                ' lookup depends on each field sitting on its own line.
                Dim lines As New StringArray(answer)
                Dim successIndex As Integer = lines.LocateTag("success")
                Dim success As String = lines(successIndex)
                ' This is a substring test, so any success line containing "true" counts as
                ' success.
                If success.Contains("true") Then
                    'load connections from JSON code
                    Dim fetchedServers As ArrayList = ParseJSON(lines, FtpConnection.ConnectionType.WEBSOLUTION)
                    ' A fetched entry whose domain equals that of an existing FTP-type entry
                    ' overwrites that entry's host, port, credentials, folders and date, while
                    ' keeping its name and type. All matching entries are updated. Entries of any
                    ' other type never match, so those fetched entries are appended.
                    For Each fetched As FtpConnection In fetchedServers
                        Dim updated As Boolean = False
                        For Each known As FtpConnection In m_servers
                            If fetched.domain = known.domain And known.type = FtpConnection.ConnectionType.FTP Then
                                updated = True
                                known.hostName = fetched.hostName
                                known.port = fetched.port
                                known.username = fetched.username
                                known.password = fetched.password
                                known.remoteDir = fetched.remoteDir : known.defaultFolder = fetched.defaultFolder
                                known.creationDate = fetched.creationDate
                            End If
                        Next
                        If updated = False Then m_servers.Add(fetched)
                    Next
                Else
                    ' On failure the message is read from the line after the success line. For
                    ' example, "message": "Bad key" becomes Bad key once the prefix and the
                    ' surrounding quotes are removed.
                    Dim msg As String = lines(successIndex + 1)
                    msg = msg.Replace("""message"": ", "")
                    msg = msg.Trim("""")
                    m_lastError = msg
                End If
            Catch ex As WebException
                m_lastError = ex.Message
            End Try
        Finally
            waitForm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same request, decode, success-check and merge steps as FetchWebSolutions. It
    ''' calls a trial-activation address built from the lowercased code and tags the parsed entries
    ''' as TRIAL.
    ''' </summary>
    Public Sub FetchDemoHosting(ByVal code As String)
        Dim waitForm As New FormWait
        waitForm.Show() : Application.DoEvents()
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
            Dim request As WebRequest = WebRequest.Create(url)
            request.Timeout = 10000
            Try
                Dim answer As String
                Using resp As WebResponse = request.GetResponse, sr As New StreamReader(resp.GetResponseStream)
                    answer = sr.ReadToEnd
                End Using
                Dim unicodeEscape As New System.Text.RegularExpressions.Regex("\\[uU]([0-9A-Fa-f]{4})")
                answer = unicodeEscape.Replace(answer, New System.Text.RegularExpressions.MatchEvaluator(Function(match As System.Text.RegularExpressions.Match) ChrW(Int32.Parse(match.Value.Substring(2), System.Globalization.NumberStyles.HexNumber)).ToString))
                Dim lines As New StringArray(answer)
                Dim successIndex As Integer = lines.LocateTag("success")
                Dim success As String = lines(successIndex)
                If success.Contains("true") Then
                    'load connections from JSON code
                    Dim fetchedServers As ArrayList = ParseJSON(lines, FtpConnection.ConnectionType.TRIAL)
                    For Each fetched As FtpConnection In fetchedServers
                        Dim updated As Boolean = False
                        For Each known As FtpConnection In m_servers
                            If fetched.domain = known.domain And known.type = FtpConnection.ConnectionType.FTP Then
                                updated = True
                                known.hostName = fetched.hostName
                                known.port = fetched.port
                                known.username = fetched.username
                                known.password = fetched.password
                                known.remoteDir = fetched.remoteDir : known.defaultFolder = fetched.defaultFolder
                                known.creationDate = fetched.creationDate
                            End If
                        Next
                        If updated = False Then m_servers.Add(fetched)
                    Next
                Else
                    Dim msg As String = lines(successIndex + 1)
                    msg = msg.Replace("""message"": ", "")
                    msg = msg.Trim("""")
                    m_lastError = msg
                End If
            Catch ex As WebException
                m_lastError = ex.Message
            End Try
        Finally
            waitForm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Walks the lines looking for object openings of the form name: { and gathers known fields
    ''' until the next closing brace. It returns one connection per block that has a username, in
    ''' reply order.
    ''' </summary>
    Private Function ParseJSON(ByRef lines As StringArray, ByVal connectionType As FtpConnection.ConnectionType) As ArrayList
        Dim connection As FtpConnection
        Dim servers As New ArrayList
        Dim x As Integer = 0, y As Integer = 0
        For x = 0 To lines.Count - 1
            Dim line As String = lines(x)
            ' The opening line that contains the request marker is skipped, so the echoed request
            ' object is never treated as a server.
            If line.EndsWith(": {") And Not line.Contains("dalsatix.request") Then
                ' Quotes, spaces, colons and braces are trimmed from both ends, so "example.org":
                ' { gives example.org.
                Dim key As String = line.Trim("""", " ", ":", "{")
                Dim user, password, host, defaultDir As String
                user = "" : password = "" : host = "" : defaultDir = ""
                ' If a block has no date field, this stays at Date's default value.
                Dim createdDate As Date
                For y = x + 1 To lines.Count - 1
                    line = lines(y)
                    ' Any line containing a closing brace ends the block, even when the brace is
                    ' inside a value.
                    If line.Contains("}") Then
                        ' Setting x to the closing line makes the outer loop resume after this
                        ' block.
                        x = y
                        ' A block with no username produces no connection.
                        If user = "" Then Exit For
                        connection = New FtpConnection
                        ' The key may already have been replaced by a subdomain line inside the
                        ' block. The entry name is its uppercase form and the domain keeps the
                        ' original case.
                        connection.entryName = key.ToUpper
                        connection.domain = key
                        connection.hostName = host
                        connection.username = user
                        connection.password = password
                        connection.remoteDir = defaultDir : connection.defaultFolder = defaultDir : connection.port = 21
                        connection.type = connectionType
                        connection.creationDate = createdDate
                        servers.Add(connection)
                        Exit For
                    ElseIf line.Contains("username"": ") Then
                        user = lines.ParseValue(line)
                    ElseIf line.Contains("password"": ") Then
                        password = lines.ParseValue(line)
                    ElseIf line.Contains("host"": ") Or line.Contains("server"": ") Then
                        host = lines.ParseValue(line)
                    ElseIf line.Contains("folder"": ") Or line.Contains("remotefolder"": ") Then
                        defaultDir = lines.ParseValue(line)
                        ' JSON-escaped slashes are restored, so \/www\/ becomes /www/.
                        defaultDir = defaultDir.Replace("\/", "/")
                    ElseIf line.Contains("created_date"": ") Or line.Contains("createdDate"": ") Then
                        Dim datestr As String = lines.ParseValue(line)
                        ' Only the text before the first space is kept. It is split on hyphens and
                        ' read day-month-year, so "dd-mm-yyyy hh:mm" gives Date(yyyy, mm, dd).
                        Dim spaceIndex As Integer = datestr.IndexOf(" ")
                        If spaceIndex <> -1 Then datestr = datestr.Substring(0, spaceIndex)
                        Dim parts() As String = datestr.Split("-")
                        createdDate = New Date(CInt(parts(2)), CInt(parts(1)), CInt(parts(0)))
                    ElseIf line.Contains("subdomain"": ") Then
                        ' The subdomain value plus a fixed suffix replaces the block's key. It
                        ' sets the domain only when this line comes before the closing brace.
                        key = lines.ParseValue(line)
                        key &= ".lmsoftsites.example"
                    End If
                Next
            End If
        Next
        Return servers
    End Function

End Class
