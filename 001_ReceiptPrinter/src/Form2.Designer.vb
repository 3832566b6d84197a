<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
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

        Dim StringFormat1 As System.Drawing.StringFormat = New System.Drawing.StringFormat
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Cj1 = New ReceiptPrinter.ResizableLabel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Lan3 = New ReceiptPrinter.RoundedButton
        Me.Lan2 = New ReceiptPrinter.RoundedButton
        Me.Lan1 = New ReceiptPrinter.RoundedButton
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Cj1)
        Me.Panel1.Location = New System.Drawing.Point(15, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(603, 435)
        Me.Panel1.TabIndex = 1
        '
        'Cj1
        '
        Me.Cj1.BackColor = System.Drawing.Color.Transparent
        Me.Cj1.BorderWidth = CType(2, Short)
        StringFormat1.Alignment = System.Drawing.StringAlignment.Center
        StringFormat1.FormatFlags = System.Drawing.StringFormatFlags.NoWrap
        StringFormat1.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        StringFormat1.LineAlignment = System.Drawing.StringAlignment.Center
        StringFormat1.Trimming = System.Drawing.StringTrimming.Character
        Me.Cj1.TextFormat = StringFormat1
        Me.Cj1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Cj1.ForeColor = System.Drawing.Color.Red
        Me.Cj1.ColumnLink = Nothing
        Me.Cj1.Location = New System.Drawing.Point(69, 107)
        Me.Cj1.ContentKind = CType(0, Short)
        Me.Cj1.ContentVariant = CType(0, Long)
        Me.Cj1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cj1.SelectState = CType(0, Short)
        Me.Cj1.Name = "Cj1"
        Me.Cj1.KeyName = Nothing
        Me.Cj1.Size = New System.Drawing.Size(447, 249)
        Me.Cj1.TabIndex = 1
        Me.Cj1.DisplayText = "请裁剪合适的图片大小"
        Me.Cj1.Digits = CType(0, Short)
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox1.Location = New System.Drawing.Point(15, 456)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(36, 28)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'Lan3
        '
        Me.Lan3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lan3.Location = New System.Drawing.Point(533, 453)
        Me.Lan3.Name = "Lan3"
        Me.Lan3.Size = New System.Drawing.Size(85, 31)
        Me.Lan3.TabIndex = 0
        Me.Lan3.Caption = "确认"
        Me.Lan3.SubCaption = ""
        '
        'Lan2
        '
        Me.Lan2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lan2.Location = New System.Drawing.Point(110, 456)
        Me.Lan2.Name = "Lan2"
        Me.Lan2.Size = New System.Drawing.Size(85, 31)
        Me.Lan2.TabIndex = 0
        Me.Lan2.Caption = "裁剪图片大小"
        Me.Lan2.SubCaption = ""
        '
        'Lan1
        '
        Me.Lan1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lan1.Location = New System.Drawing.Point(212, 456)
        Me.Lan1.Name = "Lan1"
        Me.Lan1.Size = New System.Drawing.Size(85, 31)
        Me.Lan1.TabIndex = 0
        Me.Lan1.Caption = "打开图片底图"
        Me.Lan1.SubCaption = ""
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(337, 465)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(48, 16)
        Me.CheckBox1.TabIndex = 3
        Me.CheckBox1.Text = "全图"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(409, 465)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(84, 16)
        Me.CheckBox2.TabIndex = 3
        Me.CheckBox2.Text = "按裁剪大小"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(634, 493)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Lan3)
        Me.Controls.Add(Me.Lan2)
        Me.Controls.Add(Me.Lan1)
        Me.Name = "Form2"
        Me.ShowIcon = False
        Me.Text = "打开图片底图"
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Lan1 As ReceiptPrinter.RoundedButton
    Friend WithEvents Lan2 As ReceiptPrinter.RoundedButton
    Friend WithEvents Lan3 As ReceiptPrinter.RoundedButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Cj1 As ReceiptPrinter.ResizableLabel
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
End Class
