Partial Public Class FFirst
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hides the form, shuts Excel and clears any pending command, then refreshes the six stored
    ''' dates from the downloaded list before End terminates the process. From here on each step
    ''' runs under On Error Resume Next, so one failure does not stop the rest.
    ''' </summary>
    Private Sub FFirst_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Hide()
        On Error Resume Next
        XlsApp.visible = 0
        On Error Resume Next
        GetPidAndKillIt("", XLSPID, True, "Dot", True, False, False)
        SaveSetting(AppTitle, "Default", "cmd", "")
        ' The list is saved at the root of the application's drive: with AppPath "D:\Tools\" the
        ' file is "D:\tmp.tmp". It is deleted right after being read.
        a = mDownloadFile("http://updates.example/down/CaseInfo.txt", Strings.Left(AppPath, 3) & "tmp.tmp")
        If a Then
            Dim tmp As String
            Dim tmps() As String
            tmp = ReadFile(Strings.Left(AppPath, 3) & "tmp.tmp", "GB2312")
            On Error Resume Next
            Kill(Strings.Left(AppPath, 3) & "tmp.tmp")
            tmps = Split(tmp & vbCrLf, vbCrLf)
            LDate1.Text = FormatDateTime(tmps(0))
            LDate2.Text = FormatDateTime(tmps(1))
            LDate3.Text = FormatDateTime(tmps(2))
            LDate4.Text = FormatDateTime(tmps(3))
            LDate5.Text = FormatDateTime(tmps(4))
            LDate6.Text = FormatDateTime(tmps(5))
            SaveSetting(AppTitle, "Default", "Update", tmps(0) & vbCr & tmps(1) & vbCr & tmps(2) & vbCr & tmps(3) & vbCr & tmps(4) & vbCr & tmps(5) & vbCr)

            ' A non-empty Hard1 or Hard2 that is missing from the list clears VLD and deletes the
            ' registration files and both entry templates; an empty value is skipped.
            If (InStr(tmp, Hard1) = 0 And Hard1 <> "") Or (InStr(tmp, Hard2) = 0 And Hard2 <> "") Then
                SaveSetting(AppTitle, "Default", "VLD", "")
                On Error Resume Next
                Kill(AppPath & "我的注册码.txt")
                On Error Resume Next
                Kill(AppPath & "MyReg.dll")
                On Error Resume Next
                If TmplatePath <> "" Then Kill(TmplatePath & "_案情录入.xlt")
                On Error Resume Next
                If TmplatePath <> "" Then Kill(TmplatePath & "_案情录入.xlsm")
            End If
        End If
        End
    End Sub

End Class
