Imports System.Net
Imports System.Text


Module 读取服务器文件大小
    Public SizeStr As String

    ''' <summary>
    ''' Returns the size of File as listed in the server's FTP directory, or 0 when the name is not
    ''' found.
    ''' </summary>
    Public Function GetUrlFilezise(ByVal File As String) As Long
        '防止重复获取
        If SizeStr <> "" Then
            ' After the first fetch, every lookup uses the cached listing and never reconnects.
            ' The search ignores case and takes the name whole, as it ends its listing line.
            Pos = InStr(SizeStr.ToLower, " " & File.ToLower & vbLf)
            If Pos = 0 Then
                Return 0
            End If
            Dim LenghtStr = Left(SizeStr, Pos - 1)
            ' The size is taken as the number after the last "ftp" before the name. For example,
            ' "ftp ftp 1024 Jan 1 a.txt" gives 1024.
            Pos = InStrRev(LenghtStr.ToLower, "ftp")
            LenghtStr = Mid(LenghtStr, Pos + 4)
            Dim FileSize As Double
            FileSize = Val(LenghtStr)
            Return FileSize
        End If
        '防止获取失败修改为自己服务器
        Dim request As FtpWebRequest = CType(Net.WebRequest.Create(New Uri("ftp://" & System.Configuration.ConfigurationManager.AppSettings("FtpServer") & "/")), System.Net.FtpWebRequest)
        request.UseBinary = True
        request.Credentials = New System.Net.NetworkCredential("ftpuser", "YOUR_FTP_PASSWORD")
        request.Method = "LIST"
        request.KeepAlive = False

        Dim response As FtpWebResponse = CType(request.GetResponse(), System.Net.FtpWebResponse)

        Console.WriteLine(response.StatusCode.ToString() + " " + response.StatusDescription)

        Dim stream() As Byte = New Byte(1024) {}

        Dim size As Integer = 0
        size = response.GetResponseStream().Read(stream, 0, stream.Length)

        Dim m_DirectoryListString As String = String.Empty
        ' The decoder keeps a character whose bytes are split between two reads.
        Dim Decoder As Decoder = Encoding.UTF8.GetDecoder()
        Dim Chars(stream.Length + 3) As Char
        While size > 0
            m_DirectoryListString += New String(Chars, 0, Decoder.GetChars(stream, 0, size, Chars, 0))
            size = response.GetResponseStream().Read(stream, 0, stream.Length)
        End While
        response.Close()

        ' Caches the listing for all later calls, each line ending in vbLf.
        m_DirectoryListString = Replace(m_DirectoryListString, vbCr, "")
        SizeStr = m_DirectoryListString
        Pos = InStr(m_DirectoryListString.ToLower, " " & File.ToLower & vbLf)
        If Pos > 0 Then
            m_DirectoryListString = Left(m_DirectoryListString, Pos - 1)
            Pos = InStrRev(m_DirectoryListString.ToLower, "ftp")
            m_DirectoryListString = Mid(m_DirectoryListString, Pos + 4)
            Dim FileSize As Double
            FileSize = Val(m_DirectoryListString)
            Return FileSize
        Else
            Return Nothing
        End If

    End Function
End Module
