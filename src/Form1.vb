Imports System.IO
Imports System.Net
Imports DevExpress.XtraEditors
Imports System.Threading

Public Class Form1
    ''' <summary>
    ''' Sunday is DayOfWeek 0, so this is midnight of the current week's Sunday: on a Wednesday (3),
    ''' today at 00:00 minus 3 days gives Sunday 00:00.
    ''' </summary>
    Private WeekStart As DateTime = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0).AddDays(-Convert.ToInt64(Now.DayOfWeek))
    ''' <summary>
    ''' Saturday 23:59:59 of the same week: on a Wednesday, 6 - 3 = 3 days are added to today at
    ''' 23:59:59.
    ''' </summary>
    Private WeekEnd As DateTime = New Date(Now.Year, Now.Month, Now.Day, 23, 59, 59).AddDays(6 - Convert.ToInt64(Now.DayOfWeek))
    ''' <summary>
    ''' Ends in a backslash, so file and folder names are appended to it directly.
    ''' </summary>
    Dim AppPath As String = My.Application.Info.DirectoryPath & "\"
    Dim XmlFilePath As String = AppPath & "UpFileList.xml"
    ''' <summary>
    ''' Holds the local manifest while Form1_Load reads Url and FolderName. CheckUpdate and
    ''' UpdateComplete then reload it from the downloaded server manifest, so Startexe and RunThread
    ''' read server values.
    ''' </summary>
    Dim UpDateXml As New System.Xml.XmlDocument
    ''' <summary>
    ''' Reloaded from the local manifest before each version comparison, so the comparison sees the
    ''' current local Version.
    ''' </summary>
    Dim UpDateXmlCheck As New System.Xml.XmlDocument
    ''' <summary>
    ''' Read from the local manifest's Updater/Url node. DownUpdateFile appends the relative file
    ''' path with no separator, so any separator must already be part of this value.
    ''' </summary>
    Dim Url As String = ""
    ''' <summary>
    ''' Set in Form1_Load to the Temp environment folder plus a backslash. Downloads are written
    ''' here and the archive is extracted here.
    ''' </summary>
    Dim TempPath As String = ""
    ''' <summary>
    ''' RunThread sets this before it invokes UpdateComplete, which reads it to choose between
    ''' installing and reporting a failed download.
    ''' </summary>
    Dim downloadSucceeded As Boolean
    Dim jieya As Boolean
    ''' <summary>
    ''' Set False on entry to Install and True only after the copy completes; UpdateComplete stops
    ''' before replacing the local manifest when it is False.
    ''' </summary>
    Dim anzhuang As Boolean
    Dim uEnd
    Public CheckOpen As Boolean = True
    ''' <summary>
    ''' Runs CheckUpdate off the UI thread; it is started at the end of Form1_Load.
    ''' </summary>
    Public t1 As Thread
    ''' <summary>
    ''' Element 0 is the executable path, so Length &lt;= 1 means no arguments. That is the silent
    ''' mode: the form is hidden, and failures show a TipMessage and exit. With arguments, the form
    ''' stays visible and failures are logged to TextBox1.
    ''' </summary>
    Public Arge As String()

    ''' <summary>
    ''' The shared constructor runs once, before the first Form1 is created, so the skins are
    ''' registered before any skinned form appears.
    ''' </summary>
    Shared Sub New()
        DevExpress.UserSkins.BonusSkins.Register()
        DevExpress.Skins.SkinManager.EnableFormSkins()
    End Sub

    ''' <summary>
    ''' A single match returns its PID with no separator, several matches give "12;40;" with a
    ''' trailing separator, and no match gives an empty string. Splitting on ";" in JY finds the PID
    ''' in every case.
    ''' </summary>
    Public Function ProcessPidOnly(ByVal ProcessName As String) As String
        Dim ps As Process() = Process.GetProcessesByName(ProcessName)
        Dim stmp As String = ""
        If ps.Length = 1 Then
            stmp = ps(0).Id.ToString
        Else
            For i = 0 To ps.Length - 1
                stmp &= ps(i).Id & ";"
            Next
        End If
        Return stmp
    End Function

    ''' <summary>
    ''' Strips ".exe" from the name and kills processes whose name equals the rest, in enumeration
    ''' order. The first exception ends the loop with False, and later matches are left running.
    ''' </summary>
    Private Function KillExe(ByVal s As String) As Boolean
        Try
            Dim ps As Process() = Process.GetProcesses
            For Each p As Process In ps
                If p.ProcessName = s.Replace(".exe", "") Then
                    p.Kill()
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' True only for an existing file longer than zero bytes, so an empty download counts as
    ''' missing. Only ApplicationException is caught; other exceptions from FileInfo reach the
    ''' caller.
    ''' </summary>
    Public Function FileTrue(ByVal str As String) As Boolean
        Try
            If File.Exists(str) Then
                Dim objFInfo As New FileInfo(str)
                If objFInfo.Length <= 0 Then
                    FileTrue = False
                Else
                    FileTrue = True
                End If
                objFInfo = Nothing
            Else
                FileTrue = False
            End If
        Catch ex As ApplicationException
            FileTrue = False
        End Try
        GC.Collect()
    End Function

    Public Function FolderTrue(ByVal str As String) As Boolean
        Try
            If Directory.Exists(str) Then
                FolderTrue = True
            Else
                FolderTrue = False
            End If
        Catch ex As ApplicationException
            FolderTrue = False
        End Try
        GC.Collect()
    End Function

    ''' <summary>
    ''' Takes a file path and creates each missing ancestor folder, stopping before the last
    ''' segment. For "C:\Temp\a\b.rar" the four parts give "C:\", "C:\Temp\" and "C:\Temp\a\". For a
    ''' folder path, only its parents are ensured.
    ''' </summary>
    Private Sub CreateDirtory(ByVal path As String)
        If File.Exists(path) = False Then

            Dim arr() As String = Split(path, "\")
            Dim midisk As String = String.Empty
            For i As Integer = 0 To arr.Length - 2
                midisk = midisk & arr(i).Trim & "\"
                If Directory.Exists(midisk) = False Then
                    Directory.CreateDirectory(midisk)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Reads the whole response into one buffer sized from Content-Length, then writes it under
    ''' TempPath using the same relative path. Progress goes to ListView1 row RowIndex through
    ''' Invoke. Returns False for a non-positive length or a WebException. An OverflowException from
    ''' CInt on a length above Integer.MaxValue is not caught here.
    ''' </summary>
    Private Function DownUpdateFile(ByVal FileStr As String, ByVal RowIndex As Integer) As Boolean
        Dim totalLenght As Long = 0
        DownUpdateFile = True
        Try
            ' URLs use forward slashes, while manifest paths may use backslashes.
            FileStr = FileStr.Replace("\", "/")
            Dim request As WebRequest = System.Net.WebRequest.Create(Url & FileStr)
            Dim response As WebResponse = request.GetResponse()
            totalLenght = response.ContentLength
            ' Content-Length is -1 when the header is absent, and a zero or negative size cannot
            ' size the buffer, so both count as failures.
            If totalLenght <= 0 Then
                response.Close()
                Me.Invoke(New EventHandler(AddressOf ListViewRef), RowIndex & "|失败", EventArgs.Empty)
                DownUpdateFile = False
                Exit Function
            End If
            Dim downloaded As Double = 0
            ' Invoke lets this work both from t1 (through CheckUpdate) and from the UI thread
            ' (through Button1); from the UI thread the call runs at once.
            Me.Invoke(New EventHandler(AddressOf ProgressBarRef), 0, EventArgs.Empty)
            Me.Invoke(New EventHandler(AddressOf ProgressBarMax), CInt(totalLenght), EventArgs.Empty)
            Dim r As Stream = response.GetResponseStream
            ' Read fills the buffer in order: each call writes at offset total and asks for the
            ' remaining sf bytes.
            Dim b(totalLenght - 1) As Byte
            Dim sf As Integer = b.Length
            Dim k, total As Integer
            ' totalLenght never changes inside the loop. The exit comes from Read returning 0,
            ' either at end of stream or once sf reaches 0 and zero bytes are requested.
            While totalLenght > 0
                Application.DoEvents()
                k = r.Read(b, total, sf)
                If k = 0 Then
                    Exit While
                End If
                total += k
                sf -= k
                downloaded += k
                ' The bar is first set to the raw byte count, then to the scaled value below; the
                ' second call is the one that remains.
                Me.Invoke(New EventHandler(AddressOf ProgressBarRef), downloaded, EventArgs.Empty)
                Dim receive As Single = total / 1024
                Dim all As Single = b.Length / 1024
                ' With 512 of 2048 bytes received, receive is 0.5 KB and all is 2 KB, so i_prog is
                ' 25.
                Dim i_prog As Integer = Convert.ToInt32(receive / all * 100)
                Me.Invoke(New EventHandler(AddressOf ProgressBarRef), Convert.ToInt32(ProgressBar1.Maximum * (receive / all)), EventArgs.Empty)
                Me.Invoke(New EventHandler(AddressOf ListViewRef), RowIndex & "|" & i_prog.ToString & "%", EventArgs.Empty)
            End While
            FileStr = FileStr.Replace("/", "\")
            CreateDirtory(TempPath & FileStr)
            ' OpenOrCreate does not truncate an existing file. CheckUpdate deletes the manifest
            ' and Form1_Load deletes the archive beforehand, so the written bytes make up the
            ' whole file.
            Dim objFSt As New FileStream(TempPath & FileStr, FileMode.OpenOrCreate, FileAccess.Write)
            objFSt.Write(b, 0, b.Length)
            r.Close()
            objFSt.Close()
        Catch ex As System.Net.WebException
            Me.Invoke(New EventHandler(AddressOf ListViewRef), RowIndex & "|" & ex.Message, EventArgs.Empty)
            DownUpdateFile = False
        End Try
    End Function

    ''' <summary>
    ''' Runs on the UI thread through Invoke from RunThread. If the download succeeded and the
    ''' server version is still newer, it extracts the archive into TempPath and copies the
    ''' extracted folder over the application folder. It then moves the server manifest over the
    ''' local one and enables Button3.
    ''' </summary>
    Public Sub UpdateComplete(ByVal sender As Object, ByVal e As EventArgs)
        UpDateXml.Load(TempPath & "UpFileList.xml")
        UpDateXmlCheck.Load(XmlFilePath)
        If downloadSucceeded = True Then
            Me.Cursor = Cursors.Default
            Dim strBak As String = ""
            TextBox1.Text = TextBox1.Text & "下载成功，开始安装...!" & vbCrLf
            ' Versions are re-checked against freshly loaded manifests; an equal or older server
            ' version is reported as a configuration error.
            If CompareValue(UpDateXml.SelectNodes("/AutoUpdater/Application/Version").Item(0).InnerText, UpDateXmlCheck.SelectNodes("/AutoUpdater/Application/Version").Item(0).InnerText) = True Then
                strBak = AppPath & UpDateXml.SelectNodes("/AutoUpdater/Application/FolderName").Item(0).Value
                ' Extracts the downloaded archive into TempPath itself. Install then looks for the
                ' folder at the archive path minus its last four characters.
                JY(TempPath & UpDateXml.SelectNodes("/AutoUpdater/Application/FolderName").Item(0).InnerText, TempPath)
                Install(TempPath & UpDateXml.SelectNodes("/AutoUpdater/Application/FolderName").Item(0).InnerText, strBak)
                ' Only Install's flag decides success here. A failed extraction shows up as
                ' Install finding no extracted folder.
                If anzhuang Then
                    TextBox1.Text = TextBox1.Text & "安装成功!" & vbCrLf
                Else
                    TextBox1.Text = TextBox1.Text & "安装失败!" & vbCrLf
                    Exit Sub
                End If
            Else
                TextBox1.Text = TextBox1.Text & UpDateXml.SelectNodes("/AutoUpdater/Application/FolderName").Item(0).InnerText & "安装失败,配置信息出错!" & vbCrLf
                Exit Sub
            End If
            ' The manifest is moved only after a successful install. A failed install leaves the
            ' older local Version in place, so the next run offers the update again.
            strBak = AppPath & "UpFileList.xml"
            CopyFile(TempPath & "UpFileList.xml", strBak)
            Me.Button3.Enabled = True
        Else
            TextBox1.Text = TextBox1.Text & "下载文件失败!" & vbCrLf
        End If
    End Sub

    ''' <summary>
    ''' EntryPoint comes from UpDateXml, which holds the server manifest by now, and is resolved
    ''' against AppPath. If the launch fails, only a message is shown, and Button3_Click exits
    ''' afterwards.
    ''' </summary>
    Private Sub Startexe()
        Try
            System.Diagnostics.Process.Start(AppPath & UpDateXml.SelectNodes("/AutoUpdater/Application/EntryPoint").Item(0).InnerText)
            Environment.Exit(0)
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("软件自动更新完毕,但自动启动未成功,需手动启动[" & UpDateXml.SelectNodes("/AutoUpdater/Application/EntryPoint").Item(0).InnerText & "]软件!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Acts as a move: the source is deleted after copying. It does nothing if the source is
    ''' missing or empty.
    ''' </summary>
    Public Sub CopyFile(ByVal sourcePath As String, ByVal objPath As String)
        If FileTrue(sourcePath) = False Then
            Exit Sub
        End If
        CreateDirtory(objPath)
        ' File.Delete raises no error for a missing file, so a first install also passes through
        ' here.
        File.Delete(objPath)
        File.Copy(sourcePath, objPath, True)
        File.Delete(sourcePath)
    End Sub
    ''' <summary>
    ''' Starts the external archiver hidden with the X command to extract sourcePath into objPath.
    ''' It polls every 100 ms until that PID no longer appears among processes named Winrar, showing
    ''' progress in ListView1 row 1.
    ''' </summary>
    Public Sub JY(ByVal sourcePath As String, ByVal objPath As String)
        jieya = False
        Try
            If FileTrue(sourcePath) = False Then
                TextBox1.Text = TextBox1.Text & "安装包丢失...!" & vbCrLf
                Exit Sub
            End If
            ' Both arguments are wrapped in Chr(34), so a quote inside the path would break the
            ' command-line quoting; such paths are rejected.
            If sourcePath.IndexOf(Chr(34)) >= 0 Then
                TextBox1.Text = TextBox1.Text & "安装包丢失...!" & vbCrLf
                Exit Sub
            End If
            Dim pid As Integer = Shell("C:\Program Files\WinRar\Winrar.exe -ibck X " & Chr(34) & sourcePath & Chr(34) & " " & Chr(34) & objPath & Chr(34), AppWinStyle.Hide)
            Dim j As Integer = 0
            ' j rises by one per 100 ms pass and stops at 99, so the bar sits at 99% after about
            ' 9.9 seconds until the process ends. This reflects elapsed time, not extraction
            ' progress.
            While pid > 0
                If j < 99 Then
                    j = j + 1
                End If
                ' JY is reached through UpdateComplete on the UI thread, so ProgressBar1 is set
                ' directly. Me.Invoke from the UI thread runs the call at once.
                ProgressBar1.Value = Convert.ToInt32(ProgressBar1.Maximum * (j / 100.0))
                Me.Invoke(New EventHandler(AddressOf ListViewRef), 1 & "|" & j.ToString & "%", EventArgs.Empty)
                If Array.IndexOf(Split(ProcessPidOnly("Winrar"), ";"), pid.ToString) < 0 Then '不含本次解压的进程 说明进程已结束
                    ProgressBar1.Value = ProgressBar1.Maximum
                    Me.Invoke(New EventHandler(AddressOf ListViewRef), 1 & "|100%", EventArgs.Empty)
                    Exit While
                End If
                Thread.Sleep(100)

            End While


            jieya = True
        Catch ex As Exception
            TextBox1.Text = TextBox1.Text & "安装包解压失败...!" & vbCrLf
        End Try
    End Sub
    Public Sub Install(ByVal sourcePath As String, ByVal objPath As String)
        anzhuang = False
        ' Removes four characters, the length of ".rar": "C:\Temp\app.rar" becomes "C:\Temp\app",
        ' the folder extraction is expected to produce.
        sourcePath = Mid(sourcePath, 1, Len(sourcePath) - 4)
        Try
            If FolderTrue(sourcePath) = False Then
                TextBox1.Text = TextBox1.Text & "安装包解压文件丢失...!" & vbCrLf
                Exit Sub
            End If
            CreateDirtory(objPath)
            ' Overwrite is True, so existing files are replaced. Files present only in objPath are
            ' kept.
            My.Computer.FileSystem.CopyDirectory(sourcePath, objPath, True)
            SearchFiles(sourcePath)
            anzhuang = True
        Catch ex As Exception
            TextBox1.Text = TextBox1.Text & "安装文件复制失败...!" & vbCrLf
        End Try
    End Sub


    ''' <summary>
    ''' Dir$ keeps one shared enumeration, and a nested call would restart it. Subfolder names are
    ''' therefore collected first and recursed into only after this folder's listing ends; file
    ''' names go into ListView2.
    ''' </summary>
    Sub SearchFiles(ByVal MyPath As String)  '逐一列出目录
        Dim s As String
        Dim c As Long
        Dim d() As String
        d = Nothing
        If Strings.Right(MyPath, 1) <> "\" Then MyPath = MyPath & "\"
        ' Besides normal files, the mask admits folders, read-only and hidden entries.
        s = Dir$(MyPath, FileAttribute.Directory Or FileAttribute.ReadOnly Or FileAttribute.Hidden)
        Do While s <> ""
            If s <> "." And s <> ".." Then
                If (GetAttr(MyPath & s) And FileAttribute.Directory) = FileAttribute.Directory Then
                    c = c + 1
                    ' The array grows to c + 1 slots but the name is stored at c - 1. After two
                    ' folders, d has three slots with names at 0 and 1.
                    ReDim Preserve d(c)
                    d(c - 1) = s
                Else
                    ListView2.Items.Add(s)
                End If
            End If
            s = Dir$()
        Loop
        ' The upper bound c - 1 is evaluated once, before c is reused as the counter, so this
        ' visits 0 to count - 1. With no subfolders it is 0 To -1, which never indexes the empty
        ' d.
        For c = 0 To c - 1
            Call SearchFiles(MyPath & d(c))
        Next
        ReDim d(0)
    End Sub

    ''' <summary>
    ''' The value travels in sender because the call goes through an EventHandler delegate and
    ''' Invoke. Any conversion error is swallowed.
    ''' </summary>
    Public Sub ProgressBarMax(ByVal sender As Object, ByVal e As EventArgs) '设置进度条
        Try
            ProgressBar1.Maximum = CInt(sender.ToString)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ProgressBarRef(ByVal sender As Object, ByVal e As EventArgs) '刷新进度条
        Try
            ' Val parses the leading number of the text. A value outside Minimum..Maximum throws
            ' inside the Try, and the bar is left unchanged.
            ProgressBar1.Value = Convert.ToInt32(Val(sender.ToString))
        Catch ex As Exception
        End Try
    End Sub
    Public Sub ListViewRef(ByVal sender As Object, ByVal e As EventArgs) '刷新进度条
        Try
            ' sender is "row|text". A negative row, used for the manifest download, updates
            ' nothing, and an index with no row yet fails silently. Row 0 is the archive download
            ' and row 1 is extraction.
            Dim str As String() = Split(sender.ToString, "|")
            If str.Length > 1 Then
                If Convert.ToInt32(str(0)) >= 0 Then
                    ListView1.Items(CInt(str(0))).SubItems(1).Text = str(1)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Function CompareValue(ByVal str1 As String, ByVal str2 As String) As Boolean
        Dim r As Boolean
        Try

            r = False
            Dim str1_array(), str2_array() As String
            str1_array = Split(str1, ".")
            str2_array = Split(str2, ".")
            ReDim Preserve str1_array(3), str2_array(3)
            If Val(str1_array(0)) > Val(str2_array(0)) Then
                r = True
            ElseIf Val(str1_array(0)) < Val(str2_array(0)) Then
                r = False
            Else
                If Val(str1_array(1)) > Val(str2_array(1)) Then
                    r = True
                ElseIf Val(str1_array(1)) < Val(str2_array(1)) Then
                    r = False
                Else
                    If Val(str1_array(2)) > Val(str2_array(2)) Then
                        r = True
                    ElseIf Val(str1_array(2)) < Val(str2_array(2)) Then
                        r = False
                    Else
                        If Val(str1_array(3)) > Val(str2_array(3)) Then
                            r = True
                        ElseIf Val(str1_array(3)) < Val(str2_array(3)) Then
                            r = False
                        Else
                            r = False
                        End If

                    End If
                End If
            End If
        Catch ex As ApplicationException
            r = False
        End Try
        GC.Collect()
        Return r
    End Function

    ''' <summary>
    ''' Records the arguments and, in silent mode, applies the CheckWeeks.txt skip. It then checks
    ''' the network, reads Url and FolderName from the local manifest, clears leftovers from an
    ''' earlier run in Temp, and starts t1.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Button1.Enabled = False
            Arge = Environment.GetCommandLineArgs()
            Dim wjnr As String = ""
            ' Each argument is prepended, so "a" then "b" produce "b,a,".
            For Each item In Arge
                wjnr = item & "," & wjnr
            Next
            File.WriteAllText(Application.StartupPath & "\GetCommandLineArgs.txt", wjnr, System.Text.Encoding.GetEncoding("GB2312"))

            If Arge.Length <= 1 Then
                Me.Hide()
                Try
                    ' A missing file is created empty and the run continues. A non-empty file is
                    ' read as "start,end", and a silent run exits when today falls in that range.
                    ' Any parse error also exits.
                    If Not File.Exists(Application.StartupPath & "\CheckWeeks.txt") Then
                        System.IO.File.WriteAllText(Application.StartupPath & "\CheckWeeks.txt", "", System.Text.Encoding.UTF8) '输出txt
                    Else
                        Dim xs As String = System.IO.File.ReadAllText(Application.StartupPath & "\CheckWeeks.txt", System.Text.Encoding.UTF8)
                        If xs <> "" Then '不为空
                            Dim sz() As String = Split(xs, ",")
                            Dim starttime As DateTime = Convert.ToDateTime(sz(0))
                            Dim endTime As DateTime = Convert.ToDateTime(sz(1))
                            ' Now.Date is today at midnight. An end value with a time part still
                            ' covers its day, but a start with a time after midnight leaves out
                            ' its own day.
                            If Now.Date >= starttime And Now.Date <= endTime Then
                                System.Environment.Exit(0)
                            End If
                        End If
                    End If

                    '需要锁定的时间
                Catch ex As Exception
                    Environment.Exit(0)
                End Try

            End If
            If My.Computer.Network.IsAvailable = False Then
                ' A silent run exits here. An interactive run only logs and carries on, so the
                ' later download reports the failure.
                If Arge.Length <= 1 Then
                    Me.Hide()
                    Dim tm As New TipMessage()
                    tm.LabelControl1.Text = "网络未连接，更新程序启动失败！"
                    TextBox1.Text = TextBox1.Text & "网络未连接，更新程序启动失败！" & vbCrLf
                    tm.ShowDialog()
                    Environment.Exit(0)
                Else
                    TextBox1.Text = TextBox1.Text & "网络未连接，更新程序启动失败！" & vbCrLf
                End If

            End If

            TextBox1.Text = ""
            Me.Button3.Enabled = False
            downloadSucceeded = False
            ' An unset Temp variable makes ToString throw. The outer handler then shows the error
            ' and exits.
            TempPath = Environment.GetEnvironmentVariable("Temp").ToString & "\"
            TextBox1.Text = "读取本地配置文件中......" & vbCrLf
            If Not FileTrue(XmlFilePath) Then
                If Arge.Length <= 1 Then
                    Me.Hide()
                    Dim tm As New TipMessage()
                    tm.LabelControl1.Text = "更新程序配置文件未找到！"
                    TextBox1.Text = TextBox1.Text & "更新程序配置文件未找到！" & vbCrLf
                    tm.ShowDialog()
                    Environment.Exit(0)
                Else
                    TextBox1.Text = TextBox1.Text & "更新程序配置文件未找到！" & vbCrLf
                End If

            Else
                Try
                    UpDateXml.Load(XmlFilePath)
                    Url = UpDateXml.SelectNodes("/AutoUpdater/Updater/Url").Item(0).InnerText
                    Dim bakstr As String = TempPath & UpDateXml.SelectNodes("/AutoUpdater/Application/FolderName").Item(0).InnerText
                    ' Removing ".rar" gives the same folder Install derives by dropping four
                    ' characters, for names ending in ".rar".
                    Dim jieyastr As String = TempPath & UpDateXml.SelectNodes("/AutoUpdater/Application/FolderName").Item(0).InnerText.Replace(".rar", "")
                    ' Leftover archives and folders are deleted so the non-truncating download and
                    ' the extraction start from nothing.
                    If File.Exists(bakstr) Then
                        File.Delete(bakstr)
                    End If
                    If Directory.Exists(jieyastr) Then
                        Directory.Delete(jieyastr, True)
                    End If
                    ' The network work runs on t1 so Load returns and the form can paint. Every UI
                    ' access in CheckUpdate goes through Invoke.
                    t1 = New Thread(AddressOf CheckUpdate)
                    t1.Start()
                Catch ex As Exception
                    If Arge.Length <= 1 Then
                        Me.Hide()
                        Dim tm As New TipMessage()
                        tm.LabelControl1.Text = "读取更新程序配置文件出错！"
                        TextBox1.Text = TextBox1.Text & "读取更新程序配置文件出错！" & vbCrLf
                        tm.ShowDialog()
                        Environment.Exit(0)
                    Else
                        TextBox1.Text = TextBox1.Text & "读取更新程序配置文件出错！" & vbCrLf
                    End If

                End Try
            End If
        Catch ex As Exception
            ' Any other error hides the form, shows the message and exits, even with arguments.
            Me.Hide()
            Dim tm As New TipMessage()
            tm.LabelControl1.Text = ex.Message
            tm.ShowDialog()
            Environment.Exit(0)
        End Try


    End Sub

    ''' <summary>
    ''' Downloads the server manifest, loads both manifests and compares versions. If an update is
    ''' available, it lists UpContent in TipMessage_Update and, once the user accepts, kills the
    ''' running application. It then enables Button1 when arguments were given, or calls RunThread
    ''' directly on this thread.
    ''' </summary>
    Private Sub CheckUpdate()
        If Arge.Length <= 1 Then
            Me.Invoke(Sub()
                          Me.Hide()
                      End Sub)
        End If
        ' With an empty Url the download is skipped, and the file check below decides the outcome.
        If Url <> "" Then
            ' This delete is needed because DownUpdateFile writes without truncating; File.Delete
            ' does not fail on a missing file.
            File.Delete(TempPath & "UpFileList.xml") '删除服务器文件列表
            ' Row -1 is passed because the ListView rows are only added once the update is
            ' accepted.
            If DownUpdateFile("UpFileList.xml", -1) = False Then
                If Arge.Length <= 1 Then
                    Me.Invoke(Sub()
                                  Me.Hide()
                              End Sub)
                    Dim tm As New TipMessage()
                    Me.Invoke(Sub()
                                  tm.LabelControl1.Text = "获取更新信息失败！"
                              End Sub)
                    Me.Invoke(Sub()
                                  TextBox1.Text = TextBox1.Text & "获取更新信息失败！" & vbCrLf
                              End Sub)
                    Me.Invoke(Sub()
                                  tm.ShowDialog()
                              End Sub)
                    Me.Invoke(Sub()
                                  Environment.Exit(0)
                              End Sub)
                Else
                    Me.Invoke(Sub()
                                  TextBox1.Text = TextBox1.Text & "获取更新信息失败！" & vbCrLf
                              End Sub)
                    Exit Sub
                End If

            End If
        End If

        If FileTrue(TempPath & "UpFileList.xml") = False Then
            If Arge.Length <= 1 Then
                Me.Invoke(Sub()
                              Me.Hide()
                          End Sub)
                Dim tm As New TipMessage()
                Me.Invoke(Sub()
                              tm.LabelControl1.Text = "对不起,更新程序服务器配置文件未找到！"
                          End Sub)
                Me.Invoke(Sub()
                              TextBox1.Text = TextBox1.Text & "对不起,更新程序服务器配置文件未找到！" & vbCrLf
                          End Sub)
                Me.Invoke(Sub()
                              tm.ShowDialog()
                          End Sub)
                Me.Invoke(Sub()
                              Environment.Exit(0)
                          End Sub)
            Else
                Me.Invoke(Sub()
                              TextBox1.Text = TextBox1.Text & "对不起,更新程序服务器配置文件未找到！" & vbCrLf
                          End Sub)
                Exit Sub
            End If

        End If
        Try
            UpDateXml.Load(TempPath & "UpFileList.xml")
        Catch ex As Exception
            If Arge.Length <= 1 Then
                Me.Invoke(Sub()
                              Me.Hide()
                          End Sub)
                Dim tm As New TipMessage()
                Me.Invoke(Sub()
                              tm.LabelControl1.Text = "获取服务器信息失败！"
                          End Sub)
                Me.Invoke(Sub()
                              TextBox1.Text = TextBox1.Text & "获取服务器信息失败！" & vbCrLf
                          End Sub)
                Me.Invoke(Sub()
                              tm.ShowDialog()
                          End Sub)
                Me.Invoke(Sub()
                              Environment.Exit(0)
                          End Sub)
            Else
                Me.Invoke(Sub()
                              TextBox1.Text = TextBox1.Text & "获取服务器信息失败！" & vbCrLf
                          End Sub)
                Exit Sub
            End If
        End Try

        Try
            UpDateXmlCheck.Load(XmlFilePath)
        Catch ex As Exception
            If Arge.Length <= 1 Then
                Me.Invoke(Sub()
                              Me.Hide()
                          End Sub)
                Dim tm As New TipMessage()
                Me.Invoke(Sub()
                              tm.LabelControl1.Text = "获取本地配置信息失败！"
                          End Sub)
                Me.Invoke(Sub()
                              TextBox1.Text = TextBox1.Text & "获取本地配置信息失败！" & vbCrLf
                          End Sub)
                Me.Invoke(Sub()
                              tm.ShowDialog()
                          End Sub)
                Me.Invoke(Sub()
                              Environment.Exit(0)
                          End Sub)
            Else
                Me.Invoke(Sub()
                              TextBox1.Text = TextBox1.Text & "获取本地配置信息失败！" & vbCrLf
                          End Sub)
                Exit Sub
            End If
        End Try
        Dim lvitem(1) As String
        ' The branches here are reversed from the others. With arguments, an already-current
        ' version is reported in a dialog; in silent mode the process simply exits.
        If CompareValue(UpDateXml.SelectNodes("/AutoUpdater/Application/Version").Item(0).InnerText, UpDateXmlCheck.SelectNodes("/AutoUpdater/Application/Version").Item(0).InnerText) = False Then
            If Arge.Length > 1 Then
                Me.Invoke(Sub()
                              Me.Hide()
                          End Sub)
                Dim tm As New TipMessage()
                Me.Invoke(Sub()
                              tm.LabelControl1.Text = "最新版程序，无需更新!"
                          End Sub)
                Me.Invoke(Sub()
                              TextBox1.Text = TextBox1.Text & "最新版程序，无需更新！" & vbCrLf
                          End Sub)
                Me.Invoke(Sub()
                              tm.ShowDialog()
                          End Sub)
                Me.Invoke(Sub()
                              Environment.Exit(0)
                          End Sub)
            Else
                Me.Invoke(Sub()
                              Environment.Exit(0)
                          End Sub)
                Exit Sub
            End If

        Else
            Dim tm As New TipMessage_Update()
            ' UpContent is comma-separated, and each item becomes its own line in the prompt.
            Dim str() As String = Split(UpDateXml.SelectNodes("/AutoUpdater/Application/UpContent").Item(0).InnerText, ",")
            Me.Invoke(Sub()
                          tm.LabelControl1.Text = "检测到新版本，是否更新？" & vbCrLf & "更新内容：" & vbCrLf
                      End Sub)
            For Each item In str
                Me.Invoke(Sub()
                              tm.LabelControl1.Text = tm.LabelControl1.Text & item & vbCrLf
                          End Sub)
            Next
            ' ShowDialog through Invoke blocks this thread until the dialog closes, so CheckOK is
            ' read after the user answers.
            Me.Invoke(Sub()
                          tm.ShowDialog()
                      End Sub)
            If tm.CheckOK Then
                ' These rows become indexes 0 and 1, the RowIndex used by RunThread for the
                ' download and by JY for extraction.
                Me.Invoke(Sub()
                              lvitem(0) = "安装包下载"
                              lvitem(1) = ""
                              ListView1.Items.Add(New ListViewItem(lvitem))
                              lvitem(0) = "安装包解压"
                              lvitem(1) = ""
                              ListView1.Items.Add(New ListViewItem(lvitem))
                          End Sub)

                Me.Invoke(Sub()
                              Me.Show()
                          End Sub)
                Me.Invoke(Sub()
                              TextBox1.Text = TextBox1.Text & "正在关闭：" & UpDateXml.SelectNodes("/AutoUpdater/Application/EntryPoint").Item(0).InnerText & vbCrLf
                          End Sub)
                ' The running application is ended before its files are overwritten by Install.
                KillExe(UpDateXml.SelectNodes("/AutoUpdater/Application/EntryPoint").Item(0).InnerText)


                Dim Args As String() = Environment.GetCommandLineArgs()
                If Args.Length > 1 Then
                    Me.Invoke(Sub()
                                  TextBox1.Text = TextBox1.Text & "请点击下一步开始更新......!" & vbCrLf
                              End Sub)
                    Me.Invoke(Sub()
                                  Button1.Enabled = True '允许自动更新 
                              End Sub)
                Else
                    Me.Invoke(Sub()
                                  TextBox1.Text = TextBox1.Text & "自动更新中......!" & vbCrLf
                              End Sub)
                    ' In silent mode the whole download and install runs from t1. In interactive
                    ' mode it runs from Button1 on the UI thread.
                    RunThread()
                End If
            Else
                Me.Invoke(Sub()
                              Environment.Exit(0)
                          End Sub)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reloads the local manifest and repeats the comparison. If the server is newer, it downloads
    ''' the archive named by FolderName into TempPath, reporting on row 0, then runs UpdateComplete
    ''' on the UI thread. When the server is not newer, downloadSucceeded stays True and
    ''' UpdateComplete reports a configuration error.
    ''' </summary>
    Public Sub RunThread()
        Try
            '字符对比 
            UpDateXmlCheck.Load(XmlFilePath)
            downloadSucceeded = True
            If CompareValue(UpDateXml.SelectNodes("/AutoUpdater/Application/Version").Item(0).InnerText, UpDateXmlCheck.SelectNodes("/AutoUpdater/Application/Version").Item(0).InnerText) = True Then
                If DownUpdateFile(UpDateXml.SelectNodes("/AutoUpdater/Application/FolderName").Item(0).InnerText, 0) = False Then
                    downloadSucceeded = False
                End If
            End If
            ' Invoke waits, so extraction and installation have finished before the lines below
            ' run.
            Me.Invoke(New EventHandler(AddressOf UpdateComplete), Me, EventArgs.Empty)
            GC.Collect()
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then Diagnostics.Process.GetCurrentProcess().MinWorkingSet = New IntPtr(5)
        Catch ex As Exception
            Me.Invoke(Sub()
                          DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString, "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
                      End Sub)
        End Try
    End Sub

    ''' <summary>
    ''' Enabled only after CheckUpdate's prompt is accepted in interactive mode. The work runs on
    ''' the UI thread, where the DoEvents calls in DownUpdateFile keep the form responsive.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        RunThread()
    End Sub

    ''' <summary>
    ''' Enabled by UpdateComplete after a successful install. Startexe exits on success, and the
    ''' Exit here covers a failed launch.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim prModle As DialogResult = DevExpress.XtraEditors.XtraMessageBox.Show("确定更新完成并重启程序吗？", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If prModle = Windows.Forms.DialogResult.Yes Then
            Startexe()
            Environment.Exit(0)
        End If

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Environment.Exit(0)
    End Sub

    ''' <summary>
    ''' Ending the process here also stops t1 if it is still running.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Environment.Exit(0)
    End Sub
End Class
