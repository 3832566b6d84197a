''' <summary>
''' A dialog whose caption becomes "ok" only when Button1 closes it, so its Text shows which button
''' closed it; Button3 opens a help web page in the default browser.
''' </summary>
Public Class Form18

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Text = "ok"
        Close()
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        System.Diagnostics.Process.Start("http://help.example/help/xcljj.aspx")
    End Sub
End Class
