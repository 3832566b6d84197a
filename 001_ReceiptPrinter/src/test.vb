''' <summary>
''' Shows the caller-set BackgroundBitmap as Panel1's background when the form loads.
''' </summary>
Public Class test
    Public BackgroundBitmap As Bitmap

    Private Sub test_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Panel1.BackgroundImage = BackgroundBitmap
    End Sub
End Class
