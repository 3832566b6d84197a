Imports Excel = Microsoft.Office.Interop.Excel

Module ReceiptData
    ''' <summary>
    ''' Holds the first and last worksheet row numbers, both inclusive and 1-based, of the current
    ''' selection. GetSelectionRange fills it, and the other methods use it to count rows (EndRow -
    ''' StartRow + 1) and to turn a print-row position into a worksheet row.
    ''' </summary>
    Public Structure CellRange
        Public StartRow As Integer                                  '起始行
        Public EndRow As Integer                                    '结束行
    End Structure

    ''' <summary>
    ''' Read once when the module starts. Every later app.Cells, app.Selection and app.Worksheets
    ''' call goes through this object, so reads follow whatever workbook and sheet are active at
    ''' that moment.
    ''' </summary>
    Public app As Excel.Application = Globals.ThisAddIn.Application     '读取wps Excel版本对象
    Public DefaultPageSize As Integer = 4   '行分页数
    ''' <summary>
    ''' Every storage method looks up the hidden sheet by this exact name. Changing it means sheets
    ''' already saved in existing workbooks can no longer be found.
    ''' </summary>
    Public Const DataSheetName As String = "#$小菜鸟票据打印数据<请不要修改和删除它>#$"          '票据表名字
    ''' <summary>
    ''' The storage methods protect and unprotect the sheet with this one value. It must match the
    ''' value the sheet was protected with, or Unprotect fails and writes are refused.
    ''' </summary>
    Public Const SheetPassword As String = "SHEET_PASSWORD_PLACEHOLDER"           '票据保护密码
    Public Const SheetSalt As String = "SALT_PLACEHOLDER"          '散列值加盐
    ''' <summary>
    ''' Shared error holder. The methods below do not throw; on failure they write a message to its
    ''' ErrorMessage and return False, Nothing or "". Callers should read it after such a return.
    ''' </summary>
    Public err As New ErrorNotifier

