''' <summary>
''' ReceiptData's rules for the values printed from the selected rows: rows 2 to 8 of
''' name, qty, price, date, printed 3 rows a page.
''' </summary>
Public Class ResolveTests
    Inherits AddInTest

    <Fact>
    Sub CountsAndPageNumbersFollowTheSelection()
        SelectRows()
        ' With no link, or with the 无关联列 link, the last argument comes back unchanged.
        Assert.Equal("标题", ResolveSummaryText(Nothing, "", 3, 3, "标题"))
        Assert.Equal("标题", ResolveSummaryText("无关联列   直接打印名称", "", 3, 3, "标题"))
        ' The selection is rows 2 to 8, which makes 7 rows.
        Assert.Equal("7", ResolveSummaryText("行统计     打印选择的行数", "", 3, 3, ""))
        ' The third argument is the printing row and the fourth the rows a page. Row 3 at 3 a page
        ' is page 1 and row 9 is page 3, out of 3 pages for 7 rows.
        Assert.Equal("第1页 共3页", ResolveSummaryText("页码       如打印第1页共几页", "", 3, 3, ""))
        Assert.Equal("第3页 共3页", ResolveSummaryText("页码       如打印第1页共几页", "", 9, 3, ""))
    End Sub

    <Fact>
    Sub PageRowCountsRestartOnEachPage()
        ' The helper gets the same application so that both resolvers read one selection. Rows 5
        ' and 6 are the 2nd and 3rd rows of page 2.
        selnevel.ExcelReceiptHelper.app = SelectRows()
        Dim count = "行分页统计 打印分页行数"
        Assert.Equal({"2", "3"}, {ResolveSummaryText(count, "", 5, 3, ""), ResolveSummaryText(count, "", 6, 3, "")})
        Assert.Equal({"2", "3"}, {selnevel.ExcelReceiptHelper.ResolvePrintValue(count, "", 5, 3, ""), selnevel.ExcelReceiptHelper.ResolvePrintValue(count, "", 6, 3, "")})
    End Sub

    <Fact>
    Sub SerialNumbersStopAfterTheLastRow()
        SelectRows()
        ' Serial numbers stop at 7, the last selected row, so row 8 prints nothing.
        Assert.Equal("7", ResolveSummaryText("序号填充1  如在表格中打印 1 2 3", "", 7, 3, ""))
        Assert.Equal("", ResolveSummaryText("序号填充1  如在表格中打印 1 2 3", "", 8, 3, ""))
        Assert.Equal("2.", ResolveSummaryText("序号填充2  如在表格中打印 1. 2. 3.", "", 2, 3, ""))
        Assert.Equal("", ResolveSummaryText("序号填充2  如在表格中打印 1. 2. 3.", "", 8, 3, ""))
    End Sub

    <Fact>
    Sub ColumnTotalsCoverTheSelectionOrThePage()
        SelectRows()
        ' 28 is the total of column B over all 7 rows. The page sum for row 6 covers rows 4 to 6
        ' (15), and for row 9 it covers row 7 alone (7).
        Assert.Equal("28", ResolveSummaryText("B列", "列总求和   打印总合计", 3, 3, ""))
        Assert.Equal("15", ResolveSummaryText("B列", "列分页求和 打印分页合计", 6, 3, ""))
        Assert.Equal("7", ResolveSummaryText("B列", "列分页求和 打印分页合计", 9, 3, ""))
    End Sub

    <Fact>
    Sub RowFillsAndRowSelectorsReadTheirRow()
        SelectRows()
        Assert.Equal("item1", ResolveSummaryText("A列", "表格行填充 在表格内容中行数递增填充", 1, 3, ""))
        Assert.Equal("item7", ResolveSummaryText("A列", "表格行填充 在表格内容中行数递增填充", 7, 3, ""))
        Assert.Equal("", ResolveSummaryText("A列", "表格行填充 在表格内容中行数递增填充", 8, 3, ""))
        ' A fixed row selector reads row 2 whatever the printing row. Row 9 lies past the
        ' selection, and a link naming no column gives an empty string.
        Assert.Equal("item2", ResolveSummaryText("A列", "第2行", 3, 3, ""))
        Assert.Equal("", ResolveSummaryText("A列", "第9行", 3, 3, ""))
        Assert.Equal("", ResolveSummaryText("  无关联的列", "第2行", 3, 3, ""))
    End Sub

    <Fact>
    Sub CellValuesAreRowsOrTheColumnTotal()
        SelectRows()
        ' Row 0 asks for the column total instead of a row.
        Assert.Equal("item3", ResolveCellValue(3, "A列"))
        Assert.Equal("42", ResolveCellValue(0, "C列"))
        Assert.Equal("", ResolveCellValue(8, "A列"))
    End Sub
End Class
