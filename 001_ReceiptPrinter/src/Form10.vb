Public Class Form10

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim xx As String = ""
        If TotalRow1Columns.Value > TotalColumnCount.Value And HasTotalRow1CheckBox.Checked Then xx = xx & "合计行1列数不能大于总列数。" & ControlChars.Cr
        If TotalRow2Columns.Value > TotalColumnCount.Value And HasTotalRow2CheckBox.Checked Then xx = xx & "合计行2列数不能大于总列数。" & ControlChars.Cr
        Dim h!
        h = 0
        If HasHeaderCheckBox.Checked Then h = h + 1
        If HasTotalRow1CheckBox.Checked Then h = h + 1
        If HasTotalRow2CheckBox.Checked Then h = h + 1
        ' At least one content row must remain. Example: header plus both total rows gives h = 3,
        ' so 4 rows is the minimum.
        If TotalRowCount.Value <= h Then xx = xx & "总行数太小，请增加总行数。" & ControlChars.Cr
        If xx <> "" Then
            MsgBox(xx, MsgBoxStyle.Information, "表格设置错误")
        Else
            ' Save and cancel both close the form; only a save leaves the title set to "ok".
            Me.Text = "ok"
            Me.Close()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub tsj1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HasTotalRow1CheckBox.CheckedChanged
        ' Disabling leaves Checked unchanged, so a checked total row 2 is still validated.
        HasTotalRow2CheckBox.Enabled = HasTotalRow1CheckBox.Checked
    End Sub
End Class