#Region "调用Excel"
    '返回信息
    '   columnLink:函数名称
    '   rowLink：函数值
    '   row  :行号
    '   rowsPerPage :票据联行数
    '   text :名称
    Public Function ResolveSummaryText(ByVal columnLink As String, ByVal rowLink As String, ByVal row As Long, ByVal rowsPerPage As Long, ByVal text As String) As String
        ResolveSummaryText = ""
        ' The selection is read again on every call, so the result depends on what the user has
        ' selected when printing, not when the layout was designed.
        Dim selection As CellRange = GetSelectionRange()         '调用的行列
        If columnLink Is Nothing Then      '没有动态数据 返回原文本
            Return text
        End If

        ' The labels are matched character for character, including their padding spaces. A label
        ' that differs in any way falls through to Case Else and is treated as a column name.
        Select Case columnLink     '先判断的特殊的名称
            Case ""         '未选择
                Return text
            Case "无关联列   直接打印名称"
                Return text
            Case "行统计     打印选择的行数"
                ' Counts the rows inclusively: a selection of rows 5 to 12 gives 8.
                Dim rowTotal As Integer = selection.EndRow - selection.StartRow + 1 '总行数
                Return rowTotal.ToString
            Case "行分页统计 打印分页行数"
                ' Comparing integer division with floating division tests whether row divides
                ' evenly, so the result is the row's position within its page, from 1 to
                ' rowsPerPage. With rowsPerPage=4: row 8 gives 2 = 2.0, so it returns 4; row 6
                ' gives 1 ≠ 1.5, so it returns 6 - 4 = 2. rowsPerPage must be nonzero, because \
                ' by zero throws.
                If row \ rowsPerPage = row / rowsPerPage Then     '整除
                    Return rowsPerPage.ToString
                Else
                    Return (row - (row \ rowsPerPage) * rowsPerPage).ToString
                End If

            Case "页码       如打印第1页共几页"
                Dim rowTotal As Integer = selection.EndRow - selection.StartRow + 1     '总行数
                Dim pageCount As Integer = Nothing          '总页数
                ' Rounds up. For 10 rows at 4 per page, 2 ≠ 2.5, so pageCount is 3.
                If rowTotal \ rowsPerPage = rowTotal / rowsPerPage Then
                    pageCount = rowTotal \ rowsPerPage
                Else
                    pageCount = rowTotal \ rowsPerPage + 1
                End If
                Dim page As Integer = Nothing
                ' The same rounding up gives the current page. Row 5 at 4 per page is page 2, so
                ' with 10 rows the result is "第2页 共3页".
                If row \ rowsPerPage = row / rowsPerPage Then      '当前页数
                    page = row \ rowsPerPage
                Else
                    page = row \ rowsPerPage + 1
                End If
                Return "第" & page.ToString & "页 共" & pageCount.ToString & "页"

            Case "序号填充1  如在表格中打印 1 2 3"
                ' row is the 1-based print position. Positions past the number of selected rows
                ' return "", so the serial numbers stop where the data ends. With 3 rows selected,
                ' row 4 gives "".
                If row > selection.EndRow - selection.StartRow + 1 Then     '总行数
                    Return ""
                Else
                    Return row.ToString
                End If
            Case "序号填充2  如在表格中打印 1. 2. 3."
                If row > selection.EndRow - selection.StartRow + 1 Then     '总行数
                    Return ""
                Else
                    Return row.ToString & "."
                End If
            Case Else       '其它函数 先进行单元格判断 再判断是否是一般取值
                ' Only the single letters A to Z give a nonzero column. Any other label, including
                ' "  无关联的列", gives 0 and the result is empty.
                Dim column As Long = ParseColumnIndex(columnLink)  '列号
                If column = 0 Then      '无合法列号
                    Return ""
                End If
                Select Case rowLink
                    Case "列总求和   打印总合计"
                        Dim sum As Double
                        ' Sums the whole selected range in this column. Val turns text without a
                        ' leading number, and the "" that ReadCell returns for empty cells, into
                        ' 0.
                        For i As Long = selection.StartRow To selection.EndRow
                            sum += Val(ReadCell(i, column))
                        Next
                        Return sum.ToString
                    Case "列分页求和 打印分页合计"   '区分是如 1 2 3 4 1 2 3 分页合计和 1 2 3 4 5 6 7 合计
                        Dim sum As Double
                        ' Sums a window of rowsPerPage rows, from worksheet row
                        ' StartRow+row-rowsPerPage to StartRow+row-1, so it is meant to be called
                        ' with row at the end of a page. For StartRow=5 and rowsPerPage=4: row 4
                        ' sums rows 5 to 8, and row 8 sums rows 9 to 12. The check on the next
                        ' line skips rows past EndRow, so a short last page sums only the rows it
                        ' has.
                        For i As Long = 0 To rowsPerPage - 1
                            If selection.EndRow >= selection.StartRow + row - rowsPerPage + i Then
                                sum += Val(ReadCell(selection.StartRow + row - rowsPerPage + i, column))
                            End If
                        Next
                        Return sum.ToString
                    Case "表格行填充 在表格内容中行数递增填充"
                        ' Same test as StartRow+row-1 > EndRow. With rows 5 to 7 selected, row 3
                        ' reads row 7 and row 4 returns "".
                        If selection.EndRow + 1 < selection.StartRow + row Then
                            Return ""
                        Else
                            Return ReadCell(selection.StartRow + row - 1, column).ToString
                        End If
                    Case Else       '一般函数 按选择打印
                        ' This gives a fixed row from 1 to 39, taken from the label. Every print
                        ' row then reads that same selected row, not one that moves with row.
                        Dim rowIndex As Long = ParseRowSelector(rowLink)
                        ' Returns "" when the label is not recognised (rowIndex 0) or when the
                        ' selection has fewer rows than rowIndex.
                        If rowIndex > 0 And selection.EndRow >= selection.StartRow - 1 + rowIndex Then '函数行或列不为0 ，始终有返回
                            Return ReadCell(selection.StartRow - 1 + rowIndex, column)
                        End If
                        Return ""
                End Select
        End Select
    End Function

    ' 返回值
    '   row:行号 为0时返回列合计
    '   columnName:列名称
    Public Function ResolveCellValue(ByVal row As Integer, ByVal columnName As String) As String
        ResolveCellValue = ""
        Dim selection As CellRange = GetSelectionRange()        '调用的行列
        ' Rejects positions past the end of the selection. For row 0 the condition is EndRow <
        ' StartRow - 1, which a normal selection never meets, so row 0 always goes on to the
        ' column total.
        If selection.EndRow < selection.StartRow + row - 1 Then
            Return ""               '行数在excel中不存在 返回空
        End If
        Dim firstRow As Integer = selection.StartRow                     '起始行
        Dim column As Integer = ParseColumnIndex(columnName)             '起始列
        If row = 0 Then                   '行数为0
            Dim sum As Double             '和
            ' Same column total as the "列总求和" case above. Non-numeric and empty cells count as 0.
            For i As Long = selection.StartRow To selection.EndRow
                sum += Val(ReadCell(i, column))
            Next
            ResolveCellValue = sum.ToString
            Return ResolveCellValue
        Else                            '行数不为0
            ' row is 1-based within the selection, so row 1 reads StartRow itself.
            ResolveCellValue = ReadCell(firstRow + row - 1, column)
            Return ResolveCellValue
        End If
    End Function

    '返回行函数关联号
    Public Function ParseRowSelector(ByVal st As String) As Short
        ' Returns 0 for any label not listed below. Callers treat 0 as "no row chosen". Two
        ' spellings map to row 1.
        ParseRowSelector = 0                        '初始 默认 无选择
        Select Case st
            Case "第1行      打印当前选择列中的第1行数据"
                Return 1
            Case "第1行"
                Return 1
            Case "第2行"
                Return 2
            Case "第3行"
                Return 3
            Case "第4行"
                Return 4
            Case "第5行"
                Return 5
            Case "第6行"
                Return 6
            Case "第7行"
                Return 7
            Case "第8行"
                Return 8
            Case "第9行"
                Return 9
            Case "第10行"
                Return 10
            Case "第11行"
                Return 11
            Case "第12行"
                Return 12
            Case "第13行"
                Return 13
            Case "第14行"
                Return 14
            Case "第15行"
                Return 15
            Case "第16行"
                Return 16
            Case "第17行"
                Return 17
            Case "第18行"
                Return 18
            Case "第19行"
                Return 19
            Case "第20行"
                Return 20
            Case "第21行"
                Return 21
            Case "第22行"
                Return 22
            Case "第23行"
                Return 23
            Case "第24行"
                Return 24
            Case "第25行"
                Return 25
            Case "第26行"
                Return 26
            Case "第27行"
                Return 27
            Case "第28行"
                Return 28
            Case "第29行"
                Return 29
            Case "第30行"
                Return 30
            Case "第31行"
                Return 31
            Case "第32行"
                Return 32
            Case "第33行"
                Return 33
            Case "第34行"
                Return 34
            Case "第35行"
                Return 35
            Case "第36行"
                Return 36
            Case "第37行"
                Return 37
            Case "第38行"
                Return 38
            Case "第39行"
                Return 39
        End Select
    End Function

    '返回列函数关联号
    '   st 函数名
    Public Function ParseColumnIndex(ByVal st As String) As Short
        ' Covers only the columns A to Z, returning 1 to 26. Anything else returns 0, which
        ' callers treat as no valid column.
        ParseColumnIndex = 0
        Select Case st
            Case "  无关联的列"
                Return 0
            Case "A列"
                Return 1
            Case "B列"
                Return 2
            Case "C列"
                Return 3
            Case "D列"
                Return 4
            Case "E列"
                Return 5
            Case "F列"
                Return 6
            Case "G列"
                Return 7
            Case "H列"
                Return 8
            Case "I列"
                Return 9
            Case "J列"
                Return 10
            Case "K列"
                Return 11
            Case "L列"
                Return 12
            Case "M列"
                Return 13
            Case "N列"
                Return 14
            Case "O列"
                Return 15
            Case "P列"
                Return 16
            Case "Q列"
                Return 17
            Case "R列"
                Return 18
            Case "S列"
                Return 19
            Case "T列"
                Return 20
            Case "U列"
                Return 21
            Case "V列"
                Return 22
            Case "W列"
                Return 23
            Case "X列"
                Return 24
            Case "Y列"
                Return 25
            Case "Z列"
                Return 26
        End Select
    End Function

    ''' <summary>
    ''' app.Cells addresses the active sheet of the active workbook. Any failure returns "",
    ''' including an empty cell (its Value is Nothing, so ToString throws) and an invalid row or
    ''' column.
    ''' </summary>
    Public Function ReadCell(ByVal row As Object, ByVal column As Object) As String    '从excel中读取数据
        Try
            Dim cell As Excel.Range = app.Cells(row, column)
            Return cell.Value.ToString
        Catch ex As Exception
        End Try
        Return ""
    End Function

    Public Function GetSelectionRange() As CellRange                '返回句柄的行列
        Dim range As New CellRange
        range.StartRow = 0
        ' The selection's address string is parsed, so the row numbers come from text such as
        ' "$B$3:$D$9" and not from the Range's row properties.
        Dim selected As Excel.Range = CType(app.Selection, Excel.Range)  '选择的区域
        Dim address As String                   '读取的选择区域地址
        If selected Is Nothing Then
            ' Used when there is no selected range: the active cell counts as a one-cell
            ' selection.
            address = app.ActiveCell.Address.ToString   '一个单元格的判断 没有选择区域
        Else
            address = selected.Address()              '选择了区域
        End If
        ' InStr returns 0 when there is no colon, which is the single-cell case.
        Dim colon As Short = InStr(address, ":")
        Dim firstCell As String                   '冒号前面
        Dim lastCell As String                   '冒号后面
        If colon > 0 Then
            ' For "$B$3:$D$9", firstCell is "$B$3" and lastCell is "$D$9" (Mid with the full
            ' length takes the rest of the string), giving StartRow 3 and EndRow 9.
            firstCell = Mid(address, 1, colon - 1)
            lastCell = Mid(address, colon + 1, address.Length)
            range.StartRow = RowOfAddress(firstCell)
            range.EndRow = RowOfAddress(lastCell)
        Else
            range.StartRow = RowOfAddress(address)                               '起始行=结束行
            range.EndRow = range.StartRow
        End If
        Return range
    End Function

    Public Function GetSelectionRowCount() As Integer          '返回所选择的行数
        Dim selection As CellRange = GetSelectionRange()
        GetSelectionRowCount = selection.EndRow - selection.StartRow + 1
    End Function

    Private Function RowOfAddress(ByVal address As String) As Integer      '返回X的行数 address-选择的区域 & :- 行
        Dim dollar As Short
        ' Tries start positions from the end toward the front. The first nonzero InStr result is
        ' the position of the last "$", which comes right before the row digits.
        For i As Short = address.Length To 1 Step -1
            '这种写法的指针定位是柜定左列在定位第几行
            dollar = InStr(i, address, "$")                  'dollar开始找"$"位置
            If dollar > 0 Then                          '首次找到非0时
                Exit For                            '只找一次 退出找"$"
            End If
        Next
        ' For "$D$9" the last "$" is at position 3, so Val("9") gives 9. With no "$", dollar stays
        ' 0 and Val reads the whole string, so "D9" or a whole-column address like "$A" gives 0.
        Return Val(Mid(address, dollar + 1, address.Length))  '返回dollar后面的数字
    End Function

    Private Function ColumnOfAddress(ByVal address As String) As Integer      '返回X的列数
        Dim dollar As Short = InStr(2, address, "$")
        Return Val(Mid(address, dollar + 1, address.Length))
    End Function

#End Region

#Region "数据表操作事务"

    '返回小菜鸟票据软件保存数据的Sheet表
    Public Function FindOrCreateDataSheet() As Excel.Worksheet              '小菜鸟票据软件存储数据 返回存储表
        ' Searches by exact name in the active workbook, so a renamed storage sheet is not found
        ' and a new one is added.
        For Each sheet As Excel.Worksheet In app.Worksheets
            If sheet.Name = DataSheetName Then
                Return sheet
            End If
        Next
        Dim sh As Excel.Worksheet
        ' Unlike CreateDataSheetIfMissing, this does not write the count cell B2. Readers parse it
        ' with Val, so the missing count reads as 0.
        sh = app.Worksheets.Add                             '如果没有Sheet 建立一个
        sh.Name = DataSheetName                             '名字
        sh.Visible = Excel.XlSheetVisibility.xlSheetHidden  '不可见
        ' Sheet layout: B1 holds this banner, A2 and B2 hold the count label and the record count,
        ' and each record takes one row from row 3 on, with its name in column A and encrypted
        ' text from column B.
        sh.Cells(1, 2) = "小菜鸟票据软件存储数据 请不要修改和删除它 "
        ' Protected only after the cells are written, because a protected sheet refuses cell
        ' writes. Every writer below has to Unprotect first.
        sh.Protect(SheetPassword)                    '保护
        Return sh
    End Function

    '返回是否建立小菜鸟票据软件保存数据的Sheet表 不建立
    Public Function DataSheetExists() As Boolean
        For Each sheet As Excel.Worksheet In app.Worksheets
            If sheet.Name = DataSheetName Then
                Return True
            End If
        Next
        Return False
    End Function

    '建立小菜鸟票据软件保存数据的Sheet表
    Public Function CreateDataSheetIfMissing() As Boolean
        ' Returns True both when the sheet already exists and when it was created. It returns
        ' False only if creation threw, and then sets ErrorMessage.
        If DataSheetExists() = True Then
            Return True
        Else
            Try
                Dim sh As Excel.Worksheet
                sh = app.Worksheets.Add                             '如果没有Sheet 建立一个
                sh.Name = DataSheetName                             '名字
                sh.Visible = Excel.XlSheetVisibility.xlSheetHidden  '不可见
                sh.Cells(1, 2) = "小菜鸟票据软件存储数据 请不要修改和删除它 "
                sh.Cells(2, 1) = "票据数量："
                sh.Cells(2, 2) = "0"
                sh.Protect(SheetPassword)                    '保护
            Catch ex As Exception
                err.ErrorMessage = "建议数据时出现错误：错误号0x00601。" & vbCr & ex.ToString
                Return False
            End Try
        End If
        Return True
    End Function


    '保存数据
    Public Function SaveReceiptData(ByVal newName As String, ByVal name As String, ByVal xml As String) As Boolean
        ' The record is encrypted before the sheet is touched. If encryption fails, encrypt
        ' returns "" and an empty record is written.
        xml = encrypt(xml)
        Dim sh As Excel.Worksheet               '数据保存表
        Try
            sh = app.Worksheets(DataSheetName)
        Catch ex As Exception
            err.ErrorMessage = "读取票据数据时出现错误：错误号0x00602。" & vbCr & ex.ToString
            Return False
        End Try
        ' Unprotect is outside the Try. The writes below need it, and every path after it protects
        ' the sheet again before returning.
        sh.Unprotect(SheetPassword)                         '解密
        Try
            '查找票据总数
            Dim count As Integer = Val(ReadSheetCell(sh, 2, 2).ToString)        '总数量
            Dim found As Boolean                                      '是否需要修改数据
            ' Records sit in rows 3 to count+2. Only the first row whose name matches is renamed
            ' and overwritten.
            For i As Integer = 1 To count
                If ReadSheetCell(sh, i + 2, 1) = name Then
                    sh.Cells(i + 2, 1) = newName
                    '保存数据
                    Dim start As Integer = 1
                    ' Excel limits a cell to 32,767 characters, so the hex text is split into
                    ' 32,000-character pieces, one per column from B. After the last piece, the
                    ' loop writes one more, empty, cell and then exits. For 70,000 characters: B,
                    ' C and D get data and E gets "". ReadReceiptData stops at that empty cell, so
                    ' pieces left over from a longer earlier version are ignored.
                    For j As Integer = 2 To 10000
                        sh.Cells(i + 2, j) = Mid(xml, start, 32000)
                        If start > xml.Length Then
                            Exit For
                        Else
                            start = start + 32000
                        End If
                    Next
                    found = True
                    Exit For                        '完成 退出循环
                End If
            Next
            If Not found Then                         '没有找到相同的票据
                err.ErrorMessage = "保存票据数据时出现错误：错误号0x00603。" & vbCr & "找不到原有的票据。"
                sh.Protect(SheetPassword)
                Return False
            End If
            sh.Protect(SheetPassword)
        Catch ex As Exception
            err.ErrorMessage = "保存票据数据时出现错误：错误号0x00604。" & vbCr & ex.ToString
            sh.Protect(SheetPassword)
            Return False
        End Try
        sh.Protect(SheetPassword)
        Return True
    End Function

    '保存新数据
    Public Function SaveNewReceiptData(ByVal name As String, ByVal xml As String) As Boolean
        ' Names are not checked for duplicates. A second record with the same name is appended,
        ' and lookups by name act only on the first match.
        xml = encrypt(xml)
        Dim sh As Excel.Worksheet
        If Not DataSheetExists() Then      '没有小菜鸟票据软件数据表 建立
            Try
                sh = app.Worksheets.Add                                 '如果没有Sheet 建立一个
                sh.Name = DataSheetName                                 '名字
                sh.Visible = Excel.XlSheetVisibility.xlSheetHidden      '不可见
                sh.Cells(1, 2) = "小菜鸟票据软件存储数据 请不要修改和删除它 "
                sh.Cells(2, 1) = "票据数量："
                sh.Cells(2, 2) = "0"
                sh.Protect(SheetPassword)                    '保护
            Catch ex As Exception
                err.ErrorMessage = "建立票据数据时出现错误：错误号0x00605。" & vbCr & ex.ToString
                Return False
            End Try
        Else    '有小菜鸟票据软件数据表
            Try
                sh = app.Worksheets(DataSheetName)
            Catch ex As Exception
                err.ErrorMessage = "读取票据数据时出现错误：错误号0x00606。" & vbCr & ex.ToString
                Return False
            End Try
        End If

        '查找票据总数 没有返回0
        sh.Unprotect(SheetPassword)                         '解密
        ' The sheet is unprotected just before this block: a newly created sheet was protected as
        ' it was made, and an existing one is stored protected.
        Try
            ' The new record goes in the row just after the last one. With 2 records, count
            ' becomes 3 and the record is written to row 5. B2 is updated before the record is
            ' written.
            Dim count As Integer = Val(ReadSheetCell(sh, 2, 2)) + 1      '总数量
            sh.Cells(2, 2) = count              '总数量保存
            sh.Cells(count + 2, 1) = name       '票据名称保存
            '保存数据
            Dim start As Long = 1
            For j As Integer = 2 To 10000
                ' Same piece-by-piece layout and closing empty cell as in SaveReceiptData.
                sh.Cells(count + 2, j) = Mid(xml, start, 32000)
                If start > xml.Length Then
                    Exit For
                Else
                    start = start + 32000
                End If
            Next
        Catch ex As Exception
            err.ErrorMessage = "新建票据数据时出现错误：错误号0x00607。" & vbCr & ex.ToString
            sh.Protect(SheetPassword)
            Return False
        End Try
        sh.Protect(SheetPassword)
        Return True
    End Function

    '删除数据
    Public Function DeleteReceiptData(name As String) As Boolean        '删除数据
        Try
            Dim sh As Excel.Worksheet               '数据保存表
            sh = app.Worksheets(DataSheetName)
            sh.Unprotect(SheetPassword)                         '解密
            '查找票据总数 没有返回0
            Dim count As Integer = Val(ReadSheetCell(sh, 2, 2).ToString)        '总数量
            For i As Integer = 1 To count
                If ReadSheetCell(sh, i + 2, 1) = name Then
                    ' Deleting the whole row shifts the later records up, so records stay
                    ' contiguous from row 3 and the decremented count in B2 still covers all of
                    ' them.
                    sh.Rows(i + 2).Delete
                    sh.Cells(2, 2) = Val(ReadSheetCell(sh, 2, 2).ToString) - 1       '总数 -1
                End If
            Next
            sh.Protect(SheetPassword)
        Catch ex As Exception
            ' No ErrorMessage is set on this path; False is the only sign of failure.
            Return False
        End Try
        ' Returns True even when no record had the given name.
        Return True
    End Function

    '读取数据
    Public Function ReadReceiptData(name As String) As String              '读取数据
        Dim xml As String = ""
        Try
            Dim sh As Excel.Worksheet               '数据保存表
            ' Reading values does not need Unprotect, so the sheet stays protected throughout.
            sh = app.Worksheets(DataSheetName)
            '查找票据总数 没有返回0
            Dim count As Integer = Val(ReadSheetCell(sh, 2, 2).ToString)        '总数量
            For i As Integer = 1 To count
                If ReadSheetCell(sh, i + 2, 1) = name Then
                    ' Joins the pieces from column B onward up to the first empty cell, which
                    ' SaveReceiptData and SaveNewReceiptData write after the last piece.
                    For j As Integer = 2 To 10000
                        If ReadSheetCell(sh, i + 2, j).ToString = "" Then
                            Exit For
                        End If
                        xml &= ReadSheetCell(sh, i + 2, j).ToString
                    Next
                    ' decrypt returns "" if the hex or padding is invalid, so a damaged record
                    ' reads as empty.
                    Return decrypt(xml)
                End If
            Next
        Catch ex As Exception
            Return ""
        End Try
        ' Reached when no name matches, so xml is still "".
        Return xml
    End Function

    '查找所有名称数据
    Public Function ListReceiptNames() As String()                           '查找所有名称数据
        '先判读是否有数据表
        If Not DataSheetExists() Then
            ' Returns Nothing, not an empty array, both here and when the count is 0 or an error
            ' occurs, so callers must check for Nothing.
            Return Nothing
        End If
        '查找
        Try
            Dim sh As Excel.Worksheet               '数据保存表
            sh = app.Worksheets(DataSheetName)
            ' The sheet is set back to hidden on every listing, in case it was made visible.
            sh.Visible = Excel.XlSheetVisibility.xlSheetHidden
            '查找票据总数 没有返回0
            Dim count As Integer = Val(ReadSheetCell(sh, 2, 2).ToString)        '总数量
            If count = 0 Then      '没有数据
                Return Nothing
            End If
            Dim names(count - 1) As String       '定义一个返回字符串
            For i As Integer = 1 To count
                names(i - 1) = ReadSheetCell(sh, i + 2, 1)
            Next
            Return names
        Catch ex As Exception
            err.ErrorMessage = "读取票据数据时出现错误：错误号0x00610。" & vbCr & ex.ToString
        End Try
        Return Nothing
    End Function

    '不超时读取数据
    Public Function ReadSheetCell(ByVal sh As Excel.Worksheet, ByVal row As Integer, ByVal column As Integer) As String              '读取数据
        ' Same behaviour as ReadCell, but it reads from the given sheet instead of the active one,
        ' so storage reads do not depend on which sheet is active.
        Try
            Dim cell As Excel.Range = sh.Cells(row, column)
            Return cell.Value.ToString
        Catch ex As Exception
        End Try
        Return ""
    End Function


    '读取票据图片
    Public Function LoadBackgroundImage(ByVal shapeName As String) As Drawing.Bitmap   '返回图像
        Try
            Dim sh As Excel.Worksheet
            sh = app.Worksheets(DataSheetName)
            For Each shape As Excel.Shape In sh.Shapes
                If shape.Name = shapeName Then
                    ' The shape is passed through the Windows clipboard and the clipboard is then
                    ' cleared, so anything the user had copied is lost. Clipboard calls need an
                    ' STA thread.
                    shape.Copy()
                    Dim picture As Bitmap
                    picture = Windows.Forms.Clipboard.GetImage()
                    Windows.Forms.Clipboard.Clear()
                    Return picture
                End If
            Next
        Catch ex As Exception
            err.ErrorMessage = "读取票据底图时出现错误：错误号0x00611。" & vbCr & ex.ToString
        End Try
        ' Reached when no shape has the name or after a caught exception. In both cases
        ' ErrorMessage ends up holding this not-found message.
        err.ErrorMessage = "读取票据底图时出现错误：错误号0x00612。" & vbCr & "找不到票据底图"
        Return Nothing
    End Function

#End Region

#Region "验证数据"

    '返回验证数据
    Public Function GetHardwareCode() As String
        ' Both lookups use WMI. The returned code depends only on the processor query below.
        Dim moc As New Management.ManagementObjectSearcher("select * from win32_diskdrive")
        Dim iDisk As UInt32 ' 当前的硬盘序列号
        For Each mo As Management.ManagementObject In moc.Get()
            iDisk = mo.Item("signature")
        Next
        '获取cpu 序列号
        moc = New Management.ManagementObjectSearcher("select * from win32_processor")
        Dim cpuId As String = ""
        For Each mo As Management.ManagementObject In moc.Get()
            ' With more than one processor, the last one enumerated sets cpuId.
            cpuId = mo.Item("processorid")
        Next
        Return HashToBase64(cpuId)
    End Function

    '加密 并.Net进行散列
    Function HashToBase64(ByVal st As String) As String
        ' The text is wrapped in fixed prefix and suffix strings before hashing, so the same
        ' processor id always gives the same code. Changing either string changes every code.
        st = "SALT_PREFIX_PLACEHOLDER" & st & "SALT_SUFFIX_PLACEHOLDER"       '盐值
        Dim data() As Byte
        data = Text.Encoding.UTF8.GetBytes(st)
        Dim sha As New Security.Cryptography.SHA1Managed
        ' SHA-1 gives 20 bytes, which Base64 turns into a 28-character string.
        data = sha.ComputeHash(data)
        Return Convert.ToBase64String(data)
    End Function


    '解密
    Function decrypt(ByVal ptodecrypt As String) As String
        Try
            Dim key As String = "CHANGEME"
            Dim des As Security.Cryptography.DESCryptoServiceProvider = New Security.Cryptography.DESCryptoServiceProvider()           '实例化加/解密类对象
            Dim inputByteArray As Byte()                                                         '定义字节数组，用来存储要解密的数据
            '将输入的16进制字符串转换为字节数组
            inputByteArray = New Byte(ptodecrypt.Length / 2 - 1) {}
            Dim x, i As Integer
            For x = 0 To ptodecrypt.Length / 2 - 1
                i = (Convert.ToInt32(ptodecrypt.Substring(x * 2, 2), 16))
                inputByteArray(x) = (i)
            Next

            ' DES needs 8-byte key and IV arrays. Both come from the same string, which must match
            ' the one in encrypt byte for byte or every stored record fails to decrypt.
            des.Key = System.Text.ASCIIEncoding.ASCII.GetBytes(key)                                '建立加密对象的密钥和偏移量，此值重要，不能修改
            des.IV = System.Text.ASCIIEncoding.ASCII.GetBytes(key)

            Dim ms As New System.IO.MemoryStream()                                                 '实例化内存流对象
            Dim cs As New Security.Cryptography.CryptoStream(ms, des.CreateDecryptor, Security.Cryptography.CryptoStreamMode.Write)       '使用内存流实例化解密流对象
            cs.Write(inputByteArray, 0, inputByteArray.Length)                                     '向解密流中写入要解密的数据
            ' FlushFinalBlock decrypts the last block and removes its padding. Wrong key or
            ' damaged data usually throws here, and the catch turns that into "".
            cs.FlushFinalBlock()                                                                   '释放解密流

            ' Encoding.Default is the machine's ANSI code page, as in encrypt. Text saved on a
            ' machine with a different code page may come back changed.
            Return Text.Encoding.Default.GetString(ms.ToArray)
        Catch ex As Exception
        End Try
        Return ""
    End Function

    '加密
    Function encrypt(ByVal ptoencrypt As String) As String
        Try
            Dim key As String = "CHANGEME"
            Dim des As Security.Cryptography.DESCryptoServiceProvider = New Security.Cryptography.DESCryptoServiceProvider()           '实例化加/解密类对象
            ' Characters that the machine's ANSI code page cannot represent are replaced while
            ' converting, so they do not survive the round trip.
            Dim inputByteArray As Byte() = System.Text.Encoding.Default.GetBytes(ptoencrypt)       '将输入的字符串转换为字节数组
            des.Key = System.Text.ASCIIEncoding.ASCII.GetBytes(key)                                '建立加密对象的密钥和偏移量，此值重要，不能修改
            des.IV = System.Text.ASCIIEncoding.ASCII.GetBytes(key)

            Dim ms As New System.IO.MemoryStream()                                                 '实例化内存流对象
            Dim cs As New Security.Cryptography.CryptoStream(ms, des.CreateEncryptor, Security.Cryptography.CryptoStreamMode.Write)       '使用内存流实例化加密流对象
            cs.Write(inputByteArray, 0, inputByteArray.Length)                                     '向加密流中写入要加密的数据
            cs.FlushFinalBlock()                                                                   '释放加密流

            Dim outputBuilder As New System.Text.StringBuilder()                                   '返回保存为16进制数据的字符串
            Dim b As Byte
            ' Each cipher byte becomes two lowercase hex digits. DES output is padded to a
            ' multiple of 8 bytes, so a 10-byte input becomes 16 bytes and then 32 characters.
            For Each b In ms.ToArray()
                outputBuilder.AppendFormat("{0:x2}", b)                                            '将加密后的数据转换为16进制重新组合成字符串
            Next

            Return outputBuilder.ToString()
        Catch ex As Exception
        End Try
        ' On any failure the result is "", and SaveReceiptData and SaveNewReceiptData store that
        ' as the record.
        Return ""
    End Function

#End Region

End Module
