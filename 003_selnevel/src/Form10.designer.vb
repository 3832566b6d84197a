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
        Me.InnerBorderStyle = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.OuterBorderStyle = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SummaryRow2Columns = New System.Windows.Forms.NumericUpDown()
        Me.TotalColumns = New System.Windows.Forms.NumericUpDown()
        Me.TotalRows = New System.Windows.Forms.NumericUpDown()
        Me.SummaryRow1Columns = New System.Windows.Forms.NumericUpDown()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.EnableTable = New System.Windows.Forms.CheckBox()
        Me.HasHeaderRow = New System.Windows.Forms.CheckBox()
        Me.HasSummaryRow2 = New System.Windows.Forms.CheckBox()
        Me.HasSummaryRow1 = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        CType(Me.SummaryRow2Columns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TotalColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TotalRows, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SummaryRow1Columns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'InnerBorderStyle
        '
        Me.InnerBorderStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.InnerBorderStyle.FormattingEnabled = True
        Me.InnerBorderStyle.Items.AddRange(New Object() {"无边框　设计时虑线", "细实线", "细实线 内容栏无（设计时虑线）"})
        Me.InnerBorderStyle.Location = New System.Drawing.Point(189, 225)
        Me.InnerBorderStyle.Name = "InnerBorderStyle"
        Me.InnerBorderStyle.Size = New System.Drawing.Size(187, 20)
        Me.InnerBorderStyle.TabIndex = 76
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(82, 228)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(101, 12)
        Me.Label3.TabIndex = 78
        Me.Label3.Text = "表格内边框线型："
        '
        'OuterBorderStyle
        '
        Me.OuterBorderStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OuterBorderStyle.FormattingEnabled = True
        Me.OuterBorderStyle.Items.AddRange(New Object() {"无边框　设计时虑线", "细实线", "粗实线"})
        Me.OuterBorderStyle.Location = New System.Drawing.Point(189, 184)
        Me.OuterBorderStyle.Name = "OuterBorderStyle"
        Me.OuterBorderStyle.Size = New System.Drawing.Size(187, 20)
        Me.OuterBorderStyle.TabIndex = 75
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(82, 187)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(101, 12)
        Me.Label5.TabIndex = 77
        Me.Label5.Text = "表格外边框线型："
        '
        'SummaryRow2Columns
        '
        Me.SummaryRow2Columns.Location = New System.Drawing.Point(317, 330)
        Me.SummaryRow2Columns.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SummaryRow2Columns.Name = "SummaryRow2Columns"
        Me.SummaryRow2Columns.Size = New System.Drawing.Size(65, 21)
        Me.SummaryRow2Columns.TabIndex = 74
        Me.SummaryRow2Columns.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'TotalColumns
        '
        Me.TotalColumns.Location = New System.Drawing.Point(165, 136)
        Me.TotalColumns.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.TotalColumns.Name = "TotalColumns"
        Me.TotalColumns.Size = New System.Drawing.Size(65, 21)
        Me.TotalColumns.TabIndex = 73
        Me.TotalColumns.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'TotalRows
        '
        Me.TotalRows.Location = New System.Drawing.Point(165, 107)
        Me.TotalRows.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.TotalRows.Name = "TotalRows"
        Me.TotalRows.Size = New System.Drawing.Size(65, 21)
        Me.TotalRows.TabIndex = 72
        Me.TotalRows.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'SummaryRow1Columns
        '
        Me.SummaryRow1Columns.Location = New System.Drawing.Point(317, 292)
        Me.SummaryRow1Columns.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SummaryRow1Columns.Name = "SummaryRow1Columns"
        Me.SummaryRow1Columns.Size = New System.Drawing.Size(65, 21)
        Me.SummaryRow1Columns.TabIndex = 71
        Me.SummaryRow1Columns.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TitleLabel.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.TitleLabel.Location = New System.Drawing.Point(24, 23)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(76, 16)
        Me.TitleLabel.TabIndex = 70
        Me.TitleLabel.Text = "表格设置"
        '
        'EnableTable
        '
        Me.EnableTable.AutoSize = True
        Me.EnableTable.Location = New System.Drawing.Point(63, 65)
        Me.EnableTable.Name = "EnableTable"
        Me.EnableTable.Size = New System.Drawing.Size(96, 16)
        Me.EnableTable.TabIndex = 69
        Me.EnableTable.Text = "是否启用表格"
        Me.EnableTable.UseVisualStyleBackColor = True
        '
        'HasHeaderRow
        '
        Me.HasHeaderRow.AutoSize = True
        Me.HasHeaderRow.Location = New System.Drawing.Point(78, 262)
        Me.HasHeaderRow.Name = "HasHeaderRow"
        Me.HasHeaderRow.Size = New System.Drawing.Size(120, 16)
        Me.HasHeaderRow.TabIndex = 68
        Me.HasHeaderRow.Text = "表格是否有标题栏"
        Me.HasHeaderRow.UseVisualStyleBackColor = True
        '
        'HasSummaryRow2
        '
        Me.HasSummaryRow2.AutoSize = True
        Me.HasSummaryRow2.Location = New System.Drawing.Point(78, 335)
        Me.HasSummaryRow2.Name = "HasSummaryRow2"
        Me.HasSummaryRow2.Size = New System.Drawing.Size(126, 16)
        Me.HasSummaryRow2.TabIndex = 67
        Me.HasSummaryRow2.Text = "表格是否有合计行2"
        Me.HasSummaryRow2.UseVisualStyleBackColor = True
        '
        'HasSummaryRow1
        '
        Me.HasSummaryRow1.AutoSize = True
        Me.HasSummaryRow1.Location = New System.Drawing.Point(78, 297)
        Me.HasSummaryRow1.Name = "HasSummaryRow1"
        Me.HasSummaryRow1.Size = New System.Drawing.Size(126, 16)
        Me.HasSummaryRow1.TabIndex = 66
        Me.HasSummaryRow1.Text = "表格是否有合计行1"
        Me.HasSummaryRow1.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(240, 336)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 12)
        Me.Label6.TabIndex = 65
        Me.Label6.Text = "合计行2列数："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(240, 301)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 12)
        Me.Label4.TabIndex = 64
        Me.Label4.Text = "合计行1列数："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(82, 145)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 12)
        Me.Label2.TabIndex = 63
        Me.Label2.Text = "表格总列数："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(82, 109)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 62
        Me.Label1.Text = "表格总行数："
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(129, 401)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 61
        Me.Button2.Text = "取消"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(279, 401)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 60
        Me.Button1.Text = "保存"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Form10
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(443, 456)
        Me.Controls.Add(Me.InnerBorderStyle)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.OuterBorderStyle)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.SummaryRow2Columns)
        Me.Controls.Add(Me.TotalColumns)
        Me.Controls.Add(Me.TotalRows)
        Me.Controls.Add(Me.SummaryRow1Columns)
        Me.Controls.Add(Me.TitleLabel)
        Me.Controls.Add(Me.EnableTable)
        Me.Controls.Add(Me.HasHeaderRow)
        Me.Controls.Add(Me.HasSummaryRow2)
        Me.Controls.Add(Me.HasSummaryRow1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.MinimizeBox = False
        Me.Name = "Form10"
        Me.ShowIcon = False
        Me.Text = "表格设置"
        CType(Me.SummaryRow2Columns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TotalColumns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TotalRows, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SummaryRow1Columns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents InnerBorderStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents OuterBorderStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents SummaryRow2Columns As System.Windows.Forms.NumericUpDown
    Public WithEvents TotalColumns As System.Windows.Forms.NumericUpDown
    Public WithEvents TotalRows As System.Windows.Forms.NumericUpDown
    Public WithEvents SummaryRow1Columns As System.Windows.Forms.NumericUpDown
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Public WithEvents EnableTable As System.Windows.Forms.CheckBox
    Public WithEvents HasHeaderRow As System.Windows.Forms.CheckBox
    Public WithEvents HasSummaryRow2 As System.Windows.Forms.CheckBox
    Public WithEvents HasSummaryRow1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
