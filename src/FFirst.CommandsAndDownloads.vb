Imports System.Threading

Partial Public Class FFirst
    Inherits System.Windows.Forms.Form

    '更新文件

    Private Sub MyDo2()
        ' Polls the cmd setting in a loop, with DoEvents keeping the form responsive, and acts on
        ' each command it finds. The loop ends when the Excel process XLSPID exits, or earlier
        ' through an Exit command or the VLD check below. Clearing cmd after each command stops
        ' the next pass from running it again.
        Do
            Application.DoEvents()
            On Error Resume Next
            Dim t As String

            t = GetSetting(AppTitle, "Default", "cmd")
            ' CLKOver is only acknowledged: both the setting and t are cleared, so nothing below
            ' reacts to it.
            If t = "CLKOver" Then
                t = ""
                SaveSetting(AppTitle, "Default", "cmd", "")
            End If


            ' Exit kills Excel, deletes the add-in, the entry templates and the WordDir folder,
            ' kills every Word process listed in WordPIDs, refreshes the stored dates, then ends
            ' the process with End.
            If t = "Exit" Then
                GetPidAndKillIt("", XLSPID, True, "Dot", True, False, False)
                SaveSetting(AppTitle, "Default", "cmd", "")

                On Error Resume Next
                Kill(AppPath & "\_案情录入.xla")
                Timer1.Enabled = False
                Timer1.Stop()
                On Error Resume Next
                Kill(TmplatePath & "_案情录入.xlt")
                On Error Resume Next
                Kill(TmplatePath & "_案情录入.xlsm")
                On Error Resume Next
                ' WordDir holds the numbered template copies that CaseGenerate makes for each run,
                ' so deleting the folder removes all of them at once.
                Dim fso = CreateObject("Scripting.FileSystemObject")
                If fso.FolderExists(WordDir) = True Then
                    With fso
                        Dim dir = .GetFolder(WordDir)
                        On Error Resume Next
                        dir.delete()
                    End With
                End If

                ' CaseGenerate appends each Word process id followed by vbNullChar, and only when
                ' it is not already listed, so each id is killed once here. The trailing separator
                ' leaves one empty element at the end.
                Dim Pid() As String = Split(WordPIDs, vbNullChar)
                Dim ii As Integer
                For ii = 0 To UBound(Pid)
                    On Error Resume Next
                    GetPidAndKillIt("", Val(Pid(ii)), True, "Dot", True, False, False)
                Next
                Dim x As String = mDownloadFile("http://www.updates.example/down/CaseInfo.txt", Microsoft.VisualBasic.Left(AppPath, 3) & "tmp.tmp")
                If x Then
                    Dim UpDate As String = ReadFile(Microsoft.VisualBasic.Left(AppPath, 3) & "tmp.tmp", "GB2312")
                    On Error Resume Next
                    Kill(Microsoft.VisualBasic.Left(AppPath, 3) & "tmp.tmp")
                    ' Appending vbCrLf first gives Split at least one element even when the text
                    ' has no line break. Six lines are expected, one for each date label, and they
                    ' are stored back joined by vbCr.
                    Dim UpDateA() As String = Split(UpDate & vbCrLf, vbCrLf)
                    LDate1.Text = UpDateA(0)
                    LDate2.Text = UpDateA(1)
                    LDate3.Text = UpDateA(2)
                    LDate4.Text = UpDateA(3)
                    LDate5.Text = UpDateA(4)
                    LDate6.Text = UpDateA(5)
                    SaveSetting(AppTitle, "Default", "Update", UpDateA(0) & vbCr & UpDateA(1) & vbCr & UpDateA(2) & vbCr & UpDateA(3) & vbCr & UpDateA(4) & vbCr & UpDateA(5) & vbCr)

                    ' Unlike the closing handler, this only clears the VLD setting and deletes no
                    ' files.
                    If InStr(UpDate, Hard1) = 0 Or InStr(UpDate, Hard2) = 0 Then
                        SaveSetting(AppTitle, "Default", "VLD", "")
                    End If
                End If


                End
            End If
            ' When VLD is false and Timer1 has stopped, Excel is hidden and killed, the sheet's
            ' cmddo control is disabled, and the form is shown on its first tab with CmdLogin
            ' disabled. Exit Sub then leaves the polling loop without calling Application.Exit.
            If Not VLD And Not Timer1.Enabled Then
                XlsApp.visible = 0
                GetPidAndKillIt("", XLSPID, True, "Dot", True, False, False)
                SaveSetting(AppTitle, "Default", "cmd", "")
                Timer1.Enabled = False
                Timer1.Stop()
                XlsApp.activeworkbook.activesheet.cmddo.enabled = 0
                Tab1.SelectTab(0)
                CmdLogin.Enabled = False

                Show()
                Exit Sub
            End If

            If XlsApp Is Nothing Or (Not VLD And Not Timer1.Enabled) Then
                t = ""
            End If

            On Error Resume Next
            ' A non-empty command is read again so the branch taken uses the latest value. This is
            ' how an Exit written after the first read reaches the Exit branch below.
            If t <> "" Then t = GetSetting(AppTitle, "Default", "cmd")
            If t = "Open" Then
                Cdg.InitialDirectory = AppPath
                Cdg.Filter = "Word模板文档|*.dot;*.dotx;*.doc;*.docx"
                On Error Resume Next
                Cdg.ShowDialog()
                ' The chosen path is passed back through cmd for one WaitTime interval and then
                ' cleared. If it were left in place, the next pass would take the path as a
                ' command and run CaseGenerate.
                SaveSetting(AppTitle, "Default", "cmd", Cdg.FileName)
                WaitTime(1)
                SaveSetting(AppTitle, "Default", "cmd", "")
            ElseIf t = "Exit" Then
                GetPidAndKillIt("", XLSPID, True, "Dot", True, False, False)
                SaveSetting(AppTitle, "Default", "cmd", "")
                On Error Resume Next
                Kill(AppPath & "\_案情录入.xla")
                Timer1.Enabled = False
                Timer1.Stop()
                On Error Resume Next
                Kill(TmplatePath & "_案情录入.xlt")
                On Error Resume Next
                Kill(TmplatePath & "_案情录入.xlsm")

                ' Same shutdown as the first Exit branch, except that WordDir and the Word
                ' processes are left alone.
                Dim x3 As String = mDownloadFile("http://www.updates.example/down/CaseInfo.txt", Microsoft.VisualBasic.Left(AppPath, 3) & "tmp.tmp")
                If x3 Then
                    Dim UpDate As String = ReadFile(Microsoft.VisualBasic.Left(AppPath, 3) & "tmp.tmp", "GB2312")
                    On Error Resume Next
                    Kill(Microsoft.VisualBasic.Left(AppPath, 3) & "tmp.tmp")
                    Dim UpDateA() As String = Split(UpDate & vbCrLf, vbCrLf)
                    LDate1.Text = UpDateA(0)
                    LDate2.Text = UpDateA(1)
                    LDate3.Text = UpDateA(2)
                    LDate4.Text = UpDateA(3)
                    LDate5.Text = UpDateA(4)
                    LDate6.Text = UpDateA(5)
                    SaveSetting(AppTitle, "Default", "Update", UpDateA(0) & vbCr & UpDateA(1) & vbCr & UpDateA(2) & vbCr & UpDateA(3) & vbCr & UpDateA(4) & vbCr & UpDateA(5) & vbCr)
                    If InStr(UpDate, Hard1) = 0 Or InStr(UpDate, Hard2) = 0 Then
                        SaveSetting(AppTitle, "Default", "VLD", "")
                    End If
                End If

                End
            ElseIf t = "CloseDoc" Then
                ShutDoc(objWordP, objWordDoc)
                SaveSetting(AppTitle, "Default", "cmd", "")
            ElseIf t <> "" Then
                ' Any other non-empty text starts CaseGenerate, which takes the sheet name from
                ' the first vbCr-separated part of cmd. Generation runs only while VLD is true or
                ' Timer1 is still counting, but the command is cleared and cmddo re-enabled either
                ' way.
                If VLD Or (Not VLD And Timer1.Enabled) Then
                    CaseGenerate()
                End If
                SaveSetting(AppTitle, "Default", "cmd", "")
                XlsApp.activeworkbook.activesheet.cmddo.enabled = 1
            End If
        Loop Until Process.GetProcessById(XLSPID).HasExited
        Application.Exit()
        End
    End Sub

    ''' <summary>
    ''' Each tick shows Timer1.Tag in Excel's window caption and then decrements it. With Tag 60 the
    ''' captions run from 60 down to 0; that last tick takes Tag to -1, which stops the timer and
    ''' disables cmddo. A CmdLogin caption containing 登 stops the countdown and restores the plain
    ''' workbook caption.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If InStr(CmdLogin.Text, "登") <> 0 Then
            Timer1.Enabled = False
            Timer1.Stop()
            XlsApp.activewindow.caption = XlsApp.activeworkbook.name
            Exit Sub
        End If


        On Error Resume Next
        XlsApp.activewindow.caption = XlsApp.activeworkbook.name & "    1分钟体验版，还剩" & Timer1.Tag & "秒"
        Timer1.Tag = Val(Timer1.Tag) - 1
        If Val(Timer1.Tag) < 0 Then
            Timer1.Enabled = False
            Timer1.Stop()
            XlsApp.activeworkbook.activesheet.cmddo.enabled = 0
        End If
    End Sub


    ''' <summary>
    ''' Reads the shared UrlFile and LocalFile fields, so both must be set before MyAutoDown starts
    ''' the thread that calls this.
    ''' </summary>
    Private Function MyDown() As Boolean
        Return mDownloadFile(UrlFile, LocalFile)
    End Function

    ''' <summary>
    ''' DownRuns is incremented before Start, so a polling loop that checks DownRuns &gt; 0 right
    ''' after this call already counts the new download. MyDownNow decrements it when the transfer
    ''' returns. The function always returns True.
    ''' </summary>
    Private Function MyAutoDown() As Boolean
        Dim DThread As New Thread(AddressOf MyDownNow)
        Pos = 0
        Interlocked.Increment(DownRuns)
        DThread.Start()
        MyAutoDown = True
    End Function

    ''' <summary>
    ''' Runs on the worker thread. Interlocked keeps the counter correct when several download
    ''' threads finish at the same time.
    ''' </summary>
    Private Sub MyDownNow()
        DownOK = MyDown()
        Interlocked.Decrement(DownRuns)
    End Sub

    ''' <summary>
    ''' Compares the exe's file time with the date on the first line of the downloaded list; a gap
    ''' under 60 seconds skips the download. For example, an exe dated 10:00:30 against 10:00:00
    ''' differs by 30 seconds and counts as already downloaded.
    ''' </summary>
    Private Sub LDown1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LDown1.Click
        a = mDownloadFile("http://www.updates.example/down/CaseInfo.txt", Microsoft.VisualBasic.Left(AppPath, 3) & "tmp.tmp")
        If a Then
            Dim UpDate As String = ReadFile(Microsoft.VisualBasic.Left(AppPath, 3) & "tmp.tmp", "GB2312")
            On Error Resume Next
            Kill(Microsoft.VisualBasic.Left(AppPath, 3) & "tmp.tmp")
            Dim UpDateA() As String = Split(UpDate & vbCrLf, vbCrLf)
            LDate1.Text = 通用.FormatDateTime(UpDateA(0))
            If Math.Abs(DateDiff(DateInterval.Second, FileDateTime(AppPath & AppExeName & ".exe"), CDate(LDate1.Text))) < 60 Then
                LDown1.Enabled = False
                LDown1.Text = "已下载"
                Beep()
                Me.Enabled = True
                Exit Sub
            End If
        End If

        ' The expected size is also stored in T1 so the loops in the other download handlers can
        ' show this file's progress.
        If a Then
            a = GetUrlFileSize("CaseAutoGeneratorWin7.rar")
            T1 = a
        Else
            Beep()
            Exit Sub
        End If
        LDown1.Enabled = False
        Dim TT1 As String = Application.ExecutablePath
        On Error Resume Next
        ' The running exe is renamed to .bak to free its path for the new file; if the download
        ' fails, the check after the loop renames it back.
        Rename(TT1, AppPath & AppExeName & ".bak")
        If a Then
            UrlFile = LDown1.Tag
            LocalFile = Application.ExecutablePath
            On Error Resume Next
            Kill(Application.ExecutablePath)
            DownOK = False
            MyAutoDown()
            D1 = True
            ' Progress is the current file length over the expected size, rounded to two decimals:
            ' 512,000 of 1,024,000 bytes shows 50%. The loop ends at 100% or when no download
            ' thread is running.
            Do
                DownRunning = DownRuns > 0
                Pos = Math.Round((100 * FileLen(Application.ExecutablePath)) / a, 2)
                LDown1.Text = Pos & "%"

                ' A click handled during DoEvents runs another handler, whose loop nests inside
                ' this one. For that reason each loop refreshes every download whose D flag is
                ' set, and clears the flag when that file reaches exactly its expected size.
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
                If D6 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "_案情录入.xlsm")) / T6, 2)
                    LDown6.Text = Pos2 & "%"

                    If Pos2 = 100 Then
                        LDown6.Text = "已下载"
                        D6 = False
                    End If
                End If
                Application.DoEvents()
            Loop While Pos < 100 And DownRunning
            D1 = False
        Else
            a = mDownloadFile(LDown1.Tag, Application.ExecutablePath)
        End If
        On Error Resume Next
        ' A missing file means the download failed, so the backup is restored and the button
        ' re-enabled. Otherwise the file and LDate1's date go to ModFileModDate, the same date
        ' that the 60-second check above compares against, and the backup is deleted.
        If Dir(Application.ExecutablePath) = "" Then
            Rename(AppPath & AppExeName & ".bak", TT1)
            LDown1.Enabled = True
            LDown1.Text = "下载替换"
        Else
            LDown1.Text = "已下载"
            ModFileModDate(Application.ExecutablePath, LDate1.Text)
            On Error Resume Next
            Kill(AppPath & AppExeName & ".bak")
        End If
        SaveSetting(AppTitle, "Default", "Down", "")
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Same download flow as LDown1_Click for the entry template, but without the date check. T2
    ''' keeps its expected size for the other handlers' loops.
    ''' </summary>
    Private Sub LDown2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LDown2.Click
        a = GetUrlFileSize("DotNew.xlt")
        T2 = a
        If a Then

        Else
            Beep()
            Exit Sub
        End If
        LDown2.Enabled = False
        On Error Resume Next
        Rename(AppPath & "_案情录入.xlt", AppPath & "_案情录入.bak")
        If a Then
            UrlFile = LDown2.Tag
            LocalFile = AppPath & "_案情录入.xlt"
            On Error Resume Next
            Kill(AppPath & "_案情录入.xlt")
            DownOK = False
            MyAutoDown()
            D2 = True
            Do
                DownRunning = DownRuns > 0
                Pos = Math.Round((100 * FileLen(AppPath & "_案情录入.xlt")) / a, 2)
                LDown2.Text = Pos & "%"
                If D1 Then
                    Pos2 = Math.Round((100 * FileLen(Application.ExecutablePath)) / T1, 2)
                    LDown1.Text = Pos2 & "%"
                    If Pos2 = 100 Then
                        LDown1.Text = "已下载"
                        D1 = False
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
                If D6 Then
                    Pos2 = Math.Round((100 * FileLen(AppPath & "_案情录入.xlsm")) / T6, 2)
                    LDown6.Text = Pos2 & "%"

                    If Pos2 = 100 Then
                        LDown6.Text = "已下载"
                        D6 = False
                    End If
                End If
                Application.DoEvents()
            Loop While Pos < 100 And DownRunning
            D2 = False
        Else
            a = mDownloadFile(LDown2.Tag, AppPath & "_案情录入.xlt")
        End If
        On Error Resume Next
        If Dir(AppPath & "_案情录入.xlt") = "" Then
            Rename(AppPath & "_案情录入.bak", AppPath & "_案情录入.xlt")
            LDown2.Enabled = True
            LDown2.Text = "下载替换"
        Else
            LDown2.Text = "已下载"
            ModFileModDate(AppPath & "_案情录入.xlt", LDate2.Text)
            On Error Resume Next
            Kill(AppPath & "_案情录入.bak")
        End If
        SaveSetting(AppTitle, "Default", "Down", "")
        Me.Enabled = True
    End Sub

End Class
