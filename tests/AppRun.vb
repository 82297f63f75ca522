' Test helper: one run of the program, as its own process in an app folder of its own with the build,
' its own Temp and UpFileList.xml. Windows are found by their names and clicked with xdotool.
Public Class AppRun
    Implements IDisposable
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "sysarex-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Temp As String = Path.Combine(Dir, "user temp")
    Private Proc As Process
    Private ReadOnly Sleepers As New List(Of Process)

    Public Sub New(Optional upFileList As String = Nothing)
        Directory.CreateDirectory(Temp)
        For Each f In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(f, Path.Combine(Dir, Path.GetFileName(f)))
        Next
        If upFileList IsNot Nothing Then File.WriteAllText(Path.Combine(Dir, "UpFileList.xml"), upFileList)
    End Sub

    Public Sub Start(ParamArray args As String())
        Dim info As New ProcessStartInfo("mono", "SysaRex.Tests.exe " & String.Join(" ", args)) With {
            .WorkingDirectory = Dir, .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        info.EnvironmentVariables("Temp") = Temp
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("PATH") = Path.Combine(Site.Stubs, "bin", "path") & ":" & Environment.GetEnvironmentVariable("PATH")
        Proc = Process.Start(info)
    End Sub

    ' Asks until the control's state passes the check or 30 seconds pass; returns the last state.
    Public Function WaitFor(control As String, check As Func(Of String, Boolean)) As String
        Dim state As String = ""
        For i = 1 To 150
            Proc.StandardInput.WriteLine(control)
            state = Proc.StandardOutput.ReadLine()
            If state Is Nothing OrElse check(state) Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Return state
    End Function

    Public Sub CloseWindow()
        Proc.StandardInput.WriteLine("Close")
    End Sub

    Public Shared Function Bash(command As String) As String
        Dim p = Process.Start(New ProcessStartInfo("bash") With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        p.StandardInput.Write(command)
        p.StandardInput.Close()
        Dim output = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return output
    End Function

    ' The id of the visible window with this name, waiting up to the seconds given; Nothing if none shows.
    Public Function Window(name As String, Optional seconds As Integer = 30) As String
        For i = 0 To seconds * 5
            For Each line In Bash("for w in $(xdotool search --onlyvisible --name .); do echo $w $(xdotool getwindowname $w | tr -d '\r' | tr '\n' '|'); done 2>/dev/null").Split(ChrW(10))
                If line.Substring(line.IndexOf(" ") + 1).TrimEnd("|"c) = name Then Return line.Split(" "c)(0)
            Next
            Threading.Thread.Sleep(200)
        Next
        Return Nothing
    End Function

    Public Sub Click(name As String)
        Dim id = Window(name)
        Assert.True(id IsNot Nothing, "no window " & name)
        Bash("xdotool mousemove --window " & id & " 5 5 click 1")
    End Sub

    ' Starts a copy of sleep under the name given: a process of that name that runs for a minute.
    Public Function Sleeper(name As String) As Process
        File.Copy("/bin/sleep", Path.Combine(Dir, name))
        Sleeper = Process.Start(Path.Combine(Dir, name), "60")
        Sleepers.Add(Sleeper)
    End Function

    Public Function Ended() As Boolean
        Return Proc.WaitForExit(30000)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Proc IsNot Nothing AndAlso Not Proc.HasExited Then Proc.Kill()
        For Each p In Sleepers.Where(Function(s) Not s.HasExited)
            p.Kill()
        Next
        Directory.Delete(Dir, True)
    End Sub
End Class
