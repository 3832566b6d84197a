<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.ReceiptsPerSet = New System.Windows.Forms.NumericUpDown()
        Me.HorizontalStackCheckBox = New System.Windows.Forms.CheckBox()
        Me.PrintBackgroundCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FontButton = New RoundedButton()
        Me.BackgroundButton = New RoundedButton()
        Me.SaveButton = New RoundedButton()
        Me.ExitButton = New RoundedButton()
        Me.HeightTextBox = New NumericTextBox()
        Me.WidthTextBox = New NumericTextBox()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.FontLabel = New System.Windows.Forms.Label()
        Me.HeaderPrintCheckBox = New System.Windows.Forms.CheckBox()
        CType(Me.ReceiptsPerSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(508, 134)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox1.TabIndex = 53
        Me.CheckBox1.Text = "纵向叠加"
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Visible = False
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TitleLabel.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.TitleLabel.Location = New System.Drawing.Point(51, 43)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(76, 16)
        Me.TitleLabel.TabIndex = 51
        Me.TitleLabel.Text = "票据设置"
        '
        'ReceiptsPerSet
        '
        Me.ReceiptsPerSet.Location = New System.Drawing.Point(597, 79)
        Me.ReceiptsPerSet.Name = "ReceiptsPerSet"
        Me.ReceiptsPerSet.Size = New System.Drawing.Size(60, 21)
        Me.ReceiptsPerSet.TabIndex = 50
        Me.ReceiptsPerSet.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ReceiptsPerSet.Visible = False
        '
        'HorizontalStackCheckBox
        '
        Me.HorizontalStackCheckBox.AutoSize = True
        Me.HorizontalStackCheckBox.Location = New System.Drawing.Point(508, 198)
        Me.HorizontalStackCheckBox.Name = "HorizontalStackCheckBox"
        Me.HorizontalStackCheckBox.Size = New System.Drawing.Size(72, 16)
        Me.HorizontalStackCheckBox.TabIndex = 49
        Me.HorizontalStackCheckBox.Text = "横向叠加"
        Me.HorizontalStackCheckBox.UseVisualStyleBackColor = True
        Me.HorizontalStackCheckBox.Visible = False
        '
        'PrintBackgroundCheckBox
        '
        Me.PrintBackgroundCheckBox.AutoSize = True
        Me.PrintBackgroundCheckBox.Location = New System.Drawing.Point(508, 165)
        Me.PrintBackgroundCheckBox.Name = "PrintBackgroundCheckBox"
        Me.PrintBackgroundCheckBox.Size = New System.Drawing.Size(120, 16)
        Me.PrintBackgroundCheckBox.TabIndex = 48
        Me.PrintBackgroundCheckBox.Text = "是否打印票据底图"
        Me.PrintBackgroundCheckBox.UseVisualStyleBackColor = True
        Me.PrintBackgroundCheckBox.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(456, 86)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(125, 12)
        Me.Label5.TabIndex = 47
        Me.Label5.Text = "每份票据包含几张票据"
        Me.Label5.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(62, 118)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(101, 12)
        Me.Label3.TabIndex = 46
        Me.Label3.Text = "票据宽度(厘米)："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(62, 154)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 12)
        Me.Label2.TabIndex = 45
        Me.Label2.Text = "票据高度(厘米)："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(61, 88)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "票据模板名称："
        '
        'FontButton
        '
        Me.FontButton.Location = New System.Drawing.Point(54, 221)
        Me.FontButton.Name = "FontButton"
        Me.FontButton.Size = New System.Drawing.Size(128, 23)
        Me.FontButton.TabIndex = 58
        Me.FontButton.Caption = "设置默认票据打印字体"
        Me.FontButton.SubCaption = ""
        '
        'BackgroundButton
        '
        Me.BackgroundButton.Location = New System.Drawing.Point(198, 221)
        Me.BackgroundButton.Name = "BackgroundButton"
        Me.BackgroundButton.Size = New System.Drawing.Size(89, 23)
        Me.BackgroundButton.TabIndex = 57
        Me.BackgroundButton.Caption = "设置票据底图"
        Me.BackgroundButton.SubCaption = ""
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(215, 267)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(72, 31)
        Me.SaveButton.TabIndex = 55
        Me.SaveButton.Caption = "保存"
        Me.SaveButton.SubCaption = ""
        '
        'ExitButton
        '
        Me.ExitButton.Location = New System.Drawing.Point(78, 267)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(72, 31)
        Me.ExitButton.TabIndex = 55
        Me.ExitButton.Caption = "退出"
        Me.ExitButton.SubCaption = ""
        '
        'HeightTextBox
        '
        Me.HeightTextBox.Location = New System.Drawing.Point(159, 145)
        Me.HeightTextBox.Name = "HeightTextBox"
        Me.HeightTextBox.Size = New System.Drawing.Size(128, 21)
        Me.HeightTextBox.NumericMode = 2
        Me.HeightTextBox.TabIndex = 54
        '
        'WidthTextBox
        '
        Me.WidthTextBox.Location = New System.Drawing.Point(159, 115)
        Me.WidthTextBox.Name = "WidthTextBox"
        Me.WidthTextBox.Size = New System.Drawing.Size(128, 21)
        Me.WidthTextBox.NumericMode = 2
        Me.WidthTextBox.TabIndex = 60
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(159, 85)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(128, 21)
        Me.NameTextBox.TabIndex = 61
        '
        'FontLabel
        '
        Me.FontLabel.AutoSize = True
        Me.FontLabel.Location = New System.Drawing.Point(491, 227)
        Me.FontLabel.Name = "FontLabel"
        Me.FontLabel.Size = New System.Drawing.Size(89, 12)
        Me.FontLabel.TabIndex = 52
        Me.FontLabel.Text = "默认字体与颜色"
        Me.FontLabel.Visible = False
        '
        'HeaderPrintCheckBox
        '
        Me.HeaderPrintCheckBox.AutoSize = True
        Me.HeaderPrintCheckBox.Checked = True
        Me.HeaderPrintCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.HeaderPrintCheckBox.Location = New System.Drawing.Point(78, 190)
        Me.HeaderPrintCheckBox.Name = "HeaderPrintCheckBox"
        Me.HeaderPrintCheckBox.Size = New System.Drawing.Size(216, 16)
        Me.HeaderPrintCheckBox.TabIndex = 63
        Me.HeaderPrintCheckBox.Text = "在页眉打印此票据由小菜鸟票据软件"
        Me.HeaderPrintCheckBox.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(369, 350)
        Me.Controls.Add(Me.HeaderPrintCheckBox)
        Me.Controls.Add(Me.NameTextBox)
        Me.Controls.Add(Me.WidthTextBox)
        Me.Controls.Add(Me.FontButton)
        Me.Controls.Add(Me.BackgroundButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.ExitButton)
        Me.Controls.Add(Me.HeightTextBox)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.FontLabel)
        Me.Controls.Add(Me.TitleLabel)
        Me.Controls.Add(Me.ReceiptsPerSet)
        Me.Controls.Add(Me.HorizontalStackCheckBox)
        Me.Controls.Add(Me.PrintBackgroundCheckBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.ShowIcon = False
        Me.Text = "票据模板设置"
        CType(Me.ReceiptsPerSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents ReceiptsPerSet As System.Windows.Forms.NumericUpDown
    Friend WithEvents HorizontalStackCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PrintBackgroundCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents HeightTextBox As NumericTextBox
    Friend WithEvents ExitButton As RoundedButton
    Friend WithEvents SaveButton As RoundedButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BackgroundButton As RoundedButton
    Friend WithEvents FontButton As RoundedButton
    Friend WithEvents WidthTextBox As NumericTextBox
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FontLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderPrintCheckBox As System.Windows.Forms.CheckBox
End Class
