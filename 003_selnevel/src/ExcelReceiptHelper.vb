Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Text
Imports System.Windows.Forms
Imports System.Management
Imports System.Security.Cryptography

''' <summary>
''' Turns print-field settings into text taken from the current Excel selection, and keeps named
''' receipt records on a very hidden, password-protected sheet of the active workbook. Every read
''' goes through the shared app object, and the row window comes from GetSelectionRange, which
''' parses the selection's A1 address, so each value helper depends on what is selected when it is
''' called. The storage sheet keeps its record count in B2 and one record per row from row 3 down:
''' the name in column A and the encrypted XML split over columns B onward in 32000-character
''' pieces. Writers unprotect the sheet, change it and protect it again, and text is stored as hex
''' produced by encrypt and reversed by decrypt. Failures mostly set err.ErrorMessage and return
''' False, Nothing or an empty string.
''' </summary>
Module ExcelReceiptHelper


    '应用程序

    Public app As Excel.Application
    ''' <summary>
    ''' Every lookup compares worksheet names to this exact text, so renaming the sheet by hand
    ''' makes the stored records unreachable.
    ''' </summary>
    Public Const SheetName As String = "#$小菜鸟票据打印数据<请不要修改和删除它>#$"
    ''' <summary>
    ''' Passed to every Protect and Unprotect call; a sheet protected with any other password makes
    ''' the writers fail.
    ''' </summary>
    Public Const SheetPassword As String = "#$小菜鸟票据打印数据<wpsxcelspbzpr>#$"
    Public Const ProtectionHashSeed As String = "#$pbz23wjpr#$"
    Public DefaultPageRows As Integer = 4

    ''' <summary>
    ''' Storage and bitmap functions set ErrorMessage on this shared object just before they return
    ''' a failure value.
    ''' </summary>
    Public err As New ErrorNotifier

    ''' <summary>
    ''' Both bounds are 1-based worksheet rows and inclusive, so a single selected cell gives
    ''' FirstRow equal to LastRow.
    ''' </summary>
    Public Structure RowSpan
        Dim FirstRow As Integer
        Dim LastRow As Integer
    End Structure

    ''' <summary>
    ''' row is the 1-based position within the selection that is being printed. columnLink first
    ''' picks a computed field (count, page text, sequence number); otherwise it names a source
    ''' column, and rowLink then picks a total, a page total, a row fill or a fixed row. In the
    ''' paging branches rowsPerPage must be non-zero or the integer division throws.
    ''' </summary>
    Public Function ResolvePrintValue(ByVal columnLink As String, ByVal rowLink As String, ByVal row As Long, ByVal rowsPerPage As Long, ByVal text As String) As String
        Dim sum As Double
        Dim pageSum As Double
        Dim selection As RowSpan = GetSelectionRange()
        If columnLink Is Nothing Then
            Return text                        '返回列名称
        End If
        Select Case columnLink
            Case ""
                Return text
            Case "无关联列   直接打印名称"
                Return text
            Case "行统计     打印选择的行数"
                Return CStr(selection.LastRow - selection.FirstRow + 1)
            Case "行分页统计 打印分页行数"
                ' Integer and real quotients match only when row is a multiple of rowsPerPage.
                ' With 4 per page, row 8 ends a page and returns 4 rather than 0, while row 6
                ' returns 6 - 4 = 2.
                If row \ rowsPerPage = row / rowsPerPage Then
                    Return CStr(rowsPerPage)
                End If
                Return CStr(row - (row \ rowsPerPage) * rowsPerPage)
            Case "页码       如打印第1页共几页"
                Dim rowTotal As Integer = selection.LastRow - selection.FirstRow + 1
                Dim pageCount As Integer
                Dim page As Integer
                ' Ceiling division: 10 selected rows at 4 per page give 10\4 = 2 but 10/4 = 2.5,
                ' so 3 pages. Row 5 then falls on page 5\4 + 1 = 2, giving "第2页 共3页".
                If rowTotal \ rowsPerPage = rowTotal / rowsPerPage Then
                    pageCount = rowTotal \ rowsPerPage
                Else
                    pageCount = rowTotal \ rowsPerPage + 1
                End If
                If row \ rowsPerPage = row / rowsPerPage Then
                    page = row \ rowsPerPage
                Else
                    page = row \ rowsPerPage + 1
                End If
                Return "第" & CStr(page) & "页 共" & CStr(pageCount) & "页"
            Case "序号填充1  如在表格中打印 1 2 3"
                ' Numbers past the last selected row come back empty, so template rows beyond the
                ' data stay blank.
                If row > selection.LastRow - selection.FirstRow + 1 Then Return ""
                Return CStr(row)
            Case "序号填充2  如在表格中打印 1. 2. 3."
                If row > selection.LastRow - selection.FirstRow + 1 Then Return ""
                Return CStr(row) & "."
        End Select
        ' Any columnLink not matched above is read as a column label; an unknown label or the
        ' no-link label gives 0 and an empty result.
        Dim column As Long = ParseColumnName(columnLink)
        If column = 0 Then Return ""
        Select Case rowLink
            Case "列总求和   打印总合计"
                ' Val reads only leading numeric text, so "12abc" adds 12 and blank or text cells
                ' add 0.
                For i As Long = selection.FirstRow To selection.LastRow
                    sum = sum + Val(ReadCellText(i, column))
                Next
                Return CStr(sum)
            Case "列分页求和 打印分页合计"
                ' Sums the rowsPerPage selection rows that end at row. With FirstRow 3, row 8 and
                ' 4 per page it reads sheet rows 7 to 10, skipping any that pass LastRow.
                For i As Long = 0 To rowsPerPage - 1
                    If selection.LastRow >= selection.FirstRow + row - rowsPerPage + i Then
                        pageSum = pageSum + Val(ReadCellText(selection.FirstRow + row - rowsPerPage + i, column))
                    End If
                Next
                Return CStr(pageSum)
            Case "表格行填充 在表格内容中行数递增填充"
                ' Allows row up to the selected count: with rows 3 to 12 selected, row 10 reads
                ' sheet row 12 and row 11 returns an empty string.
                If selection.LastRow + 1 < selection.FirstRow + row Then Return ""                  '行数超过范围
                Return ReadCellText(selection.FirstRow + row - 1, column)
            Case Else
                ' A fixed-row option such as "第2行" with FirstRow 3 reads sheet row 4; unknown text
                ' gives 0 and an empty result.
                Dim rowIndex As Long = ParseRowOption(rowLink)
                If rowIndex > 0 And selection.LastRow >= selection.FirstRow - 1 + rowIndex Then
                    Return ReadCellText(selection.FirstRow - 1 + rowIndex, column)
                Else
                    Return ""
                End If
        End Select
    End Function

    ''' <summary>
    ''' row 0 returns the column total over the whole selection, and a positive row reads that
    ''' selection-relative row. A row past the end returns "" at once. An unrecognised column gives
    ''' 0, so the cell reads fail inside ReadCellText and come back as "".
    ''' </summary>
    Public Function ResolveCellValue(ByVal row As Integer, ByVal columnName As String) As String
        Dim result As String = ""
        Dim selection As RowSpan = GetSelectionRange()
        If selection.LastRow < selection.FirstRow + row - 1 Then Return ""
        Dim firstRow, column As Integer
        Dim sum As Double
        firstRow = selection.FirstRow
        column = ParseColumnName(columnName)
        If row = 0 Then
            For i As Long = selection.FirstRow To selection.LastRow
                sum = sum + Val(ReadCellText(i, column))
            Next
            result = CStr(sum)
        Else
            result = ReadCellText(firstRow + row - 1, column)
        End If
        Return result
    End Function


    ''' <summary>
    ''' Only exact option texts match; the long first-row label also maps to 1, and any other text
    ''' gives 0, which callers treat as no row.
    ''' </summary>
    Public Function ParseRowOption(ByVal st As String) As Short
        Dim result As Short = 0
        Select Case st
            Case "第1行      打印当前选择列中的第1行数据"
                result = 1
            Case "第1行"
                result = 1
            Case "第2行"
                result = 2
            Case "第3行"
                result = 3
            Case "第4行"
                result = 4
            Case "第5行"
                result = 5
            Case "第6行"
                result = 6
            Case "第7行"
                result = 7
            Case "第8行"
                result = 8
            Case "第9行"
                result = 9
            Case "第10行"
                result = 10
            Case "第11行"
                result = 11
            Case "第12行"
                result = 12
            Case "第13行"
                result = 13
            Case "第14行"
                result = 14
            Case "第15行"
                result = 15
            Case "第16行"
                result = 16
            Case "第17行"
                result = 17
            Case "第18行"
                result = 18
            Case "第19行"
                result = 19
            Case "第20行"
                result = 20
            Case "第21行"
                result = 21
            Case "第22行"
                result = 22
            Case "第23行"
                result = 23
            Case "第24行"
                result = 24
            Case "第25行"
                result = 25
            Case "第26行"
                result = 26
            Case "第27行"
                result = 27
            Case "第28行"
                result = 28
            Case "第29行"
                result = 29
            Case "第30行"
                result = 30
            Case "第31行"
                result = 31
            Case "第32行"
                result = 32
            Case "第33行"
                result = 33
            Case "第34行"
                result = 34
            Case "第35行"
                result = 35
            Case "第36行"
                result = 36
            Case "第37行"
                result = 37
            Case "第38行"
                result = 38
            Case "第39行"
                result = 39
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Covers A to Z as 1 to 26 only; columns past Z cannot be selected, and any other text maps to
    ''' 0.
    ''' </summary>
    Public Function ParseColumnName(ByVal st As String) As Short
        Dim result As Short = 0
        Select Case st
            Case "  无关联的列"
                result = 0
            Case "A列"
                result = 1
            Case "B列"
                result = 2
            Case "C列"
                result = 3
            Case "D列"
                result = 4
            Case "E列"
                result = 5
            Case "F列"
                result = 6
            Case "G列"
                result = 7
            Case "H列"
                result = 8
            Case "I列"
                result = 9
            Case "J列"
                result = 10
            Case "K列"
                result = 11
            Case "L列"
                result = 12
            Case "M列"
                result = 13
            Case "N列"
                result = 14
            Case "O列"
                result = 15
            Case "P列"
                result = 16
            Case "Q列"
                result = 17
            Case "R列"
                result = 18
            Case "S列"
                result = 19
            Case "T列"
                result = 20
            Case "U列"
                result = 21
            Case "V列"
                result = 22
            Case "W列"
                result = 23
            Case "X列"
                result = 24
            Case "Y列"
                result = 25
            Case "Z列"
                result = 26
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Reads from app.Cells, meaning the active sheet. An empty cell has a Nothing Value, so
    ''' ToString throws; that and bad indices are caught and give "".
    ''' </summary>
    Public Function ReadCellText(ByVal row As Integer, ByVal column As Integer) As String
        Try
            Dim cell As Excel.Range = app.Cells(row, column)
            Return cell.Value.ToString
        Catch ex As Exception

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Uses absolute addresses such as "$B$3:$D$12", splits them at the colon and keeps only the
    ''' row numbers, so the columns of the selection are ignored.
    ''' </summary>
    Public Function GetSelectionRange() As RowSpan
        Dim range As RowSpan
        range.FirstRow = 0
        Dim selected As Excel.Range
        selected = app.Selection
        Dim address As String
        ' Falls back to the active cell when nothing is reported as selected.
        If selected Is Nothing Then
            address = app.ActiveCell.Address(, , Excel.XlReferenceStyle.xlA1).ToString
        Else
            address = selected.Address(, , Excel.XlReferenceStyle.xlA1).ToString
        End If
        Dim colon As Short = InStr(address, ":")
        '例"B1:D180"    bd1:aaa1
        If colon > 0 Then
            Dim firstCell As String = Mid(address, 1, colon - 1)
            ' A length of the full address simply takes the rest of the string after the colon.
            Dim lastCell As String = Mid(address, colon + 1, address.Length)
            range.FirstRow = RowOfAddress(firstCell)
            range.LastRow = RowOfAddress(lastCell)
        Else
            range.FirstRow = RowOfAddress(address)
            range.LastRow = range.FirstRow
        End If
        Return range
    End Function

    '返回条目数量
    Public Function GetSelectedRowCount() As Integer
        ' A single cell gives 1, since both bounds are equal.
        Dim selection As RowSpan = GetSelectionRange()
        Return selection.LastRow - selection.FirstRow + 1
    End Function

    ''' <summary>
    ''' Scanning start positions from the end means the first hit is the last "$", so "$D$12" gives
    ''' Val("12") = 12. Without any "$" the whole text goes to Val, and "D12" gives 0.
    ''' </summary>
    Private Function RowOfAddress(ByVal address As String) As Integer
        Dim dollar As Short
        For k As Short = address.Length To 1 Step -1
            dollar = InStr(k, address, "$")
            If dollar > 0 Then Exit For
        Next
        Return Val(Mid(address, dollar + 1, address.Length))
    End Function

    ''' <summary>
    ''' Returns the number after the first "$" found from position 2; for "$B$3" that "$" is at
    ''' position 3, giving Val("3") = 3.
    ''' </summary>
    Private Function ColumnOfAddress(ByVal address As String) As Integer
        Dim dollar As Short
        dollar = InStr(2, address, "$")
        Return Val(Mid(address, dollar + 1, address.Length))
    End Function
    '创建xml存储信息
    Public Function GetOrCreateReceiptSheet() As Excel.Worksheet
        For Each sh As Excel.Worksheet In app.Worksheets
            If sh.Name = SheetName Then
                Return sh
            End If
        Next
        Dim newSheet As Excel.Worksheet = app.Worksheets.Add
        newSheet.Name = SheetName
        ' A very hidden sheet does not appear in Excel's Unhide dialog and can be shown again only
        ' through code.
        newSheet.Visible = Excel.XlSheetVisibility.xlSheetVeryHidden
        newSheet.Cells(1, 2) = "小菜鸟票据软件存储数据 请不要修改和删除它 "
        ' Protection is applied last because a protected sheet rejects the header write above.
        newSheet.Protect(SheetPassword)
        Return newSheet
    End Function

    Public Function ReceiptSheetExists() As Boolean
        For Each sh As Excel.Worksheet In app.Worksheets
            If sh.Name = SheetName Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns True if the sheet already exists, without checking its header; otherwise it writes
    ''' the label in A2 and a zero count in B2.
    ''' </summary>
    Public Function CreateReceiptSheet() As Boolean
        If ReceiptSheetExists() Then Return True
        Try
            Dim sh As Excel.Worksheet = app.Worksheets.Add
            sh.Name = SheetName
            sh.Visible = Excel.XlSheetVisibility.xlSheetVeryHidden
            sh.Cells(1, 2) = "小菜鸟票据软件存储数据 请不要修改和删除它 "
            sh.Cells(2, 1) = "票据数量："
            sh.Cells(2, 2) = "0"
            sh.Protect(SheetPassword)
            Return True
        Catch ex As Exception
            err.ErrorMessage = "建议数据时出现错误：错误号0x00601。" & vbCr & ex.ToString
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Overwrites the first record named name among the counted rows, and writes newName into its
    ''' name cell, which may equal name to keep it. The XML is encrypted before the sheet is opened.
    ''' </summary>
    Public Function SaveReceiptData(ByVal newName As String, ByVal name As String, ByVal xml As String) As Boolean
        xml = encrypt(xml)
        Dim sheet As Excel.Worksheet
        Try
            sheet = app.Worksheets(SheetName)
        Catch ex As Exception
            err.ErrorMessage = "读取票据数据时出现错误：错误号0x00602。" & vbCr & ex.ToString
            Return False
        End Try
        sheet.Unprotect(SheetPassword)
        Dim found As Boolean
        Try
            ' Records sit on rows 3 to count + 2, so the B2 count bounds every search.
            Dim count As Integer = Val(ReadSheetCell(sheet, 2, 2).ToString)
            For i As Integer = 1 To count
                If ReadSheetCell(sheet, i + 2, 1) = name Then
                    sheet.Cells(i + 2, 1) = newName
                    Dim start As Integer = 1
                    ' Each cell takes at most 32000 characters, under Excel's per-cell limit.
                    ' 70000 hex characters fill B, C and D, then an empty string goes to E before
                    ' the loop exits; ReadReceiptData stops at that empty cell.
                    For column As Integer = 2 To 10000
                        sheet.Cells(i + 2, column) = Mid(xml, start, 32000)
                        If start > xml.Length Then Exit For
                        start += 32000
                    Next
                    found = True
                    Exit For
                End If
            Next
            ' The sheet is protected again before returning False, so a missing name leaves it as
            ' it was.
            If found = False Then
                err.ErrorMessage = "保存票据数据时出现错误：错误号0x00603。" & vbCr & "找不到原有的票据。"
                sheet.Protect(SheetPassword)
                Return False
            End If
            sheet.Protect(SheetPassword)
        Catch ex As Exception
            err.ErrorMessage = "保存票据数据时出现错误：错误号0x00604。" & vbCr & ex.ToString
            sheet.Protect(SheetPassword)
            Return False
        End Try
        sheet.Protect(SheetPassword)
        Return True
    End Function

    ''' <summary>
    ''' Appends a record without checking for an existing name; lookups take the first match, so an
    ''' earlier record with the same name hides the new one.
    ''' </summary>
    Public Function SaveNewReceiptData(ByVal name As String, ByVal xml As String) As Boolean
        xml = encrypt(xml)
        Dim sheet As Excel.Worksheet
        ' Builds the sheet with the same header as CreateReceiptSheet when it is absent.
        If ReceiptSheetExists() = False Then
            Try
                sheet = app.Worksheets.Add
                sheet.Name = SheetName
                sheet.Visible = Excel.XlSheetVisibility.xlSheetVeryHidden
                sheet.Cells(1, 2) = "小菜鸟票据软件存储数据 请不要修改和删除它 "
                sheet.Cells(2, 1) = "票据数量："
                sheet.Cells(2, 2) = "0"
                sheet.Protect(SheetPassword)
            Catch ex As Exception
                err.ErrorMessage = "建立票据数据时出现错误：错误号0x00605。" & vbCr & ex.ToString
                Return False
            End Try
        Else
            Try
                sheet = app.Worksheets(SheetName)
            Catch ex As Exception
                err.ErrorMessage = "读取票据数据时出现错误：错误号0x00606。" & vbCr & ex.ToString
                Return False
            End Try
        End If
        sheet.Unprotect(SheetPassword)
        Try
            ' The count is raised first and then used as the row: B2 = 2 becomes 3, and the record
            ' goes to row 5.
            Dim count As Integer = Val(ReadSheetCell(sheet, 2, 2)) + 1
            sheet.Cells(2, 2) = count
            sheet.Cells(count + 2, 1) = name
            Dim start As Long = 1
            For column As Integer = 2 To 10000
                sheet.Cells(count + 2, column) = Mid(xml, start, 32000)
                If start > xml.Length Then Exit For
                start += 32000
            Next
        Catch ex As Exception
            err.ErrorMessage = "新建票据数据时出现错误：错误号0x00607。" & vbCr & ex.ToString
            sheet.Protect(SheetPassword)
            Return False
        End Try
        sheet.Protect(SheetPassword)
        Return True
    End Function

    '删除票据
    Public Function DeleteReceiptData(ByVal name As String) As Boolean
        Try
            Dim sheet As Excel.Worksheet = app.Worksheets(SheetName)
            sheet.Unprotect(SheetPassword)
            Dim count As Integer = Val(ReadSheetCell(sheet, 2, 2).ToString)
            For i As Integer = 1 To count
                If ReadSheetCell(sheet, i + 2, 1) = name Then
                    sheet.Rows(i + 2).Delete
                    sheet.Cells(2, 2) = Val(ReadSheetCell(sheet, 2, 2).ToString) - 1            '行数  
                End If
            Next
            sheet.Protect(SheetPassword)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Joins column B onward up to the first empty cell, then decrypts. An unknown name returns an
    ''' empty string, and so does data that decrypt cannot read.
    ''' </summary>
    Public Function ReadReceiptData(ByVal name As String) As String
        Dim xml As String = ""
        Try
            Dim sheet As Excel.Worksheet = app.Worksheets(SheetName)
            Dim count As Integer = Val(ReadSheetCell(sheet, 2, 2).ToString)
            For i As Integer = 1 To count
                If ReadSheetCell(sheet, i + 2, 1) = name Then
                    For column As Integer = 2 To 10000
                        If ReadSheetCell(sheet, i + 2, column).ToString = "" Then Exit For
                        xml = xml & ReadSheetCell(sheet, i + 2, column).ToString
                    Next
                    Return decrypt(xml)
                End If
            Next
        Catch ex As Exception
            Return ""
        End Try
        Return xml
    End Function

    ''' <summary>
    ''' Returns Nothing when the sheet is absent, the count is 0 or a read fails; callers must test
    ''' for Nothing rather than an empty array. Otherwise the names come back in row order.
    ''' </summary>
    Public Function ListReceiptNames() As String()
        If ReceiptSheetExists() = False Then Return Nothing
        Try
            Dim sheet As Excel.Worksheet = app.Worksheets(SheetName)
            Dim count As Integer = Val(ReadSheetCell(sheet, 2, 2).ToString)
            If count = 0 Then Return Nothing
            Dim names(count - 1) As String
            For i As Integer = 1 To count
                names(i - 1) = ReadSheetCell(sheet, i + 2, 1)
            Next
            Return names
        Catch ex As Exception
            err.ErrorMessage = "读取票据数据时出现错误：错误号0x00610。" & vbCr & ex.ToString
        End Try
        Return Nothing
    End Function

    '输入序号读取名称
    Public Function ReadSheetCell(ByVal sh As Excel.Worksheet, ByVal row As Integer, ByVal column As Integer) As String
        Try
            Dim cell As Excel.Range = sh.Cells(row, column)
            Return cell.Value.ToString
        Catch ex As Exception

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Finds the named picture on the storage sheet, copies it and reads it back from the Windows
    ''' clipboard, then clears the clipboard, which also discards what the user had there. Clipboard
    ''' access needs an STA thread.
    ''' </summary>
    Public Function ReadTemplateBitmap(ByVal shapeName As String) As Bitmap
        Try
            Dim sheet As Excel.Worksheet = app.Worksheets(SheetName)
            For Each shape As Excel.Shape In sheet.Shapes
                If shape.Name = shapeName Then
                    shape.Copy()
                    Dim picture As Bitmap = Clipboard.GetImage
                    Clipboard.Clear()
                    Return picture
                End If
            Next
        Catch ex As Exception
            err.ErrorMessage = "读取票据底图时出现错误：错误号0x00611。" & vbCr & ex.ToString
        End Try
        ' Reached when no shape matches the name, and also after an exception.
        err.ErrorMessage = "读取票据底图时出现错误：错误号0x00612。" & vbCr & "找不到票据底图"

        Return Nothing
    End Function

    ''' <summary>
    ''' Queries WMI for processors and keeps the ID of the last one enumerated, then hashes it.
    ''' </summary>
    Public Function GetMachineCodeHash() As String
        Dim mc As New ManagementObjectSearcher("select * from win32_processor")
        Dim id As String = ""
        For Each mo As ManagementObject In mc.Get
            id = mo("processorid")
        Next
        Return ComputeSha1Base64(id)
    End Function

    ''' <summary>
    ''' The input is wrapped in a fixed prefix and suffix before hashing. SHA-1 yields 20 bytes, so
    ''' the result is always a 28-character Base64 string.
    ''' </summary>
    Public Function ComputeSha1Base64(ByVal st As String) As String
        st = "小菜鸟票据软件pbz" & st & "receipts.example"
        Dim bys() As Byte = Encoding.UTF8.GetBytes(st)
        Dim sm As New SHA1Managed()
        bys = sm.ComputeHash(bys)
        st = Convert.ToBase64String(bys)
        Return st
    End Function

    ''' <summary>
    ''' Expects the lowercase hex from encrypt, two characters per byte, so 32 characters give 16
    ''' bytes. The key text supplies both key and IV and must be 8 ASCII bytes for DES. Bad hex, a
    ''' wrong length or bad padding is caught and gives an empty string.
    ''' </summary>
    Function decrypt(ByVal ptodecrypt As String) As String
        Try
            Dim key As String = "CHANGEME"
            Dim des As New DESCryptoServiceProvider
            Dim inputcnt As Integer = ptodecrypt.Length / 2 - 1
            Dim inputbyarray(inputcnt) As Byte
            Dim j As Integer
            For x As Integer = 0 To inputcnt
                j = Convert.ToInt32(ptodecrypt.Substring(x * 2, 2), 16)
                inputbyarray(x) = CType(j, Byte)
            Next x
            des.Key = ASCIIEncoding.ASCII.GetBytes(key)
            des.IV = ASCIIEncoding.ASCII.GetBytes(key)
            Dim ms As New System.IO.MemoryStream
            Dim cs As New CryptoStream(ms, des.CreateDecryptor, CryptoStreamMode.Write)
            cs.Write(inputbyarray, 0, inputbyarray.Length)
            cs.FlushFinalBlock()
            ' Encoding.Default is the system ANSI code page, matching encrypt, so characters
            ' outside that code page do not survive the round trip.
            Return Encoding.Default.GetString(ms.ToArray)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' DES with the default CBC mode and PKCS7 padding rounds the byte count up to the next
    ''' multiple of 8 and adds a full block on an exact multiple: 10 bytes become 16 and 8 become
    ''' 16. Each byte is written as two hex digits, so 16 bytes become 32 characters.
    ''' </summary>
    Function encrypt(ByVal ptoencrypt As String) As String
        Try
            Dim key As String = "CHANGEME"
            Dim des As New DESCryptoServiceProvider
            Dim inputbytearray() As Byte
            inputbytearray = Encoding.Default.GetBytes(ptoencrypt)
            des.Key = ASCIIEncoding.ASCII.GetBytes(key)
            des.IV = ASCIIEncoding.ASCII.GetBytes(key)
            Dim ms As New System.IO.MemoryStream
            Dim cs As New CryptoStream(ms, des.CreateEncryptor, CryptoStreamMode.Write)
            cs.Write(inputbytearray, 0, inputbytearray.Length)
            cs.FlushFinalBlock()
            Dim ret As New StringBuilder
            Dim b As Byte
            For Each b In ms.ToArray()
                ret.AppendFormat("{0:x2}", b)
            Next
            Return ret.ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Module
