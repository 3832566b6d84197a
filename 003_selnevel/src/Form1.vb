''' <summary>
''' A settings dialog for a receipt template. The caller fills the public fields, Form1_Load copies
''' them into the controls, and SaveButton_Click validates the controls and writes them back.
''' Setting Me.Text to "ok" before closing tells the caller that the values were accepted. The
''' background picker, Form7, uses the same "ok" convention, and its file name and bitmap are held
''' here until the caller reads them.
''' </summary>
Public Class Form1
    Public ReceiptWidth As Single
    Public ReceiptHeight As Single '票据宽度与高度
    Public TemplateName As String '票据模板名称
    Public TicketsPerSet As Short '每份票据几张票据
    Public HorizontalStack As Boolean '横向打印
    Public PrintHeader As Boolean
    Public BackgroundFileName As String '票据底图名称
    Public BackgroundBitmap As Bitmap  '票据模板底图
    ''' <summary>
    ''' Only BackgroundButton_Click sets this, and it sets it to True. Form1_Load does not reset it,
    ''' so it keeps whatever value the caller gave it.
    ''' </summary>
    Public HasBackgroundFile As Boolean '票据模板底图是否被修改
    Private Sub Lan2_Load(sender As Object, e As EventArgs)
        Me.Text = "ok"
    End Sub

    Private Sub BackgroundButton_Click(sender As Object, e As EventArgs) Handles BackgroundButton.Click
        Dim dialog As New Form7
        dialog.ShowDialog()
        ' The And here does not short-circuit, so both conditions are always evaluated, which is
        ' harmless because each one only reads a property.
        If dialog.Text = "ok" And dialog.FileName <> "" Then
            BackgroundFileName = dialog.FileName
            HasBackgroundFile = True
            ' Without ScaleToImage, only the file name is taken from Form7. The size boxes and bitmap stay
            ' as they were.
            If dialog.ScaleToImage Then
                WidthTextBox.Text = dialog.WidthCm.ToString
                HeightTextBox.Text = dialog.HeightCm.ToString
                BackgroundBitmap = dialog.PageBitmap
            End If
        End If
        dialog.Dispose()
    End Sub

    Private Sub ExitButton_Click(sender As Object, e As EventArgs) Handles ExitButton.Click  '退出
        Me.Close()
    End Sub

    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        If NameTextBox.Text = "" Then
            MsgBox("票据模板名称不能为空，请输入票据模板名称", MsgBoxStyle.Information, "票据模板名称错误")
            Exit Sub
        End If
        ' Val returns 0 for text that is not a number, such as "abc", so non-numeric input is
        ' rejected by this same check. A negative number passes.
        If Val(WidthTextBox.Text) = 0 Then
            MsgBox("票据宽度不能为0，请输入票据宽度", MsgBoxStyle.Information, "票据宽度设置错误")
            Exit Sub
        End If
        If Val(HeightTextBox.Text) = 0 Then
            MsgBox("票据高度不能为0，请输入票据高度", MsgBoxStyle.Information, "票据高度设置错误")
            Exit Sub
        End If
        ' The name check runs before any public field is written, so a failed save leaves every
        ' field as it was.
        If CheckNameUnique() = False Then Exit Sub
        ReceiptWidth = Val(WidthTextBox.Text)
        ReceiptHeight = Val(HeightTextBox.Text)
        TicketsPerSet = ReceiptsPerSet.Value
        TemplateName = NameTextBox.Text
        PrintHeader = HeaderPrintCheckBox.Checked
        HorizontalStack = HorizontalStackCheckBox.Checked
        ' ExitButton closes without setting Text, which lets the caller tell a cancel apart from a
        ' save.
        Me.Text = "ok"
        Me.Close()
    End Sub

    Private Sub FontButton_Click(sender As Object, e As EventArgs) Handles FontButton.Click
        Dim dialog As New FontDialog
        dialog.ShowColor = True
        dialog.Font = FontLabel.Font
        dialog.Color = FontLabel.ForeColor
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            FontLabel.Font = dialog.Font
            FontLabel.ForeColor = dialog.Color
        End If
        dialog.Dispose()
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        WidthTextBox.Text = ReceiptWidth.ToString
        HeightTextBox.Text = ReceiptHeight.ToString
        ' NumericUpDown throws if TicketsPerSet falls outside the range 0 to 100.
        ReceiptsPerSet.Value = TicketsPerSet
        NameTextBox.Text = TemplateName
        HeaderPrintCheckBox.Checked = PrintHeader
        HorizontalStackCheckBox.Checked = HorizontalStack
        ' The file name is cleared on every load, so it is non-empty only when a file is picked
        ' while this dialog is open.
        BackgroundFileName = ""
        ' CheckBox1 is set to the opposite of HorizontalStackCheckBox here only and is not read
        ' anywhere in this form.
        If HorizontalStackCheckBox.Checked Then
            CheckBox1.Checked = False
        Else
            CheckBox1.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Keeping the name that was loaded skips the lookup entirely. For example, with TemplateName
    ''' "A", typed text "B" and a list {"A","B"}, the loop finds "B" and returns False. A Nothing
    ''' list counts as unique, and Nothing entries are skipped.
    ''' </summary>
    Private Function CheckNameUnique() As Boolean
        If TemplateName <> NameTextBox.Text Then
            Dim names() As String = ListReceiptNames()
            If names Is Nothing Then Return True
            For Each name As String In names
                If name Is Nothing Then Continue For
                If name = NameTextBox.Text Then
                    MsgBox("不能有相同的票据模板名称，请修改票据模板名称", MsgBoxStyle.Information, "票据模板名称错误")
                    Return False
                End If
            Next
        End If
        Return True
    End Function

End Class
