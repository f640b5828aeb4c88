Module 通用
    Public AppPath, AppExeName, AppTitle, TmplatePath As String
    Public Win7Above, VLD, DownOK As Boolean
    Public Rc As MsgBoxResult
    Public CurPos As POINTAPI
    Public XlsApp, XlsWrkBook, objWordP, objWordDoc As Object
    Public XLSPID, WordPID As Integer
    Public XLSWnd, WordWnd As Integer
    Public WordCap As String
    Public Pos As Integer

    Public Structure POINTAPI
        Dim x As Integer
        Dim y As Integer
    End Structure

    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function BringWindowToTop Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function GetCursorPos Lib "user32" (ByRef lpPoint As POINTAPI) As Integer
    Public Declare Function SetCursorPos Lib "user32" (ByVal x As Integer, ByVal y As Integer) As Integer
    Public Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer

    ''' <summary>
    ''' The date in the form of the download tab's dates, e.g. "2015-05-24 15:48:04".
    ''' </summary>
    Public Function FormatDateTime(ByVal Value As Object) As String
        Return Format(CDate(Value), "yyyy-MM-dd HH:mm:ss")
    End Function

    Public Function ReadFile(ByVal Path As String, ByVal EncodingName As String) As String
        Return File.ReadAllText(Path, Encoding.GetEncoding(EncodingName))
    End Function

    Public Sub WriteToFile(ByVal Path As String, ByVal Text As String, ByVal EncodingName As String)
        File.WriteAllText(Path, Text, Encoding.GetEncoding(EncodingName))
    End Sub

    ''' <summary>
    ''' Fetches Url into LocalPath, writing each block as it arrives so that FileLen shows the
    ''' progress. True when the whole file came; else no file is left at LocalPath, so that a
    ''' caller that looks for the file finds none.
    ''' </summary>
    Public Function mDownloadFile(ByVal Url As String, ByVal LocalPath As String) As Boolean
        Try
            Using Response As Net.WebResponse = Net.WebRequest.Create(Url).GetResponse(),
                  Source As Stream = Response.GetResponseStream(),
                  Target As New FileStream(LocalPath, FileMode.Create, FileAccess.Write, FileShare.ReadWrite Or FileShare.Delete)
                Dim Buffer(8191) As Byte
                Dim Count As Integer = Source.Read(Buffer, 0, Buffer.Length)
                Do While Count > 0
                    Target.Write(Buffer, 0, Count)
                    Target.Flush()
                    Count = Source.Read(Buffer, 0, Buffer.Length)
                Loop
                If Response.ContentLength < 0 Or Target.Length = Response.ContentLength Then Return True
            End Using
        Catch
        End Try
        Try
            File.Delete(LocalPath)
        Catch
        End Try
        Return False
    End Function

    Public Sub ModFileModDate(ByVal Path As String, ByVal DateText As String)
        File.SetLastWriteTime(Path, CDate(DateText))
    End Sub

    ''' <summary>
    ''' The text's GBK bytes as hex pairs, e.g. "张三" gives "D5C5C8FD".
    ''' </summary>
    Public Function GBKEncode(ByVal Text As String) As String
        Return BitConverter.ToString(Encoding.GetEncoding(936).GetBytes(Text)).Replace("-", "")
    End Function

    Public Sub WaitTime(ByVal Seconds As Double)
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do While Now < Until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' The length in GB2312 bytes: a Chinese character counts twice.
    ''' </summary>
    Public Function LenC(ByVal Text As String) As Integer
        Return Encoding.GetEncoding("GB2312").GetByteCount(Text)
    End Function

    ''' <summary>
    ''' Office's major version, e.g. "15" for a CurVer of "Excel.Application.15"; "" when Excel is
    ''' not registered.
    ''' </summary>
    Public Function Ver() As String
        Dim CurVer As Object = Microsoft.Win32.Registry.GetValue("HKEY_CLASSES_ROOT\Excel.Application\CurVer", "", "")
        If CurVer Is Nothing Then Return ""
        Return Mid(CurVer, InStrRev(CurVer, ".") + 1)
    End Function

    ''' <summary>
    ''' The names of the subkeys of KeyPath under the hive named as in My.Computer.Registry
    ''' ("CurrentUser", "LocalMachine", ...); none when the key is missing.
    ''' </summary>
    Public Function ListSubKeys(ByVal Hive As String, ByVal KeyPath As String) As String()
        Dim Key As Microsoft.Win32.RegistryKey = CallByName(My.Computer.Registry, Hive, CallType.Get).OpenSubKey(KeyPath)
        If Key Is Nothing Then Return New String() {}
        Return Key.GetSubKeyNames()
    End Function

    ''' <summary>
    ''' Starts Excel, copies the case workbook (the .xlsm, else the .xlt) into Excel's templates
    ''' folder and opens it there.
    ''' </summary>
    Public Sub InitAndOpen()
        XlsApp = CreateObject("Excel.Application")
        TmplatePath = XlsApp.TemplatesPath
        Dim Book As String = "_案情录入.xlsm"
        If Dir(AppPath & Book) = "" Then Book = "_案情录入.xlt"
        FileCopy(AppPath & Book, TmplatePath & Book)
        XlsWrkBook = XlsApp.Workbooks.Open(TmplatePath & Book)
        XlsApp.Visible = True
        XLSWnd = XlsApp.Hwnd
        GetPidAndKillIt("EXCEL", XLSPID, False, "", False, False, True)
    End Sub

    ''' <summary>
    ''' Finds a process and, with KillIt, ends it. With ByPid the Pid given is the one; else the
    ''' process is looked up by ExeName (Word's, WINWORD, with FindWord), and with SetPid its id
    ''' goes into Pid. An Office program that runs inside this program has this program's id, and
    ''' that process is never ended. Caption is not searched for: no window list is read here.
    ''' </summary>
    Public Sub GetPidAndKillIt(ByVal ExeName As String, ByRef Pid As Integer, ByVal KillIt As Boolean, ByVal Caption As String, ByVal ByPid As Boolean, ByVal FindWord As Boolean, ByVal SetPid As Boolean)
        Dim Own As Integer = Process.GetCurrentProcess.Id
        If Not ByPid Then
            Dim Found() As Process = Process.GetProcessesByName(If(FindWord, "WINWORD", ExeName))
            Dim Id As Integer = If(Found.Length > 0, Found(0).Id, Own)
            If SetPid Then Pid = Id
            If KillIt And Id <> Own Then Found(0).Kill()
        ElseIf KillIt And Pid <> 0 And Pid <> Own Then
            Process.GetProcessById(Pid).Kill()
        End If
    End Sub

    ''' <summary>
    ''' Closes the Word document without saving it.
    ''' </summary>
    Public Sub ShutDoc(ByVal WordApp As Object, ByVal Doc As Object)
        Doc.Close(0)
    End Sub
End Module
