' Test helper: the example update site that stubs/setup.sh lays out, copied to a folder of its own
' and served on a free port of 127.0.0.1 by Python's http.server.
Public Class Site
    Implements IDisposable
    Public Shared ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs"))
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "sysarex-site-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Port As Integer
    Private ReadOnly Server As Process

    Shared Sub New()
        AppRun.Bash("bash '" & Stubs & "/setup.sh'")
    End Sub

    Public Sub New()
        Directory.CreateDirectory(Dir)
        For Each f In Directory.GetFiles(Path.Combine(Stubs, "bin", "site"))
            File.Copy(f, Path.Combine(Dir, Path.GetFileName(f)))
        Next
        Port = FreePort()
        Server = Process.Start(New ProcessStartInfo("python3", "-m http.server " & Port & " --bind 127.0.0.1 --directory " & Dir) With {.UseShellExecute = False, .RedirectStandardError = True})
        For i = 1 To 50
            Try
                Using client As New Net.Sockets.TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
    End Sub

    Public Shared Function FreePort() As Integer
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
    End Function

    ' The example's installed UpFileList.xml (an older version), pointed at port of 127.0.0.1.
    Public Shared Function Installed(port As Integer) As String
        Return File.ReadAllText(Path.Combine(Stubs, "example", "UpFileList.xml")).Replace(":8765/", ":" & port & "/")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill()
        Directory.Delete(Dir, True)
    End Sub
End Class
