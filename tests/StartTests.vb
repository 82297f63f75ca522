<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' With no argument, AppRun writes no UpFileList.xml, so these runs start without a config.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub ManualStartWithoutConfigShowsWindowAndSaysSo()
        Using run As New AppRun()
            run.Start("manual")
            Assert.NotNull(run.Window("在线更新......"))
            Assert.NotNull(run.Window("下一步"))
            ' Probe joins the box's lines with |, so the trailing | stands for the last line
            ' break.
            Assert.Equal("True 读取本地配置文件中......|更新程序配置文件未找到！|", run.WaitFor("TextBox1", Function(s) s.Contains("未找到")))
        End Using
    End Sub

    <Fact>
    Public Sub AutomaticStartWithoutConfigTipsAndEnds()
        Using run As New AppRun()
            run.Start()
            Assert.NotNull(run.Window("更新程序配置文件未找到！"))
            run.Click("确定")
            Assert.True(run.Ended())
            ' An automatic start that ends for lack of a config still leaves CheckWeeks.txt
            ' behind, empty.
            Assert.Equal("", File.ReadAllText(Path.Combine(run.Dir, "CheckWeeks.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub CancelAndClosingTheWindowEnd()
        Using run As New AppRun()
            run.Start("manual")
            run.Click("取消")
            Assert.True(run.Ended())
        End Using
        Using run As New AppRun()
            run.Start("manual")
            Assert.NotNull(run.Window("在线更新......"))
            ' Sends Close through Probe, as the window's close box would.
            run.CloseWindow()
            Assert.True(run.Ended())
        End Using
    End Sub

    <Fact>
    Public Sub ManualStartReportsUnreadableConfigAndUnreachableServer()
        ' The text "no xml" is written as the config, so reading it fails.
        Using run As New AppRun("no xml")
            run.Start("manual")
            Assert.EndsWith("读取更新程序配置文件出错！|", run.WaitFor("TextBox1", Function(s) s.Contains("出错")))
        End Using
        ' FreePort gives a port that was just released and has nothing listening, so fetching the
        ' update list fails.
        Using run As New AppRun(Site.Installed(Site.FreePort()))
            run.Start("manual")
            Assert.EndsWith("获取更新信息失败！|", run.WaitFor("TextBox1", Function(s) s.Contains("失败")))
        End Using
    End Sub
End Class
