' STAND-IN for Microsoft Excel's automation object "Excel.Application", which this machine lacks.
' Only the members that the program calls. A workbook is a UTF-8 text file: a line "[name]" starts
' a sheet, every other line is a row of tab-separated cells. The window shows the active sheet in
' an editable grid with the sheet's button cmddo, which does what the workbook's macro does: it
' writes the text in the box beside it (the sheet's name, or Open, CloseDoc, Exit) into the
' program's setting cmd. Closing the window quits Excel, and with it this program.
<ProgId("Excel.Application")>
Public Class ExcelApplication
    Public ReadOnly Workbooks As New ExcelWorkbooks(Me)
    Public ActiveWorkbook As ExcelWorkbook
    Public Selection As ExcelRange
    Friend ReadOnly Window As New Form With {.Text = "Microsoft Excel", .Width = 640, .Height = 480}
    Friend ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False}
    Friend ReadOnly CmdBox As New TextBox With {.Width = 200}
    Friend ReadOnly Bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 32}

    Public Sub New()
        Bar.Controls.Add(CmdBox)
        Window.Controls.Add(Grid)
        Window.Controls.Add(Bar)
        AddHandler Grid.ColumnAdded, Sub(s, e) e.Column.SortMode = DataGridViewColumnSortMode.NotSortable
        AddHandler Grid.CellValueChanged, Sub(s, e) ActiveSheet.Cells(e.RowIndex + 1, e.ColumnIndex + 1).Value = Grid(e.ColumnIndex, e.RowIndex).Value
        AddHandler Window.FormClosed, Sub() End
    End Sub

    Public ReadOnly Property ActiveSheet As ExcelSheet
        Get
            Return ActiveWorkbook.ActiveSheet
        End Get
    End Property

    ''' <summary>
    ''' Gives the application itself, so Caption, WindowState and the position properties act on the
    ''' one window; Excel's ActiveWindow is a separate Window object.
    ''' </summary>
    Public ReadOnly Property ActiveWindow As ExcelApplication
        Get
            Return Me
        End Get
    End Property

    Public Property Caption As String
        Get
            Return Window.Text
        End Get
        Set(value As String)
            Window.Text = value
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return Window.Visible
        End Get
        Set(value As Boolean)
            Window.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Excel's values: -4137 maximised, -4140 minimised, -4143 normal.
    ''' </summary>
    Public Property WindowState As Integer
        Get
            Return If(Window.WindowState = FormWindowState.Maximized, -4137, If(Window.WindowState = FormWindowState.Minimized, -4140, -4143))
        End Get
        Set(value As Integer)
            Window.WindowState = If(value = -4137, FormWindowState.Maximized, If(value = -4140, FormWindowState.Minimized, FormWindowState.Normal))
        End Set
    End Property

    Public Property Left As Integer
        Get
            Return Window.Left
        End Get
        Set(value As Integer)
            Window.Left = value
        End Set
    End Property

    Public Property Top As Integer
        Get
            Return Window.Top
        End Get
        Set(value As Integer)
            Window.Top = value
        End Set
    End Property

    Public Property Width As Integer
        Get
            Return Window.Width
        End Get
        Set(value As Integer)
            Window.Width = value
        End Set
    End Property

    Public Property Height As Integer
        Get
            Return Window.Height
        End Get
        Set(value As Integer)
            Window.Height = value
        End Set
    End Property

    Public ReadOnly Property Hwnd As Integer
        Get
            Return Window.Handle.ToInt32
        End Get
    End Property

    Public ReadOnly Property TemplatesPath As String
        Get
            Dim Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Microsoft", "Templates")
            Directory.CreateDirectory(Folder)
            Return Folder & Path.DirectorySeparatorChar
        End Get
    End Property

    Public Function Cells(ByVal Row As Integer, ByVal Column As Integer) As ExcelRange
        Return ActiveSheet.Cells(Row, Column)
    End Function

    ''' <summary>
    ''' Shows the active sheet: its cells in the grid, its name in the box, its button in the bar.
    ''' </summary>
    Friend Sub ShowSheet()
        Dim Sheet As ExcelSheet = ActiveSheet
        Grid.Rows.Clear()
        Grid.ColumnCount = Math.Max(1, Sheet.Rows.Select(Function(r) r.Count).DefaultIfEmpty(0).Max())
        For Each Row As List(Of String) In Sheet.Rows
            Grid.Rows.Add(Row.ToArray())
        Next
        CmdBox.Text = Sheet.Name
        For Each Other As ExcelSheet In ActiveWorkbook.SheetList.Values
            Bar.Controls.Remove(Other.cmddo)
        Next
        Bar.Controls.Add(Sheet.cmddo)
        Window.Text = ActiveWorkbook.Name
    End Sub
End Class

Public Class ExcelWorkbooks
    Private ReadOnly App As ExcelApplication

    Friend Sub New(ByVal App As ExcelApplication)
        Me.App = App
    End Sub

    Public Function Open(ByVal FileName As String) As ExcelWorkbook
        Dim Book As New ExcelWorkbook(App, FileName)
        App.ActiveWorkbook = Book
        App.ShowSheet()
        Return Book
    End Function
