' Issue 3: 试用 through the Excel and Word stand-ins: countdown and expiry, generating a case
' document, Open, CloseDoc and Exit.
Public Class TrialTests
    <Fact>
    Public Sub TrialCountsDownThenExpires()
        NewWorkFolder()
        Dim Form As FFirst = StartForm()
        Dim Caption As String = ""
        RunTrial(Form, Sub()
                           WaitFor(Function() OnForm(Form, Function() XlsApp.ActiveWindow.Caption.Contains("还剩")))
                           Caption = OnForm(Form, Function() XlsApp.ActiveWindow.Caption)
                           Assert.False(OnForm(Form, Function() Form.Visible))
                           Assert.True(OnForm(Form, Function() XlsApp.Visible))
                       End Sub)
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
        File.Delete(First)
        File.Delete(Second)
        RunTrial(Form, Sub()
                           Form.Invoke(Sub() XlsApp.ActiveSheet.cmddo.PerformClick())
                           Assert.True(WaitFor(Function() File.Exists(First) AndAlso GetSetting("CaseAutoGenerator", "Default", "cmd") = ""))
                           Form.Invoke(Sub()
                                           XlsApp.Cells(5, 2).Value = "李四案本"
                                           XlsApp.Cells(6, 2).Value = "李四"
                                       End Sub)
                           Form.Invoke(Sub() XlsApp.ActiveSheet.cmddo.PerformClick())
                           Assert.True(WaitFor(Function() File.Exists(Second) AndAlso GetSetting("CaseAutoGenerator", "Default", "cmd") = ""))
                           SaveSetting("CaseAutoGenerator", "Default", "cmd", "CloseDoc")
                           Assert.True(WaitFor(Function() OnForm(Form, Function() objWordP.ActiveDocument Is Nothing)))
                       End Sub)
        Try
            Assert.Equal("当事人：张三，金额：1000元。张三确认。", File.ReadAllText(First))
            Assert.Equal("当事人：李四，金额：1000元。李四确认。", File.ReadAllText(Second))
            Assert.Equal("当事人：{姓名}，金额：{金额}元。{姓名}确认。", File.ReadAllText("案本.dot"))
        Finally
            File.Delete(First)
            File.Delete(Second)
        End Try
        Form.Dispose()
    End Sub

    <Fact>
    Public Sub OpenHandsTheChosenTemplateBack()
        NewWorkFolder()
        Dim Form As FFirst = StartForm()
        Dim Handed As String = ""
        RunTrial(Form, Sub()
                           Form.Invoke(Sub()
                                           Form.Cdg.FileName = "案本.dot"
                                           Answer(DialogResult.OK)
                                       End Sub)
                           SaveSetting("CaseAutoGenerator", "Default", "cmd", "Open")
                           WaitFor(Function() GetSetting("CaseAutoGenerator", "Default", "cmd").EndsWith(".dot"))
                           Handed = GetSetting("CaseAutoGenerator", "Default", "cmd")
                           Assert.True(WaitFor(Function() GetSetting("CaseAutoGenerator", "Default", "cmd") = ""))
                       End Sub)
        Assert.EndsWith("案本.dot", Handed)
        Assert.Single(Shown)
        Form.Dispose()
    End Sub
End Class
