''' <summary>
''' Checks table-layout settings when Button1 is clicked, gathers every problem into one message
''' box, and otherwise sets the caption to "ok" and closes; Button2 closes without that caption, and
''' summary row 2 is enabled only while summary row 1 is checked.
''' </summary>
Public Class Form10

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim problems As String = ""
        If SummaryRow1Columns.Value > TotalColumns.Value And HasSummaryRow1.Checked Then
            problems &= "合计行1列数不能大于总列数。" & vbCr
        End If

        If SummaryRow2Columns.Value > TotalColumns.Value And HasSummaryRow2.Checked Then
            problems &= "合计行2列数不能大于总列数。" & vbCr
        End If
        ' Counts the header and summary rows. The total must exceed this count, so header plus
        ' both summary rows (3) rejects a total of 3.
        Dim bandRows As Single = 0
        If HasHeaderRow.Checked Then bandRows += 1
        If HasSummaryRow1.Checked Then bandRows += 1
        If HasSummaryRow2.Checked Then bandRows += 1
        If CType(TotalRows.Value, Single) <= bandRows Then
            problems &= "总行数太小，请增加总行数。" & vbCr
        End If

        If problems <> "" Then
            MsgBox(problems, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "表格设置错误")
        Else
            Me.Text = "ok"
            Me.Close()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub


    Private Sub HasSummaryRow1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HasSummaryRow1.CheckedChanged
        HasSummaryRow2.Enabled = HasSummaryRow1.Checked
    End Sub
End Class
