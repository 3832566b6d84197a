''' <summary>
''' Edits one receipt template. The caller fills the public Saved* fields before showing the form,
''' and Form1_Load copies them into the controls. Save validates the input and then writes it back
''' to the same fields. It sets the form text to "ok" before closing, so the caller can tell a save
''' from a cancel. The background image comes from a Form7 dialog, which uses the same "ok" text
''' convention, and the chosen font is kept only on DefaultFontLabel.
''' </summary>
Public Class Form1
    Public SavedWidth As Single
    Public SavedHeight As Single
    Public SavedTemplateName As String
    Public SavedTicketsPerSet As Short
    Public SavedHorizontalStack As Boolean
    Public SavedPrintHeader As Boolean
    Public BackgroundFileName As String
    Public BackgroundImage As Bitmap
    Public HasBackgroundFile As Boolean
    Private Sub Lan2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Text = "ok"
       
    End Sub
    Private Sub BackgroundButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackgroundButton.Click
        Dim form = New Form7
        form.ShowDialog()
        ' Both conditions must hold: Form7 must report "ok" and must also return a file name.
        ' Otherwise the background fields keep their earlier values.
        If form.Text = "ok" And form.FileName <> "" Then
            BackgroundFileName = form.FileName
            HasBackgroundFile = True
            BackgroundImage = form.PageBitmap
            ' The size changes only when scaling to the image; otherwise the entered size stays.
            If form.ScaleToImage Then
                WidthBox.Text = form.WidthCm.ToString
                HeightBox.Text = form.HeightCm.ToString
            End If
        End If
        ' Form7's values are all read above, before it is disposed.
        form.Dispose()
    End Sub

    Private Sub ExitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Me.Close()
    End Sub

    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        If Me.TemplateNameBox.Text = "" Then
            MsgBox("票据模板名称不能为空，请输入票据模板名称", MsgBoxStyle.Information, "票据模板名称错误")
        ElseIf Val(WidthBox.Text) = 0 Then
            MsgBox("票据宽度不能为0，请输入票据宽度", MsgBoxStyle.Information, "票据宽度设置错误")
        ElseIf Val(HeightBox.Text) = 0 Then
            MsgBox("票据高度不能为0，请输入票据高度", MsgBoxStyle.Information, "票据高度设置错误")
        Else
            ' The name check runs only after the field checks pass, and on a duplicate it leaves
            ' the form open.
            If CheckNameUnique() = False Then Exit Sub
            SavedWidth = Val(WidthBox.Text)
            SavedHeight = Val(HeightBox.Text)
            SavedTicketsPerSet = TicketsPerSetBox.Value
            SavedTemplateName = Me.TemplateNameBox.Text
            SavedPrintHeader = PrintHeaderCheck.Checked
            SavedHorizontalStack = HorizontalStackCheck.Checked
            ' This text is the success signal the caller checks after Close.
            Me.Text = "ok"
            Me.Close()
        End If
        
    End Sub

    Private Sub FontButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontButton.Click
        Dim dialog = New FontDialog
        dialog.ShowColor = True
        ' The dialog starts from the label's current font and color, so cancelling leaves them
        ' unchanged.
        dialog.Font = Me.DefaultFontLabel.Font
        dialog.Color = Me.DefaultFontLabel.ForeColor
        If dialog.ShowDialog = DialogResult.OK Then
            DefaultFontLabel.Font = dialog.Font
            DefaultFontLabel.ForeColor = dialog.Color
        End If
        dialog.Dispose()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WidthBox.Text = SavedWidth.ToString
        HeightBox.Text = SavedHeight.ToString
        TicketsPerSetBox.Value = SavedTicketsPerSet
        TemplateNameBox.Text = SavedTemplateName
        PrintHeaderCheck.Checked = SavedPrintHeader
        HorizontalStackCheck.Checked = SavedHorizontalStack
        ' Only the file name is cleared here; HasBackgroundFile and BackgroundImage keep whatever
        ' the caller set.
        BackgroundFileName = ""
        ' CheckBox1 is set to the opposite of the horizontal-stack setting.
        If HorizontalStackCheck.Checked Then
            Me.CheckBox1.Checked = False
        Else
            Me.CheckBox1.Checked = True
        End If
    End Sub

    Private Sub BackgroundButton_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackgroundButton.Load
       
    End Sub
    Private Function CheckNameUnique() As Boolean
        ' An unchanged name skips the check, so re-saving a template is not flagged as a duplicate
        ' of itself.
        If SavedTemplateName <> Me.TemplateNameBox.Text Then
            Dim names = ReceiptData.ListReceiptNames
            ' No stored name list means there is nothing to collide with.
            If names Is Nothing Then
                Return True
            Else
                For Each name As String In names
                    If name Is Nothing Then
                        Continue For
                    End If
                    If name = Me.TemplateNameBox.Text Then
                        MsgBox("不能有相同的票据模板名称，请修改票据模板名称", MsgBoxStyle.Information, "票据模板名称错误")
                        Return False
                    End If
                Next
            End If
        End If
        Return True
    End Function
End Class
