' Fills a Word document from one Excel sheet. The sheet is named by the first line of a stored
' setting. The sheet's used range gives a template name and an output document name from two fixed
' cells. Each later row holds a find/replace pair that is applied to the whole document. Excel and
' Word objects, window handles, process IDs and a copy counter live in class fields, and other
' members also use them. The steps run in a fixed order: read the bounds, free the output file,
' start Word, open a working copy of the template, save it as the output, replace text, then
' restore the windows and the template.
Partial Public Class FFirst
    Inherits System.Windows.Forms.Form

    Private Sub CaseGenerate()
        Dim TemplateFile, FindText, Cmd1, DocName, ReplaceText As String
        Dim Cmd2() As String
        Dim SelRow, SelColumn, FirstRow, FirstColumn, LastRow, LastColumn As Long
        Dim CTime, TmpC, TmpD, Below1, Below2, Below3, Below4, TmpShell, WordApp As Object
        Dim TmpI, Tries As Integer

        CTime = Now()
        If XlsApp Is Nothing Then
            Beep()
            GetPidAndKillIt("", XLSPID, True, "Dot", True, False, False)
            End
            Exit Sub
        End If
ReadUsedRange:
        Cmd1 = GetSetting(AppTitle, "Default", "cmd", "")
        Cmd2 = Split(Cmd1, vbCr)
        SheetName = Cmd2(0)
        On Error Resume Next
        ' The current selection is stored here and reselected at the end of the method.
        SelRow = XlsApp.selection.row
        On Error Resume Next
        SelColumn = XlsApp.selection.column
        On Error Resume Next
        XlsWrkBook.Sheets(SheetName).UsedRange.Select()
        ' LastRow and LastColumn are inclusive; a used range B3:E40 gives FirstRow 3, Rows.Count
        ' 38, so LastRow 40.
        FirstRow = XlsWrkBook.Sheets(SheetName).UsedRange.Row
        FirstColumn = XlsWrkBook.Sheets(SheetName).UsedRange.Column
        LastRow = (FirstRow + XlsWrkBook.Sheets(SheetName).UsedRange.Rows.Count - 1)
        LastColumn = (FirstColumn + XlsWrkBook.Sheets(SheetName).UsedRange.Columns.Count - 1)
        XlsWrkBook.Sheets(SheetName).Range("A1").Select()

        ' A zero bound means the range could not be read. Enter and Tab are sent to Excel, and the
        ' read is retried until all four bounds are non-zero; after five tries the sheet is taken
        ' as missing and nothing is generated.
        If (FirstRow * LastRow * FirstColumn * LastColumn) = 0 Then
            ' Tries starts at zero on each call and keeps its count across the GoTo jumps.
            Tries = Tries + 1
            If Tries > 5 Then
                Beep()
                Exit Sub
            End If
            BringWindowToTop(XLSWnd)
            SetForegroundWindow(XLSWnd)
            TmpShell = CreateObject("Wscript.Shell")
            TmpShell.SendKeys("{ENTER}")
            TmpShell.Sleep(200)
            TmpShell.SendKeys("{TAB}")
            GoTo ReadUsedRange
        End If
        ' The template name sits one column right of the range's first column, three rows down;
        ' the output name is one row below it.
        TemplateFile = AppPath & XlsWrkBook.Sheets(SheetName).Cells(FirstRow + 3, FirstColumn + 1).value & ".dot"
        ' The template's attributes are reset to normal so the backup can be copied back over it
        ' later.
        SetAttr(TemplateFile, vbNormal)
        DocName = XlsWrkBook.Sheets(SheetName).Cells(FirstRow + 4, FirstColumn + 1).value & ".doc"
        On Error Resume Next
        Kill(AppPath + "\" + DocName)
        ' Errors 70, 75 and 55 mean the old output file is locked or open. Yes closes Word and
        ' carries on, No closes Word and stops, Cancel just stops.
        If Err.Number = 70 Or Err.Number = 75 Or Err.Number = 55 Then
            XlsApp.Visible = 0
            Rc = MsgBox("请关闭输出文件后再行生成本案！" + vbCrLf + "是——强制关闭后台运行的Word程序，并继续执行" + vbCrLf + "否——强制关闭后台运行的Word程序", vbYesNoCancel Or vbCritical, "消息")
            If Rc <> vbCancel Then
                GetCursorPos(CurPos)
                ShutDoc(objWordP, objWordDoc)
                SaveSetting("CaseAutoGenerator", "Default", "cmd", "")
                objWordP.visible = 1
                SetCursorPos(CurPos.x, CurPos.y)
            End If
            If Rc <> vbYes Then
                Exit Sub
            End If
        End If
        XlsApp.Visible = 1
        On Error Resume Next
        ' Any Word that is already running is hidden. Both references are then cleared, so the
        ' check below always starts a new Word process.
        WordApp = GetObject(, "Word.Application")
        On Error Resume Next
        WordApp.visible = 0
        objWordP = Nothing
        objWordDoc = Nothing
        On Error Resume Next
        If objWordP Is Nothing Then
            objWordP = CreateObject("Word.Application")
        End If
        If objWordP Is Nothing Then
            MsgBox("未安装Office Word应用程序，功能禁用！", vbCritical, "消息")
            XlsApp.activesheet.cmddo.visible = 0
            Exit Sub
        End If
        On Error Resume Next
        objWordP.DisplayAlerts = 0
        ' Dot.bak holds the template's contents during the run and is copied back and deleted at
        ' the end.
        FileCopy(TemplateFile, AppPath + "Dot.bak")
        objWordP.visible = 1
        On Error Resume Next
        Kill(objWordP.startuppath & "\Powerword.dot")
        WordVer = objWordP.version
        ' Word opens a numbered copy, for example WordI 3 and "Case.dot" give WordDir &
        ' "3Case.dot". WordI then goes up so the next run gets a new name.
        Pos = InStrRev(TemplateFile, "\")
        TmpC = Mid(TemplateFile, Pos + 1)
        FileCopy(TemplateFile, WordDir + CStr(WordI) & TmpC)
        TemplateFile = WordDir + CStr(WordI) & TmpC
        WordI = WordI + 1
        On Error Resume Next
        objWordDoc = objWordP.Documents.Open(TemplateFile)
        If objWordDoc Is Nothing Then objWordDoc = objWordP.Documents.Open(AppPath + TemplateFile)
        objWordP.visible = 1
        On Error Resume Next
        ' Saving at once under the output name sends every later replacement and save to the
        ' output file.
        objWordDoc.SaveAs(AppPath + "\" + DocName)
        On Error Resume Next
        objWordP.ActiveWindow.Left = 0
        On Error Resume Next
        objWordP.ActiveWindow.Top = 0
        On Error Resume Next
        objWordP.ActiveWindow.Width = Screen.PrimaryScreen.Bounds.Width  '设置
        On Error Resume Next
        objWordP.ActiveWindow.Height = Screen.PrimaryScreen.Bounds.Height
        GetPidAndKillIt("", WordPID, False, "", False, True, True)
        ' WordPIDs is a list of IDs, each followed by a null character. Wrapping the search in
        ' nulls stops ID 12 from matching inside "112".
        If InStr(vbNullChar & WordPIDs, vbNullChar & CStr(WordPID) & vbNullChar) = 0 Then WordPIDs = WordPIDs + CStr(WordPID) + vbNullChar
        objWordP.Visible = 1
        On Error Resume Next
        objWordDoc.ActiveWindow.Activate()
        TmpC = FindWindow(vbNullString, objWordDoc.name & " - Microsoft Word")
        ' Only the first window found is kept, so WordWnd and WordCap are set once and then
        ' reused.
        If WordWnd = 0 Then
            WordWnd = TmpC
            WordCap = objWordDoc.name
        End If
        SetForegroundWindow(WordWnd)
        BringWindowToTop(WordWnd)
        On Error Resume Next
        ' The loop stops at the first row whose next four first-column cells are all empty. If no
        ' such row is found, it ends with TmpC at LastRow + 1.
        For TmpC = FirstRow + 5 To LastRow Step 1
            Below4 = XlsWrkBook.Sheets(SheetName).Cells(TmpC + 4, FirstColumn).Value
            Below3 = XlsWrkBook.Sheets(SheetName).Cells(TmpC + 3, FirstColumn).Value
            Below2 = XlsWrkBook.Sheets(SheetName).Cells(TmpC + 2, FirstColumn).Value
            Below1 = XlsWrkBook.Sheets(SheetName).Cells(TmpC + 1, FirstColumn).Value
            If Below1 = "" And Below4 = "" And Below2 = "" And Below3 = "" Then Exit For
        Next
        ' The end is at least row 66, with three rows added. Data ending at row 20 gives TmpC 20,
        ' raised to 66, so LastRow is 69.
        If TmpC < 66 Then TmpC = 66
        LastRow = TmpC + 3
        CTime = Now()
        Pos = 0
        Rc = LastRow - 5
        objWordP.WindowState = 1
        For TmpI = FirstRow + 5 To LastRow Step 1
            Pos = Pos + 1
            ' The total LastRow - FirstRow - 4 equals the number of loop passes: FirstRow 1 and
            ' LastRow 69 give rows 6 to 69, which is 64 passes.
            TmpC = WordCap + "  正在处理" & Pos & "/" & (LastRow - FirstRow - 4) & "   用时:" & Math.Round(DateDiff(DateInterval.Second, CTime, Now()), 1) & "秒"
            TmpC = Replace(TmpC, "[兼容模式]", "")
            objWordP.ActiveWindow.Caption = Replace(TmpC, "- Microsoft Word", "", 1, 1)

            FindText = XlsWrkBook.Sheets(SheetName).Cells(TmpI, FirstColumn).value
            ReplaceText = XlsWrkBook.Sheets(SheetName).Cells(TmpI, FirstColumn + 1).value
            ' Rows with blank find text do nothing apart from moving the cursor home.
            If Trim(FindText) = "" Then
            Else
                objWordP.Selection.Find.ClearFormatting()
                objWordP.Selection.Find.Replacement.ClearFormatting()
                With objWordP.Selection.Find
                    .Text = FindText
                    .Replacement.Text = ReplaceText
                    .Forward = True
                    ' Wrap 1 continues the search past the document's end, Replace:=2 replaces
                    ' every match, and HomeKey with Unit 6 returns to the start of the document.
                    .Wrap = 1
                    .Format = False
                    .MatchCase = False
                    .MatchWholeWord = False
                    .MatchByte = True
                    .MatchWildcards = False
                    .MatchSoundsLike = False
                    .MatchAllWordForms = False
                End With
                objWordP.Selection.Find.Execute(Replace:=2)
            End If
            objWordP.Selection.HomeKey(Unit:=6)
        Next
        objWordDoc.Save()
        objWordDoc.Activate()
        BringWindowToTop(WordWnd)
        SetForegroundWindow(WordWnd)
        objWordP.ActiveWindow.Caption = Replace(WordCap, "[兼容模式]", "")
        objWordP.ActiveWindow.Caption = Replace(objWordP.ActiveWindow.Caption, "- Microsoft Word", "", 1, 1)
        objWordP.ActiveWindow.Caption = Replace(objWordP.ActiveWindow.Caption, "[兼容模式]", "", 1, 1)
        ' Word alerts were turned off while the text was replaced; -1 turns all of them back on.
        objWordP.DisplayAlerts = -1
        On Error Resume Next
        objWordDoc.Activate()
        objWordP.WindowState = 1
        On Error Resume Next
        ' Excel is maximized to read its full height, set back to normal (-4143), and then placed
        ' at the top-left, 520 points wide.
        XlsApp.WindowState = -4137
        TmpC = XlsApp.Width
        TmpD = XlsApp.height
        XlsApp.WindowState = -4143
        XlsApp.Left = 0
        XlsApp.Top = 0
        XlsApp.Height = TmpD
        XlsApp.Width = 520

        ' TemplateFile now holds the numbered working-copy path, so the backup is written there.
        FileCopy(AppPath + "Dot.bak", TemplateFile)
        On Error Resume Next
        Kill(AppPath + "Dot.bak")
        ' This shows the Word instance that was hidden at the start, if one was found.
        WordApp.visible = 1
        On Error Resume Next
        XlsApp.activeworkbook.activesheet.cells(SelRow, SelColumn).select()
        On Error Resume Next
        XlsApp.cells(SelRow, SelColumn).select()
    End Sub
End Class
