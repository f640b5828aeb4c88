' Test helpers: a working folder for the program with its settings cleared, the update server's
' folder, answers to the program's modal boxes, the trial's command loop driven from another
' thread, and the program started as a child process and clicked with xdotool.
Imports System.Reflection
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Harness
    ''' <summary>
    ''' The folder that tests/run serves with stubs/update-server: HTTP root, FTP lists down/.
    ''' </summary>
    Public ReadOnly ServerDown As String = Path.Combine(Environment.GetEnvironmentVariable("UPDATE_SERVER_DIR"), "down")
    Public ReadOnly BuildDir As String = Path.GetDirectoryName(GetType(FFirst).Assembly.Location)
    Public ReadOnly Shown As New List(Of String)
    Private ConfigFile As String

    ''' <summary>
    ''' A new current folder holding the program's six files, a case workbook and its template;
    ''' the settings cleared and the FTP setting pointed at this machine.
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
        For Each Title As String In {"CaseAutoGenerator", Application.ProductName}
            Try
                DeleteSetting(Title)
            Catch
            End Try
        Next
        If ConfigFile Is Nothing Then
            ConfigFile = Path.Combine(Path.GetTempPath(), "cag-test.config")
            File.WriteAllText(ConfigFile, File.ReadAllText(Path.Combine(BuildDir, "CaseAutoGenerator.exe.config")).Replace("203.0.113.10", "127.0.0.1"))
            AppDomain.CurrentDomain.SetData("APP_CONFIG_FILE", ConfigFile)
        End If
        读取服务器文件大小.SizeStr = ""
        Shown.Clear()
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
    ''' trial run out, which ends the loop. The stand-in's button writes the program's own
    ''' settings key, as the workbook's macro does, so AppTitle is that key here too (under the
    ''' test runner Application.ProductName is the runner's).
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
        AppTitle = "CaseAutoGenerator"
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
    ''' build (its FTP setting pointed at this machine), and waits for its window.
    ''' </summary>
    Public Function StartProgram(ByVal Folder As String) As Process
        For Each Built As String In Directory.GetFiles(BuildDir, "*.dll").Concat({Path.Combine(BuildDir, "CaseAutoGenerator.exe")})
            File.Copy(Built, Path.Combine(Folder, Path.GetFileName(Built)), True)
        Next
        File.Copy(ConfigFile, Path.Combine(Folder, "CaseAutoGenerator.exe.config"), True)
        Dim Info As New ProcessStartInfo("mono", "CaseAutoGenerator.exe") With {.WorkingDirectory = Folder, .UseShellExecute = False}
        Info.EnvironmentVariables("MONO_IOMAP") = "all"
        Info.EnvironmentVariables("Temp") = Path.Combine(Folder, "Temp")
        Dim Program As Process = Process.Start(Info)
        Xdotool("search --sync --name 社会抚养费")
        Return Program
    End Function

    Public Sub Xdotool(ByVal Arguments As String)
        Process.Start("xdotool", Arguments).WaitForExit()
    End Sub

    ''' <summary>
    ''' Clicks the program's window at X, Y of its client area.
    ''' </summary>
    Public Sub ClickProgram(ByVal X As Integer, ByVal Y As Integer)
        Xdotool("search --sync --name 社会抚养费 windowactivate --sync mousemove --window %1 " & X & " " & Y & " click 1")
        Threading.Thread.Sleep(500)
    End Sub
End Module
