' The download links and the update check against the update server stand-in.
Public Class DownloadTests
    ''' <summary>
    ''' Filler for each stored or served date that a test gives no particular value.
    ''' </summary>
    Private Const Old As String = "2015-05-24 15:48:04"

    <Fact>
    Public Sub LinksFetchTheirFilesShowingProgress()
        NewWorkFolder()
        ' A fixed seed, so the served bytes are the same on every run.
        Dim Bytes As New Random(4)
        For Each Served As String In {"DotC.dot", "DotNew.xlt", "DotNew.xlsm"}
            ' VB arrays are declared by upper bound, so each served file is 300001 bytes, the size
            ' checked at the end.
            Dim Content(300000) As Byte
            Bytes.NextBytes(Content)
            File.WriteAllBytes(Path.Combine(ServerDown, Served), Content)
        Next
        ' Listed before DotC.dot, with a name that holds it: its size is not DotC.dot's.
        File.WriteAllBytes(Path.Combine(ServerDown, "BakDotC.dot"), New Byte(400000) {})
        ' The Nth date belongs to the Nth link: LDown2, LDown4 and LDown6 get the dates ending in
        ' :02, :04 and :06, and the others keep Old.
        StoreDates(Old, "2024-02-03 04:05:02", Old, "2024-02-03 04:05:04", Old, "2024-02-03 04:05:06")
        Dim Form As FFirst = StartForm()
        Dim Texts As New List(Of String)
        ' Keeps every text the link shows while it fetches, so the progress can be checked once
        ' the click has returned.
        AddHandler Form.LDown4.TextChanged, Sub() Texts.Add(Form.LDown4.Text)
        ' Each entry is the link's name, the file on the server and the local file that it
        ' replaces.
        For Each Link As String() In {({"LDown4", "DotC.dot", "_送交法院.dot"}), ({"LDown2", "DotNew.xlt", "_案情录入.xlt"}), ({"LDown6", "DotNew.xlsm", "_案情录入.xlsm"})}
            ' True searches every nested control, not only the form's own.
            Dim Label As Control = Form.Controls.Find(Link(0), True)(0)
            Assert.True(Label.Enabled)
            Raise(Label, "OnClick")
            Assert.Equal("已下载", Label.Text)
            Assert.Equal(File.ReadAllBytes(Path.Combine(ServerDown, Link(1))), File.ReadAllBytes(Link(2)))
            ' The fetched file takes its stored date: for LDown4, Right gives "4", so 2024-02-03
            ' 04:05:04, the fourth date given to StoreDates.
            Assert.Equal(New Date(2024, 2, 3, 4, 5, CInt(Right(Link(0), 1))), FileDateTime(Link(2)))
            Assert.False(File.Exists(Path.ChangeExtension(Link(2), "bak")))
        Next
        Assert.Contains("100%", Texts)
        ' 300001 is DotC.dot's size; BakDotC.dot is 400001 bytes, so a size taken from the wrong
        ' listed name would fail here.
        Assert.Equal(300001L, 读取服务器文件大小.GetUrlFileSize("DotC.dot"))
        Form.Dispose()
    End Sub

    <Fact>
    Public Sub FileMissingFromTheListingOrTheServerChangesNothing()
        NewWorkFolder()
        ' Only DotC.dot is served, so the file behind LDown3 is neither listed nor on the server;
        ' all stored dates are Old, so the links are offered.
        File.WriteAllText(Path.Combine(ServerDown, "DotC.dot"), "another file")
        StoreDates(Old, Old, Old, Old, Old, Old)
        Dim Form As FFirst = StartForm()
        Raise(Form.LDown3, "OnClick")
        Assert.True(Form.LDown3.Enabled)
        Assert.Equal("下载替换", Form.LDown3.Text)
        Assert.Equal("old _标准案本.dot", File.ReadAllText("_标准案本.dot"))
        ' Listed (the listing is kept from the first look) but gone from the server: the fetch
        ' fails, and the link ends with the old file. A link that waited for the listed size would
        ' get it from the watchdog, and fail rather than hang.
        File.Delete(Path.Combine(ServerDown, "DotC.dot"))
        ' Period -1 fires once, after 20 s; Using disposes the timer when the click returns, so a
        ' click that ends sooner never meets it. "another file" is the 12 bytes the listing gives
        ' for DotC.dot.
        Using Watchdog As New Threading.Timer(Sub() File.WriteAllText("_送交法院.dot", "another file"), Nothing, 20000, -1)
            Raise(Form.LDown4, "OnClick")
        End Using
        Assert.True(Form.LDown4.Enabled)
        Assert.Equal("下载替换", Form.LDown4.Text)
        Assert.Equal("old _送交法院.dot", File.ReadAllText("_送交法院.dot"))
        Form.Dispose()
    End Sub

    <Fact>
    Public Sub ProgramLinkSaysDownloadedWhenItsTimeMatchesTheServer()
        NewWorkFolder()
        Dim Program As String = Application.ExecutablePath
        Dim Before As Date = FileDateTime(Program)
        ' The served program date is the program file's own time, so the link finds nothing newer.
        ServeCaseInfo(FormatDateTime(Before), Old, Old, Old, Old, Old)
        StoreDates(Old, Old, Old, Old, Old, Old)
        Dim Form As FFirst = StartForm()
        Assert.True(Form.LDown1.Enabled)
        Raise(Form.LDown1, "OnClick")
        Assert.Equal("已下载", Form.LDown1.Text)
        Assert.False(Form.LDown1.Enabled)
        ' The program file must be untouched when the times match.
        Assert.Equal(Before, FileDateTime(Program))
        Form.Dispose()
    End Sub

    <Fact>
    Public Sub ProgramLinkReplacesTheProgramFile()
        Dim Folder As String = NewWorkFolder()
        ServeCaseInfo("2024-01-02 03:04:05", Old, Old, Old, Old, Old)
        File.WriteAllText(Path.Combine(ServerDown, "CaseAutoGeneratorWin7.rar"), "the new program")
        StoreDates(Old, Old, Old, Old, Old, Old)
        ' A real child process, because replacing the program needs a program that is running.
        Dim Program As Process = StartProgram(Folder)
        Try
            ' The program runs in another process, so its controls can only be reached by clicking
            ' at positions in its window.
            ClickWindow(ProgramWindow, 70, 14)
            ClickWindow(ProgramWindow, 360, 74)
            Dim Exe As String = Path.Combine(Folder, "CaseAutoGenerator.exe")
            Assert.True(WaitFor(Function() File.Exists(Exe) AndAlso File.ReadAllText(Exe) = "the new program" And Not File.Exists(Path.Combine(Folder, "CaseAutoGenerator.bak"))))
            ' The replaced file must end with the date served in CaseInfo.txt, within 5 seconds of
            ' the content check.
            Assert.True(WaitFor(Function() FileDateTime(Exe) = #2024-01-02 03:04:05#, 5))
        Finally
            ' Kill in Finally, so a failed wait leaves no running program behind.
            Program.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ClosingRefreshesTheDatesAndClearsARegistrationTheListLacks()
        Dim Folder As String = NewWorkFolder()
        ' Six dates, then the only known disk id, ABC-DEF; the stored registration ZZZ is not
        ' among them.
        ServeCaseInfo("2199-11-11 11:11:11", "2199-11-12 11:11:11", "2199-11-13 11:11:11", "2199-11-14 11:11:11", "2199-11-15 11:11:11", "2199-11-16 11:11:11", "ABC-DEF")
        SaveSetting("CaseAutoGenerator", "Default", "VLD", "ZZZ")
        File.WriteAllText(Path.Combine(Folder, "我的注册码.txt"), "ZZZ")
        File.WriteAllText(Path.Combine(Folder, "MyReg.dll"), "ZZZ")
        Dim Program As Process = StartProgram(Folder)
        ' Closes the window as a user would, so the program's closing code runs in full.
        Xdotool("windowactivate --sync " & ProgramWindow & " key alt+F4")
        Assert.True(Program.WaitForExit(30000))
        ' The dates are stored as served, each followed by vbCr, in the form StoreDates writes.
        Assert.Equal("2199-11-11 11:11:11" & vbCr & "2199-11-12 11:11:11" & vbCr & "2199-11-13 11:11:11" & vbCr & "2199-11-14 11:11:11" & vbCr & "2199-11-15 11:11:11" & vbCr & "2199-11-16 11:11:11" & vbCr,
                     GetSetting("CaseAutoGenerator", "Default", "Update"))
        Assert.Equal("", GetSetting("CaseAutoGenerator", "Default", "VLD"))
        ' Both files holding the registration must be gone too.
        Assert.False(File.Exists(Path.Combine(Folder, "我的注册码.txt")) Or File.Exists(Path.Combine(Folder, "MyReg.dll")))
    End Sub
End Class
