<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TemplateDesignerForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TemplateDesignerForm))
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NameBox = New System.Windows.Forms.TextBox()
        Me.BorderTypeBox = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.RowLinkBox = New System.Windows.Forms.ComboBox()
        Me.ColumnLinkBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.DisplayModeButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.按控件名称显示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.按例子数据显示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.绽放比例20ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.Canvas = New ReceiptPrinter.ImageViewer()
        Me.VerticalRuler = New ReceiptPrinter.VerticalRuler()
        Me.HorizontalRuler = New ReceiptPrinter.HorizontalRuler()
        Me.DeleteButton = New ReceiptPrinter.RoundedButton()
        Me.FontColorButton = New ReceiptPrinter.RoundedButton()
        Me.FormatButton = New ReceiptPrinter.RoundedButton()
        Me.AlignButton = New ReceiptPrinter.RoundedButton()
        Me.HeightBox = New ReceiptPrinter.NumericTextBox()
        Me.WidthBox = New ReceiptPrinter.NumericTextBox()
        Me.TopBox = New ReceiptPrinter.NumericTextBox()
        Me.LeftBox = New ReceiptPrinter.NumericTextBox()
        Me.Panel2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.DeleteButton)
        Me.Panel2.Controls.Add(Me.FontColorButton)
        Me.Panel2.Controls.Add(Me.FormatButton)
        Me.Panel2.Controls.Add(Me.AlignButton)
        Me.Panel2.Controls.Add(Me.HeightBox)
        Me.Panel2.Controls.Add(Me.WidthBox)
        Me.Panel2.Controls.Add(Me.TopBox)
        Me.Panel2.Controls.Add(Me.LeftBox)
        Me.Panel2.Controls.Add(Me.NameBox)
        Me.Panel2.Controls.Add(Me.BorderTypeBox)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.RowLinkBox)
        Me.Panel2.Controls.Add(Me.ColumnLinkBox)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 500)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1243, 80)
        Me.Panel2.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label3.Location = New System.Drawing.Point(12, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 22)
        Me.Label3.TabIndex = 56
        Me.Label3.Text = "属 性"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label2.Location = New System.Drawing.Point(12, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 22)
        Me.Label2.TabIndex = 56
        Me.Label2.Text = "打 印"
        '
        'NameBox
        '
        Me.NameBox.Location = New System.Drawing.Point(145, 14)
        Me.NameBox.Name = "NameBox"
        Me.NameBox.Size = New System.Drawing.Size(189, 21)
        Me.NameBox.TabIndex = 50
        '
        'BorderTypeBox
        '
        Me.BorderTypeBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BorderTypeBox.FormattingEnabled = True
        Me.BorderTypeBox.Items.AddRange(New Object() {"无边框　设计时虑线", "细实线", "粗实线", "下划线　"})
        Me.BorderTypeBox.Location = New System.Drawing.Point(145, 48)
        Me.BorderTypeBox.Name = "BorderTypeBox"
        Me.BorderTypeBox.Size = New System.Drawing.Size(189, 20)
        Me.BorderTypeBox.TabIndex = 48
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(85, 51)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 49
        Me.Label5.Text = "边框类型："
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(744, 53)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(41, 12)
        Me.Label10.TabIndex = 47
        Me.Label10.Text = "大小："
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(744, 23)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(41, 12)
        Me.Label9.TabIndex = 46
        Me.Label9.Text = "起点："
        '
        'RowLinkBox
        '
        Me.RowLinkBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RowLinkBox.FormattingEnabled = True
        Me.RowLinkBox.Items.AddRange(New Object() {"选择的列求和", "第1行", "第2行", "第3行", "第4行", "第5行", "第6行", "第7行", "第8行", "第9行", "第10行", "第11行", "第12行", "第13行", "第14行", "第15行", "第16行", "第17行", "第18行", "第19行", "第20行", "第21行", "第22行", "第23行", "第24行", "第25行", "第26行", "第27行", "第28行", "第29行", "第30行", "第31行", "第32行", "第33行", "第34行", "第35行", "第36行", "第37行", "第38行", "第39行"})
        Me.RowLinkBox.Location = New System.Drawing.Point(447, 47)
        Me.RowLinkBox.Name = "RowLinkBox"
        Me.RowLinkBox.Size = New System.Drawing.Size(253, 20)
        Me.RowLinkBox.TabIndex = 43
        '
        'ColumnLinkBox
        '
        Me.ColumnLinkBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ColumnLinkBox.FormattingEnabled = True
        Me.ColumnLinkBox.Items.AddRange(New Object() {"无关联的列", "A列", "B列", "C列", "D列", "E列", "F列", "G列", "H列", "I列", "J列", "K列", "L列", "M列", "N列", "O列", "P列", "Q列", "R列", "S列", "T列", "U列", "V列", "W列", "X列", "Y列", "Z列"})
        Me.ColumnLinkBox.Location = New System.Drawing.Point(447, 15)
        Me.ColumnLinkBox.Name = "ColumnLinkBox"
        Me.ColumnLinkBox.Size = New System.Drawing.Size(253, 20)
        Me.ColumnLinkBox.TabIndex = 43
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(376, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "关联的行："
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(376, 25)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 12)
        Me.Label7.TabIndex = 42
        Me.Label7.Text = "关联的列："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(85, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 41
        Me.Label6.Text = "打印名称："
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Font = New System.Drawing.Font("微软雅黑", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TextBox1.Location = New System.Drawing.Point(325, 405)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(31, 83)
        Me.TextBox1.TabIndex = 5
        Me.TextBox1.TabStop = False
        Me.TextBox1.Text = "打印属性"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripSeparator1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton9, Me.ToolStripSeparator6, Me.ToolStripButton7, Me.ToolStripButton8, Me.ToolStripSeparator7, Me.DisplayModeButton, Me.ToolStripSeparator5, Me.ToolStripSplitButton1, Me.ToolStripDropDownButton1, Me.ToolStripSeparator2, Me.ToolStripButton6, Me.ToolStripSeparator3, Me.ToolStripButton4, Me.ToolStripButton5})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1243, 39)
        Me.ToolStrip1.TabIndex = 6
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(68, 36)
        Me.ToolStripButton1.Text = "保存"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(92, 36)
        Me.ToolStripButton2.Text = "票据设置"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(92, 36)
        Me.ToolStripButton3.Text = "表格设置"
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.Image = CType(resources.GetObject("ToolStripButton9.Image"), System.Drawing.Image)
        Me.ToolStripButton9.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Size = New System.Drawing.Size(127, 36)
        Me.ToolStripButton9.Text = "公司LOGO设置"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.Image = CType(resources.GetObject("ToolStripButton7.Image"), System.Drawing.Image)
        Me.ToolStripButton7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Size = New System.Drawing.Size(92, 36)
        Me.ToolStripButton7.Text = "添加打印"
        Me.ToolStripButton7.ToolTipText = "添加打印"
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.Image = CType(resources.GetObject("ToolStripButton8.Image"), System.Drawing.Image)
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(92, 36)
        Me.ToolStripButton8.Text = "复制打印"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 39)
        '
        'DisplayModeButton
        '
        Me.DisplayModeButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.按控件名称显示ToolStripMenuItem, Me.按例子数据显示ToolStripMenuItem})
        Me.DisplayModeButton.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.DisplayModeButton.Image = CType(resources.GetObject("Ta1.Image"), System.Drawing.Image)
        Me.DisplayModeButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DisplayModeButton.Name = "DisplayModeButton"
        Me.DisplayModeButton.Size = New System.Drawing.Size(137, 36)
        Me.DisplayModeButton.Text = "按实际打印显示"
        '
        '按控件名称显示ToolStripMenuItem
        '
        Me.按控件名称显示ToolStripMenuItem.Name = "按控件名称显示ToolStripMenuItem"
        Me.按控件名称显示ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.按控件名称显示ToolStripMenuItem.Text = "按打印名称显示"
        '
        '按例子数据显示ToolStripMenuItem
        '
        Me.按例子数据显示ToolStripMenuItem.Name = "按例子数据显示ToolStripMenuItem"
        Me.按例子数据显示ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.按例子数据显示ToolStripMenuItem.Text = "按实际打印显示"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.绽放比例20ToolStripMenuItem})
        Me.ToolStripSplitButton1.Image = CType(resources.GetObject("ToolStripSplitButton1.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton1.Name = "ToolStripSplitButton1"
        Me.ToolStripSplitButton1.Size = New System.Drawing.Size(121, 36)
        Me.ToolStripSplitButton1.Text = "缩放比例1.0"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripMenuItem2.Text = "缩放比例0.5"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripMenuItem3.Text = "缩放比例0.75"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripMenuItem4.Text = "缩放比例1.0"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripMenuItem5.Text = "缩放比例1.5"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripMenuItem6.Text = "缩放比例2.0"
        '
        '绽放比例20ToolStripMenuItem
        '
        Me.绽放比例20ToolStripMenuItem.Name = "绽放比例20ToolStripMenuItem"
        Me.绽放比例20ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.绽放比例20ToolStripMenuItem.Text = "缩放比例3.0"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem7})
        Me.ToolStripDropDownButton1.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ToolStripDropDownButton1.Image = CType(resources.GetObject("ToolStripDropDownButton1.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(125, 36)
        Me.ToolStripDropDownButton1.Text = "禁用智能对齐"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripMenuItem1.Text = "启用智能对齐"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(148, 22)
        Me.ToolStripMenuItem7.Text = "禁用智能对齐"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.Image = CType(resources.GetObject("ToolStripButton6.Image"), System.Drawing.Image)
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(92, 36)
        Me.ToolStripButton6.Text = "打印测试"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(68, 36)
        Me.ToolStripButton4.Text = "帮助"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(92, 36)
        Me.ToolStripButton5.Text = "退出设计"
        '
        'Canvas
        '
        Me.Canvas.AutoScroll = True
        Me.Canvas.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Canvas.Picture = Nothing
        Me.Canvas.ShowBitmap = False
        Me.Canvas.BitmapChanged = False
        Me.Canvas.TemplateName = Nothing
        Me.Canvas.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Canvas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Canvas.PrintHeader = False
        Me.Canvas.DataFileName = Nothing
        Me.Canvas.TextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Canvas.TextColor = System.Drawing.SystemColors.ControlText
        Me.Canvas.TicketsPerSet = 0
        Me.Canvas.HorizontalStack = True
        Me.Canvas.PageHeight = 8.0!
        Me.Canvas.Location = New System.Drawing.Point(25, 63)
        Me.Canvas.Name = "Canvas"
        Me.Canvas.NewTemplateName = Nothing
        Me.Canvas.Scale = 1.0!
        Me.Canvas.TopMargin = 0.0!
        Me.Canvas.Size = New System.Drawing.Size(1218, 437)
        Me.Canvas.TabIndex = 5
        Me.Canvas.PageWidth = 8.0!
        Me.Canvas.LeftMargin = 0.0!
        '
        'VerticalRuler
        '
        Me.VerticalRuler.BackColor = System.Drawing.Color.WhiteSmoke
        Me.VerticalRuler.Dock = System.Windows.Forms.DockStyle.Left
        Me.VerticalRuler.Location = New System.Drawing.Point(0, 63)
        Me.VerticalRuler.Name = "VerticalRuler"
        Me.VerticalRuler.Scale = 1.0!
        Me.VerticalRuler.PixelOffsetY = 0.0!
        Me.VerticalRuler.Size = New System.Drawing.Size(25, 437)
        Me.VerticalRuler.TabIndex = 2
        Me.VerticalRuler.Marker = 0!
        Me.VerticalRuler.MarkerA = 0!
        Me.VerticalRuler.MarkerB = 0!
        '
        'HorizontalRuler
        '
        Me.HorizontalRuler.BackColor = System.Drawing.Color.WhiteSmoke
        Me.HorizontalRuler.Dock = System.Windows.Forms.DockStyle.Top
        Me.HorizontalRuler.Location = New System.Drawing.Point(0, 39)
        Me.HorizontalRuler.Name = "HorizontalRuler"
        Me.HorizontalRuler.Scale = 1.0!
        Me.HorizontalRuler.PixelOffsetX = 0.0!
        Me.HorizontalRuler.Size = New System.Drawing.Size(1243, 24)
        Me.HorizontalRuler.TabIndex = 1
        Me.HorizontalRuler.Marker = 0!
        Me.HorizontalRuler.MarkerA = 0!
        Me.HorizontalRuler.MarkerB = 0!
        '
        'DeleteButton
        '
        Me.DeleteButton.Location = New System.Drawing.Point(1062, 47)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(99, 24)
        Me.DeleteButton.TabIndex = 55
        Me.DeleteButton.Caption = "删除此打印"
        Me.DeleteButton.SubCaption = ""
        '
        'FontColorButton
        '
        Me.FontColorButton.Location = New System.Drawing.Point(1062, 11)
        Me.FontColorButton.Name = "FontColorButton"
        Me.FontColorButton.Size = New System.Drawing.Size(99, 23)
        Me.FontColorButton.TabIndex = 54
        Me.FontColorButton.Caption = "设置字体与颜色"
        Me.FontColorButton.SubCaption = ""
        '
        'FormatButton
        '
        Me.FormatButton.Location = New System.Drawing.Point(928, 48)
        Me.FormatButton.Name = "FormatButton"
        Me.FormatButton.Size = New System.Drawing.Size(99, 23)
        Me.FormatButton.TabIndex = 53
        Me.FormatButton.Caption = "设置打印格式"
        Me.FormatButton.SubCaption = ""
        '
        'AlignButton
        '
        Me.AlignButton.Location = New System.Drawing.Point(928, 12)
        Me.AlignButton.Name = "AlignButton"
        Me.AlignButton.Size = New System.Drawing.Size(99, 23)
        Me.AlignButton.TabIndex = 52
        Me.AlignButton.Caption = "设置对齐方式"
        Me.AlignButton.SubCaption = ""
        '
        'HeightBox
        '
        Me.HeightBox.Location = New System.Drawing.Point(847, 44)
        Me.HeightBox.Name = "HeightBox"
        Me.HeightBox.Size = New System.Drawing.Size(49, 21)
        Me.HeightBox.NumericMode = 1
        Me.HeightBox.TabIndex = 51
        Me.HeightBox.Text = "0.00"
        '
        'WidthBox
        '
        Me.WidthBox.Location = New System.Drawing.Point(791, 45)
        Me.WidthBox.Name = "WidthBox"
        Me.WidthBox.Size = New System.Drawing.Size(50, 21)
        Me.WidthBox.NumericMode = 1
        Me.WidthBox.TabIndex = 51
        Me.WidthBox.Text = "0.00"
        '
        'TopBox
        '
        Me.TopBox.Location = New System.Drawing.Point(847, 15)
        Me.TopBox.Name = "TopBox"
        Me.TopBox.Size = New System.Drawing.Size(49, 21)
        Me.TopBox.NumericMode = 1
        Me.TopBox.TabIndex = 51
        Me.TopBox.Text = "0.00"
        '
        'LeftBox
        '
        Me.LeftBox.Location = New System.Drawing.Point(791, 15)
        Me.LeftBox.Name = "LeftBox"
        Me.LeftBox.Size = New System.Drawing.Size(50, 21)
        Me.LeftBox.NumericMode = 1
        Me.LeftBox.TabIndex = 51
        Me.LeftBox.Text = "0.00"
        '
        'TemplateDesignerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1243, 580)
        Me.Controls.Add(Me.Canvas)
        Me.Controls.Add(Me.VerticalRuler)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.HorizontalRuler)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.Panel2)
        Me.DoubleBuffered = True
        Me.Name = "TemplateDesignerForm"
        Me.ShowIcon = False
        Me.Text = "新增票据模板"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HorizontalRuler As ReceiptPrinter.HorizontalRuler
    Friend WithEvents VerticalRuler As ReceiptPrinter.VerticalRuler
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Canvas As ReceiptPrinter.ImageViewer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents FormatButton As ReceiptPrinter.RoundedButton
    Friend WithEvents AlignButton As ReceiptPrinter.RoundedButton
    Friend WithEvents HeightBox As ReceiptPrinter.NumericTextBox
    Friend WithEvents WidthBox As ReceiptPrinter.NumericTextBox
    Friend WithEvents TopBox As ReceiptPrinter.NumericTextBox
    Friend WithEvents LeftBox As ReceiptPrinter.NumericTextBox
    Friend WithEvents NameBox As System.Windows.Forms.TextBox
    Friend WithEvents BorderTypeBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ColumnLinkBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents DisplayModeButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents 按控件名称显示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 按例子数据显示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents FontColorButton As ReceiptPrinter.RoundedButton
    Friend WithEvents DeleteButton As ReceiptPrinter.RoundedButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowLinkBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSplitButton1 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents 绽放比例20ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
End Class
