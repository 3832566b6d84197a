''' <summary>
''' Lets the user pick a form image and optionally crop it. The result is left in CroppedImage and
''' HasCroppedImage when the form closes.
''' </summary>
Public Class Form2
    Public CroppedImage As Bitmap
    Public HasCroppedImage As Boolean
    Private fn As String = ""

    Private Sub Lan2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lan2.Click
        If fn = "" Then Exit Sub
        Dim bm As Bitmap = New Bitmap(fn)
        Dim bmw As Integer = CInt(bm.Width)
        Dim bmh As Integer = CInt(bm.Height)
        ' m is the smaller fit ratio, which is the scale of the Zoom-laid-out background.
        Dim m1 As Single = Panel1.Width / bm.Width
        Dim m2 As Single = Panel1.Height / bm.Height
        Dim m As Single
        If m1 > m2 Then m = m2 Else m = m1
        ' jjx and jjy are the blank margin on each side, in image pixels, along the axis that does
        ' not fill the panel.
        Dim jjx As Single
        If Panel1.Width / m > bm.Width Then
            jjx = (Panel1.Width / m - bm.Width) / 2
        End If
        Dim jjy As Single
        If Panel1.Height / m > bm.Height Then
            jjy = (Panel1.Height / m - bm.Height) / 2
        End If
        ' Maps Cj1 from panel pixels to image pixels. A 1206x600 image gives m=0.5 and
        ' jjy=(870-600)/2=135, so Cj1 at (69,107) becomes (138,79), sized 894x498. Clone needs
        ' this rectangle to lie inside the bitmap, so the part over the blank margin is cut off.
        Dim re As Rectangle = New Rectangle((Cj1.Left / m) - jjx, (Cj1.Top / m) - jjy, Cj1.Width / m, Cj1.Height / m)
        re.Intersect(New Rectangle(0, 0, bm.Width, bm.Height))
        Dim bm_new As Bitmap = bm.Clone(re, Imaging.PixelFormat.Undefined)
        bm.Dispose()
        PictureBox1.BackgroundImage = bm_new
    End Sub

    ''' <summary>
    ''' Setting the other box fires its handler too. The chain stops because an unchanged value
    ''' raises no event, so exactly one box stays checked.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = True Then
            CheckBox1.Checked = False
        Else
            CheckBox1.Checked = True
        End If
        Cj1.Visible = CheckBox2.Checked
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            CheckBox2.Checked = False
        Else
            CheckBox2.Checked = True
        End If
        Cj1.Visible = CheckBox2.Checked
    End Sub

    Private Sub Lan3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lan3.Click

    End Sub

    Private Sub Lan1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lan1.Click
        Dim op As OpenFileDialog = New OpenFileDialog
        op.Filter = "图片文件|*.bmp;*.jpg;*.jpeg"
        If op.ShowDialog = Windows.Forms.DialogResult.OK Then
            fn = op.FileName
            If Panel1.BackgroundImage IsNot Nothing Then Panel1.BackgroundImage.Dispose()
            Panel1.BackgroundImage = Image.FromFile(op.FileName)
        End If
    End Sub

    Private Sub Lan3_Load_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lan3.Click
        If fn <> "" Then
            If CheckBox2.Checked = True Then
                Dim bm As Bitmap = New Bitmap(fn)
                Dim bmw As Integer = CInt(bm.Width)
                Dim bmh As Integer = CInt(bm.Height)
                Dim m1 As Single = Panel1.Width / bm.Width
                Dim m2 As Single = Panel1.Height / bm.Height
                Dim m As Single
                If m1 > m2 Then m = m2 Else m = m1
                Dim jjx As Single
                If Panel1.Width / m > bm.Width Then
                    jjx = (Panel1.Width / m - bm.Width) / 2
                End If
                Dim jjy As Single
                If Panel1.Height / m > bm.Height Then
                    jjy = (Panel1.Height / m - bm.Height) / 2
                End If
                Dim re As Rectangle = New Rectangle((Cj1.Left / m) - jjx, (Cj1.Top / m) - jjy, Cj1.Width / m, Cj1.Height / m)
                re.Intersect(New Rectangle(0, 0, bm.Width, bm.Height))
                CroppedImage = bm.Clone(re, Imaging.PixelFormat.Undefined)
                bm.Dispose()
            Else
                CroppedImage = New Bitmap(fn)
            End If
            HasCroppedImage = True
        Else
            HasCroppedImage = False
        End If
        Me.Text = "ok"
        Me.Close()
    End Sub

End Class
