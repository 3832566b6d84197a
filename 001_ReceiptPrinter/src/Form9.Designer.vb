<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form9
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
        Me.NumberFormatCombo = New System.Windows.Forms.ComboBox
        Me.TextFormatCombo = New System.Windows.Forms.ComboBox
        Me.DigitUnitCombo = New System.Windows.Forms.ComboBox
        Me.HighestDigitLabel = New System.Windows.Forms.Label
        Me.DateFormatCombo = New System.Windows.Forms.ComboBox
        Me.BooleanFormatCombo = New System.Windows.Forms.ComboBox
        Me.CurrencyFormatCombo = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.DecimalPlacesUpDown = New System.Windows.Forms.NumericUpDown
        Me.DecimalPlacesLabel = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.SaveButton = New ReceiptPrinter.RoundedButton
        Me.CancelButton = New ReceiptPrinter.RoundedButton
        CType(Me.DecimalPlacesUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NumberFormatCombo
        '
        Me.NumberFormatCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NumberFormatCombo.FormattingEnabled = True
        Me.NumberFormatCombo.Items.AddRange(New Object() {"数值型    如345.00"})
        Me.NumberFormatCombo.Location = New System.Drawing.Point(180, 105)
        Me.NumberFormatCombo.Name = "NumberFormatCombo"
        Me.NumberFormatCombo.Size = New System.Drawing.Size(214, 20)
        Me.NumberFormatCombo.TabIndex = 24
        '
        'TextFormatCombo
        '
        Me.TextFormatCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TextFormatCombo.FormattingEnabled = True
        Me.TextFormatCombo.Items.AddRange(New Object() {"文本字符 如 示例商行"})
        Me.TextFormatCombo.Location = New System.Drawing.Point(180, 43)
        Me.TextFormatCombo.Name = "TextFormatCombo"
        Me.TextFormatCombo.Size = New System.Drawing.Size(214, 20)
        Me.TextFormatCombo.TabIndex = 23
        '
        'DigitUnitCombo
        '
        Me.DigitUnitCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DigitUnitCombo.FormattingEnabled = True
        Me.DigitUnitCombo.Items.AddRange(New Object() {"千", "万", "拾万", "佰万", "仟万", "亿"})
        Me.DigitUnitCombo.Location = New System.Drawing.Point(329, 79)
        Me.DigitUnitCombo.Name = "DigitUnitCombo"
        Me.DigitUnitCombo.Size = New System.Drawing.Size(65, 20)
        Me.DigitUnitCombo.TabIndex = 22
        '
        'HighestDigitLabel
        '
        Me.HighestDigitLabel.AutoSize = True
        Me.HighestDigitLabel.Location = New System.Drawing.Point(260, 79)
        Me.HighestDigitLabel.Name = "HighestDigitLabel"
        Me.HighestDigitLabel.Size = New System.Drawing.Size(53, 12)
        Me.HighestDigitLabel.TabIndex = 21
        Me.HighestDigitLabel.Text = "最高位："
        '
        'DateFormatCombo
        '
        Me.DateFormatCombo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.DateFormatCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DateFormatCombo.FormattingEnabled = True
        Me.DateFormatCombo.Items.AddRange(New Object() {"年月日型           如 2009年12月2日", "带-型                如 2009-12-2", "不显示年月日型  如 2009  12  2 ", "大写型              如 贰零壹贰年零贰月壹拾叁日", "支票型              如 贰零壹贰 零贰 壹拾叁", "不显示年型        如 09  12  2 "})
        Me.DateFormatCombo.Location = New System.Drawing.Point(180, 163)
        Me.DateFormatCombo.Name = "DateFormatCombo"
        Me.DateFormatCombo.Size = New System.Drawing.Size(214, 20)
        Me.DateFormatCombo.TabIndex = 20
        '
        'BooleanFormatCombo
        '
        Me.BooleanFormatCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BooleanFormatCombo.FormattingEnabled = True
        Me.BooleanFormatCombo.Items.AddRange(New Object() {"是与否型        如 否", "打勾与打叉型    如 ╳"})
        Me.BooleanFormatCombo.Location = New System.Drawing.Point(180, 143)
        Me.BooleanFormatCombo.Name = "BooleanFormatCombo"
        Me.BooleanFormatCombo.Size = New System.Drawing.Size(214, 20)
        Me.BooleanFormatCombo.TabIndex = 19
        '
        'CurrencyFormatCombo
        '
        Me.CurrencyFormatCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CurrencyFormatCombo.FormattingEnabled = True
        Me.CurrencyFormatCombo.Items.AddRange(New Object() {"普通型      如 345.00", "带￥型      如 ￥345.00", "大写型      如 叁佰肆拾伍元整", "分栏小写型  如 ￥ 3 4 5 0 0 ", "分栏大写型  如 ¤ 叁 肆 伍 零 零"})
        Me.CurrencyFormatCombo.Location = New System.Drawing.Point(180, 117)
        Me.CurrencyFormatCombo.Name = "CurrencyFormatCombo"
        Me.CurrencyFormatCombo.Size = New System.Drawing.Size(214, 20)
        Me.CurrencyFormatCombo.TabIndex = 18
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(109, 51)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "显示方式："
        '
        'DecimalPlacesUpDown
        '
        Me.DecimalPlacesUpDown.Location = New System.Drawing.Point(180, 76)
        Me.DecimalPlacesUpDown.Name = "DecimalPlacesUpDown"
        Me.DecimalPlacesUpDown.Size = New System.Drawing.Size(65, 21)
        Me.DecimalPlacesUpDown.TabIndex = 16
        Me.DecimalPlacesUpDown.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'DecimalPlacesLabel
        '
        Me.DecimalPlacesLabel.AutoSize = True
        Me.DecimalPlacesLabel.Location = New System.Drawing.Point(109, 82)
        Me.DecimalPlacesLabel.Name = "DecimalPlacesLabel"
        Me.DecimalPlacesLabel.Size = New System.Drawing.Size(65, 12)
        Me.DecimalPlacesLabel.TabIndex = 15
        Me.DecimalPlacesLabel.Text = "小数位数："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(37, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "数据类型"
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 12
        Me.ListBox1.Items.AddRange(New Object() {"文本字符", "数值", "货币", "日期", "是否"})
        Me.ListBox1.Location = New System.Drawing.Point(39, 51)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(64, 112)
        Me.ListBox1.TabIndex = 13
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(278, 210)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(85, 31)
        Me.SaveButton.TabIndex = 25
        Me.SaveButton.Caption = "保存"
        Me.SaveButton.SubCaption = ""
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(160, 210)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(85, 31)
        Me.CancelButton.TabIndex = 25
        Me.CancelButton.Caption = "退出"
        Me.CancelButton.SubCaption = ""
        '
        'Form6
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(430, 281)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.NumberFormatCombo)
        Me.Controls.Add(Me.TextFormatCombo)
        Me.Controls.Add(Me.DigitUnitCombo)
        Me.Controls.Add(Me.HighestDigitLabel)
        Me.Controls.Add(Me.DateFormatCombo)
        Me.Controls.Add(Me.BooleanFormatCombo)
        Me.Controls.Add(Me.CurrencyFormatCombo)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.DecimalPlacesUpDown)
        Me.Controls.Add(Me.DecimalPlacesLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form6"
        Me.ShowIcon = False
        Me.Text = "设置打印格式"
        CType(Me.DecimalPlacesUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NumberFormatCombo As System.Windows.Forms.ComboBox
    Friend WithEvents TextFormatCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DigitUnitCombo As System.Windows.Forms.ComboBox
    Friend WithEvents HighestDigitLabel As System.Windows.Forms.Label
    Friend WithEvents DateFormatCombo As System.Windows.Forms.ComboBox
    Friend WithEvents BooleanFormatCombo As System.Windows.Forms.ComboBox
    Friend WithEvents CurrencyFormatCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DecimalPlacesUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents DecimalPlacesLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents SaveButton As ReceiptPrinter.RoundedButton
    Friend Shadows WithEvents CancelButton As ReceiptPrinter.RoundedButton
End Class
