<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests
    <Fact>
    Public Sub ManualStartWithoutConfigShowsWindowAndSaysSo()
        Using run As New AppRun()
            run.Start("manual")
            Assert.NotNull(run.Window("在线更新......"))
            Assert.NotNull(run.Window("下一步"))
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
        End Using
    End Sub
End Class
