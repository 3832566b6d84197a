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
        Me.CropFrame = New ReceiptPrinter.ResizableLabel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ConfirmButton = New ReceiptPrinter.RoundedButton
        Me.CropButton = New ReceiptPrinter.RoundedButton
        Me.OpenButton = New ReceiptPrinter.RoundedButton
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
        Me.Panel1.Controls.Add(Me.CropFrame)
        Me.Panel1.Location = New System.Drawing.Point(15, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(603, 435)
        Me.Panel1.TabIndex = 1
        '
        'CropFrame
        '
        Me.CropFrame.BackColor = System.Drawing.Color.Transparent
        Me.CropFrame.BorderWidth = CType(2, Short)
        StringFormat1.Alignment = System.Drawing.StringAlignment.Center
        StringFormat1.FormatFlags = System.Drawing.StringFormatFlags.NoWrap
        StringFormat1.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        StringFormat1.LineAlignment = System.Drawing.StringAlignment.Center
        StringFormat1.Trimming = System.Drawing.StringTrimming.Character
        Me.CropFrame.TextFormat = StringFormat1
        Me.CropFrame.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CropFrame.ForeColor = System.Drawing.Color.Red
        Me.CropFrame.ColumnLink = Nothing
        Me.CropFrame.Location = New System.Drawing.Point(69, 107)
        Me.CropFrame.ContentKind = CType(0, Short)
        Me.CropFrame.ContentVariant = CType(0, Long)
        Me.CropFrame.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CropFrame.SelectState = CType(0, Short)
        Me.CropFrame.Name = "CropFrame"
        Me.CropFrame.KeyName = Nothing
        Me.CropFrame.Size = New System.Drawing.Size(447, 249)
        Me.CropFrame.TabIndex = 1
        Me.CropFrame.DisplayText = "请裁剪合适的图片大小"
        Me.CropFrame.Digits = CType(0, Short)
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
        'ConfirmButton
        '
        Me.ConfirmButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConfirmButton.Location = New System.Drawing.Point(533, 453)
        Me.ConfirmButton.Name = "ConfirmButton"
        Me.ConfirmButton.Size = New System.Drawing.Size(85, 31)
        Me.ConfirmButton.TabIndex = 0
        Me.ConfirmButton.Caption = "确认"
        Me.ConfirmButton.SubCaption = ""
        '
        'CropButton
        '
        Me.CropButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CropButton.Location = New System.Drawing.Point(110, 456)
        Me.CropButton.Name = "CropButton"
        Me.CropButton.Size = New System.Drawing.Size(85, 31)
        Me.CropButton.TabIndex = 0
        Me.CropButton.Caption = "裁剪图片大小"
        Me.CropButton.SubCaption = ""
        '
        'OpenButton
        '
        Me.OpenButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpenButton.Location = New System.Drawing.Point(212, 456)
        Me.OpenButton.Name = "OpenButton"
        Me.OpenButton.Size = New System.Drawing.Size(85, 31)
        Me.OpenButton.TabIndex = 0
        Me.OpenButton.Caption = "打开图片底图"
        Me.OpenButton.SubCaption = ""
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
        Me.Controls.Add(Me.ConfirmButton)
        Me.Controls.Add(Me.CropButton)
        Me.Controls.Add(Me.OpenButton)
        Me.Name = "Form2"
        Me.ShowIcon = False
        Me.Text = "打开图片底图"
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenButton As ReceiptPrinter.RoundedButton
    Friend WithEvents CropButton As ReceiptPrinter.RoundedButton
    Friend WithEvents ConfirmButton As ReceiptPrinter.RoundedButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents CropFrame As ReceiptPrinter.ResizableLabel
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
End Class
