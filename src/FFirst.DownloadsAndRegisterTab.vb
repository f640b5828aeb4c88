Imports System.ComponentModel


Partial Public Class FFirst
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces _标准案本.dot. The size from GetUrlFileSize goes into T3 for the other handlers'
    ''' progress loops, and a zero size beeps and aborts before any file is touched.
    ''' </summary>
    Private Sub LDown3_Click(sender As Object, e As EventArgs) Handles LDown3.Click
        a = GetUrlFileSize("Dot.dot")
        T3 = a

        If Not CBool(a) Then
            Beep()
            Exit Sub
        Else
            LDown3.Enabled = False
        End If

        On Error Resume Next
        ' The old file is kept as .bak so the check after the loop can restore it if the download
        ' fails.
        Rename(AppPath + "_标准案本.dot", AppPath + "_标准案本.bak")

        If a Then
            UrlFile = LDown3.Tag
            LocalFile = AppPath & "_标准案本.dot"

            On Error Resume Next
            Kill(AppPath & "_标准案本.dot")
            DownOK = False '初始化下载标志

            ' The worker thread reads the UrlFile and LocalFile values set just above. D3 is
            ' raised after the thread starts so that loops in other handlers also show this file's
            ' progress.
            MyAutoDown()
            D3 = True
            Do
                DownRunning = DownRuns > 0
                ' Percentage of the expected size now on disk: for example, 30,000 of 120,000
                ' bytes gives 25, shown as 25%.
                Pos = Math.Round(100 * FileLen(AppPath & "_标准案本.dot") / a, 2)
                LDown3.Text = Pos & "%"

                ' These blocks refresh the other flagged downloads. A click handled during
                ' DoEvents nests its own loop inside this one, and this loop pauses until it
                ' returns. A flag drops once its file has exactly the expected size.
                If D1 Then
                    Pos2 = Math.Round((100 * FileLen(System.Windows.Forms.Application.ExecutablePath)) / T1, 2)
                    LDown1.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown1.Text = "已下载"
                        D1 = False
                    End If
                End If

                If D2 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "_案情录入.xlt")) / T2, 2)
                    LDown2.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown2.Text = "已下载"
                        D2 = False
                    End If
                End If

                If D4 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "_送交法院.dot")) / T4, 2)
                    LDown4.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown4.Text = "已下载"
                        D4 = False
                    End If
                End If

                If D5 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "案本软件V2.rar")) / T5, 2)
                    LDown5.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown5.Text = "已下载"
                        D5 = False
                    End If
                End If


                If D6 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "_案情录入.xlsm")) / T6, 2)
                    LDown6.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown6.Text = "已下载"
                        D6 = False
                    End If
                End If

                ' The loop stops when this file reaches 100% or when no download thread is left;
                ' DownRuns counts threads from every handler.
                Application.DoEvents()
            Loop While Pos < 100 And DownRunning

            ' Clearing D3 stops the other handlers' loops from polling this file.
            D3 = False
        Else
            a = mDownloadFile(LDown3.Tag, AppPath & "_标准案本.dot")
        End If

        On Error Resume Next
        ' No file means the download produced nothing, so the backup comes back and the button is
        ' re-armed for a retry. On success, LDate3's date is applied through ModFileModDate and
        ' the backup is removed.
        If Dir(AppPath + "_标准案本.dot") = "" Then
            Rename(AppPath + "_标准案本.bak", AppPath + "_标准案本.dot")
            LDown3.Enabled = True
            LDown3.Text = "下载替换"
        Else
            LDown3.Text = "已下载"
            ModFileModDate(AppPath + "_标准案本.dot", LDate3.Text)
            On Error Resume Next
            Kill(AppPath + "_标准案本.bak")
        End If

        ' Down is cleared and the form re-enabled on both outcomes.
        SaveSetting(AppTitle, "Default", "Down", "")

        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Same flow as LDown3_Click for _送交法院.dot, with the expected size kept in T4 for the other
    ''' loops.
    ''' </summary>
    Private Sub LDown4_Click(sender As Object, e As EventArgs) Handles LDown4.Click
        a = GetUrlFileSize("DotC.dot")
        T4 = a

        If Not CBool(a) Then
            Beep()
            Exit Sub
        Else
            LDown4.Enabled = False
        End If

        On Error Resume Next
        Rename(AppPath + "_送交法院.dot", AppPath + "_送交法院.bak")

        If a Then
            UrlFile = LDown4.Tag
            LocalFile = AppPath & "_送交法院.dot"

            On Error Resume Next
            Kill(AppPath & "_送交法院.dot")

            MyAutoDown()
            ' D4 marks this download as running for the loops in other handlers.
            D4 = True
            Do
                DownRunning = DownRuns > 0
                Pos = Math.Round(100 * FileLen(AppPath & "_送交法院.dot") / a, 2)
                LDown4.Text = Pos & "%"

                If D1 Then
                    Pos2 = Math.Round((100 * FileLen(System.Windows.Forms.Application.ExecutablePath)) / T1, 2)
                    LDown1.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown1.Text = "已下载"
                        D1 = False
                    End If
                End If

                If D2 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "_案情录入.xlt")) / T2, 2)
                    LDown2.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown2.Text = "已下载"
                        D2 = False
                    End If
                End If

                If D3 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "_标准案本.dot")) / T3, 2)
                    LDown3.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown3.Text = "已下载"
                        D3 = False
                    End If
                End If


                If D5 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "案本软件V2.rar")) / T5, 2)
                    LDown5.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown5.Text = "已下载"
                        D5 = False
                    End If
                End If


                If D6 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "_案情录入.xlsm")) / T6, 2)
                    LDown6.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown6.Text = "已下载"
                        D6 = False
                    End If
                End If

                System.Windows.Forms.Application.DoEvents()
            Loop While Pos < 100 And DownRunning

            D4 = False
        Else
            a = mDownloadFile(LDown4.Tag, AppPath & "_送交法院.dot")
        End If

        On Error Resume Next
        ' On failure _送交法院.bak is renamed back and the button re-enabled; on success LDate4's date
        ' is applied and the backup deleted.
        If Dir(AppPath + "_送交法院.dot") = "" Then
            Rename(AppPath + "_送交法院.bak", AppPath + "_送交法院.dot")
            LDown4.Enabled = True
            LDown4.Text = "下载替换"
        Else
            LDown4.Text = "已下载"
            ModFileModDate(AppPath + "_送交法院.dot", LDate4.Text)
            On Error Resume Next
            Kill(AppPath + "_送交法院.bak")
        End If

        SaveSetting(AppTitle, "Default", "Down", "")
        Me.Enabled = True
    End Sub
    ''' <summary>
    ''' Same flow for the archive 案本软件V2.rar, sized into T5. The .bak rename covers the case where
    ''' the new archive never arrives.
    ''' </summary>
    Private Sub LDown5_Click(sender As Object, e As EventArgs) Handles LDown5.Click
        a = GetUrlFileSize("CaseAutoGen.rar")
        T5 = a

        If Not CBool(a) Then
            Beep()
            Exit Sub
        Else
            LDown5.Enabled = False
        End If

        On Error Resume Next
        Rename(AppPath + "案本软件V2.rar", AppPath + "案本软件V2.bak")

        If a Then
            UrlFile = LDown5.Tag
            LocalFile = AppPath & "案本软件V2.rar"

            On Error Resume Next
            Kill(AppPath & "案本软件V2.rar")
            DownOK = False '初始化下载标志
            MyAutoDown()
            D5 = True

            Do
                DownRunning = DownRuns > 0
                ' Because of the rounding to two decimals, Pos equals 100 only when the file
                ' length matches the expected size exactly.
                Pos = Math.Round((100 * FileLen(AppPath & "案本软件V2.rar")) / a, 2)
                LDown5.Text = Pos & "%"

                If D1 Then
                    Pos2 = Math.Round((100 * FileLen(System.Windows.Forms.Application.ExecutablePath)) / T1, 2)
                    LDown1.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown1.Text = "已下载"
                        D1 = False
                    End If
                End If

                If D2 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "_案情录入.xlt")) / T2, 2)
                    LDown2.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown2.Text = "已下载"
                        D2 = False
                    End If
                End If

                If D3 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "_标准案本.dot")) / T3, 2)
                    LDown3.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown3.Text = "已下载"
                        D3 = False
                    End If
                End If

                If D4 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "_送交法院.dot")) / T4, 2)
                    LDown4.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown4.Text = "已下载"
                        D4 = False
                    End If
                End If


                If D6 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "_案情录入.xlsm")) / T6, 2)
                    LDown6.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown6.Text = "已下载"
                        D6 = False
                    End If
                End If

                System.Windows.Forms.Application.DoEvents()
            Loop While Pos < 100 And DownRunning

            D5 = False
        Else
            a = mDownloadFile(LDown5.Tag, AppPath & "案本软件V2.rar")
        End If

        On Error Resume Next
        ' Restores the previous archive on failure; otherwise applies LDate5's date and removes
        ' the backup.
        If Dir(AppPath + "案本软件V2.rar") = "" Then
            Rename(AppPath + "案本软件V2.bak", AppPath + "案本软件V2.rar")
            LDown5.Enabled = True
            LDown5.Text = "下载替换"
        Else
            LDown5.Text = "已下载"
            ModFileModDate(AppPath + "案本软件V2.rar", LDate5.Text)
            On Error Resume Next
            Kill(AppPath + "案本软件V2.bak")
        End If

        SaveSetting(AppTitle, "Default", "Down", "")

        Me.Enabled = True
    End Sub


    ''' <summary>
    ''' Typing into the code box is blocked, so double-clicking selects the whole code for copying.
    ''' </summary>
    Private Sub TCode_DoubleClick(sender As Object, e As EventArgs) Handles TCode.DoubleClick
        TCode.SelectAll()
    End Sub
    ''' <summary>
    ''' Every keystroke is discarded with a beep, so the code can be selected and copied but not
    ''' edited.
    ''' </summary>
    Private Sub TCode_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TCode.KeyPress
        e.KeyChar = ""
        e.Handled = True
        Beep()
    End Sub
    Private Sub TPhone_DoubleClick(sender As Object, e As EventArgs) Handles TPhone.DoubleClick
        TPhone.SelectAll()
    End Sub
    Private Sub TPhone_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        If (e.KeyChar > "9" Or e.KeyChar < "0") And e.KeyChar <> vbBack Then
            e.Handled = True
            e.KeyChar = ""
        End If
    End Sub

    ''' <summary>
    ''' Builds the machine code from TCode.Tag, "@", the phone and the GBK-encoded name. With Tag
    ''' X1, phone 138 and name N, the code is X1@138 followed by GBKEncode(N). The company must be
    ''' filled in but is not part of the code.
    ''' </summary>
    Private Sub CmdGenCode_Click(sender As Object, e As EventArgs) Handles CmdGenCode.Click

        ' Any field that is blank after trimming aborts with a beep.
        If TName.Text.Trim = "" Or TPhone.Text.Trim = "" Or TCompany.Text.Trim = "" Then
            Beep()
            Exit Sub
        End If

        Rc = MsgBox("信息填写正确？", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "消息")

        If Rc = MsgBoxResult.Yes Then
            TCode.Text = TCode.Tag & "@" & TPhone.Text & GBKEncode(TName.Text)
        Else
            Exit Sub
        End If

        ' After generation the inputs and the generate button are locked and only copying stays
        ' available, so the shown code matches the shown fields.
        CmdGenCode.Enabled = False

        TCode.ReadOnly = True
        CmdCopy.Text = "复制机器码"
        CmdCopy.Enabled = True

        TName.Enabled = False
        TCompany.Enabled = False
        TPhone.Enabled = False

    End Sub

    Private Sub TName_DoubleClick(sender As Object, e As EventArgs) Handles TName.DoubleClick
        TName.SelectAll()
    End Sub
    Private Sub TCompany_DoubleClick(sender As Object, e As EventArgs) Handles TCompany.DoubleClick
        TCompany.SelectAll()
    End Sub

    Private Sub TReg_DoubleClick(sender As Object, e As EventArgs) Handles TReg.DoubleClick
        TReg.SelectAll()
    End Sub

    ''' <summary>
    ''' Clears the clipboard before putting the code on it; the button caption then confirms the
    ''' copy.
    ''' </summary>
    Private Sub CmdCopy_Click(sender As Object, e As EventArgs) Handles CmdCopy.Click
        Clipboard.Clear()
        Clipboard.SetText(TCode.Text)
        CmdCopy.Text = "已复制"
    End Sub

    ''' <summary>
    ''' Same flow for _案情录入.xlsm, sized into T6. This handler and LDown2_Click both back up to
    ''' _案情录入.bak, so two runs at the same time share one backup name.
    ''' </summary>
    Private Sub LDown6_Click(sender As Object, e As EventArgs) Handles LDown6.Click
        a = GetUrlFileSize("DotNew.xlsm")
        T6 = a

        If Not CBool(a) Then
            Beep()
            Exit Sub
        Else
            LDown6.Enabled = False
        End If

        On Error Resume Next
        Rename(AppPath + "_案情录入.xlsm", AppPath + "_案情录入.bak")

        If a Then
            UrlFile = LDown6.Tag
            LocalFile = AppPath & "_案情录入.xlsm"

            On Error Resume Next
            Kill(AppPath & "_案情录入.xlsm")

            DownOK = False '初始化下载标志
            ' Here D6 is raised before the thread starts. The order makes no difference to this
            ' loop, which reads only the other handlers' flags.
            D6 = True
            MyAutoDown()
            Do
                DownRunning = DownRuns > 0
                Pos = Math.Round((100 * FileLen(AppPath & "_案情录入.xlsm")) / a, 2)
                LDown6.Text = Pos & "%"

                If D1 Then
                    Pos2 = Math.Round((100 * FileLen(System.Windows.Forms.Application.ExecutablePath)) / T1, 2)
                    LDown1.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown1.Text = "已下载"
                        D1 = False
                    End If
                End If

                If D2 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "_案情录入.xlt")) / T2, 2)
                    LDown2.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown2.Text = "已下载"
                        D2 = False
                    End If
                End If

                If D3 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "_标准案本.dot")) / T3, 2)
                    LDown3.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown3.Text = "已下载"
                        D3 = False
                    End If
                End If

                If D4 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "_送交法院.dot")) / T4, 2)
                    LDown4.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown4.Text = "已下载"
                        D4 = False
                    End If
                End If

                If D5 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "案本软件V2.rar")) / T5, 2)
                    LDown5.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown5.Text = "已下载"
                        D5 = False
                    End If
                End If

                Application.DoEvents()
            Loop While Pos < 100 And DownRunning
            D6 = False
        Else
            a = mDownloadFile(LDown6.Tag, AppPath & "_案情录入.xlsm")
        End If

        On Error Resume Next
        ' On failure the .bak is renamed back to .xlsm; on success LDate6's date is applied and
        ' the .bak deleted.
        If Dir(AppPath + "_案情录入.xlsm") = "" Then
            Rename(AppPath + "_案情录入.bak", AppPath + "_案情录入.xlsm")
            LDown6.Enabled = True
            LDown6.Text = "下载替换"
        Else
            LDown6.Text = "已下载"
            ModFileModDate(AppPath + "_案情录入.xlsm", LDate6.Text)
            On Error Resume Next
            Kill(AppPath + "_案情录入.bak")
        End If

        SaveSetting(AppTitle, "Default", "Down", "")

        Me.Enabled = True
    End Sub


    ''' <summary>
    ''' Filters phone input so that digits, backspace, one hyphen and one space get through.
    ''' Character 22, which is Ctrl+V, passes untouched so pasting works, and TPhone_Validating then
    ''' checks the pasted text.
    ''' </summary>
    Private Sub TPhone_KeyPress1(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TPhone.KeyPress

        If Asc(e.KeyChar.ToString.ToLower) = 22 Then
            Exit Sub
        End If

        If (e.KeyChar > "9" Or e.KeyChar < "0") And e.KeyChar <> vbBack And e.KeyChar <> "-" And e.KeyChar <> " " Then
            e.Handled = True
            e.KeyChar = ""
            Beep()
        ElseIf e.KeyChar = " " And InStr(TPhone.Text, " ") <> 0 Or InStr(TPhone.Text, "-") <> 0 And e.KeyChar = "-" Then
            e.Handled = True
            e.KeyChar = ""
            Beep()
        End If
    End Sub

    ''' <summary>
    ''' Hyphens and spaces are removed first; any remaining text that is not numeric, such as pasted
    ''' letters, empties the box and cancels leaving the field. An empty box is accepted.
    ''' </summary>
    Private Sub TPhone_Validating(sender As Object, e As CancelEventArgs) Handles TPhone.Validating
        a = TPhone.Text
        a = Replace(a, "-", "")
        a = Replace(a, " ", "")

        If a <> "" Then
            If Not IsNumeric(a) Then
                e.Cancel = True
                TPhone.Text = ""
                Beep()
            End If
        End If
    End Sub
    Private Sub TPhone_GotFocus(sender As Object, e As EventArgs) Handles TPhone.GotFocus
        TPhone.Select()
    End Sub


End Class
