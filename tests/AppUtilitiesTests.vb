Imports System.Net
Imports System.Net.Sockets
Imports App.Core

''' <summary>
''' Each test works on the shared DataDirectory or the shared AppUtilities state, so each one
''' restores or clears what it changes.
''' </summary>
Public Class AppUtilitiesTests

    <Fact>
    Public Sub LoadSettingsReadsTheFile()
        Dim cfg As String = AppUtilities.DataDirectory() & "Application.cfg"
        ' The real settings file is kept so that the Finally block can write it back whatever the
        ' asserts do.
        Dim original As String = IO.File.ReadAllText(cfg)
        Try
            ' The first value holds an "=" and the second line has none. The test expects the
            ' value to keep everything after its first separator and the load to still succeed.
            IO.File.WriteAllText(cfg, "Url = a=b" & vbNewLine & "no separator" & vbNewLine & "StatusServerPort = 9000")
            Assert.True(AppUtilities.LoadSettings())
            ' The key is looked up as "url" with IgnoreCase True, so it matches the file's "Url".
            Assert.Equal("a=b", AppUtilities.SettingsStore.Item("url", "", True))
            Assert.Equal(9000, AppUtilities.StatusServerPort)
            IO.File.Delete(cfg)
            ' With the file gone, LoadSettings must report False.
            Assert.False(AppUtilities.LoadSettings())
        Finally
            IO.File.WriteAllText(cfg, original)
            AppUtilities.LoadSettings()
        End Try
        ' Checked after the restore, so the 9000 from the temporary file must not outlive the
        ' reload.
        Assert.Equal(7162, AppUtilities.StatusServerPort)
    End Sub

    <Fact>
    Public Sub TextFilesAndBase64RoundTripWithAKey()
        ' This gives 3000 numbers below 10007, e.g. i = 2 gives 15838 Mod 10007 = 5831, which
        ' makes a long text with few repeats.
        Dim text As String = String.Join(" ", Enumerable.Range(0, 3000).Select(Function(i) (i * 7919 Mod 10007).ToString()))
        Dim file As String = IO.Path.GetTempFileName()
        Try
            Assert.True(AppUtilities.SaveTextFile(file, text, True, "khóa"))
            Assert.Equal(text, AppUtilities.LoadTextFile(file, True, "khóa"))
            ' Loading without the key must not give back the text that was saved with it.
            Assert.NotEqual(text, AppUtilities.LoadTextFile(file, True))
            Dim saved() As Byte = IO.File.ReadAllBytes(file)
            ' A second handle holds the file open for writing while ReadAllBytesFrom must still
            ' return the saved bytes.
            Using writer As New IO.FileStream(file, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.Read)
                Assert.Equal(saved, App.Data.DataCodec.ReadAllBytesFrom(file))
            End Using
        Finally
            IO.File.Delete(file)
        End Try
        Dim encoded As String = App.Data.DataCodec.EncodeUtf8Base64(text, "khóa")
        ' The key must change the encoding, and decoding with the same key must restore the text.
        Assert.NotEqual(App.Data.DataCodec.EncodeUtf8Base64(text), encoded)
        Assert.Equal(text, App.Data.DataCodec.DecodeUtf8Base64(encoded, "khóa"))
    End Sub

    <Fact>
    Public Sub PruneBackupsSetsAsidePastFiftyMegabytesAndTenFiles()
        Dim packets As String = IO.Path.Combine(AppUtilities.DataDirectory(), "LogPackets")
        ' Leftover packets from other runs would change the counts below.
        If IO.Directory.Exists(packets) Then IO.Directory.Delete(packets, True)
        IO.Directory.CreateDirectory(packets)
        For i As Integer = 1 To 13
            ' Sparse files: "big" passes 50 MB at its ninth file, "small" never does.
            Using big As New IO.FileStream(IO.Path.Combine(packets, "big.log2026010100" & i.ToString("0000") & ".lpkg"), IO.FileMode.Create)
                ' SetLength makes each file 6 × 1024 × 1024 = 6,291,456 bytes without writing
                ' data. Eight of them are 48 MB and nine are 54 MB.
                big.SetLength(6 * 1024 * 1024)
            End Using
            IO.File.WriteAllText(IO.Path.Combine(packets, "small.log2026010100" & i.ToString("0000") & ".lpkg"), "x")
        Next

        AppUtilities.PruneBackups()

        ' Sorting by name fixes the order. The four-digit index keeps names in creation order.
        Dim skipped As String() = IO.Directory.GetFiles(packets, "*.skipped").Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
        ' Of 26 files, only the two lowest-numbered "big" files are set aside. All 13 "small"
        ' files stay.
        Assert.Equal({"big.log20260101000001.lpkg.skipped", "big.log20260101000002.lpkg.skipped"}, skipped)
        Assert.Equal(24, IO.Directory.GetFiles(packets, "*.lpkg").Length)
    End Sub

    <Fact>
    Public Sub BackupFileCopiesIntoLogPackets()
        Dim packets As String = IO.Path.Combine(AppUtilities.DataDirectory(), "LogPackets")
        ' An empty start means the one copy found must come from this call.
        If IO.Directory.Exists(packets) Then IO.Directory.Delete(packets, True)
        Dim source As String = IO.Path.Combine(IO.Path.GetTempPath(), "backup-source.log")
        IO.File.WriteAllText(source, "log lines")
        Try
            AppUtilities.BackupFile(source)
            Dim copies As String() = IO.Directory.GetFiles(packets, "backup-source.log*.lpkg")
            Assert.Single(copies)
            Assert.Equal("log lines", IO.File.ReadAllText(copies(0)))
        Finally
            IO.File.Delete(source)
        End Try
    End Sub

    <Fact>
    Public Sub ActiveConnectionCountSkipsDuplicateDeadAndDisconnectedEntries()
        ' Port 0 lets the system choose a free port, which is read back on the next line.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        Dim connected As New List(Of Socket)
        For i As Integer = 1 To 4
            Dim s As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            s.Connect(IPAddress.Loopback, port)
            connected.Add(s)
        Next
        Try
            AppUtilities.Connections.Clear()
            ' The list holds a duplicate a|1, a dead entry, one with no socket, one with an
            ' unconnected socket and a Nothing.
            AppUtilities.Connections.AddRange({
                New AppDomainObject With {.Appname = "a", .Instancename = "1", .Sender = connected(0)},
                New AppDomainObject With {.Appname = "a", .Instancename = "1", .Sender = connected(1)},
                New AppDomainObject With {.Appname = "a", .Instancename = "2", .Sender = connected(2)},
                New AppDomainObject With {.Appname = "b", .Instancename = "1", .Sender = connected(3), .IsDead = True},
                New AppDomainObject With {.Appname = "c", .Instancename = "1"},
                New AppDomainObject With {.Appname = "d", .Instancename = "1", .Sender = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)},
                Nothing})
            ' Only a|1, counted once, and a|2 remain.
            Assert.Equal(2, AppUtilities.ActiveConnectionCount)
        Finally
            AppUtilities.Connections.Clear()
            connected.ForEach(Sub(s) s.Close())
            listener.Stop()
        End Try
    End Sub

End Class
