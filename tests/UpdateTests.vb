''' <summary>
''' Runs whole updates against a served site: the program downloads App.rar, extracts it through the
''' Winrar stub, lists the installed files and rewrites UpFileList.xml to 2.0.0.0.
''' UpdateAutomatically and StartManualUpdate drive the two ways in, and AssertInstalled checks the
''' result. The facts then vary the running processes or the package.
''' </summary>
Public Class UpdateTests
    ''' <summary>
    ''' Window turns the prompt's line breaks into |, so this is the whole multi-line text of the
    ''' message box.
    ''' </summary>
    Private Const Prompt As String = "检测到新版本，是否更新？|更新内容：|1.新的示例程序|2.新增说明文件"

    ' Starts the program in automatic mode, agrees to the update and waits until 完成 is enabled.
    Private Shared Sub UpdateAutomatically(run As AppRun)
        run.Start()
        Assert.NotNull(run.Window(Prompt))
        run.Click("确定")
        ' Waits until Button3 reports Enabled as True.
        Assert.Equal("True 完成", run.WaitFor("Button3", Function(s) s.StartsWith("True")))
    End Sub

    ' Starts the program in manual mode, agrees to the update and clicks 下一步 when it asks for it.
    Private Shared Sub StartManualUpdate(run As AppRun)
        run.Start("manual")
        run.Click("确定")
        ' Manual mode stops after the prompt until 下一步 is clicked.
        Assert.EndsWith("请点击下一步开始更新......!|", run.WaitFor("TextBox1", Function(s) s.EndsWith("!|")))
        run.Click("下一步")
    End Sub

    Private Shared Sub AssertInstalled(run As AppRun)
        ' The check takes the first answer, because every caller has already waited until the run
        ' finished.
        Assert.Contains("下载成功，开始安装...!|安装成功!|", run.WaitFor("TextBox1", Function(s) True))
        ' Probe joins rows with | and a row's cells with spaces.
        Assert.Equal("安装包下载 100%|安装包解压 100%", run.WaitFor("ListView1", Function(s) True))
        Assert.Equal("SysaRexDemoApp.exe|notes.txt", run.WaitFor("ListView2", Function(s) True))
        Assert.True(File.Exists(Path.Combine(run.Dir, "SysaRexDemoApp.exe")))
        ' notes.txt lands under data because the archive is extracted with its paths.
        Assert.True(File.Exists(Path.Combine(run.Dir, "data", "notes.txt")))
        Assert.Contains("<Version>2.0.0.0</Version>", File.ReadAllText(Path.Combine(run.Dir, "UpFileList.xml")))
    End Sub

    <Fact>
    Public Sub AutomaticUpdateInstallsNewVersion()
        Using site As New Site(), run As New AppRun(Site.Installed(site.Port))
            ' Both sleepers run from the app folder. Only the one named exactly like the entry
            ' point must be ended, not the one whose name merely starts the same.
            Dim entryPoint = run.Sleeper("SysaRexDemoApp"), otherProgram = run.Sleeper("SysaRexDemoAppOld")
            UpdateAutomatically(run)
            AssertInstalled(run)
            ' No 提示 window may show within two seconds.
            Assert.Null(run.Window("提示", 2))
            Assert.True(entryPoint.HasExited)
            Assert.False(otherProgram.HasExited)
        End Using
    End Sub

    <Fact>
    Public Sub ManualUpdateRunsThroughNextButton()
        Using site As New Site(), run As New AppRun(Site.Installed(site.Port))
            ' A process named like the archiver, running before the update, must survive it.
            Dim otherArchiver = run.Sleeper("Winrar")
            StartManualUpdate(run)
            Assert.Equal("True 完成", run.WaitFor("Button3", Function(s) s.StartsWith("True")))
            AssertInstalled(run)
            Assert.False(otherArchiver.HasExited)
        End Using
    End Sub

    <Fact>
    Public Sub ManualUpdateReportsBrokenPackage()
        Using site As New Site(), run As New AppRun(Site.Installed(site.Port))
            ' Without App.rar on the site the download fails.
            File.Delete(Path.Combine(site.Dir, "App.rar"))
            StartManualUpdate(run)
            Assert.EndsWith("下载文件失败!|", run.WaitFor("TextBox1", Function(s) s.Contains("失败")))
        End Using
        Using site As New Site(), run As New AppRun(Site.Installed(site.Port))
            ' A text file in place of the archive downloads fine but extracts nothing, so
            ' installing fails.
            File.WriteAllText(Path.Combine(site.Dir, "App.rar"), "no archive")
            StartManualUpdate(run)
            Assert.EndsWith("安装包解压文件丢失...!|安装失败!|", run.WaitFor("TextBox1", Function(s) s.Contains("失败")))
        End Using
    End Sub

    <Fact>
    Public Sub FinishStartsUpdatedProgramAndEnds()
        Using site As New Site(), run As New AppRun(Site.Installed(site.Port))
            UpdateAutomatically(run)
            run.Click("完成")
            ' Confirms the prompt that 完成 raises, after which the program ends and starts the
            ' updated program, whose message box is titled SysaRexDemoApp.
            run.Click("Yes")
            Assert.True(run.Ended())
            Assert.NotNull(run.Window("SysaRexDemoApp"))
            run.Click("OK")
        End Using
    End Sub
End Class
