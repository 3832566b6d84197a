<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintForm))
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CopiesBox = New System.Windows.Forms.NumericUpDown()
        Me.TopMarginBox = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LeftMarginBox = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PrinterCombo = New System.Windows.Forms.ComboBox()
        Me.PreviewDialog = New System.Windows.Forms.PrintPreviewDialog()
        Me.PrintDocument = New System.Drawing.Printing.PrintDocument()
        Me.MarginTestButton = New ReceiptPrinter.RoundedButton()
        Me.ExitButton = New ReceiptPrinter.RoundedButton()
        Me.PreviewButton = New ReceiptPrinter.RoundedButton()
        Me.PrintButton = New ReceiptPrinter.RoundedButton()
        CType(Me.CopiesBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopMarginBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LeftMarginBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(285, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 12)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "打印份数"
        '
        'CopiesBox
        '
        Me.CopiesBox.Location = New System.Drawing.Point(344, 44)
        Me.CopiesBox.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.CopiesBox.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.CopiesBox.Name = "CopiesBox"
        Me.CopiesBox.Size = New System.Drawing.Size(30, 21)
        Me.CopiesBox.TabIndex = 23
        Me.CopiesBox.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TopMarginBox
        '
        Me.TopMarginBox.DecimalPlaces = 1
        Me.TopMarginBox.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.TopMarginBox.Location = New System.Drawing.Point(320, 86)
        Me.TopMarginBox.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.TopMarginBox.Minimum = New Decimal(New Integer() {30, 0, 0, -2147483648})
        Me.TopMarginBox.Name = "TopMarginBox"
        Me.TopMarginBox.Size = New System.Drawing.Size(54, 21)
        Me.TopMarginBox.TabIndex = 22
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(33, 90)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(101, 12)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "边距微调（毫米）"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(273, 90)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "上边距"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(152, 90)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "左边距"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(33, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 12)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "请选择打印机"
        '
        'LeftMarginBox
        '
        Me.LeftMarginBox.DecimalPlaces = 1
        Me.LeftMarginBox.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.LeftMarginBox.Location = New System.Drawing.Point(199, 86)
        Me.LeftMarginBox.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.LeftMarginBox.Minimum = New Decimal(New Integer() {30, 0, 0, -2147483648})
        Me.LeftMarginBox.Name = "LeftMarginBox"
        Me.LeftMarginBox.Size = New System.Drawing.Size(52, 21)
        Me.LeftMarginBox.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label1.Location = New System.Drawing.Point(30, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 14)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "打印"
        '
        'PrinterCombo
        '
        Me.PrinterCombo.FormattingEnabled = True
        Me.PrinterCombo.Location = New System.Drawing.Point(116, 45)
        Me.PrinterCombo.Name = "PrinterCombo"
        Me.PrinterCombo.Size = New System.Drawing.Size(151, 20)
        Me.PrinterCombo.TabIndex = 15
        '
        'PreviewDialog
        '
        Me.PreviewDialog.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PreviewDialog.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PreviewDialog.ClientSize = New System.Drawing.Size(400, 300)
        Me.PreviewDialog.Enabled = True
        Me.PreviewDialog.Icon = CType(resources.GetObject("Pdg.Icon"), System.Drawing.Icon)
        Me.PreviewDialog.Name = "PrintPreviewDialog1"
        Me.PreviewDialog.Visible = False
        '
        'PrintDocument
        '
        '
        'MarginTestButton
        '
        Me.MarginTestButton.Location = New System.Drawing.Point(22, 135)
        Me.MarginTestButton.Name = "MarginTestButton"
        Me.MarginTestButton.Size = New System.Drawing.Size(75, 25)
        Me.MarginTestButton.TabIndex = 28
        Me.MarginTestButton.Caption = "边距调整测试"
        Me.MarginTestButton.SubCaption = ""
        '
        'ExitButton
        '
        Me.ExitButton.Location = New System.Drawing.Point(299, 135)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(75, 25)
        Me.ExitButton.TabIndex = 27
        Me.ExitButton.Caption = "退  出"
        Me.ExitButton.SubCaption = ""
        '
        'PreviewButton
        '
        Me.PreviewButton.Location = New System.Drawing.Point(118, 135)
        Me.PreviewButton.Name = "PreviewButton"
        Me.PreviewButton.Size = New System.Drawing.Size(75, 25)
        Me.PreviewButton.TabIndex = 26
        Me.PreviewButton.Caption = "打印预览"
        Me.PreviewButton.SubCaption = ""
        '
        'PrintButton
        '
        Me.PrintButton.Location = New System.Drawing.Point(208, 135)
        Me.PrintButton.Name = "PrintButton"
        Me.PrintButton.Size = New System.Drawing.Size(75, 25)
        Me.PrintButton.TabIndex = 25
        Me.PrintButton.Caption = "打  印"
        Me.PrintButton.SubCaption = ""
        '
        'PrintForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(417, 178)
        Me.Controls.Add(Me.MarginTestButton)
        Me.Controls.Add(Me.ExitButton)
        Me.Controls.Add(Me.PreviewButton)
        Me.Controls.Add(Me.PrintButton)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.CopiesBox)
        Me.Controls.Add(Me.TopMarginBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LeftMarginBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PrinterCombo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrintForm"
        Me.ShowIcon = False
        Me.Text = "打印"
        CType(Me.CopiesBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopMarginBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LeftMarginBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CopiesBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents TopMarginBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LeftMarginBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PrinterCombo As System.Windows.Forms.ComboBox
    Friend WithEvents PrintButton As ReceiptPrinter.RoundedButton
    Friend WithEvents PreviewButton As ReceiptPrinter.RoundedButton
    Friend WithEvents ExitButton As ReceiptPrinter.RoundedButton
    Friend WithEvents PreviewDialog As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents MarginTestButton As ReceiptPrinter.RoundedButton
End Class