End Class

Public Class ExcelWorkbook
    Public ReadOnly Name As String
    Friend ReadOnly SheetList As New Dictionary(Of String, ExcelSheet)(StringComparer.OrdinalIgnoreCase)
    Public ActiveSheet As ExcelSheet

    Friend Sub New(ByVal App As ExcelApplication, ByVal FileName As String)
        Name = Path.GetFileName(FileName)
        Dim Sheet As ExcelSheet = Nothing
        For Each Line As String In File.ReadAllLines(FileName, Encoding.UTF8)
            If Line.StartsWith("[") And Line.TrimEnd.EndsWith("]") Then
                Sheet = New ExcelSheet(App, Line.Trim.Trim("["c, "]"c))
                SheetList(Sheet.Name) = Sheet
                If ActiveSheet Is Nothing Then ActiveSheet = Sheet
            ElseIf Sheet IsNot Nothing Then
                Sheet.Rows.Add(Line.Split(vbTab).ToList())
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sheets(name) as Excel has it; a missing name raises an error.
    ''' </summary>
    Public Function Sheets(ByVal Name As String) As ExcelSheet
        Return SheetList(Name)
    End Function
End Class

Public Class ExcelSheet
    Public ReadOnly Name As String
    Friend ReadOnly Rows As New List(Of List(Of String))
    Friend ReadOnly App As ExcelApplication
    Public ReadOnly cmddo As New Button With {.Text = "生成", .AutoSize = True}

    Friend Sub New(ByVal App As ExcelApplication, ByVal Name As String)
        Me.App = App
        Me.Name = Name
        AddHandler cmddo.Click, Sub() SaveSetting("CaseAutoGenerator", "Default", "cmd", App.CmdBox.Text)
    End Sub

    Public Function Cells(ByVal Row As Integer, ByVal Column As Integer) As ExcelRange
        Return New ExcelRange(Me, Row, Column, 1, 1)
    End Function

    ''' <summary>
    ''' A range in A1 form, e.g. "A1" or "B3".
    ''' </summary>
    Public Function Range(ByVal Address As String) As ExcelRange
        ' Takes one column letter and one cell only: "b3" gives row 3 and column Asc("B") − 64 =
        ' 2, while "AA1" or "A1:B2", which Excel accepts, fail in CInt.
        Return Cells(CInt(Address.Substring(1)), Asc(Address.ToUpper) - 64)
    End Function

    ''' <summary>
    ''' The smallest range that holds every non-empty cell; row and column 0 when there is none.
    ''' </summary>
    Public ReadOnly Property UsedRange As ExcelRange
        Get
            Dim Top, Left, Bottom, Right As Integer
            For R As Integer = 1 To Rows.Count
                For C As Integer = 1 To Rows(R - 1).Count
                    If Rows(R - 1)(C - 1) <> "" Then
                        If Top = 0 Then Top = R
                        If Left = 0 Or C < Left Then Left = C
                        Bottom = R
                        Right = Math.Max(Right, C)
                    End If
                Next
            Next
            ' With no non-empty cell this gives row and column 0 with counts of 0 − 0 + 1 = 1,
            ' where Excel gives A1.
            Return New ExcelRange(Me, Top, Left, Bottom - Top + 1, Right - Left + 1)
        End Get
    End Property

    Friend Property Cell(ByVal Row As Integer, ByVal Column As Integer) As String
        Get
            If Row < 1 Or Row > Rows.Count Then Return ""
            If Column < 1 Or Column > Rows(Row - 1).Count Then Return ""
            Return Rows(Row - 1)(Column - 1)
        End Get
        Set(value As String)
            Do While Rows.Count < Row
                Rows.Add(New List(Of String))
            Loop
            Do While Rows(Row - 1).Count < Column
                Rows(Row - 1).Add("")
            Loop
            Rows(Row - 1)(Column - 1) = value
        End Set
    End Property
End Class

Public Class ExcelRange
    Private ReadOnly Sheet As ExcelSheet
    Public ReadOnly Row, Column As Integer
    Public ReadOnly Rows, Columns As ExcelCount

    Friend Sub New(ByVal Sheet As ExcelSheet, ByVal Row As Integer, ByVal Column As Integer, ByVal RowCount As Integer, ByVal ColumnCount As Integer)
        Me.Sheet = Sheet
        Me.Row = Row
        Me.Column = Column
        Rows = New ExcelCount With {.Count = RowCount}
        Columns = New ExcelCount With {.Count = ColumnCount}
    End Sub

    Public Property Value As Object
        Get
            ' Always a String, "" for an empty cell or a row or column out of range (even 0);
            ' Excel gives Empty for an empty cell, a Double for a number, and raises an error for
            ' row or column 0.
            Return Sheet.Cell(Row, Column)
        End Get
        Set(value As Object)
            Sheet.Cell(Row, Column) = CStr(value)
        End Set
    End Property

    Public Sub [Select]()
        Sheet.App.Selection = Me
    End Sub
End Class

Public Class ExcelCount
    Public Count As Integer
End Class
