' Holds one part of a Windows form: the control fields, plain state fields, the constructor and
' disposal. The constructor calls InitializeComponent first, so the controls are in place before
' any other member of the form uses them. On disposal, the form releases its components container
' before the base form cleans up.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FFirst
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses receive these controls' events, and Friend lets
    ''' other code in the same assembly reach them.
    ''' </summary>
    Friend WithEvents TaAbout As System.Windows.Forms.TabPage
    Friend WithEvents CmdLogin As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TCode As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TReg As System.Windows.Forms.TextBox
    Friend WithEvents CmdReg As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LDate5 As System.Windows.Forms.Label
    Friend WithEvents LDate4 As System.Windows.Forms.Label
    Friend WithEvents LDate3 As System.Windows.Forms.Label
    Friend WithEvents LDate2 As System.Windows.Forms.Label
    Friend WithEvents LDate1 As System.Windows.Forms.Label
    Friend WithEvents LDown1 As System.Windows.Forms.Label
    Friend WithEvents LDown5 As System.Windows.Forms.Label
    Friend WithEvents LDown4 As System.Windows.Forms.Label
    Friend WithEvents LDown3 As System.Windows.Forms.Label
    Friend WithEvents LDown2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Cdg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TName As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TCompany As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents CmdGenCode As System.Windows.Forms.Button
    Friend WithEvents CmdCopy As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents LDown6 As System.Windows.Forms.Label
    Friend WithEvents LDate6 As System.Windows.Forms.Label
    Friend WithEvents LP As System.Windows.Forms.Label
    Friend WithEvents TPhone As System.Windows.Forms.TextBox
    Friend WithEvents LNew As System.Windows.Forms.Label

    ''' <summary>
    ''' A Dim field in a class is private to the form and starts at its type's default: zero,
    ''' Nothing or False.
    ''' </summary>
    Dim WordVer As Int32
    Dim WordDir As String
    Dim WordI As Int64
    Dim WordPIDs As String
    Dim UrlFile As String
    Dim LocalFile As String
    ''' <summary>
    ''' In VB.NET the trailing As Boolean types every name in the list, so all six flags are Boolean
    ''' and start False.
    ''' </summary>
    Dim D1, D2, D3, D4, D5, D6 As Boolean
    ''' <summary>
    ''' The download threads still running, and whether one was as a progress loop's pass began:
    ''' the loop also ends after a pass that began with none left.
    ''' </summary>
    Dim DownRuns As Integer
    Dim DownRunning As Boolean
    Dim Pos2 As Double
    ''' <summary>
    ''' All six names share the Double type and start at zero.
    ''' </summary>
    Dim T1, T2, T3, T4, T5, T6 As Double
    ''' <summary>
    ''' Both are typed Object, so calls made through them are resolved late, at run time.
    ''' </summary>
    Dim a, Pos As Object
    Dim Hard1, Hard2, SheetName As String
    Dim HasLoad As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base cleanup run even if disposing the container throws.
        Try
            ' When disposing is False, these managed components are left alone, and a container
            ' that was never created is skipped.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
