' STAND-IN for Microsoft Word's automation object "Word.Application", which this machine lacks.
' Only the members that the program calls; no window. A document is a UTF-8 text file: Open reads
' it, SaveAs and Save write it, and Selection.Find with its Replacement replaces the text.
<ProgId("Word.Application")>
Public Class WordApplication
    Public ReadOnly Documents As New WordDocuments(Me)
    Public ReadOnly Selection As New WordSelection(Me)
    Public ActiveDocument As WordDocument
    Public Visible As Boolean
    Public DisplayAlerts As Integer = -1
    Public WindowState As Integer
    Public ReadOnly Version As String = "15.0"

    Public ReadOnly Property StartupPath As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Microsoft", "Word", "STARTUP")
        End Get
    End Property

    Public ReadOnly Property ActiveWindow As WordWindow
        Get
            Return ActiveDocument.ActiveWindow
        End Get
    End Property
End Class

Public Class WordDocuments
    Private ReadOnly App As WordApplication

    Friend Sub New(ByVal App As WordApplication)
        Me.App = App
    End Sub

    Public Function Open(ByVal FileName As String) As WordDocument
        App.ActiveDocument = New WordDocument(App, FileName)
        Return App.ActiveDocument
    End Function
End Class

Public Class WordDocument
    Private ReadOnly App As WordApplication
    Public FullName As String
    Friend Text As String
    Public ReadOnly ActiveWindow As New WordWindow With {.Document = Me}

    Friend Sub New(ByVal App As WordApplication, ByVal FileName As String)
        Me.App = App
        FullName = FileName
        Text = File.ReadAllText(FileName, Encoding.UTF8)
        ActiveWindow.Caption = Name & " - Microsoft Word"
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Path.GetFileName(FullName.Replace("\", "/"))
        End Get
    End Property

    Public Sub SaveAs(ByVal FileName As String)
        FullName = FileName
        Save()
    End Sub

    Public Sub Save()
        File.WriteAllText(FullName, Text, New UTF8Encoding(False))
    End Sub

    Public Sub Activate()
        App.ActiveDocument = Me
    End Sub

    ''' <summary>
    ''' Word's SaveChanges: 0 closes without saving, -1 saves first.
    ''' </summary>
    Public Sub Close(Optional ByVal SaveChanges As Integer = 0)
        If SaveChanges = -1 Then Save()
        If App.ActiveDocument Is Me Then App.ActiveDocument = Nothing
    End Sub
End Class

Public Class WordWindow
    Public Caption As String
    Public Left, Top, Width, Height As Integer
    Friend Document As WordDocument

    Public Sub Activate()
        Document.Activate()
    End Sub
End Class

Public Class WordSelection
    Private ReadOnly App As WordApplication
    Public ReadOnly Find As New WordFind(Me)
    ''' <summary>
    ''' Where the next Find that does not wrap starts.
    ''' </summary>
    Friend Start As Integer

    Friend Sub New(ByVal App As WordApplication)
        Me.App = App
    End Sub

    Friend ReadOnly Property Document As WordDocument
        Get
            Return App.ActiveDocument
        End Get
    End Property

    ''' <summary>
    ''' Unit 6 (wdStory) moves to the start of the document.
    ''' </summary>
    Public Sub HomeKey(Optional ByVal Unit As Integer = 5)
        If Unit = 6 Then Start = 0
    End Sub
End Class

Public Class WordFind
    Private ReadOnly Selection As WordSelection
    Public Text As String
    Public ReadOnly Replacement As New WordReplacement
    Public Forward, Format, MatchWholeWord, MatchByte, MatchWildcards, MatchSoundsLike, MatchAllWordForms As Boolean
    Public MatchCase As Boolean
    Public Wrap As Integer

    Friend Sub New(ByVal Selection As WordSelection)
        Me.Selection = Selection
    End Sub

    Public Sub ClearFormatting()
        Format = False
    End Sub

    ''' <summary>
    ''' Finds Text from the selection on, or in the whole document with Wrap 1 (wdFindContinue).
    ''' Replace 1 replaces the first match, 2 every match. True when a match was found.
    ''' </summary>
    Public Function Execute(Optional ByVal Replace As Integer = 0) As Boolean
        Dim Doc As WordDocument = Selection.Document
        Dim From As Integer = If(Wrap = 1, 0, Selection.Start)
        Dim Finder As New RegularExpressions.Regex(RegularExpressions.Regex.Escape(Text), If(MatchCase, RegularExpressions.RegexOptions.None, RegularExpressions.RegexOptions.IgnoreCase))
        Dim Found As RegularExpressions.Match = Finder.Match(Doc.Text, From)
        If Not Found.Success Then Return False
        Selection.Start = Found.Index + If(Replace = 0, Found.Length, 0)
        If Replace > 0 Then Doc.Text = Finder.Replace(Doc.Text, Replacement.Text.Replace("$", "$$"), If(Replace = 2, -1, 1), From)
        Return True
    End Function
End Class

Public Class WordReplacement
    Public Text As String = ""
    Public Format As Boolean

    Public Sub ClearFormatting()
        Format = False
    End Sub
End Class
