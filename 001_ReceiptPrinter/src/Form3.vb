''' <summary>
''' SelectedName stays "" when the form closes without a template being chosen.
''' </summary>
Public Class Form3
    Public SelectedName As String = ""
    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mo() As String = ListReceiptNames()
        ListBox1.Items.Clear()
        Dim s As String
        For Each s In mo
            ' Nothing entries from ListReceiptNames are skipped.
            If s Is Nothing = True Then
            Else
                ListBox1.Items.Add(s)
            End If

        Next s
    End Sub

    Private Sub Lan1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lan1.Click
        If ListBox1.SelectedIndex < 0 Then
            MsgBox("请选择要修改的票据", MsgBoxStyle.Information, "小菜鸟票据软件")
            Exit Sub
        End If
        Dim s As String = CType(ListBox1.Items(ListBox1.SelectedIndex), String)
        SelectedName = s
        Me.Close()
    End Sub

    Private Sub Lan2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lan2.Click
        Me.Close()
    End Sub

    Private Sub Lan3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lan3.Click
        If ListBox1.SelectedIndex < 0 Then
            MsgBox("请选择要删除的票据", MsgBoxStyle.Information, "小菜鸟票据软件")
            Exit Sub
        End If
        Dim s As String = CType(ListBox1.Items(ListBox1.SelectedIndex), String)
        ' The entry leaves the list only after DeleteReceiptData returns, so if DeleteReceiptData throws, the name stays
        ' listed.
        Call DeleteReceiptData(s)
        ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
        Call BuildTemplateMenu()
    End Sub
End Class
