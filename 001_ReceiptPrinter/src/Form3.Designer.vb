<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3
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
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Lan1 = New ReceiptPrinter.RoundedButton
        Me.Lan2 = New ReceiptPrinter.RoundedButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.Lan3 = New ReceiptPrinter.RoundedButton
        Me.SuspendLayout()
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 12
        Me.ListBox1.Location = New System.Drawing.Point(27, 48)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(243, 160)
        Me.ListBox1.TabIndex = 0
        '
        'Lan1
        '
        Me.Lan1.Location = New System.Drawing.Point(27, 224)
        Me.Lan1.Name = "Lan1"
        Me.Lan1.Size = New System.Drawing.Size(67, 31)
        Me.Lan1.TabIndex = 1
        Me.Lan1.Caption = "修改模板"
        Me.Lan1.SubCaption = ""
        '
        'Lan2
        '
        Me.Lan2.Location = New System.Drawing.Point(203, 224)
        Me.Lan2.Name = "Lan2"
        Me.Lan2.Size = New System.Drawing.Size(67, 31)
        Me.Lan2.TabIndex = 2
        Me.Lan2.Caption = "退 出"
        Me.Lan2.SubCaption = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label1.Location = New System.Drawing.Point(24, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(195, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "请选择要修改的票据模板"
        '
        'Lan3
        '
        Me.Lan3.Location = New System.Drawing.Point(118, 224)
        Me.Lan3.Name = "Lan3"
        Me.Lan3.Size = New System.Drawing.Size(67, 31)
        Me.Lan3.TabIndex = 4
        Me.Lan3.Caption = "删除模板"
        Me.Lan3.SubCaption = ""
        '
        'Form3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(301, 280)
        Me.Controls.Add(Me.Lan3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Lan2)
        Me.Controls.Add(Me.Lan1)
        Me.Controls.Add(Me.ListBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form3"
        Me.ShowIcon = False
        Me.Text = "修改票据模板"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Lan1 As ReceiptPrinter.RoundedButton
    Friend WithEvents Lan2 As ReceiptPrinter.RoundedButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Lan3 As ReceiptPrinter.RoundedButton
End Class
