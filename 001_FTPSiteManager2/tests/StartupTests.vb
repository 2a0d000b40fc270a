' The start behind the licence, and /init.
<Collection("Program")>
Public Class StartupTests
    Private ReadOnly host As TestHost

    Public Sub New(ByVal host As TestHost)
        Me.host = host
    End Sub

    <Fact>
    Public Sub Start_ListsSavedConnectionsAndDocuments()
        ' OpenMain clears g_connections, so the listed site must come back from the saved store.
        host.SaveConnection("Start site")
        File.WriteAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "start-test.txt"), "x")
        Using form As FormMain = host.OpenMain()
            Assert.Contains("Start site", Names(form.listServer))
            Assert.Contains("start-test.txt", Names(form.listLocal))
            ' Trailing separators are trimmed before comparing, so a CurrentDir ending in "\" or
            ' "/" still equals MyDocuments.
            Assert.Equal(My.Computer.FileSystem.SpecialDirectories.MyDocuments, form.LmSystemCombo1.CurrentDir.TrimEnd("\"c, "/"c))
        End Using
    End Sub

    <Fact>
    Public Sub Init_RunsTheLicenceSetUpOnlyAndEndsCleanly()
        Dim exe As String = GetType(FormMain).Assembly.Location
        ' Runs the program's own assembly under mono with only /init.
        Using init As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """ /init") With {.UseShellExecute = False, .RedirectStandardError = True})
            ' Standard error is read to its end before WaitForExit, so a full pipe can't block the
            ' child. Success means empty stderr and exit code 0.
            Dim errors As String = init.StandardError.ReadToEnd()
            init.WaitForExit()
            Assert.Equal("", errors)
            Assert.Equal(0, init.ExitCode)
        End Using
    End Sub
End Class
