' Startup form logic: the Load handler confirms that registry writes stick, keeps a second copy
' from running, and builds a machine code from two disk identifiers. It then shows recorded
' timestamps for the program's companion files and checks any saved registration code against
' those identifiers. CmdReg_Click decodes a typed code the same way and saves it to the registry
' and to two files. CmdLogin_Click loosens Excel macro security under version Ver, calls
' InitAndOpen, then tightens it again. The Load handler must run first, because it fills Hard1,
' Hard2, AppPath and AppTitle, which both click handlers read.
Imports System.Management

Partial Public Class FFirst
    Inherits System.Windows.Forms.Form

    Private Sub FFirst_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Win7Above is only ever set to True here, and only when the ProgramData environment
        ' variable is non-empty.
        If Environ("ProgramData") <> "" Then Win7Above = True
        WordDir = Environ("Temp") + "\DotS\"
        If Not Directory.Exists(WordDir) Then Directory.CreateDirectory(WordDir)
        ' Once On Error Resume Next has run, errors are skipped for the rest of this procedure.
        ' Each later repeat of the statement also clears Err.
        On Error Resume Next
        ListSubKeys("CurrentUser", "Software\Microsoft\Office\Word\Addins\")

        ' The path is split at the last backslash and then at the last dot. For example,
        ' "C:\Apps\Tool.exe" gives Pos 8, so AppPath is "C:\Apps\", and the dot at position 5
        ' leaves AppExeName as "Tool".
        AppPath = Application.ExecutablePath
        Pos = InStrRev(AppPath, "\")
        AppExeName = Mid(AppPath, Pos + 1)
        AppPath = Microsoft.VisualBasic.Left(AppPath, Pos)
        Pos = InStrRev(AppExeName, ".")
        AppExeName = Microsoft.VisualBasic.Left(AppExeName, Pos - 1)
        AppTitle = Application.ProductName
        On Error Resume Next
        ' Write-then-read probe: if "Init" does not come back from the registry, writes are being
        ' blocked, so the program shows an error and ends.
        SaveSetting(AppTitle, "Default", "Cmd", "Init")
        On Error Resume Next
        SaveSetting(AppTitle, "Default", "Path", AppPath)
        a = GetSetting(AppTitle, "Default", "Cmd", "")
        If a <> "Init" Then
            MsgBox("您本机的防火墙或防毒程序阻止本程序的正常合法的读写操作，程序功能失效，禁止使用！" + vbCrLf + "请令本机防火墙或防毒程序信任并解除对本程序的阻止方能使用本程序！", vbCritical, "消息")
            Application.Exit()
            End
        End If
        ' Ends this instance when more than one process with either name is running, so only the
        ' first copy stays open.
        If ((Process.GetProcessesByName("CaseAutoGenerator").Count > 1) Or (Process.GetProcessesByName(AppExeName).Count > 1)) Then
            Application.Exit()
            End
        End If
        If ((Process.GetProcessesByName("CaseAutoGenerator").Count > 1) Or (Process.GetProcessesByName(AppExeName).Count > 1)) And Dir(AppPath + AppExeName + ".bak") = "" Then
            Application.Exit()
            End
        End If
        On Error Resume Next
        ' Left(AppPath, 3) is the drive root, such as "C:\", so this deletes tmp.tmp at that root.
        Kill(Microsoft.VisualBasic.Left(AppPath, 3) + "tmp.tmp")
        Do
            ' Each pass re-runs On Error Resume Next, which clears Err, so Err.Number reflects
            ' only the latest Kill. The loop stops when a delete succeeds or the file is gone.
            On Error Resume Next
            Kill(AppPath + AppExeName + ".bak")
        Loop Until Err.Number = 0 Or Dir(AppPath + AppExeName + ".bak") = ""
        ' Only the first disk WMI returns is used. If there are no disks, vS stays 0.
        Dim gets As New ManagementObjectSearcher("SELECT * FROM Win32_DiskDrive")
        Dim vS As UInteger
        For Each oj As ManagementObject In gets.Get
            vS = oj("signature") '根据signature获取硬盘编号
            Exit For
        Next
        a = vS.ToString.ToUpper
        Hard1 = a.ToString.ToUpper
        Dim b As String
        Dim I As Integer
        b = ""
        ' Reverses the characters, so "1234" becomes "4321". The machine code is the reversed
        ' signature followed by the reversed second identifier.
        For I = 1 To Len(a)
            b = Mid(a, I, 1) & b
        Next
        TCode.Text = b
        b = ""
        a = 获取硬盘物理编号.GetHardDiskInfo.ToUpper
        Hard2 = a.ToString.ToUpper
        For I = 1 To Len(a)
            b = Mid(a, I, 1) & b
        Next
        TCode.Text = TCode.Text & b
        Dim s() As String
        ' The Update setting holds six vbCr-separated timestamps. Appending vbCr before splitting
        ' matches the trailing separator the save below writes.
        a = GetSetting(AppTitle, "Default", "Update", "")
        If a <> "" Then
            s = Split(a & vbCr, vbCr)
            LDate1.Text = FormatDateTime(s(0))
            LDate2.Text = FormatDateTime(s(1))
            LDate3.Text = FormatDateTime(s(2))
            LDate4.Text = FormatDateTime(s(3))
            LDate5.Text = FormatDateTime(s(4))
            LDate6.Text = FormatDateTime(s(5))
        Else
            On Error Resume Next
            ' With no stored value, the current modification times of the exe and five companion
            ' files are recorded. Later runs compare the files against these first-seen times.
            LDate1.Text = FormatDateTime(FileDateTime(AppPath + AppExeName + ".exe"))
            On Error Resume Next
            LDate2.Text = FormatDateTime(FileDateTime(AppPath + "_案情录入.xlt"))
            On Error Resume Next
            LDate3.Text = FormatDateTime(FileDateTime(AppPath + "_标准案本.dot"))
            On Error Resume Next
            LDate4.Text = FormatDateTime(FileDateTime(AppPath + "_送交法院.dot"))
            On Error Resume Next
            LDate5.Text = FormatDateTime(FileDateTime(AppPath + "案本软件V2.rar"))
            On Error Resume Next
            LDate6.Text = FormatDateTime(FileDateTime(AppPath + "_案情录入.xlsm"))
            SaveSetting(AppTitle, "Default", "Update", LDate1.Text + vbCr + LDate2.Text + vbCr + LDate3.Text + vbCr + LDate4.Text + vbCr + LDate5.Text + vbCr + LDate6.Text + vbCr)
        End If
        ' A file whose timestamp differs from the recorded one by more than 60 seconds gets its
        ' download label enabled. For example, recorded 10:00:00 and found 10:02:00 is 120 seconds
        ' apart. Only the exe, .xlt and .xlsm checks also show LNew.
        If Math.Abs(DateDiff(DateInterval.Second, FileDateTime(AppPath + AppExeName + ".exe"), CDate(LDate1.Text))) > 60 Then
            LDown1.Enabled = True
            LDown1.Text = "下载替换"
            LNew.Visible = True
        End If
        If Math.Abs(DateDiff(DateInterval.Second, FileDateTime(AppPath + "_案情录入.xlt"), CDate(LDate2.Text))) > 60 Then
            LDown2.Enabled = True
            LDown2.Text = "下载替换"
            LNew.Visible = True
        End If
        If Math.Abs(DateDiff(DateInterval.Second, FileDateTime(AppPath + "_案情录入.xlsm"), CDate(LDate6.Text))) > 60 Then
            LDown6.Enabled = True
            LDown6.Text = "下载替换"
            LNew.Visible = True
        End If
        If Math.Abs(DateDiff(DateInterval.Second, FileDateTime(AppPath + "_标准案本.dot"), CDate(LDate3.Text))) > 60 Then
            LDown3.Enabled = True
            LDown3.Text = "下载替换"
        End If
        If Math.Abs(DateDiff(DateInterval.Second, FileDateTime(AppPath + "_送交法院.dot"), CDate(LDate4.Text))) > 60 Then
            LDown4.Enabled = True
            LDown4.Text = "下载替换"
        End If
        If Math.Abs(DateDiff(DateInterval.Second, FileDateTime(AppPath + "案本软件V2.rar"), CDate(LDate5.Text))) > 60 Then
            LDown5.Enabled = True
            LDown5.Text = "下载替换"
        End If

55:     a = GetSetting(AppTitle, "Default", "VLD", "")
        ' Direct means the code came from a file, not the VLD registry value. Only then is it
        ' written back to the registry, and VLDSub details are not loaded.
        Dim Direct As Boolean
        If a = "" Then
            Direct = True
            On Error Resume Next
            ' Falls back to MyReg.dll when the text file fails or is empty. Only the first line is
            ' taken as the code.
            a = ReadFile(AppPath + "我的注册码.txt", "GB2312")
            If Err.Number Or a = "" Then
                On Error Resume Next
                a = ReadFile(AppPath + "MyReg.dll", "GB2312")
            End If
            If a <> "" Then
                s = Split(a & vbCrLf, vbCrLf)
                a = s(0)
            End If
        Else
            ' Removes the vbCr that CmdReg_Click inserts after the fifth character.
            a = Replace(a, vbCr, "")
        End If
        If a = "" Then a = Nothing
        If a Is Nothing = False Then
            '检验是否合法
            Dim temp As String
            temp = ""
            ' Decoding keeps every third character starting at position 3, maps each digit d to
            ' 9−d, and mirrors letters (A↔Z, B↔Y). Other characters pass through unchanged. For
            ' example, "xx3yyB" gives "3B", which becomes "6Y". The code is valid when the result
            ' contains both Hard1 and Hard2.
            For I = 1 To Len(a) Step 3
                temp += Mid(a, I + 2, 1)
            Next
            Dim chara1, stra1 As String
            stra1 = ""
            chara1 = ""
            Dim x As Integer
            For x = 1 To Len(temp)
                chara1 = Mid(temp, x, 1)
                If (chara1 >= "0" And chara1 <= "9") Then
                    chara1 = 9 - Val(chara1)
                ElseIf (chara1 >= "A" And chara1 <= "Z") Then
                    Pos = 65 + (90 - Asc(chara1))
                    chara1 = Chr(Pos)
                End If
                stra1 = stra1 & chara1.ToUpper
            Next
            If InStr(stra1.ToUpper, Hard1) <> 0 And InStr(stra1.ToUpper, Hard2) <> 0 Then
                CmdReg.Enabled = False
                CmdReg.Text = "已  注  册"
                CmdLogin.Text = "登    录"
                VLD = True
                TReg.Enabled = False
                TCode.Enabled = False
                TCode.Text = ""
                CmdGenCode.Enabled = False
                If Direct Then
                    SaveSetting(AppTitle, "Default", "VLD", a)
                End If
                TReg.Text = a
                ' VLDSub holds company, name and phone, in that order, separated by vbCr.
                a = GetSetting(AppTitle, "Default", "VLDSub", "")
                If a <> "" And Not Direct Then
                    a = Split(a & vbCr, vbCr)
                    TCompany.Text = a(0)
                    TName.Text = a(1)
                    TPhone.Text = a(2)
                End If
                TName.Enabled = False
                TCompany.Enabled = False
                TPhone.Enabled = False
            End If
        End If
        ' The machine code moves into Tag and the text box is cleared. For a registered copy,
        ' TCode.Text was already emptied, so Tag ends up empty too.
        TCode.Tag = TCode.Text
        TCode.Text = ""
        HasLoad = True
        On Error Resume Next
        Kill(AppPath & "_案情录入.xla")

    End Sub

    Private Sub CmdReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdReg.Click
        ' Accepts only a trimmed length from 18 to 500 characters; anything else just beeps.
        If Trim(TReg.Text) = "" Or Len(Trim(TReg.Text)) < 18 Or Len(Trim(TReg.Text)) > 500 Then
            Beep()
            Exit Sub
        End If
        Dim temp As String
        temp = ""
        Dim I As Integer
        ' Uses the same decoding as the Load handler, applied to the typed code.
        For I = 1 To Len(TReg.Text) Step 3
            temp += Mid(TReg.Text, I + 2, 1)
        Next
        Dim chara1, stra1 As String
        stra1 = ""
        chara1 = ""
        Dim x As Integer
        For x = 1 To Len(temp)
            chara1 = Mid(temp, x, 1)
            If (chara1 >= "0" And chara1 <= "9") Then
                chara1 = 9 - Val(chara1)
            ElseIf (chara1 >= "A" And chara1 <= "Z") Then
                Pos = 65 + (90 - Asc(chara1))
                chara1 = Chr(Pos)
            End If
            stra1 = stra1 & chara1.ToUpper
        Next
        If InStr(stra1, Hard1) <> 0 And InStr(stra1, Hard2) <> 0 Then
            On Error Resume Next
            ' The code is stored with a vbCr after its fifth character. Reading back a non-empty
            ' value is the test that the registry write succeeded.
            SaveSetting(AppTitle, "Default", "VLD", Microsoft.VisualBasic.Left(TReg.Text, 5) + vbCr + Mid(TReg.Text, 6))
            a = GetSetting(AppTitle, "Default", "VLD", "")
            If a <> "" Then
                MsgBox("恭喜您在本机注册成功！请保存好您的注册码。" + vbCrLf + _
                       "将来本机重装原系统需要用此码重新注册即可。" + vbCrLf + _
                       "您的注册码保存在本程序文件夹下的【我的注册码.txt】中", MsgBoxStyle.Information, "消息")
                CmdReg.Enabled = False
                CmdReg.Text = "已  注  册"
                CmdLogin.Text = "登    录"
                CmdLogin.Enabled = True
                CmdGenCode.Enabled = False
                CmdCopy.Enabled = False
                ' The file holds the code on its first line, then company, name and phone joined
                ' by vbNullChar. Load reads only the first line, and the copy to MyReg.dll serves
                ' as its fallback source.
                WriteToFile(AppPath & "我的注册码.txt", TReg.Text & vbCrLf & TCompany.Text & vbNullChar & TName.Text & vbNullChar & TPhone.Text & vbNullChar, "GB2312")
                FileCopy(AppPath & "我的注册码.txt", AppPath & "MyReg.dll")
                SaveSetting(AppTitle, "Default", "VLDSub", TCompany.Text & vbCr & TName.Text & vbCr & TPhone.Text & vbCr)
            Else
                MsgBox("注册失败！请右键本程序-选择属性，以管理员身份运行本程序，" + vbCrLf + _
                       "或者令本机的防毒软件或防火墙信任并解除对本程序的阻止。", vbCritical, "消息")
            End If
        Else
            MsgBox("非法注册码！", vbCritical, "消息")
        End If
    End Sub

    Private Sub CmdLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLogin.Click
        Me.Hide()
        ' If Tag is non-empty after InitAndOpen returns, both the timer start and MyDo2 are
        ' skipped.
        CmdLogin.Tag = ""
        On Error Resume Next
        ' Level and VBAWarnings are set to 1 before InitAndOpen and to 2 afterwards, both through
        ' SetValue and through the CurrentUser key, which is created if missing. For VBAWarnings,
        ' 1 lets macros run without a prompt and 2 disables them with notification.
        My.Computer.Registry.SetValue("Software\Microsoft\Office\" & Ver & ".0\Excel\Security", "Level", 0L, Microsoft.Win32.RegistryValueKind.DWord)
        On Error Resume Next
        My.Computer.Registry.SetValue("Software\Microsoft\Office\" & Ver & ".0\Excel\Security", "VBAWarnings", 0L, Microsoft.Win32.RegistryValueKind.DWord)
        Dim key As Microsoft.Win32.RegistryKey
        Dim tempKey As Microsoft.Win32.RegistryKey
        key = My.Computer.Registry.CurrentUser
        tempKey = key.OpenSubKey("Software\Microsoft\Office\" & Ver & ".0\Excel\Security", True)
        If tempKey Is Nothing = True Then   '如果获取的子项目不存在的话
            tempKey = key.CreateSubKey("Software\Microsoft\Office\" & Ver & ".0\Excel\Security") '则创建新的指定的子项目
        End If
        tempKey.SetValue("Level", 1L, Microsoft.Win32.RegistryValueKind.DWord)
        tempKey.SetValue("VBAWarnings", 1L, Microsoft.Win32.RegistryValueKind.DWord)
        tempKey.Close()
        On Error Resume Next
        InitAndOpen()
        My.Computer.Registry.SetValue("Software\Microsoft\Office\" & Ver & ".0\Excel\Security", "Level", 2L, Microsoft.Win32.RegistryValueKind.DWord)
        On Error Resume Next
        My.Computer.Registry.SetValue("Software\Microsoft\Office\" & Ver & ".0\Excel\Security", "VBAWarnings", 2L, Microsoft.Win32.RegistryValueKind.DWord)
        key = My.Computer.Registry.CurrentUser
        tempKey = key.OpenSubKey("Software\Microsoft\Office\" & Ver & ".0\Excel\Security", True)
        If tempKey Is Nothing = True Then   '如果获取的子项目不存在的话
            tempKey = key.CreateSubKey("Software\Microsoft\Office\" & Ver & ".0\Excel\Security") '则创建新的指定的子项目
        End If
        tempKey.SetValue("Level", 2L, Microsoft.Win32.RegistryValueKind.DWord)
        tempKey.SetValue("VBAWarnings", 2L, Microsoft.Win32.RegistryValueKind.DWord)
        tempKey.Close()
        If CmdLogin.Tag = "" Then
            ' Timer1 is started only for an unregistered copy. MyDo2 runs in either case.
            If Not VLD Then
                Timer1.Enabled = True
                Timer1.Start()
            End If
            MyDo2()
        End If

    End Sub

End Class
