Imports System.Net


Module 读取服务器文件大小
    Public SizeStr As String

    ''' <summary>
    ''' Returns the size of File as listed in the server's FTP directory, or 0 when the name is not
    ''' found.
    ''' </summary>
    Public Function GetUrlFileSize(ByVal File As String) As Long
        '防止重复获取
        If SizeStr <> "" Then
            ' After the first fetch, every lookup uses the cached listing and never reconnects.
            ' The search ignores case and takes the name whole, as it ends its listing line.
            Pos = InStr(SizeStr.ToLower, " " & File.ToLower & vbLf)
            If Pos = 0 Then
                Return 0
            End If
            Dim LengthStr = Left(SizeStr, Pos - 1)
            ' The size is taken as the number after the last "ftp" before the name. For example,
            ' "ftp ftp 1024 Jan 1 a.txt" gives 1024.
            Pos = InStrRev(LengthStr.ToLower, "ftp")
            LengthStr = Mid(LengthStr, Pos + 4)
            Return Val(LengthStr)
        End If
        '防止获取失败修改为自己服务器
        Dim request As FtpWebRequest = CType(Net.WebRequest.Create(New Uri("ftp://" & System.Configuration.ConfigurationManager.AppSettings("FtpServer") & "/")), System.Net.FtpWebRequest)
        request.UseBinary = True
        request.Credentials = New System.Net.NetworkCredential("ftpuser", "YOUR_FTP_PASSWORD")
        request.Method = "LIST"
        request.KeepAlive = False

        Dim response As FtpWebResponse = CType(request.GetResponse(), System.Net.FtpWebResponse)

        Console.WriteLine(response.StatusCode.ToString() + " " + response.StatusDescription)

        Dim Buffer() As Byte = New Byte(1024) {}

        Dim size As Integer = 0
        size = response.GetResponseStream().Read(Buffer, 0, Buffer.Length)

        Dim DirectoryList As String = String.Empty
        ' The decoder keeps a character whose bytes are split between two reads.
        Dim Decoder As Decoder = Encoding.UTF8.GetDecoder()
        Dim Chars(Buffer.Length + 3) As Char
        While size > 0
            DirectoryList += New String(Chars, 0, Decoder.GetChars(Buffer, 0, size, Chars, 0))
            size = response.GetResponseStream().Read(Buffer, 0, Buffer.Length)
        End While
        response.Close()

        ' Caches the listing for all later calls, each line ending in vbLf.
        DirectoryList = Replace(DirectoryList, vbCr, "")
        SizeStr = DirectoryList
        Pos = InStr(DirectoryList.ToLower, " " & File.ToLower & vbLf)
        If Pos > 0 Then
            DirectoryList = Left(DirectoryList, Pos - 1)
            Pos = InStrRev(DirectoryList.ToLower, "ftp")
            DirectoryList = Mid(DirectoryList, Pos + 4)
            Return Val(DirectoryList)
        Else
            Return 0
        End If

    End Function
End Module
