''' <summary>
''' Checks a table-settings dialog before closing it: OK gathers every rule violation into one
''' message, and Cancel closes without checking.
''' </summary>
Public Class Form10

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim problems As String = ""
        ' Each failed rule appends its own line, so the message box lists all problems at once. A
        ' column limit only applies when its total row is checked.
        If TotalRow1Columns.Value > TotalColumnCount.Value And HasTotalRow1CheckBox.Checked Then problems = problems & "合计行1列数不能大于总列数。" & ControlChars.Cr
        If TotalRow2Columns.Value > TotalColumnCount.Value And HasTotalRow2CheckBox.Checked Then problems = problems & "合计行2列数不能大于总列数。" & ControlChars.Cr
        ' Counts the header and total rows that are checked.
        Dim bandRows!
        bandRows = 0
        If HasHeaderCheckBox.Checked Then bandRows = bandRows + 1
        If HasTotalRow1CheckBox.Checked Then bandRows = bandRows + 1
        If HasTotalRow2CheckBox.Checked Then bandRows = bandRows + 1
        ' At least one content row must remain. Example: header plus both total rows gives bandRows = 3,
        ' so 4 rows is the minimum.
        If TotalRowCount.Value <= bandRows Then problems = problems & "总行数太小，请增加总行数。" & ControlChars.Cr
        If problems <> "" Then
            MsgBox(problems, MsgBoxStyle.Information, "表格设置错误")
        Else
            ' Text becomes "ok" only on this path, which tells a validated close apart from
            ' Button2's plain close.
            Me.Text = "ok"
            Me.Close()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub HasTotalRow1CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HasTotalRow1CheckBox.CheckedChanged
        ' Total row 2 is usable only while row 1 is checked. Clearing row 1 disables row 2's box
        ' but leaves its Checked state as it was.
        HasTotalRow2CheckBox.Enabled = HasTotalRow1CheckBox.Checked
    End Sub
End Class
