''' <summary>
''' Small dialog whose buttons either close it, close it after marking its caption, or open a help
''' web page.
''' </summary>
Public Class Form18

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Text becomes "ok" only on this path, so this close can be told apart from Button2's
        ' close.
        Me.Text = "ok"
        Me.Close()

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Starting a web address opens it in the system's default browser.
        System.Diagnostics.Process.Start("http://www.printhelp.example/help/xcljj.aspx")

    End Sub
End Class
