''' <summary>
''' Lists the saved receipt names returned by ListReceiptNames so the user can pick one to edit or
''' delete. Edit stores the chosen name in SelectedName and closes the form, while Exit closes it
''' with SelectedName left empty. Delete removes the receipt through DeleteReceiptData, drops it
''' from the list and calls BuildTemplateMenu.
''' </summary>
Public Class Form3
    Public SelectedName As String = ""
    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim names() As String = ListReceiptNames()
        ListBox1.Items.Clear()
        Dim name As String
        For Each name In names
            ' Nothing entries in the returned array are skipped.
            If name Is Nothing = True Then
            Else
                ListBox1.Items.Add(name)
            End If

        Next name
    End Sub

    Private Sub EditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditButton.Click
        If ListBox1.SelectedIndex < 0 Then
            MsgBox("请选择要修改的票据", MsgBoxStyle.Information, "小菜鸟票据软件")
            Exit Sub
        End If
        Dim name As String = CType(ListBox1.Items(ListBox1.SelectedIndex), String)
        SelectedName = name
        Me.Close()
    End Sub

    Private Sub ExitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Me.Close()
    End Sub

    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        If ListBox1.SelectedIndex < 0 Then
            MsgBox("请选择要删除的票据", MsgBoxStyle.Information, "小菜鸟票据软件")
            Exit Sub
        End If
        Dim name As String = CType(ListBox1.Items(ListBox1.SelectedIndex), String)
        ' The entry leaves the list only after DeleteReceiptData returns, so if DeleteReceiptData throws, the name stays
        ' listed.
        Call DeleteReceiptData(name)
        ' SelectedIndex still points at the deleted entry, since the list is not changed before
        ' this line.
        ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
        Call BuildTemplateMenu()
    End Sub
End Class
