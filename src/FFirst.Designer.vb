Partial Class FFirst
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。   
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FFirst))
        Me.Tab1 = New System.Windows.Forms.TabControl()
        Me.TabReg = New System.Windows.Forms.TabPage()
        Me.TPhone = New System.Windows.Forms.TextBox()
        Me.CmdCopy = New System.Windows.Forms.Button()
        Me.TCompany = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TName = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.CmdGenCode = New System.Windows.Forms.Button()
        Me.CmdReg = New System.Windows.Forms.Button()
        Me.TReg = New System.Windows.Forms.TextBox()
        Me.TCode = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabDownload = New System.Windows.Forms.TabPage()
        Me.LP = New System.Windows.Forms.Label()
        Me.LDown6 = New System.Windows.Forms.Label()
        Me.LDown5 = New System.Windows.Forms.Label()
        Me.LDown4 = New System.Windows.Forms.Label()
        Me.LDown3 = New System.Windows.Forms.Label()
        Me.LDown2 = New System.Windows.Forms.Label()
        Me.LDown1 = New System.Windows.Forms.Label()
        Me.LDate6 = New System.Windows.Forms.Label()
        Me.LDate5 = New System.Windows.Forms.Label()
        Me.LDate4 = New System.Windows.Forms.Label()
        Me.LDate3 = New System.Windows.Forms.Label()
        Me.LDate2 = New System.Windows.Forms.Label()
        Me.LDate1 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TaAbout = New System.Windows.Forms.TabPage()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CmdLogin = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Cdg = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LNew = New System.Windows.Forms.Label()
        Me.Tab1.SuspendLayout()
        Me.TabReg.SuspendLayout()
        Me.TabDownload.SuspendLayout()
        Me.TaAbout.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.Controls.Add(Me.TabReg)
        Me.Tab1.Controls.Add(Me.TabDownload)
        Me.Tab1.Controls.Add(Me.TaAbout)
        Me.Tab1.Location = New System.Drawing.Point(3, 3)
        Me.Tab1.Name = "Tab1"
        Me.Tab1.SelectedIndex = 0
        Me.Tab1.Size = New System.Drawing.Size(345, 185)
        Me.Tab1.TabIndex = 0
        '
        'TabReg
        '
        Me.TabReg.Controls.Add(Me.TPhone)
        Me.TabReg.Controls.Add(Me.CmdCopy)
        Me.TabReg.Controls.Add(Me.TCompany)
        Me.TabReg.Controls.Add(Me.Label12)
        Me.TabReg.Controls.Add(Me.Label11)
        Me.TabReg.Controls.Add(Me.TName)
        Me.TabReg.Controls.Add(Me.Label10)
        Me.TabReg.Controls.Add(Me.CmdGenCode)
        Me.TabReg.Controls.Add(Me.CmdReg)
        Me.TabReg.Controls.Add(Me.TReg)
        Me.TabReg.Controls.Add(Me.TCode)
        Me.TabReg.Controls.Add(Me.Label1)
        Me.TabReg.Controls.Add(Me.Label2)
        Me.TabReg.Location = New System.Drawing.Point(4, 21)
        Me.TabReg.Name = "TabReg"
        Me.TabReg.Padding = New System.Windows.Forms.Padding(3)
        Me.TabReg.Size = New System.Drawing.Size(337, 160)
        Me.TabReg.TabIndex = 0
        Me.TabReg.Text = "注册"
        Me.TabReg.UseVisualStyleBackColor = True
        '
        'TPhone
        '
        Me.TPhone.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TPhone.Location = New System.Drawing.Point(78, 72)
        Me.TPhone.MaxLength = 13
        Me.TPhone.Name = "TPhone"
        Me.TPhone.Size = New System.Drawing.Size(169, 21)
        Me.TPhone.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.TPhone, "必须为真实,否则核实" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "有误将可能被吊销已注册资格" & Global.Microsoft.VisualBasic.Constants.vbCrLf & "双击全选中")
        '
        'CmdCopy
        '
        Me.CmdCopy.Enabled = False
        Me.CmdCopy.Location = New System.Drawing.Point(254, 98)
        Me.CmdCopy.Name = "CmdCopy"
        Me.CmdCopy.Size = New System.Drawing.Size(77, 28)
        Me.CmdCopy.TabIndex = 6
        Me.CmdCopy.Tag = ""
        Me.CmdCopy.Text = "复制机器码"
        Me.CmdCopy.UseVisualStyleBackColor = True
        '
        'TCompany
        '
        Me.TCompany.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TCompany.Location = New System.Drawing.Point(78, 9)
        Me.TCompany.MaxLength = 50
        Me.TCompany.Name = "TCompany"
        Me.TCompany.Size = New System.Drawing.Size(251, 21)
        Me.TCompany.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.TCompany, "必须真实，否则核实" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "有误将可能被吊销已注册资格" & Global.Microsoft.VisualBasic.Constants.vbCrLf & "双击全选中")
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(15, 15)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 12)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "使用单位："
        Me.ToolTip1.SetToolTip(Me.Label12, "必须真实，否则核实" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "有误将可能被吊销已注册资格")
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(15, 77)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(65, 12)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "联系电话："
        Me.ToolTip1.SetToolTip(Me.Label11, "必须真实正确,否则核实有误将" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "有可能被吊销已注册资格")
        '
        'TName
        '
        Me.TName.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TName.Location = New System.Drawing.Point(78, 39)
        Me.TName.MaxLength = 8
        Me.TName.Name = "TName"
        Me.TName.Size = New System.Drawing.Size(251, 21)
        Me.TName.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.TName, "必须为真实姓名,否则核实" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "有误将可能被吊销已注册资格" & Global.Microsoft.VisualBasic.Constants.vbCrLf & "双击全选中")
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(15, 45)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(65, 12)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "姓    名："
        Me.ToolTip1.SetToolTip(Me.Label10, "必须为真实姓名,否则核实" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "有误将可能被吊销已注册资格")
        '
        'CmdGenCode
        '
        Me.CmdGenCode.Location = New System.Drawing.Point(253, 67)
        Me.CmdGenCode.Name = "CmdGenCode"
        Me.CmdGenCode.Size = New System.Drawing.Size(78, 28)
        Me.CmdGenCode.TabIndex = 4
        Me.CmdGenCode.Text = "生成机器码"
        Me.ToolTip1.SetToolTip(Me.CmdGenCode, "填写真实的姓名、电话、使用单位之后方能生成本机机器码")
        Me.CmdGenCode.UseVisualStyleBackColor = True
        '
        'CmdReg
        '
        Me.CmdReg.Location = New System.Drawing.Point(254, 129)
        Me.CmdReg.Name = "CmdReg"
        Me.CmdReg.Size = New System.Drawing.Size(77, 26)
        Me.CmdReg.TabIndex = 8
        Me.CmdReg.Text = "注   册"
        Me.CmdReg.UseVisualStyleBackColor = True
        '
        'TReg
        '
        Me.TReg.BackColor = System.Drawing.SystemColors.Window
        Me.TReg.ForeColor = System.Drawing.Color.Black
        Me.TReg.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TReg.Location = New System.Drawing.Point(78, 133)
        Me.TReg.MaxLength = 500
        Me.TReg.Name = "TReg"
        Me.TReg.Size = New System.Drawing.Size(169, 21)
        Me.TReg.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.TReg, "将获得的合法注册码粘贴于此后单击注册按钮即可。")
        Me.TReg.WordWrap = False
        '
        'TCode
        '
        Me.TCode.BackColor = System.Drawing.SystemColors.Window
        Me.TCode.ForeColor = System.Drawing.Color.Black
        Me.TCode.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TCode.Location = New System.Drawing.Point(78, 103)
        Me.TCode.MaxLength = 500
        Me.TCode.Name = "TCode"
        Me.TCode.Size = New System.Drawing.Size(169, 21)
        Me.TCode.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.TCode, "将本机机器码复制后原样发给作者获取注册码" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "双击全选中")
        Me.TCode.WordWrap = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 110)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "机 器 码："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 140)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "注 册 码："
        '
        'TabDownload
        '
        Me.TabDownload.Controls.Add(Me.LP)
        Me.TabDownload.Controls.Add(Me.LDown6)
        Me.TabDownload.Controls.Add(Me.LDown5)
        Me.TabDownload.Controls.Add(Me.LDown4)
        Me.TabDownload.Controls.Add(Me.LDown3)
        Me.TabDownload.Controls.Add(Me.LDown2)
        Me.TabDownload.Controls.Add(Me.LDown1)
        Me.TabDownload.Controls.Add(Me.LDate6)
        Me.TabDownload.Controls.Add(Me.LDate5)
        Me.TabDownload.Controls.Add(Me.LDate4)
        Me.TabDownload.Controls.Add(Me.LDate3)
        Me.TabDownload.Controls.Add(Me.LDate2)
        Me.TabDownload.Controls.Add(Me.LDate1)
        Me.TabDownload.Controls.Add(Me.Label14)
        Me.TabDownload.Controls.Add(Me.Label13)
        Me.TabDownload.Controls.Add(Me.Label7)
        Me.TabDownload.Controls.Add(Me.Label6)
        Me.TabDownload.Controls.Add(Me.Label5)
        Me.TabDownload.Controls.Add(Me.Label4)
        Me.TabDownload.Controls.Add(Me.Label3)
        Me.TabDownload.Location = New System.Drawing.Point(4, 21)
        Me.TabDownload.Name = "TabDownload"
        Me.TabDownload.Padding = New System.Windows.Forms.Padding(3)
        Me.TabDownload.Size = New System.Drawing.Size(337, 160)
        Me.TabDownload.TabIndex = 1
        Me.TabDownload.Text = "下载"
        Me.TabDownload.UseVisualStyleBackColor = True
        '
        'LP
        '
        Me.LP.Location = New System.Drawing.Point(268, 11)
        Me.LP.Name = "LP"
        Me.LP.Size = New System.Drawing.Size(55, 12)
        Me.LP.TabIndex = 4
        Me.LP.Text = "可用操作"
        Me.LP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.LP, "如防火墙或防毒软件阻止，请信任或解除阻止，否则无法下载")
        '
        'LDown6
        '
        Me.LDown6.AutoSize = True
        Me.LDown6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LDown6.Enabled = False
        Me.LDown6.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LDown6.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.LDown6.Location = New System.Drawing.Point(276, 76)
        Me.LDown6.Name = "LDown6"
        Me.LDown6.Size = New System.Drawing.Size(41, 12)
        Me.LDown6.TabIndex = 2
        Me.LDown6.Tag = "http://www.casetools.example/down/DotNew.xlsm"
        Me.LDown6.Text = "已下载"
        Me.ToolTip1.SetToolTip(Me.LDown6, "如防火墙或防毒软件阻止，请信任或解除阻止，否则无法下载")
        '
        'LDown5
        '
        Me.LDown5.AutoSize = True
        Me.LDown5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LDown5.Enabled = False
        Me.LDown5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LDown5.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.LDown5.Location = New System.Drawing.Point(276, 138)
        Me.LDown5.Name = "LDown5"
        Me.LDown5.Size = New System.Drawing.Size(41, 12)
        Me.LDown5.TabIndex = 5
        Me.LDown5.Tag = "http://www.casetools.example/down/CaseAutoGen.rar"
        Me.LDown5.Text = "已下载"
        '
        'LDown4
        '
        Me.LDown4.AutoSize = True
        Me.LDown4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LDown4.Enabled = False
        Me.LDown4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LDown4.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.LDown4.Location = New System.Drawing.Point(276, 116)
        Me.LDown4.Name = "LDown4"
        Me.LDown4.Size = New System.Drawing.Size(41, 12)
        Me.LDown4.TabIndex = 4
        Me.LDown4.Tag = "http://www.casetools.example/down/DotC.dot"
        Me.LDown4.Text = "已下载"
        Me.ToolTip1.SetToolTip(Me.LDown4, "如防火墙或防毒软件阻止，请信任或解除阻止，否则无法下载")
        '
        'LDown3
        '
        Me.LDown3.AutoSize = True
        Me.LDown3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LDown3.Enabled = False
        Me.LDown3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LDown3.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.LDown3.Location = New System.Drawing.Point(276, 95)
        Me.LDown3.Name = "LDown3"
        Me.LDown3.Size = New System.Drawing.Size(41, 12)
        Me.LDown3.TabIndex = 3
        Me.LDown3.Tag = "http://www.casetools.example/down/Dot.dot"
        Me.LDown3.Text = "已下载"
        Me.ToolTip1.SetToolTip(Me.LDown3, "如防火墙或防毒软件阻止，请信任或解除阻止，否则无法下载")
        '
        'LDown2
        '
        Me.LDown2.AutoSize = True
        Me.LDown2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LDown2.Enabled = False
        Me.LDown2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LDown2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.LDown2.Location = New System.Drawing.Point(276, 55)
        Me.LDown2.Name = "LDown2"
        Me.LDown2.Size = New System.Drawing.Size(41, 12)
        Me.LDown2.TabIndex = 1
        Me.LDown2.Tag = "http://www.casetools.example/down/DotNew.xlt"
        Me.LDown2.Text = "已下载"
        Me.ToolTip1.SetToolTip(Me.LDown2, "如防火墙或防毒软件阻止，请信任或解除阻止，否则无法下载")
        '
        'LDown1
        '
        Me.LDown1.AutoSize = True
        Me.LDown1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LDown1.Enabled = False
        Me.LDown1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LDown1.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.LDown1.Location = New System.Drawing.Point(276, 33)
        Me.LDown1.Name = "LDown1"
        Me.LDown1.Size = New System.Drawing.Size(41, 12)
        Me.LDown1.TabIndex = 0
        Me.LDown1.Tag = "http://www.casetools.example/down/CaseAutoGeneratorWin7.rar"
        Me.LDown1.Text = "已下载"
        Me.ToolTip1.SetToolTip(Me.LDown1, "如防火墙或防毒软件阻止，请信任或解除阻止，否则无法下载")
        '
        'LDate6
        '
        Me.LDate6.AutoSize = True
        Me.LDate6.Location = New System.Drawing.Point(136, 76)
        Me.LDate6.Name = "LDate6"
        Me.LDate6.Size = New System.Drawing.Size(119, 12)
        Me.LDate6.TabIndex = 2
        Me.LDate6.Text = "2015-05-24 15:50:50"
        '
        'LDate5
        '
        Me.LDate5.AutoSize = True
        Me.LDate5.Location = New System.Drawing.Point(136, 138)
        Me.LDate5.Name = "LDate5"
        Me.LDate5.Size = New System.Drawing.Size(119, 12)
        Me.LDate5.TabIndex = 2
        Me.LDate5.Text = "2015-05-21 20:21:38"
        '
        'LDate4
        '
        Me.LDate4.AutoSize = True
        Me.LDate4.Location = New System.Drawing.Point(136, 116)
        Me.LDate4.Name = "LDate4"
        Me.LDate4.Size = New System.Drawing.Size(119, 12)
        Me.LDate4.TabIndex = 2
        Me.LDate4.Text = "2015-05-21 20:18:16"
        '
        'LDate3
        '
        Me.LDate3.AutoSize = True
        Me.LDate3.Location = New System.Drawing.Point(136, 95)
        Me.LDate3.Name = "LDate3"
        Me.LDate3.Size = New System.Drawing.Size(119, 12)
        Me.LDate3.TabIndex = 2
        Me.LDate3.Text = "2015-05-24 14:31:24"
        '
        'LDate2
        '
        Me.LDate2.AutoSize = True
        Me.LDate2.Location = New System.Drawing.Point(136, 55)
        Me.LDate2.Name = "LDate2"
        Me.LDate2.Size = New System.Drawing.Size(119, 12)
        Me.LDate2.TabIndex = 2
        Me.LDate2.Text = "2015-05-23 15:38:20"
        '
        'LDate1
        '
        Me.LDate1.AutoSize = True
        Me.LDate1.Location = New System.Drawing.Point(137, 35)
        Me.LDate1.Name = "LDate1"
        Me.LDate1.Size = New System.Drawing.Size(119, 12)
        Me.LDate1.TabIndex = 2
        Me.LDate1.Text = "2015-05-24 15:48:04"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(15, 76)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(89, 12)
        Me.Label14.TabIndex = 1
        Me.Label14.Tag = ""
        Me.Label14.Text = "_案情录入.xlsm"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(15, 138)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(89, 12)
        Me.Label13.TabIndex = 1
        Me.Label13.Tag = "http://www.casetools.example/down/CaseAutoGen.rar"
        Me.Label13.Text = "案本软件V2.rar"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(15, 116)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(83, 12)
        Me.Label7.TabIndex = 1
        Me.Label7.Tag = "http://www.casetools.example/down/DotC.dot"
        Me.Label7.Text = "_送交法院.dot"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 95)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 12)
        Me.Label6.TabIndex = 1
        Me.Label6.Tag = "http://www.casetools.example/down/Dot.dot"
        Me.Label6.Text = "_标准案本.dot"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 55)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(83, 12)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "_案情录入.xlt"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 37)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 12)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "案本生成器.exe"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(191, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "下载文件               更新日期"
        '
        'TaAbout
        '
        Me.TaAbout.Controls.Add(Me.PictureBox1)
        Me.TaAbout.Controls.Add(Me.Label9)
        Me.TaAbout.Location = New System.Drawing.Point(4, 21)
        Me.TaAbout.Name = "TaAbout"
        Me.TaAbout.Size = New System.Drawing.Size(337, 160)
        Me.TaAbout.TabIndex = 2
        Me.TaAbout.Text = "关于"
        Me.TaAbout.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(119, 35)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(215, 98)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(3, 13)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(243, 133)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = resources.GetString("Label9.Text")
        '
        'CmdLogin
        '
        Me.CmdLogin.Location = New System.Drawing.Point(118, 194)
        Me.CmdLogin.Name = "CmdLogin"
        Me.CmdLogin.Size = New System.Drawing.Size(120, 30)
        Me.CmdLogin.TabIndex = 0
        Me.CmdLogin.Text = "试  用"
        Me.CmdLogin.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        Me.Timer1.Tag = "60"
        '
        'Cdg
        '
        Me.Cdg.FileName = "_标准案本.dot"
        Me.Cdg.Filter = "Word模板文档|*.dot;*.dotx;*.doc;*.docx"
        Me.Cdg.RestoreDirectory = True
        Me.Cdg.Title = "指定Word模板文档"
        '
        'LNew
        '
        Me.LNew.AutoSize = True
        Me.LNew.ForeColor = System.Drawing.Color.Blue
        Me.LNew.Location = New System.Drawing.Point(253, 203)
        Me.LNew.Name = "LNew"
        Me.LNew.Size = New System.Drawing.Size(77, 12)
        Me.LNew.TabIndex = 1
        Me.LNew.Text = "发现文件变动"
        Me.LNew.Visible = False
        '
        'FFirst
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(356, 230)
        Me.Controls.Add(Me.LNew)
        Me.Controls.Add(Me.CmdLogin)
        Me.Controls.Add(Me.Tab1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FFirst"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "beldezo【社会抚养费征收案本自动生成器】V2.0"
        Me.Tab1.ResumeLayout(False)
        Me.TabReg.ResumeLayout(False)
        Me.TabReg.PerformLayout()
        Me.TabDownload.ResumeLayout(False)
        Me.TabDownload.PerformLayout()
        Me.TaAbout.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Tab1 As System.Windows.Forms.TabControl
    Friend WithEvents TabReg As System.Windows.Forms.TabPage
    Friend WithEvents TabDownload As System.Windows.Forms.TabPage
End Class
