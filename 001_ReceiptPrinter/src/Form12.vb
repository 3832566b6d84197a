''' <summary>
''' Lets the user pick an image file, loads it into LogoBitmap and previews it in PictureBox1; since
''' Load shows whatever LogoBitmap holds, a caller can set it before showing the form and read
''' LogoFileName, LogoBitmap and the caption Text afterwards.
''' </summary>
Public Class Form12
    Public LogoFileName As String = ""
    Public LogoBitmap As Bitmap
    Public LogoChosen As Boolean
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim openDialog As New OpenFileDialog
        openDialog.Filter = "图片文件|*.bmp;*.jpg;*.jpeg;*.png;*.ico"
        If openDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' An image picked before in this dialog is released with its file.
            If LogoFileName <> "" Then LogoBitmap.Dispose()
            LogoFileName = openDialog.FileName
            ' Image.FromFile keeps the file open until the image is disposed.
            LogoBitmap = Image.FromFile(openDialog.FileName)
            PictureBox1.BackgroundImage = LogoBitmap
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The emptied caption sets this way of closing apart from Button2, which leaves the
        ' caption as it was.
        Text = ""
        Close()
    End Sub

    Private Sub Form12_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        PictureBox1.BackgroundImage = LogoBitmap
    End Sub
End Class
