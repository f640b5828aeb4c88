' The window's start, the machine code, copying it, registering and the input boxes.
Public Class RegisterTabTests
    <Fact>
    Public Sub StartShowsTabsAboutMachineCodeAndTheFilesOwnTimes()
        Dim Folder As String = NewWorkFolder()
        ' With no stored dates, LDate3 shows the file's own time, which this sets.
        File.SetLastWriteTime("_标准案本.dot", #2020-03-04 05:06:07#)
        Dim Form As FFirst = StartForm()
        Assert.Equal({"注册", "下载", "关于"}, Form.Tab1.TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray())
        Assert.NotNull(Form.PictureBox1.Image)
        Assert.Contains("V2.0", Form.Label9.Text)
        ' WMI answers nothing under Mono ("0"), and with no disk id in the registry the second part
        ' keeps that value: the code is "00".
        Assert.Equal("00", Form.TCode.Tag)
        ' The machine code is kept in Tag; the box stays empty until a code is generated.
        Assert.Equal("", Form.TCode.Text)
        Assert.Equal("2020-03-04 05:06:07", Form.LDate3.Text)
        ' The file's own time is all there is to compare, so its link is not offered.
        Assert.False(Form.LDown3.Enabled)
        Form.Dispose()
    End Sub

    <Fact>
    Public Sub StartShowsStoredDatesAndOffersFilesThatDiffer()
        Dim Folder As String = NewWorkFolder()
        ' The fourth stored date is the local file's own time, so LDown4 stays off while the
        ' third, 2015-05-24 14:31:24, differs from its file and turns LDown3 on.
        Dim Kept As String = FormatDateTime(FileDateTime("_送交法院.dot"))
        StoreDates("2015-05-24 15:48:04", "2015-05-23 15:38:20", "2015-05-24 14:31:24", Kept, "2015-05-21 20:21:38", "2015-05-24 15:50:50")
        Dim Form As FFirst = StartForm()
        Assert.Equal("2015-05-24 14:31:24", Form.LDate3.Text)
        Assert.True(Form.LDown3.Enabled)
        Assert.Equal("下载替换", Form.LDown3.Text)
        Assert.True(Form.LNew.Visible)
        Assert.False(Form.LDown4.Enabled)
        Form.Dispose()
    End Sub

    <Fact>
    Public Sub GenerateCodeNeedsEveryFieldThenLocksThem()
        NewWorkFolder()
        Dim Form As FFirst = StartForm()
        Form.TCompany.Text = "某县计生委"
        Form.TName.Text = "张三"
        ' No phone yet, so no code and the fields stay editable.
        Raise(Form.CmdGenCode, "OnClick")
        Assert.Equal("", Form.TCode.Text)
        Assert.True(Form.TName.Enabled)
        Form.TPhone.Text = "13800138000"
        ' Queued before the click, since the box is modal and the click returns only after the
        ' timer in Answer closes it.
        Answer(DialogResult.No)
        Raise(Form.CmdGenCode, "OnClick")
        Assert.Equal("", Form.TCode.Text)
        Assert.True(Form.CmdGenCode.Enabled)
        Answer(DialogResult.Yes)
        Raise(Form.CmdGenCode, "OnClick")
        ' The code starts with the machine code "00" and then "@" and the phone.
        Assert.Equal("00@13800138000D5C5C8FD", Form.TCode.Text)
        Assert.False(Form.TName.Enabled Or Form.TCompany.Enabled Or Form.TPhone.Enabled Or Form.CmdGenCode.Enabled)
        Assert.True(Form.CmdCopy.Enabled)

        Raise(Form.CmdCopy, "OnClick")
        Assert.Equal("00@13800138000D5C5C8FD", Clipboard.GetText())
        Assert.Equal("已复制", Form.CmdCopy.Text)
        Form.Dispose()
    End Sub

    <Fact>
    Public Sub RegisterRefusesShortAndForeignCodes()
        NewWorkFolder()
        Dim Form As FFirst = StartForm()
        ' Five characters: refused at once, with no box shown.
        Form.TReg.Text = "ABC12"
        Raise(Form.CmdReg, "OnClick")
        Assert.Empty(Shown)
        ' A long enough code that is not this machine's, which a box must refuse while nothing is
        ' stored.
        Form.TReg.Text = "AAAAAAAAAAAAAAAAAAAAAAAA"
        Answer(DialogResult.OK)
        Raise(Form.CmdReg, "OnClick")
        Assert.Contains("非法注册码！", Shown.Single())
        Assert.Equal("", GetSetting(AppTitle, "Default", "VLD", ""))
        Assert.False(File.Exists("我的注册码.txt"))
        Assert.True(Form.CmdReg.Enabled)
        Form.Dispose()
    End Sub

    <Fact>
    Public Sub PhoneBoxTakesDigitsOneDashAndOneSpace()
        NewWorkFolder()
        Dim Form As FFirst = StartForm()
        Form.TPhone.Text = "0551"
        ' "7" is taken, "a" refused and the first "-" taken.
        For Each Key As Char In "7a-"
            Assert.Equal(Key = "a"c, Typed(Form.TPhone, Key))
        Next
        ' The text already holds one dash and one space, so another of either is refused.
        Form.TPhone.Text = "0551-1 2"
        Assert.True(Typed(Form.TPhone, "-"c))
        Assert.True(Typed(Form.TPhone, " "c))
        Form.Dispose()
    End Sub

    ''' <summary>
    ''' True when the box refused the key.
    ''' </summary>
    Private Function Typed(ByVal Box As TextBox, ByVal Key As Char) As Boolean
        Dim Args As New KeyPressEventArgs(Key)
        Raise(Box, "OnKeyPress", Args)
        ' Handled set by the box's KeyPress handler means the key was refused.
        Return Args.Handled
    End Function

    <Fact>
    Public Sub DoubleClickSelectsTheWholeOfItsOwnBox()
        NewWorkFolder()
        Dim Form As FFirst = StartForm()
        For Each Box As TextBox In {Form.TCompany, Form.TName, Form.TPhone, Form.TCode, Form.TReg}
            Box.Text = "12345"
        Next
        For Each Box As TextBox In {Form.TCompany, Form.TName, Form.TPhone, Form.TCode, Form.TReg}
            ' Each box must select all five of its own characters, not another box's.
            Raise(Box, "OnDoubleClick")
            Assert.Equal(5, Box.SelectionLength)
        Next
        Form.Dispose()
    End Sub
End Class
