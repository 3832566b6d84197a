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
        Me.EditButton = New ReceiptPrinter.RoundedButton
        Me.ExitButton = New ReceiptPrinter.RoundedButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.DeleteButton = New ReceiptPrinter.RoundedButton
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
        'EditButton
        '
        Me.EditButton.Location = New System.Drawing.Point(27, 224)
        Me.EditButton.Name = "EditButton"
        Me.EditButton.Size = New System.Drawing.Size(67, 31)
        Me.EditButton.TabIndex = 1
        Me.EditButton.Caption = "修改模板"
        Me.EditButton.SubCaption = ""
        '
        'ExitButton
        '
        Me.ExitButton.Location = New System.Drawing.Point(203, 224)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(67, 31)
        Me.ExitButton.TabIndex = 2
        Me.ExitButton.Caption = "退 出"
        Me.ExitButton.SubCaption = ""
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
        'DeleteButton
        '
        Me.DeleteButton.Location = New System.Drawing.Point(118, 224)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(67, 31)
        Me.DeleteButton.TabIndex = 4
        Me.DeleteButton.Caption = "删除模板"
        Me.DeleteButton.SubCaption = ""
        '
        'Form3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(301, 280)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ExitButton)
        Me.Controls.Add(Me.EditButton)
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
    Friend WithEvents EditButton As ReceiptPrinter.RoundedButton
    Friend WithEvents ExitButton As ReceiptPrinter.RoundedButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DeleteButton As ReceiptPrinter.RoundedButton
End Class
