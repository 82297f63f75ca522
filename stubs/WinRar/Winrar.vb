' Stand-in for WinRAR, which can't be had here: takes the command line SysaRex gives it,
' "-ibck X <archive> <folder>", and extracts the archive with its paths into the folder,
' handing the work to bsdtar (Debian's libarchive-tools reads RAR and ZIP).
Module Winrar
    Function Main(args As String()) As Integer
        Dim command As Integer = Array.FindIndex(args, Function(a) a.ToUpperInvariant() = "X")
        Dim archive As String = args(command + 1).Replace("\", "/")
        Dim folder As String = args(command + 2).Replace("\", "/")
        Dim tar As Process = Process.Start("bsdtar", "-xf """ & archive & """ -C """ & folder & """")
        tar.WaitForExit()
        Return tar.ExitCode
    End Function
End Module
