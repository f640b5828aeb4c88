' Issue 4: the download links and the update check against the update server stand-in.
Public Class DownloadTests
    Private Const Old As String = "2015-05-24 15:48:04"

    Private Sub StoreDates(ByVal Title As String, ByVal ParamArray Dates() As String)
        SaveSetting(Title, "Default", "Update", Join(Dates, vbCr) & vbCr)
    End Sub

    <Fact>
    Public Sub LinkFetchesItsFileShowingProgress()
        NewWorkFolder()
        Dim Served(300000) As Byte
        Dim Bytes As New Random(4)
        Bytes.NextBytes(Served)
        File.WriteAllBytes(Path.Combine(ServerDown, "DotC.dot"), Served)
        StoreDates("CaseAutoGenerator", Old, Old, Old, "2024-02-03 04:05:06", Old, Old)
        Dim Form As FFirst = StartForm()
        Dim Texts As New List(Of String)
        AddHandler Form.LDown4.TextChanged, Sub() Texts.Add(Form.LDown4.Text)
        Assert.True(Form.LDown4.Enabled)
        Raise(Form.LDown4, "OnClick")
        Assert.Contains("100%", Texts)
        Assert.Equal("已下载", Form.LDown4.Text)
        Assert.Equal(Served, File.ReadAllBytes("_送交法院.dot"))
        Assert.Equal(#2024-02-03 04:05:06#, FileDateTime("_送交法院.dot"))
        Assert.False(File.Exists("_送交法院.bak"))
        Form.Dispose()
    End Sub

    <Fact>
    Public Sub FileMissingFromTheListingChangesNothing()
        NewWorkFolder()
        File.WriteAllText(Path.Combine(ServerDown, "DotC.dot"), "another file")
        StoreDates("CaseAutoGenerator", Old, Old, Old, Old, Old, Old)
        Dim Form As FFirst = StartForm()
        Raise(Form.LDown3, "OnClick")
        Assert.True(Form.LDown3.Enabled)
        Assert.Equal("下载替换", Form.LDown3.Text)
        Assert.Equal("old _标准案本.dot", File.ReadAllText("_标准案本.dot"))
        Form.Dispose()
    End Sub

    <Fact>
    Public Sub ProgramLinkSaysDownloadedWhenItsTimeMatchesTheServer()
        NewWorkFolder()
        Dim Program As String = Application.ExecutablePath
        Dim Before As Date = FileDateTime(Program)
        ServeCaseInfo(FormatDateTime(Before), Old, Old, Old, Old, Old)
        StoreDates("CaseAutoGenerator", Old, Old, Old, Old, Old, Old)
        Dim Form As FFirst = StartForm()
        Assert.True(Form.LDown1.Enabled)
        Raise(Form.LDown1, "OnClick")
        Assert.Equal("已下载", Form.LDown1.Text)
        Assert.False(Form.LDown1.Enabled)
        Assert.Equal(Before, FileDateTime(Program))
        Form.Dispose()
    End Sub

    <Fact>
    Public Sub ProgramLinkReplacesTheProgramFile()
        Dim Folder As String = NewWorkFolder()
        ServeCaseInfo("2024-01-02 03:04:05", Old, Old, Old, Old, Old)
        File.WriteAllText(Path.Combine(ServerDown, "CaseAutoGeneratorWin7.rar"), "the new program")
        StoreDates("CaseAutoGenerator", Old, Old, Old, Old, Old, Old)
        Dim Program As Process = StartProgram(Folder)
        Try
            ClickWindow(ProgramWindow, 70, 14)
            ClickWindow(ProgramWindow, 360, 74)
            Dim Exe As String = Path.Combine(Folder, "CaseAutoGenerator.exe")
            Assert.True(WaitFor(Function() File.ReadAllText(Exe) = "the new program" And Not File.Exists(Path.Combine(Folder, "CaseAutoGenerator.bak"))))
            Assert.True(WaitFor(Function() FileDateTime(Exe) = #2024-01-02 03:04:05#, 5))
        Finally
            Program.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ClosingRefreshesTheDatesAndClearsARegistrationTheListLacks()
        Dim Folder As String = NewWorkFolder()
        ServeCaseInfo("2199-11-11 11:11:11", "2199-11-12 11:11:11", "2199-11-13 11:11:11", "2199-11-14 11:11:11", "2199-11-15 11:11:11", "2199-11-16 11:11:11", "ABC-DEF")
        SaveSetting("CaseAutoGenerator", "Default", "VLD", "ZZZ")
        File.WriteAllText(Path.Combine(Folder, "我的注册码.txt"), "ZZZ")
        File.WriteAllText(Path.Combine(Folder, "MyReg.dll"), "ZZZ")
        Dim Program As Process = StartProgram(Folder)
        Xdotool("windowactivate --sync " & ProgramWindow & " key alt+F4")
        Assert.True(Program.WaitForExit(30000))
        Assert.Equal("2199-11-11 11:11:11" & vbCr & "2199-11-12 11:11:11" & vbCr & "2199-11-13 11:11:11" & vbCr & "2199-11-14 11:11:11" & vbCr & "2199-11-15 11:11:11" & vbCr & "2199-11-16 11:11:11" & vbCr,
                     GetSetting("CaseAutoGenerator", "Default", "Update"))
        Assert.Equal("", GetSetting("CaseAutoGenerator", "Default", "VLD"))
        Assert.False(File.Exists(Path.Combine(Folder, "我的注册码.txt")) Or File.Exists(Path.Combine(Folder, "MyReg.dll")))
    End Sub
End Class
