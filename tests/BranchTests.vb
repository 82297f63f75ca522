''' <summary>
''' Tests the runs that end or stop without installing: an installed list already at the offered
''' version, a declined prompt, a date range in CheckWeeks.txt, and CompareValue on its own. Each
''' run pairs a fresh Site with an AppRun whose UpFileList.xml points at that site's port.
''' </summary>
Public Class BranchTests
    <Fact>
    Public Sub LatestVersionEndsWithoutUpdate()
        Using site As New Site(), run As New AppRun(Site.Installed(site.Port).Replace("1.0.0.0", "2.0.0.0"))
            run.Start("manual")
            ' In manual mode the "no update needed" box must be clicked away before the program
            ' exits.
            Assert.NotNull(run.Window("最新版程序，无需更新!"))
            run.Click("确定")
            Assert.True(run.Ended())
        End Using
        ' In automatic mode the same case ends without any window, but the server's list still
        ' lands in Temp, which shows the server was asked.
        Using site As New Site(), run As New AppRun(Site.Installed(site.Port).Replace("1.0.0.0", "2.0.0.0"))
            run.Start()
            Assert.True(run.Ended())
            Assert.True(File.Exists(Path.Combine(run.Temp, "UpFileList.xml")))
        End Using
    End Sub

    <Fact>
    Public Sub DeclinedPromptEndsWithoutDownload()
        Using site As New Site(), run As New AppRun(Site.Installed(site.Port))
            run.Start()
            run.Click("取消")
            Assert.True(run.Ended())
            Assert.False(File.Exists(Path.Combine(run.Temp, "App.rar")))
        End Using
    End Sub

    <Fact>
    Public Sub WeekLockEndsBeforeAskingTheServer()
        ' Gives today shifted by d days, in the format CheckWeeks.txt holds.
        Dim day = Function(d As Integer) Today.AddDays(d).ToString("yyyy-MM-dd")
        Using site As New Site(), run As New AppRun(Site.Installed(site.Port))
            ' Yesterday to tomorrow covers today, so the program ends before fetching the server's
            ' list.
            File.WriteAllText(Path.Combine(run.Dir, "CheckWeeks.txt"), day(-1) & "," & day(1))
            run.Start()
            Assert.True(run.Ended())
            Assert.False(File.Exists(Path.Combine(run.Temp, "UpFileList.xml")))
        End Using
        Using site As New Site(), run As New AppRun(Site.Installed(site.Port))
            ' A range that ended two days ago does not cover today, so the update prompt appears.
            File.WriteAllText(Path.Combine(run.Dir, "CheckWeeks.txt"), day(-9) & "," & day(-2))
            run.Start()
            Assert.NotNull(run.Window("更新提示"))
        End Using
    End Sub

    <Theory>
    <InlineData("2.0.0.0", "1.9.9.9", True)>
    <InlineData("1.9.9.9", "2.0.0.0", False)>
    <InlineData("1.10.0.0", "1.9.9.9", True)>
    <InlineData("1.1.9.9", "1.2.0.0", False)>
    <InlineData("1.1.2.0", "1.1.1.9", True)>
    <InlineData("1.1.1.9", "1.1.2.0", False)>
    <InlineData("1.1.1.2", "1.1.1.1", True)>
    <InlineData("1.1.1.1", "1.1.1.2", False)>
    <InlineData("1.1.1.1", "1.1.1.1", False)>
    <InlineData("1.1", "1.1", False)>
    <InlineData("1.1.0.1", "1.1", True)>
    Public Sub CompareValueIsTrueOnlyForNewerVersion(server As String, local As String, newer As Boolean)
        ' CompareValue is called on a Form1 that is never shown.
        Assert.Equal(newer, New SysaRex.Form1().CompareValue(server, local))
    End Sub
End Class
