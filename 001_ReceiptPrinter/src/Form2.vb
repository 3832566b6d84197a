''' <summary>
''' Lets the user open a BMP or JPEG, shown as Panel1's background, and optionally pick a region of
''' it with the CropFrame control. The result goes back through CroppedImage and HasCroppedImage.
''' OpenButton_Click records fileName, and CropButton_Click and ConfirmButton_Click both reread that
''' file from disk. Both map CropFrame from panel pixels to image pixels with the same
''' fit-and-margin arithmetic. CropButton only previews the region in PictureBox1, while
''' ConfirmButton stores it, or the whole picture when CheckBox2 is off, then closes the form;
''' CheckBox1 and CheckBox2 are kept opposite, and CheckBox2 alone decides whether CropFrame shows.
''' </summary>
Public Class Form2
    Public CroppedImage As Bitmap
    Public HasCroppedImage As Boolean
    ''' <summary>
    ''' Empty until a file is chosen; the crop and confirm handlers treat empty as nothing opened.
    ''' </summary>
    Private fileName As String = ""

    Private Sub CropButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CropButton.Click
        If fileName = "" Then Exit Sub
        Dim picture As Bitmap = New Bitmap(fileName)
        ' fit is the smaller fit ratio, which is the scale of the Zoom-laid-out background.
        Dim fitX As Single = Panel1.Width / picture.Width
        Dim fitY As Single = Panel1.Height / picture.Height
        Dim fit As Single
        If fitX > fitY Then fit = fitY Else fit = fitX
        ' marginX and marginY are the blank margin on each side, in image pixels, along the axis that does
        ' not fill the panel.
        Dim marginX As Single
        ' Only the axis with slack gets a margin; the other stays at its default zero, so the
        ' offset applies along one axis, or neither when both fit ratios are equal.
        If Panel1.Width / fit > picture.Width Then
            marginX = (Panel1.Width / fit - picture.Width) / 2
        End If
        Dim marginY As Single
        If Panel1.Height / fit > picture.Height Then
            marginY = (Panel1.Height / fit - picture.Height) / 2
        End If
        ' Maps CropFrame from panel pixels to image pixels. A 1206x600 image gives fit=0.5 and
        ' marginY=(870-600)/2=135, so CropFrame at (69,107) becomes (138,79), sized 894x498. Clone needs
        ' this rectangle to lie inside the bitmap, so the part over the blank margin is cut off.
        Dim crop As Rectangle = New Rectangle((CropFrame.Left / fit) - marginX, (CropFrame.Top / fit) - marginY, CropFrame.Width / fit, CropFrame.Height / fit)
        ' An empty rectangle results when the frame lies wholly over the blank margin.
        crop.Intersect(New Rectangle(0, 0, picture.Width, picture.Height))
        Dim cropped As Bitmap = picture.Clone(crop, Imaging.PixelFormat.Undefined)
        picture.Dispose()
        ' Only a preview: CroppedImage is set solely by ConfirmButton_Click.
        PictureBox1.BackgroundImage = cropped
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = True Then
            ' Each handler sets the other box to the opposite value; that handler then writes this
            ' box's current value back, which changes nothing, so the pair settles after one
            ' round.
            CheckBox1.Checked = False
        Else
            CheckBox1.Checked = True
        End If
        CropFrame.Visible = CheckBox2.Checked
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            CheckBox2.Checked = False
        Else
            CheckBox2.Checked = True
        End If
        CropFrame.Visible = CheckBox2.Checked
    End Sub

    Private Sub OpenButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenButton.Click
        Dim dialog As OpenFileDialog = New OpenFileDialog
        dialog.Filter = "图片文件|*.bmp;*.jpg;*.jpeg"
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            fileName = dialog.FileName
            If Panel1.BackgroundImage IsNot Nothing Then Panel1.BackgroundImage.Dispose()
            Panel1.BackgroundImage = Image.FromFile(dialog.FileName)
        End If
    End Sub

    Private Sub ConfirmButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfirmButton.Click
        If fileName <> "" Then
            If CheckBox2.Checked = True Then
                Dim picture As Bitmap = New Bitmap(fileName)
                Dim fitX As Single = Panel1.Width / picture.Width
                Dim fitY As Single = Panel1.Height / picture.Height
                Dim fit As Single
                If fitX > fitY Then fit = fitY Else fit = fitX
                Dim marginX As Single
                If Panel1.Width / fit > picture.Width Then
                    marginX = (Panel1.Width / fit - picture.Width) / 2
                End If
                Dim marginY As Single
                If Panel1.Height / fit > picture.Height Then
                    marginY = (Panel1.Height / fit - picture.Height) / 2
                End If
                ' Same mapping as in CropButton_Click; changing one without the other makes the
                ' preview differ from the stored result.
                Dim crop As Rectangle = New Rectangle((CropFrame.Left / fit) - marginX, (CropFrame.Top / fit) - marginY, CropFrame.Width / fit, CropFrame.Height / fit)
                crop.Intersect(New Rectangle(0, 0, picture.Width, picture.Height))
                CroppedImage = picture.Clone(crop, Imaging.PixelFormat.Undefined)
                picture.Dispose()
            Else
                ' With cropping off, the whole file is returned unchanged in size.
                CroppedImage = New Bitmap(fileName)
            End If
            HasCroppedImage = True
        Else
            ' No file opened means HasCroppedImage is False, and CroppedImage keeps whatever it
            ' held before.
            HasCroppedImage = False
        End If
        Me.Text = "ok"
        Me.Close()
    End Sub

End Class
