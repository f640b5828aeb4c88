' Test helpers: a working folder for the program with its settings cleared, the update server's
' folder, answers to the program's modal boxes, the trial's command loop driven from another
' thread, and the program started as a child process and clicked with xdotool.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Harness
    ''' <summary>
    ''' The folder that tests/run serves with stubs/update-server: HTTP root, FTP lists down/.
    ''' </summary>
    Public ReadOnly ServerDown As String = Path.Combine(Environment.GetEnvironmentVariable("UPDATE_SERVER_DIR"), "down")
    Public ReadOnly BuildDir As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Shown As New List(Of String)

    ''' <summary>
    ''' A new current folder holding the program's six files, a case workbook and its template,
    ''' and the settings cleared. The tests' App.config points the FTP setting at this machine.
    ''' </summary>
    Public Function NewWorkFolder() As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "cag-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(Folder, "Temp"))
        For Each Name As String In {"_案情录入.xlt", "_标准案本.dot", "_送交法院.dot", "案本软件V2.rar"}
            File.WriteAllText(Path.Combine(Folder, Name), "old " & Name)
        Next
        File.WriteAllText(Path.Combine(Folder, "_案情录入.xlsm"), "[案件一]" & vbLf & "案件" & vbTab & "张三案" & vbLf & vbLf & vbLf &
                          "模板" & vbTab & "案本" & vbLf & "输出" & vbTab & "张三案本" & vbLf & "{姓名}" & vbTab & "张三" & vbLf & "{金额}" & vbTab & "1000" & vbLf)
        File.WriteAllText(Path.Combine(Folder, "案本.dot"), "当事人：{姓名}，金额：{金额}元。{姓名}确认。")
        Environment.CurrentDirectory = Folder
        Environment.SetEnvironmentVariable("Temp", Path.Combine(Folder, "Temp"))
        Try
            DeleteSetting("CaseAutoGenerator")
        Catch
        End Try
        读取服务器文件大小.SizeStr = ""
        Shown.Clear()
        Directory.CreateDirectory(ServerDown)
        For Each Served As String In Directory.GetFiles(ServerDown)
            File.Delete(Served)
        Next
        Return Folder
    End Function

    ''' <summary>
    ''' The form as the program starts it: made and shown, so that Load runs.
    ''' </summary>
    Public Function StartForm() As FFirst
        Dim Form As New FFirst
        Form.Show()
        Application.DoEvents()
        Return Form
    End Function

    ''' <summary>
    ''' Raises a control's event as a user's action would, e.g. Raise(Box, "OnDoubleClick").
    ''' </summary>
    Public Sub Raise(ByVal Target As Control, ByVal Handler As String, Optional ByVal Args As EventArgs = Nothing)
        GetType(Control).GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, {If(Args, EventArgs.Empty)})
    End Sub

    ''' <summary>
    ''' Answers the next modal boxes with Results, in turn; each box's caption and text go into
    ''' Shown.
    ''' </summary>
    Public Sub Answer(ByVal ParamArray Results() As DialogResult)
        Dim Answers As New Queue(Of DialogResult)(Results)
        Dim Ticker As New Timer With {.Interval = 50}
        AddHandler Ticker.Tick, Sub()
                                    For Each Box As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        If Box.Modal And Answers.Count > 0 Then
                                            Dim Text As FieldInfo = Box.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                            Shown.Add(Box.Text & vbLf & If(Text Is Nothing, "", Text.GetValue(Box)))
                                            Box.DialogResult = Answers.Dequeue()
                                        End If
                                    Next
                                    If Answers.Count = 0 Then Ticker.Dispose()
                                End Sub
        Ticker.Start()
    End Sub

    ''' <summary>
    ''' Stores the six files' dates in the setting Update, as the program keeps them.
    ''' </summary>
    Public Sub StoreDates(ByVal ParamArray Dates() As String)
        SaveSetting("CaseAutoGenerator", "Default", "Update", Join(Dates, vbCr) & vbCr)
    End Sub

    ''' <summary>
    ''' Puts CaseInfo.txt on the update server: the six files' dates, then the disk ids it knows.
    ''' </summary>
    Public Sub ServeCaseInfo(ByVal ParamArray Lines() As String)
        File.WriteAllText(Path.Combine(ServerDown, "CaseInfo.txt"), Join(Lines, vbCrLf), Encoding.GetEncoding("GB2312"))
    End Sub

    Public Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 30) As Boolean
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do Until Condition()
            If Now > Until Then Return False
            Threading.Thread.Sleep(100)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Clicks 试用 and, while the command loop runs, runs Steps on another thread; then lets the
    ''' trial run out, which ends the loop.
    ''' </summary>
    Public Sub RunTrial(ByVal Form As FFirst, ByVal Steps As Action)
        Dim Failure As Exception = Nothing
        Dim Driver As New Threading.Thread(Sub()
                                               Try
                                                   If Not WaitFor(Function() XlsWrkBook IsNot Nothing) Then Throw New TimeoutException("no workbook")
                                                   Steps()
                                               Catch ex As Exception
                                                   Failure = ex
                                               End Try
                                               Form.Invoke(Sub() Form.Timer1.Tag = "0")
                                           End Sub)
        XlsWrkBook = Nothing
        Driver.Start()
        Raise(Form.CmdLogin, "OnClick")
        Driver.Join()
        If Failure IsNot Nothing Then Throw New Exception("trial steps failed", Failure)
    End Sub

    ''' <summary>
    ''' Reads a value off the form's thread.
    ''' </summary>
    Public Function OnForm(Of T)(ByVal Form As FFirst, ByVal Read As Func(Of T)) As T
        Return Form.Invoke(Read)
    End Function

    ''' <summary>
    ''' Starts the built program in Folder, as the README's start command does, from a copy of the
    ''' build with its FTP setting pointed at this machine, and waits for its window.
    ''' </summary>
    Public Function StartProgram(ByVal Folder As String) As Process
        For Each Built As String In Directory.GetFiles(BuildDir, "*.dll").Concat({Path.Combine(BuildDir, "CaseAutoGenerator.exe")})
            File.Copy(Built, Path.Combine(Folder, Path.GetFileName(Built)), True)
        Next
        File.WriteAllText(Path.Combine(Folder, "CaseAutoGenerator.exe.config"), File.ReadAllText(Path.Combine(BuildDir, "CaseAutoGenerator.exe.config")).Replace("203.0.113.10", "127.0.0.1"))
        Dim Info As New ProcessStartInfo("mono", "CaseAutoGenerator.exe") With {.WorkingDirectory = Folder, .UseShellExecute = False}
        Info.EnvironmentVariables("MONO_IOMAP") = "all"
        Info.EnvironmentVariables("Temp") = Path.Combine(Folder, "Temp")
        Dim Program As Process = Nothing
        ProgramWindow = NewActiveWindow(Sub() Program = Process.Start(Info))
        Return Program
    End Function

    ''' <summary>
    ''' Runs Action and returns the window that it brings up: the first active one that was not
    ''' shown before, so that no window left by an earlier test is taken for it.
    ''' </summary>
    Public Function NewActiveWindow(ByVal Action As Action) As String
        Dim Before As New List(Of String)(Xdotool("search --onlyvisible --name .").Split(vbLf))
        Dim Window As String = ""
        Action()
        WaitFor(Function()
                    Window = Xdotool("getactivewindow").Trim
                    Return Window <> "" And Not Before.Contains(Window)
                End Function)
        Return Window
    End Function

    ''' <summary>
    ''' The started program's window, the form's, which the window manager makes active.
    ''' </summary>
    Public ProgramWindow As String

    Public Function Xdotool(ByVal Arguments As String) As String
        Dim Run As Process = Process.Start(New ProcessStartInfo("timeout", "30 xdotool " & Arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Output As String = Run.StandardOutput.ReadToEnd()
        Run.WaitForExit()
        Return Output
    End Function

    ''' <summary>
    ''' Clicks a window of the program at X, Y of its client area.
    ''' </summary>
    Public Sub ClickWindow(ByVal Window As String, ByVal X As Integer, ByVal Y As Integer)
        Xdotool("mousemove --window " & Window & " " & X & " " & Y & " sleep 0.5 click 1")
        Threading.Thread.Sleep(500)
    End Sub
End Module
