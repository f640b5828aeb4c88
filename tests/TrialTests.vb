' 试用 through the Excel and Word stand-ins: countdown and expiry, generating a case
' document, Open, CloseDoc and Exit.
Public Class TrialTests
    ''' <summary>
    ''' Waits until the Excel caption shows the remaining-time text, then checks that the form is
    ''' hidden and Excel is shown. After RunTrial returns, it checks the expired state: Excel
    ''' hidden, the sheet button disabled, the form back on its first tab and login disabled.
    ''' </summary>
    <Fact>
    Public Sub TrialCountsDownThenExpires()
        NewWorkFolder()
        Dim Form As FFirst = StartForm()
        Dim Caption As String = ""
        RunTrial(Form, Sub()
                           WaitFor(Function() OnForm(Form, Function() XlsApp.ActiveWindow.Caption.Contains("还剩")))
                           ' The caption is copied out of the callback so that it can be matched
                           ' after the trial ends.
                           Caption = OnForm(Form, Function() XlsApp.ActiveWindow.Caption)
                           Assert.False(OnForm(Form, Function() Form.Visible))
                           Assert.True(OnForm(Form, Function() XlsApp.Visible))
                       End Sub)
        ' Allowing 60, 59 or 58 lets the caption be read up to two ticks after the countdown
        ' starts.
        Assert.Matches("^_案情录入\.xlsm +1分钟体验版，还剩(60|59|58)秒$", Caption)
        Assert.False(XlsApp.Visible)
        Assert.False(XlsApp.ActiveSheet.cmddo.Enabled)
        Assert.True(Form.Visible)
        Assert.Equal(0, Form.Tab1.SelectedIndex)
        Assert.False(Form.CmdLogin.Enabled)
        Form.Dispose()
    End Sub

    <Fact>
    Public Sub SheetButtonGeneratesTheDocumentAndCloseDocClosesIt()
        NewWorkFolder()
        Dim Form As FFirst = StartForm()
        Dim First As String = AppPath & "\张三案本.doc"
        Dim Second As String = AppPath & "\李四案本.doc"
        ' Deleting both outputs first means File.Exists can only become true through this run's
        ' generation.
        File.Delete(First)
        File.Delete(Second)
        RunTrial(Form, Sub()
                           Form.Invoke(Sub() XlsApp.ActiveSheet.cmddo.PerformClick())
                           ' A document counts as finished only once the file exists and the cmd
                           ' setting has been cleared back to empty.
                           Assert.True(WaitFor(Function() File.Exists(First) AndAlso GetSetting("CaseAutoGenerator", "Default", "cmd") = ""))
                           Form.Invoke(Sub()
                                           ' Row 5, column 2 gives the output file name, and row
                                           ' 6, column 2 fills the {姓名} placeholder, as the
                                           ' expected texts below show.
                                           XlsApp.Cells(5, 2).Value = "李四案本"
                                           XlsApp.Cells(6, 2).Value = "李四"
                                       End Sub)
                           Form.Invoke(Sub() XlsApp.ActiveSheet.cmddo.PerformClick())
                           Assert.True(WaitFor(Function() File.Exists(Second) AndAlso GetSetting("CaseAutoGenerator", "Default", "cmd") = ""))
                           ' A sheet that the workbook lacks: the command ends. Were it to wait for the
                           ' sheet, one that exists frees it, so that the test fails rather than hangs.
                           SaveSetting("CaseAutoGenerator", "Default", "cmd", "无此表")
                           Dim Ended As Boolean = WaitFor(Function() GetSetting("CaseAutoGenerator", "Default", "cmd") = "", 20)
                           If Not Ended Then SaveSetting("CaseAutoGenerator", "Default", "cmd", "案件一")
                           Assert.True(Ended)
                           ' CloseDoc succeeds once Word has no active document left.
                           SaveSetting("CaseAutoGenerator", "Default", "cmd", "CloseDoc")
                           Assert.True(WaitFor(Function() OnForm(Form, Function() objWordP.ActiveDocument Is Nothing)))
                       End Sub)
        ' The Finally block removes both outputs even when an assertion fails.
        Try
            Assert.Equal("当事人：张三，金额：1000元。张三确认。", File.ReadAllText(First))
            Assert.Equal("当事人：李四，金额：1000元。李四确认。", File.ReadAllText(Second))
            ' The template still holds its placeholders after two documents are made from it.
            Assert.Equal("当事人：{姓名}，金额：{金额}元。{姓名}确认。", File.ReadAllText("案本.dot"))
        Finally
            File.Delete(First)
            File.Delete(Second)
        End Try
        Form.Dispose()
    End Sub

    ''' <summary>
    ''' The file picked in the dialog is written back into the cmd setting, and the setting is then
    ''' cleared.
    ''' </summary>
    <Fact>
    Public Sub OpenHandsTheChosenTemplateBack()
        NewWorkFolder()
        Dim Form As FFirst = StartForm()
        Dim Handed As String = ""
        RunTrial(Form, Sub()
                           Form.Invoke(Sub()
                                           ' The file name and the OK answer are set before Open
                                           ' is written to the setting.
                                           Form.Cdg.FileName = "案本.dot"
                                           Answer(DialogResult.OK)
                                       End Sub)
                           SaveSetting("CaseAutoGenerator", "Default", "cmd", "Open")
                           WaitFor(Function() GetSetting("CaseAutoGenerator", "Default", "cmd").EndsWith(".dot"))
                           ' The value is read in the window between the path appearing and the
                           ' setting being cleared.
                           Handed = GetSetting("CaseAutoGenerator", "Default", "cmd")
                           Assert.True(WaitFor(Function() GetSetting("CaseAutoGenerator", "Default", "cmd") = ""))
                       End Sub)
        Assert.EndsWith("案本.dot", Handed)
        ' Shown holds exactly one entry, so the dialog appeared once.
        Assert.Single(Shown)
        Form.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the real program as a separate process and drives it with window clicks and keystrokes.
    ''' </summary>
    <Fact>
    Public Sub ExitCleansUpChecksForUpdatesAndEnds()
        Dim Folder As String = NewWorkFolder()
        Dim Dates() As String = {"2024-01-02 03:04:05", "2024-01-03 03:04:05", "2024-01-04 03:04:05", "2024-01-05 03:04:05", "2024-01-06 03:04:05", "2024-01-07 03:04:05"}
        ServeCaseInfo(Dates.Concat({"00"}).ToArray())
        Dim Output As String = "\张三案本.doc"
        File.Delete(Output)
        Dim Program As Process = StartProgram(Folder)
        Try
            Dim Excel As String = NewActiveWindow(Sub() ClickWindow(ProgramWindow, 208, 244))
            ClickWindow(Excel, 245, 14)
            Assert.True(WaitFor(Function() File.Exists(Output) And GetSetting("CaseAutoGenerator", "Default", "cmd") = ""))
            ClickWindow(Excel, 60, 12)
            Xdotool("key End key --repeat 12 BackSpace type Exit")
            ' This is the same point as the earlier click, now with Exit typed in place of the
            ' earlier text.
            ClickWindow(Excel, 245, 14)
            ' Exit must end the process within 30000 milliseconds.
            Assert.True(Program.WaitForExit(30000))
        Finally
            ' Killing a process that is still running keeps it from outliving the test.
            If Not Program.HasExited Then Program.Kill()
            File.Delete(Output)
        End Try
        ' Exit must remove the workbook copy from the user's Templates folder and the Temp\DotS
        ' folder.
        Assert.False(File.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Microsoft", "Templates", "_案情录入.xlsm")))
        Assert.False(Directory.Exists(Path.Combine(Folder, "Temp", "DotS")))
        ' The served timestamps are expected under Update, each followed by vbCr, without the
        ' final "00" entry.
        Assert.Equal(Join(Dates, vbCr) & vbCr, GetSetting("CaseAutoGenerator", "Default", "Update"))
    End Sub
End Class
