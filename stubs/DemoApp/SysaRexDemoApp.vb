' Stand-in for the updated program of the example (the EntryPoint that SysaRex starts after an update):
' it only shows that it was started.
Module SysaRexDemoApp
    Sub Main()
        MsgBox("SysaRexDemoApp started", MsgBoxStyle.Information, "SysaRexDemoApp")
    End Sub
End Module
