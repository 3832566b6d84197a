Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Text
Imports System.Windows.Forms
Imports System.Management
Imports System.Security.Cryptography

Module ExcelReceiptHelper


    '应用程序

    Public app As Excel.Application
    Public Const SheetName As String = "#$小菜鸟票据打印数据<请不要修改和删除它>#$"
    Public Const SheetPassword As String = "#$小菜鸟票据打印数据<wpsxcelspbzpr>#$"
    Public Const ProtectionHashSeed As String = "#$pbz23wjpr#$"
    Public DefaultPageRows As Integer = 4

    Public err As New ErrorNotifier

    Public Structure RowSpan
        Dim FirstRow As Integer
        Dim LastRow As Integer
    End Structure

    Public Function ResolvePrintValue(ByVal gnm As String, ByVal ghs As String, ByVal h As Long, ByVal hs As Long, ByVal nm As String) As String
        Dim vl As String = ""
        Dim zv As Double
        Dim fv As Double
        Dim nxn As RowSpan = GetSelectionRange()
        If gnm Is Nothing Then
            Return nm                        '返回列名称
        End If
        Select Case gnm
            Case ""
                Return nm
            Case "无关联列   直接打印名称"
                Return nm
            Case "行统计     打印选择的行数"
                Return CStr(nxn.LastRow - nxn.FirstRow + 1)
            Case "行分页统计 打印分页行数"
                If h \ hs = h / hs Then
                    Return CStr(hs)
                End If
                Return CStr(h - (h \ hs) * hs)
            Case "页码       如打印第1页共几页"
                Dim hz As Integer = nxn.LastRow - nxn.FirstRow + 1
                Dim ys As Integer
                Dim ye As Integer
                If hz \ hs = hz / hs Then
                    ys = hz \ hs
                Else
                    ys = hz \ hs + 1
                End If
                If h \ hs = h / hs Then
                    ye = h \ hs
                Else
                    ye = h \ hs + 1
                End If
                Return "第" & CStr(ye) & "页 共" & CStr(ys) & "页"
            Case "序号填充1  如在表格中打印 1 2 3"
                If h > nxn.LastRow - nxn.FirstRow + 1 Then Return ""
                Return CStr(h)
            Case "序号填充2  如在表格中打印 1. 2. 3."
                If h > nxn.LastRow - nxn.FirstRow + 1 Then Return ""
                Return CStr(h) & "."
        End Select
        Dim gi As Long = ParseColumnName(gnm)
        If gi = 0 Then Return ""
        Select Case ghs
            Case "列总求和   打印总合计"
                For i As Long = nxn.FirstRow To nxn.LastRow
                    zv = zv + Val(ReadCellText(i, gi))
                Next
                Return CStr(zv)
            Case "列分页求和 打印分页合计"
                For i As Long = 0 To hs - 1
                    If nxn.LastRow >= nxn.FirstRow + h - hs + i Then
                        fv = fv + Val(ReadCellText(nxn.FirstRow + h - hs + i, gi))
                    End If
                Next
                Return CStr(fv)
            Case "表格行填充 在表格内容中行数递增填充"
                If nxn.LastRow + 1 < nxn.FirstRow + h Then Return ""                  '行数超过范围
                Return ReadCellText(nxn.FirstRow + h - 1, gi)
            Case Else
                Dim gh As Long = ParseRowOption(ghs)
                If gh > 0 And nxn.LastRow >= nxn.FirstRow - 1 + gh Then
                    Return ReadCellText(nxn.FirstRow - 1 + gh, gi)
                Else
                    Return ""
                End If
        End Select
    End Function

    Public Function ResolveCellValue(ByVal x As Integer, ByVal y As String) As String
        Dim vl As String = ""
        Dim nxn As RowSpan = GetSelectionRange()
        If nxn.LastRow < nxn.FirstRow + x - 1 Then Return ""
        Dim cx, cy As Integer
        Dim sz As Double
        cx = nxn.FirstRow
        cy = ParseColumnName(y)
        If x = 0 Then
            For i As Long = nxn.FirstRow To nxn.LastRow
                sz = sz + Val(ReadCellText(i, cy))
            Next
            vl = CStr(sz)
        Else
            vl = ReadCellText(cx + x - 1, cy)
        End If
        Return vl
    End Function


    Public Function ParseRowOption(ByVal st As String) As Short
        Dim vl As Short = 0
        Select Case st
            Case "第1行      打印当前选择列中的第1行数据"
                vl = 1
            Case "第1行"
                vl = 1
            Case "第2行"
                vl = 2
            Case "第3行"
                vl = 3
            Case "第4行"
                vl = 4
            Case "第5行"
                vl = 5
            Case "第6行"
                vl = 6
            Case "第7行"
                vl = 7
            Case "第8行"
                vl = 8
            Case "第9行"
                vl = 9
            Case "第10行"
                vl = 10
            Case "第11行"
                vl = 11
            Case "第12行"
                vl = 12
            Case "第13行"
                vl = 13
            Case "第14行"
                vl = 14
            Case "第15行"
                vl = 15
            Case "第16行"
                vl = 16
            Case "第17行"
                vl = 17
            Case "第18行"
                vl = 18
            Case "第19行"
                vl = 19
            Case "第20行"
                vl = 20
            Case "第21行"
                vl = 21
            Case "第22行"
                vl = 22
            Case "第23行"
                vl = 23
            Case "第24行"
                vl = 24
            Case "第25行"
                vl = 25
            Case "第26行"
                vl = 26
            Case "第27行"
                vl = 27
            Case "第28行"
                vl = 28
            Case "第29行"
                vl = 29
            Case "第30行"
                vl = 30
            Case "第31行"
                vl = 31
            Case "第32行"
                vl = 32
            Case "第33行"
                vl = 33
            Case "第34行"
                vl = 34
            Case "第35行"
                vl = 35
            Case "第36行"
                vl = 36
            Case "第37行"
                vl = 37
            Case "第38行"
                vl = 38
            Case "第39行"
                vl = 39
        End Select
        Return vl
    End Function

    Public Function ParseColumnName(ByVal st As String) As Short
        Dim vl As Short = 0
        Select Case st
            Case "  无关联的列"
                vl = 0
            Case "A列"
                vl = 1
            Case "B列"
                vl = 2
            Case "C列"
                vl = 3
            Case "D列"
                vl = 4
            Case "E列"
                vl = 5
            Case "F列"
                vl = 6
            Case "G列"
                vl = 7
            Case "H列"
                vl = 8
            Case "I列"
                vl = 9
            Case "J列"
                vl = 10
            Case "K列"
                vl = 11
            Case "L列"
                vl = 12
            Case "M列"
                vl = 13
            Case "N列"
                vl = 14
            Case "O列"
                vl = 15
            Case "P列"
                vl = 16
            Case "Q列"
                vl = 17
            Case "R列"
                vl = 18
            Case "S列"
                vl = 19
            Case "T列"
                vl = 20
            Case "U列"
                vl = 21
            Case "V列"
                vl = 22
            Case "W列"
                vl = 23
            Case "X列"
                vl = 24
            Case "Y列"
                vl = 25
            Case "Z列"
                vl = 26
        End Select
        Return vl
    End Function

    Public Function ReadCellText(ByVal x As Integer, ByVal y As Integer) As String
        Try
            Dim cel As Excel.Range = app.Cells(x, y)
            Return cel.Value.ToString
        Catch ex As Exception

        End Try
        Return ""
    End Function

    Public Function GetSelectionRange() As RowSpan
        Dim nxn As RowSpan
        nxn.FirstRow = 0
        Dim cel As Excel.Range
        cel = app.Selection
        Dim adr As String
        If cel Is Nothing Then
            adr = app.ActiveCell.Address(, , Excel.XlReferenceStyle.xlA1).ToString
        Else
            adr = cel.Address(, , Excel.XlReferenceStyle.xlA1).ToString
        End If
        Dim os As Short = InStr(adr, ":")
        '例"B1:D180"    bd1:aaa1
        If os > 0 Then
            Dim r1 As String = Mid(adr, 1, os - 1)
            Dim r2 As String = Mid(adr, os + 1, adr.Length)
            nxn.FirstRow = RowOfAddress(r1)
            nxn.LastRow = RowOfAddress(r2)
        Else
            nxn.FirstRow = RowOfAddress(adr)
            nxn.LastRow = nxn.FirstRow
        End If
        Return nxn
    End Function

    '返回条目数量
    Public Function GetSelectedRowCount() As Integer
        Dim nxn As RowSpan = GetSelectionRange()
        Return nxn.LastRow - nxn.FirstRow + 1
    End Function

    Private Function RowOfAddress(ByVal st As String) As Integer
        Dim kos As Short
        For k As Short = st.Length To 1 Step -1
            kos = InStr(k, st, "$")
            If kos > 0 Then Exit For
        Next
        Return Val(Mid(st, kos + 1, st.Length))
    End Function

    Private Function ColumnOfAddress(ByVal st As String) As Integer
        Dim kos As Short
        kos = InStr(2, st, "$")
        Return Val(Mid(st, kos + 1, st.Length))
    End Function
    '创建xml存储信息
    Public Function GetOrCreateReceiptSheet() As Excel.Worksheet
        For Each sh As Excel.Worksheet In app.Worksheets
            If sh.Name = SheetName Then
                Return sh
            End If
        Next
        Dim xsh As Excel.Worksheet = app.Worksheets.Add
        xsh.Name = SheetName
        xsh.Visible = Excel.XlSheetVisibility.xlSheetVeryHidden
        xsh.Cells(1, 2) = "小菜鸟票据软件存储数据 请不要修改和删除它 "
        xsh.Protect(SheetPassword)
        Return xsh
    End Function

    Public Function ReceiptSheetExists() As Boolean
        For Each sh As Excel.Worksheet In app.Worksheets
            If sh.Name = SheetName Then
                Return True
            End If
        Next
        Return False
    End Function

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

    Public Function SaveReceiptData(ByVal nbjnm As String, ByVal bjnm As String, ByVal xml As String) As Boolean
        xml = encrypt(xml)
        Dim xsh As Excel.Worksheet
        Try
            xsh = app.Worksheets(SheetName)
        Catch ex As Exception
            err.ErrorMessage = "读取票据数据时出现错误：错误号0x00602。" & vbCr & ex.ToString
            Return False
        End Try
        xsh.Unprotect(SheetPassword)
        Dim vs As Boolean
        Try
            Dim hs As Integer = Val(ReadSheetCell(xsh, 2, 2).ToString)
            For i As Integer = 1 To hs
                If ReadSheetCell(xsh, i + 2, 1) = bjnm Then
                    xsh.Cells(i + 2, 1) = nbjnm
                    Dim asi As Integer = 1
                    For ac As Integer = 2 To 10000
                        xsh.Cells(i + 2, ac) = Mid(xml, asi, 32000)
                        If asi > xml.Length Then Exit For
                        asi += 32000
                    Next
                    vs = True
                    Exit For
                End If
            Next
            If vs = False Then
                err.ErrorMessage = "保存票据数据时出现错误：错误号0x00603。" & vbCr & "找不到原有的票据。"
                xsh.Protect(SheetPassword)
                Return False
            End If
            xsh.Protect(SheetPassword)
        Catch ex As Exception
            err.ErrorMessage = "保存票据数据时出现错误：错误号0x00604。" & vbCr & ex.ToString
            xsh.Protect(SheetPassword)
            Return False
        End Try
        xsh.Protect(SheetPassword)
        Return True
    End Function

    Public Function SaveNewReceiptData(ByVal bjnm As String, ByVal xml As String) As Boolean
        xml = encrypt(xml)
        Dim xsh As Excel.Worksheet
        If ReceiptSheetExists() = False Then
            Try
                xsh = app.Worksheets.Add
                xsh.Name = SheetName
                xsh.Visible = Excel.XlSheetVisibility.xlSheetVeryHidden
                xsh.Cells(1, 2) = "小菜鸟票据软件存储数据 请不要修改和删除它 "
                xsh.Cells(2, 1) = "票据数量："
                xsh.Cells(2, 2) = "0"
                xsh.Protect(SheetPassword)
            Catch ex As Exception
                err.ErrorMessage = "建立票据数据时出现错误：错误号0x00605。" & vbCr & ex.ToString
                Return False
            End Try
        Else
            Try
                xsh = app.Worksheets(SheetName)
            Catch ex As Exception
                err.ErrorMessage = "读取票据数据时出现错误：错误号0x00606。" & vbCr & ex.ToString
                Return False
            End Try
        End If
        xsh.Unprotect(SheetPassword)
        Try
            Dim hs As Integer = Val(ReadSheetCell(xsh, 2, 2)) + 1
            xsh.Cells(2, 2) = hs
            xsh.Cells(hs + 2, 1) = bjnm
            Dim asi As Long = 1
            For ac As Integer = 2 To 10000
                xsh.Cells(hs + 2, ac) = Mid(xml, asi, 32000)
                If asi > xml.Length Then Exit For
                asi += 32000
            Next
        Catch ex As Exception
            err.ErrorMessage = "新建票据数据时出现错误：错误号0x00607。" & vbCr & ex.ToString
            xsh.Protect(SheetPassword)
            Return False
        End Try
        xsh.Protect(SheetPassword)
        Return True
    End Function

    '删除票据
    Public Function DeleteReceiptData(ByVal bjnm As String) As Boolean
        Try
            Dim xsh As Excel.Worksheet = app.Worksheets(SheetName)
            xsh.Unprotect(SheetPassword)
            Dim hs As Integer = Val(ReadSheetCell(xsh, 2, 2).ToString)
            For i As Integer = 1 To hs
                If ReadSheetCell(xsh, i + 2, 1) = bjnm Then
                    xsh.Rows(i + 2).Delete
                    xsh.Cells(2, 2) = Val(ReadSheetCell(xsh, 2, 2).ToString) - 1            '行数  
                End If
            Next
            xsh.Protect(SheetPassword)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Function ReadReceiptData(ByVal bjnm As String) As String
        Dim wl As String = ""
        Try
            Dim xsh As Excel.Worksheet = app.Worksheets(SheetName)
            Dim hs As Integer = Val(ReadSheetCell(xsh, 2, 2).ToString)
            For i As Integer = 1 To hs
                If ReadSheetCell(xsh, i + 2, 1) = bjnm Then
                    For ac As Integer = 2 To 10000
                        If ReadSheetCell(xsh, i + 2, ac).ToString = "" Then Exit For
                        wl = wl & ReadSheetCell(xsh, i + 2, ac).ToString
                    Next
                    Return decrypt(wl)
                End If
            Next
        Catch ex As Exception
            Return ""
        End Try
        Return wl
    End Function

    Public Function ListReceiptNames() As String()
        If ReceiptSheetExists() = False Then Return Nothing
        Try
            Dim xsh As Excel.Worksheet = app.Worksheets(SheetName)
            Dim hs As Integer = Val(ReadSheetCell(xsh, 2, 2).ToString)
            If hs = 0 Then Return Nothing
            Dim js(hs - 1) As String
            For i As Integer = 1 To hs
                js(i - 1) = ReadSheetCell(xsh, i + 2, 1)
            Next
            Return js
        Catch ex As Exception
            err.ErrorMessage = "读取票据数据时出现错误：错误号0x00610。" & vbCr & ex.ToString
        End Try
        Return Nothing
    End Function

    '输入序号读取名称
    Public Function ReadSheetCell(ByVal sh As Excel.Worksheet, ByVal x As Integer, ByVal y As Integer) As String
        Try
            Dim cel As Excel.Range = sh.Cells(x, y)
            Return cel.Value.ToString
        Catch ex As Exception

        End Try
        Return ""
    End Function

    Public Function ReadTemplateBitmap(ByVal fn As String) As Bitmap
        Try
            Dim xsh As Excel.Worksheet = app.Worksheets(SheetName)
            For Each shape As Excel.Shape In xsh.Shapes
                If shape.Name = fn Then
                    shape.Copy()
                    Dim cbm As Bitmap = Clipboard.GetImage
                    Clipboard.Clear()
                    Return cbm
                End If
            Next
        Catch ex As Exception
            err.ErrorMessage = "读取票据底图时出现错误：错误号0x00611。" & vbCr & ex.ToString
        End Try
        err.ErrorMessage = "读取票据底图时出现错误：错误号0x00612。" & vbCr & "找不到票据底图"

        Return Nothing
    End Function

    Public Function GetMachineCodeHash() As String
        Dim mc As New ManagementObjectSearcher("select * from win32_processor")
        Dim id As String = ""
        For Each mo As ManagementObject In mc.Get
            id = mo("processorid")
        Next
        Return ComputeSha1Base64(id)
    End Function

    Public Function ComputeSha1Base64(ByVal st As String) As String
        st = "小菜鸟票据软件pbz" & st & "receipts.example"
        Dim bys() As Byte = Encoding.UTF8.GetBytes(st)
        Dim sm As New SHA1Managed()
        bys = sm.ComputeHash(bys)
        st = Convert.ToBase64String(bys)
        Return st
    End Function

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
            Return Encoding.Default.GetString(ms.ToArray)
        Catch ex As Exception
            Return ""
        End Try
    End Function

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
