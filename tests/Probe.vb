' Test helper: the test project is also a program. Copied beside SysaRex.exe and started there, it runs
' SysaRex in its own process through SysaRex's own entry point, with cross-thread calls to controls
' checked as under a debugger, and answers each control name read on standard input with that control
' of the main window: a ListView's rows, or any other's Enabled and Text;
' "Close" closes the main window as its close box does.
Module Probe
    <STAThread>
    Sub Main(args As String())
        Dim answering As New Threading.Thread(AddressOf Answer) With {.IsBackground = True}
        answering.Start()
        Control.CheckForIllegalCrossThreadCalls = True
        GetType(SysaRex.Form1).Assembly.EntryPoint.Invoke(Nothing, New Object() {args})
    End Sub

    Private Sub Answer()
        Dim name As String = Console.ReadLine()
        Do While name IsNot Nothing
            Dim form As Form = Application.OpenForms("Form1")
            If name = "Close" Then
                form.BeginInvoke(New MethodInvoker(AddressOf form.Close))
            Else
                Console.WriteLine(If(form Is Nothing, "", CStr(form.Invoke(Function() Describe(form.Controls.Find(name, True)(0))))))
            End If
            name = Console.ReadLine()
        Loop
    End Sub

    Private Function Describe(c As Control) As String
        If TypeOf c Is ListView Then
            Return String.Join("|", From i As ListViewItem In CType(c, ListView).Items
                                    Select String.Join(" ", From s As ListViewItem.ListViewSubItem In i.SubItems Select s.Text))
        End If
        Return c.Enabled & " " & c.Text.Replace(vbCrLf, "|")
    End Function
End Module
