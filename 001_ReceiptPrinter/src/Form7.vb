''' <summary>
''' Lets the user pick a BMP or JPEG image, shows it as the background of Panel1, and works out its
''' printed size in centimetres from its pixel count and DPI. The rotate button turns the bitmap a
''' quarter turn and recomputes that size. The confirm button copies the checkbox into ScaleToImage
''' and closes the form, leaving the public fields for whatever holds the form. When either
''' resolution is zero, the size label and checkbox are hidden and the checkbox is cleared, so
''' ScaleToImage ends up False.
''' </summary>
Public Class Form7
    Public FileName As String = ""
    Public WidthCm, HeightCm As Single
    Public ScaleToImage As Boolean
    Public PageBitmap As Bitmap
    Private Sub Form7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OpenPicture()
    End Sub
    Private Sub OpenPicture()
        Dim dialog As New OpenFileDialog
        dialog.Filter = "图片文件|*.bmp;*.jpg;*.jpeg"
        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FileName = dialog.FileName
            PageBitmap = Drawing.Image.FromFile(dialog.FileName)
            Panel1.BackgroundImage = PageBitmap
            ' The zero check guards the division below.
            If (PageBitmap.HorizontalResolution <> 0 And PageBitmap.VerticalResolution <> 0) Then
                ' Inches times 2.54 give centimetres: 600 px at 300 dpi is 2 in, or 5.08 cm. The
                ' result goes through FormatRoundedTwoDecimals before it is stored.
                WidthCm = FormatRoundedTwoDecimals(PageBitmap.Width / PageBitmap.HorizontalResolution * 2.54)
                HeightCm = FormatRoundedTwoDecimals(PageBitmap.Height / PageBitmap.VerticalResolution * 2.54)
                Label1.Text = "当前图片宽度：" & WidthCm.ToString & "厘米  高度：" & HeightCm.ToString & "厘米"
            Else
                Label1.Visible = False
                CheckBox1.Visible = False
                CheckBox1.Checked = False
            End If
        End If
    End Sub

    Private Sub ConfirmButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfirmButton.Click
        ' The title becomes "ok" only on this path, so a form closed another way keeps its
        ' original title.
        Me.Text = "ok"
        ScaleToImage = Me.CheckBox1.Checked
        Me.Close()
    End Sub

    Private Sub RotateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RotateButton.Click
        ' FileName stays empty if the dialog was cancelled, and PageBitmap is then Nothing, so the
        ' rotation below would fail.
        If FileName = "" Then
            MsgBox("请先选择图片")
            Exit Sub
        End If
        PageBitmap.RotateFlip(System.Drawing.RotateFlipType.Rotate90FlipNone)
        Panel1.BackgroundImage = PageBitmap
        Panel1.Refresh()
        ' A quarter turn swaps the width and height, so the size is recomputed from the rotated
        ' bitmap.
        If (PageBitmap.HorizontalResolution <> 0 And PageBitmap.VerticalResolution <> 0) Then
            WidthCm = FormatRoundedTwoDecimals(PageBitmap.Width / PageBitmap.HorizontalResolution * 2.54)
            HeightCm = FormatRoundedTwoDecimals(PageBitmap.Height / PageBitmap.VerticalResolution * 2.54)
            Label1.Text = "当前图片宽度：" & WidthCm.ToString & "厘米  高度：" & HeightCm.ToString & "厘米"
        Else
            Label1.Visible = False
            CheckBox1.Visible = False
            CheckBox1.Checked = False
        End If
    End Sub

    Private Sub Form7_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

End Class
