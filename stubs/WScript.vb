' STAND-INS for the Windows Script Host objects "WScript.Shell" and "Scripting.FileSystemObject",
' which this machine lacks. Only the members that the program calls.
<ProgId("WScript.Shell")>
Public Class WScriptShell
    ''' <summary>
    ''' Reads a registry value, e.g. "HKEY_LOCAL_MACHINE\Key\Name"; a trailing "\" reads the key's
    ''' default value. A missing value raises an error, as in Windows.
    ''' </summary>
    Public Function RegRead(ByVal Name As String) As Object
        Dim Cut As Integer = Name.LastIndexOf("\")
        Dim Value As Object = Microsoft.Win32.Registry.GetValue(Name.Substring(0, Cut), Name.Substring(Cut + 1), Nothing)
        If Value Is Nothing Then Throw New IOException("Invalid root in registry key """ & Name & """.")
        Return Value
    End Function

    Public Sub SendKeys(ByVal Keys As String)
        System.Windows.Forms.SendKeys.SendWait(Keys)
    End Sub

    Public Sub Sleep(ByVal Milliseconds As Integer)
        Threading.Thread.Sleep(Milliseconds)
    End Sub
End Class

<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject
    Public Function FolderExists(ByVal FolderPath As String) As Boolean
        Return Directory.Exists(FolderPath)
    End Function

    Public Function GetFolder(ByVal FolderPath As String) As ScriptingFolder
        If Not Directory.Exists(FolderPath) Then Throw New DirectoryNotFoundException(FolderPath)
        Return New ScriptingFolder With {.Path = FolderPath}
    End Function
End Class

Public Class ScriptingFolder
    Public Path As String

    ''' <summary>
    ''' Deletes the folder with all that it holds.
    ''' </summary>
    Public Sub Delete()
        Directory.Delete(Path, True)
    End Sub
End Class
