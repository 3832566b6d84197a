<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form10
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
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.HasTotalRow1CheckBox = New System.Windows.Forms.CheckBox()
        Me.SettingsTitleLabel = New System.Windows.Forms.Label()
        Me.TotalRow1Columns = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TotalRow2Columns = New System.Windows.Forms.NumericUpDown()
        Me.OuterBorderStyle = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.InnerBorderStyle = New System.Windows.Forms.ComboBox()
        Me.HasHeaderCheckBox = New System.Windows.Forms.CheckBox()
        Me.HasTotalRow2CheckBox = New System.Windows.Forms.CheckBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TotalRowCount = New System.Windows.Forms.NumericUpDown()
        Me.TotalColumnCount = New System.Windows.Forms.NumericUpDown()
        Me.EnableTableCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        CType(Me.TotalRow1Columns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TotalRow2Columns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TotalRowCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TotalColumnCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(283, 403)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "保存"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(86, 111)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "表格总行数："
        '
        'HasTotalRow1CheckBox
        '
        Me.HasTotalRow1CheckBox.AutoSize = True
        Me.HasTotalRow1CheckBox.Location = New System.Drawing.Point(82, 299)
        Me.HasTotalRow1CheckBox.Name = "HasTotalRow1CheckBox"
        Me.HasTotalRow1CheckBox.Size = New System.Drawing.Size(126, 16)
        Me.HasTotalRow1CheckBox.TabIndex = 55
        Me.HasTotalRow1CheckBox.Text = "表格是否有合计行1"
        Me.HasTotalRow1CheckBox.UseVisualStyleBackColor = True
        '
        'SettingsTitleLabel
        '
        Me.SettingsTitleLabel.AutoSize = True
        Me.SettingsTitleLabel.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.SettingsTitleLabel.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.SettingsTitleLabel.Location = New System.Drawing.Point(28, 25)
        Me.SettingsTitleLabel.Name = "SettingsTitleLabel"
        Me.SettingsTitleLabel.Size = New System.Drawing.Size(76, 16)
        Me.SettingsTitleLabel.TabIndex = 56
        Me.SettingsTitleLabel.Text = "表格设置"
        '
        'TotalRow1Columns
        '
        Me.TotalRow1Columns.Location = New System.Drawing.Point(321, 294)
        Me.TotalRow1Columns.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.TotalRow1Columns.Name = "TotalRow1Columns"
        Me.TotalRow1Columns.Size = New System.Drawing.Size(65, 21)
        Me.TotalRow1Columns.TabIndex = 57
        Me.TotalRow1Columns.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(86, 147)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "表格总列数："
        '
        'TotalRow2Columns
        '
        Me.TotalRow2Columns.Location = New System.Drawing.Point(321, 332)
        Me.TotalRow2Columns.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.TotalRow2Columns.Name = "TotalRow2Columns"
        Me.TotalRow2Columns.Size = New System.Drawing.Size(65, 21)
        Me.TotalRow2Columns.TabIndex = 57
        Me.TotalRow2Columns.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'OuterBorderStyle
        '
        Me.OuterBorderStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OuterBorderStyle.FormattingEnabled = True
        Me.OuterBorderStyle.Items.AddRange(New Object() {"无边框　设计时虑线", "细实线", "粗实线"})
        Me.OuterBorderStyle.Location = New System.Drawing.Point(193, 186)
        Me.OuterBorderStyle.Name = "OuterBorderStyle"
        Me.OuterBorderStyle.Size = New System.Drawing.Size(187, 20)
        Me.OuterBorderStyle.TabIndex = 58
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(86, 189)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(101, 12)
        Me.Label5.TabIndex = 59
        Me.Label5.Text = "表格外边框线型："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(86, 230)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(101, 12)
        Me.Label3.TabIndex = 59
        Me.Label3.Text = "表格内边框线型："
        '
        'InnerBorderStyle
        '
        Me.InnerBorderStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.InnerBorderStyle.FormattingEnabled = True
        Me.InnerBorderStyle.Items.AddRange(New Object() {"无边框　设计时虑线", "细实线", "细实线 内容栏无（设计时虑线）"})
        Me.InnerBorderStyle.Location = New System.Drawing.Point(193, 227)
        Me.InnerBorderStyle.Name = "InnerBorderStyle"
        Me.InnerBorderStyle.Size = New System.Drawing.Size(187, 20)
        Me.InnerBorderStyle.TabIndex = 58
        '
        'HasHeaderCheckBox
        '
        Me.HasHeaderCheckBox.AutoSize = True
        Me.HasHeaderCheckBox.Location = New System.Drawing.Point(82, 264)
        Me.HasHeaderCheckBox.Name = "HasHeaderCheckBox"
        Me.HasHeaderCheckBox.Size = New System.Drawing.Size(120, 16)
        Me.HasHeaderCheckBox.TabIndex = 55
        Me.HasHeaderCheckBox.Text = "表格是否有标题栏"
        Me.HasHeaderCheckBox.UseVisualStyleBackColor = True
        '
        'HasTotalRow2CheckBox
        '
        Me.HasTotalRow2CheckBox.AutoSize = True
        Me.HasTotalRow2CheckBox.Location = New System.Drawing.Point(82, 337)
        Me.HasTotalRow2CheckBox.Name = "HasTotalRow2CheckBox"
        Me.HasTotalRow2CheckBox.Size = New System.Drawing.Size(126, 16)
        Me.HasTotalRow2CheckBox.TabIndex = 55
        Me.HasTotalRow2CheckBox.Text = "表格是否有合计行2"
        Me.HasTotalRow2CheckBox.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(133, 403)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 0
        Me.Button2.Text = "取消"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'TotalRowCount
        '
        Me.TotalRowCount.Location = New System.Drawing.Point(169, 109)
        Me.TotalRowCount.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.TotalRowCount.Name = "TotalRowCount"
        Me.TotalRowCount.Size = New System.Drawing.Size(65, 21)
        Me.TotalRowCount.TabIndex = 57
        Me.TotalRowCount.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'TotalColumnCount
        '
        Me.TotalColumnCount.Location = New System.Drawing.Point(169, 138)
        Me.TotalColumnCount.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.TotalColumnCount.Name = "TotalColumnCount"
        Me.TotalColumnCount.Size = New System.Drawing.Size(65, 21)
        Me.TotalColumnCount.TabIndex = 57
        Me.TotalColumnCount.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'EnableTableCheckBox
        '
        Me.EnableTableCheckBox.AutoSize = True
        Me.EnableTableCheckBox.Location = New System.Drawing.Point(67, 67)
        Me.EnableTableCheckBox.Name = "EnableTableCheckBox"
        Me.EnableTableCheckBox.Size = New System.Drawing.Size(96, 16)
        Me.EnableTableCheckBox.TabIndex = 55
        Me.EnableTableCheckBox.Text = "是否启用表格"
        Me.EnableTableCheckBox.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(244, 303)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 12)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "合计行1列数："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(244, 338)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 12)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "合计行2列数："
        '
        'Form10
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(455, 469)
        Me.Controls.Add(Me.InnerBorderStyle)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.OuterBorderStyle)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TotalRow2Columns)
        Me.Controls.Add(Me.TotalColumnCount)
        Me.Controls.Add(Me.TotalRowCount)
        Me.Controls.Add(Me.TotalRow1Columns)
        Me.Controls.Add(Me.SettingsTitleLabel)
        Me.Controls.Add(Me.EnableTableCheckBox)
        Me.Controls.Add(Me.HasHeaderCheckBox)
        Me.Controls.Add(Me.HasTotalRow2CheckBox)
        Me.Controls.Add(Me.HasTotalRow1CheckBox)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.MinimizeBox = False
        Me.Name = "Form10"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "表格设置"
        CType(Me.TotalRow1Columns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TotalRow2Columns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TotalRowCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TotalColumnCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SettingsTitleLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents HasTotalRow1CheckBox As System.Windows.Forms.CheckBox
    Public WithEvents TotalRow1Columns As System.Windows.Forms.NumericUpDown
    Public WithEvents TotalRow2Columns As System.Windows.Forms.NumericUpDown
    Public WithEvents OuterBorderStyle As System.Windows.Forms.ComboBox
    Public WithEvents InnerBorderStyle As System.Windows.Forms.ComboBox
    Public WithEvents HasHeaderCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents HasTotalRow2CheckBox As System.Windows.Forms.CheckBox
    Public WithEvents TotalRowCount As System.Windows.Forms.NumericUpDown
    Public WithEvents TotalColumnCount As System.Windows.Forms.NumericUpDown
    Public WithEvents EnableTableCheckBox As System.Windows.Forms.CheckBox
End Class
