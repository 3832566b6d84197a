Imports System.Xml

''' <summary>
''' Holds the bill templates read from the workbook's data sheet and the context menu that lists
''' them for printing. BuildTemplateMenu drives it: ReadTemplates joins each template's sheet cells
''' and passes the text through decrypt, then ParseTemplate turns the resulting XML into a
''' BillTemplate.
''' </summary>
Module PrintMenu
    ''' <summary>
    ''' Shared by the whole add-in and replaced on each BuildTemplateMenu call. It is left Nothing
    ''' when the data sheet is missing, holds no templates, or cannot be read. Slot k holds the
    ''' template stored in the (k + 1)-th template row of the sheet.
    ''' </summary>
    Public Templates() As BillTemplate
    ''' <summary>
    ''' One parsed template: page size and layout, optional background and logo images, the free
    ''' fields, and the grid with its four rows of cells. Numeric members come from Val, so a
    ''' missing or non-numeric attribute yields 0 rather than an error.
    ''' </summary>
    Public Structure BillTemplate
        Public Fields() As FieldDefinition
        Public TemplateName As String
        Public PageWidth As Single
        Public PageHeight As Single
        Public TicketsPerSet As Short
        Public HorizontalStack As Boolean
        Public PrintHeader As Boolean
        Public BackgroundImageName As String
        Public HasBackground As Boolean
        Public BackgroundImage As Bitmap '打印说明图片
        Public LeftMargin As Single
        Public TopMargin As Single  '页面顶部位置/每页之间的空白
        Public ShowLogo As Boolean
        Public LogoTop As Single
        Public LogoLeft As Single
        Public LogoWidth As Single
        Public LogoHeight As Single
        Public LogoFileName As String
        Public LogoImage As Bitmap
        Public Table As GridLayout
        Public TitleCells() As GridControl.GridCell
        Public ContentCells() As GridControl.GridCell
        Public SubRow1Cells() As GridControl.GridCell
        Public SubRow2Cells() As GridControl.GridCell

    End Structure
    ''' <summary>
    ''' One free field placed on the page, read from a child of the kjs element. Its position and
    ''' size are the attribute numbers as stored, with no unit conversion here.
    ''' </summary>
    Public Structure FieldDefinition
        Public name As String
        Public txt As String
        Public ColumnLink As String
        Public RowLink As String
        Public GroupHeight As Integer
        Public ContentKind As Short
        Public Digits As Short
        Public ContentVariant As Short
        Public font As Font
        Public TextFormat As StringFormat
        Public ForeColor As System.Drawing.Color
        Public top As Single
        Public left As Single
        Public width As Single
        Public height As Single
        Public BorderWidth As Single
        Public Mode As Short
        Public KeyName As String
    End Structure
    ''' <summary>
    ''' The grid's shape and place, read from the tab element. ColumnCount sizes both TitleCells and
    ''' ContentCells, and SubRow1Columns and SubRow2Columns size the two sub-row arrays, so each
    ''' count must be at least the number of children stored for that row.
    ''' </summary>
    Public Structure GridLayout
        Public IsVisible As Boolean
        Public BorderWidth As Short
        Public InnerBorderWidth As Short
        Public RowCount As Short
        Public ColumnCount As Short
        Public HasTitleRow As Boolean
        Public TitleRowHeight As Single

        '第一段说明
        Public HasSubRow1 As Boolean
        Public SubRow1Height As Single
        Public SubRow1Columns As Short

        '第二段说明
        Public HasSubRow2 As Boolean
        Public SubRow2Height As Single
        Public SubRow2Columns As Short

        '表格位置信息
        Public Top As Single
        Public Left As Single
        Public Width As Single
        Public height As Single
    End Structure
    ''' <summary>
    ''' A shared menu whose items are cleared and added again on each BuildTemplateMenu call; each
    ''' item opens the print dialog for its template.
    ''' </summary>
    Public TemplateMenu As New ContextMenuStrip
    ''' <summary>
    ''' Each call starts from an empty menu and a freshly read Templates, so calling it again after
    ''' the sheet changes leaves no stale items.
    ''' </summary>
    Public Sub BuildTemplateMenu()
        Dim names() As String
        ' Without the data sheet there is nothing to read, so both the array and the menu are
        ' emptied and no item points at a template that is gone.
        If DataSheetExists() = False Then
            Erase Templates
            TemplateMenu.Items.Clear()
            Exit Sub
        End If

        ' The menu labels come from ListReceiptNames, not from the parsed templates, so a template
        ' whose XML parses only in part still gets an item.
        names = ListReceiptNames() '获取标签名称
        TemplateMenu.Items.Clear()
        Templates = ReadTemplates()

        ' Nothing here means a stored count below 1 or a read error inside ReadTemplates; the menu
        ' then stays empty even when names were found.
        If Templates Is Nothing Then Exit Sub

        ' Each new item is the last one in the collection at that moment, which is how Count - 1
        ' reaches the item just added so its Click handler can be attached.
        For Each name In names
            TemplateMenu.Items.Add(name)
            AddHandler TemplateMenu.Items(TemplateMenu.Items.Count - 1).Click, AddressOf TemplateMenuItem_Click '增加事件
        Next
    End Sub
    ''' <summary>
    ''' The clicked item's text is the template name passed to PrintForm. The dialog is modal, so
    ''' Dispose runs only after the user closes it.
    ''' </summary>
    Private Sub TemplateMenuItem_Click(sender As Object, e As EventArgs)
        Dim form As PrintForm = New PrintForm
        form.BillName = CType(sender, System.Windows.Forms.ToolStripMenuItem).Text
        form.ShowDialog()
        form.Dispose()
    End Sub
    ''' <summary>
    ''' Reads every stored template from the data sheet. Cell (2, 2) holds the template count.
    ''' Template k, counting from 1, is split over cells (k + 2, 2), (k + 2, 3) and onward up to the
    ''' first empty cell, and the joined text is decrypted before parsing. Example: a count of 3
    ''' gives lastIndex 2, a three-slot array, and reads at first index 3, 4 and 5.
    ''' </summary>
    Private Function ReadTemplates() As BillTemplate()
        ReDim Templates(0)
        Try
            Dim sheet As Microsoft.Office.Interop.Excel.Worksheet = app.Worksheets(DataSheetName)
            Dim i As Integer
            ' Val reads the leading number of the cell text and gives 0 for empty or non-numeric
            ' text, so an unset count makes lastIndex -1 and the function returns Nothing.
            Dim lastIndex As Integer = Val(ReadSheetCell(sheet, 2, 2).ToString) - 1

            If lastIndex < 0 Then Return Nothing

            ReDim Templates(lastIndex)

            Dim xml As String
            For i = 1 To lastIndex + 1
                xml = ""
                ' Chunks are read until the first empty cell, so a template's text must have no
                ' gap, and at most 9999 chunks are joined.
                For j = 2 To 10000
                    If ReadSheetCell(sheet, i + 2, j).ToString = "" Then Exit For
                    xml &= ReadSheetCell(sheet, i + 2, j).ToString
                Next
                ' Errors inside ParseTemplate never reach the handler below, because it catches
                ' them itself and returns whatever it had filled.
                Templates(i - 1) = ParseTemplate(decrypt(xml))
            Next

        Catch ex As Exception
            ' Any failure while reading the sheet shows one message and discards all templates,
            ' including those already parsed, so the function returns Nothing.
            MsgBox("错误：读取票据模板时出现错误。" & vbCrLf & "详情：" & ex.ToString & vbCrLf & "错误号：0X10001", MsgBoxStyle.Critical, "小菜鸟票据软件")
            Erase Templates
        End Try
        Return Templates
    End Function

    ''' <summary>
    ''' Returns the bnm attribute of the bj element under the pbzpr root. It returns an empty string
    ''' when the text is not valid XML or either element is missing, since the Nothing node then
    ''' throws on the next call and lands in the Catch.
    ''' </summary>
    Private Function ReadTemplateName(ByVal xml As String) As String
        Try
            Dim document As XmlDocument = New XmlDocument
            document.Load(New System.IO.StringReader(xml))

            Dim root As XmlNode = document.SelectSingleNode("pbzpr")
            Dim node As XmlNode = root.SelectSingleNode("bj")
            Dim element As XmlElement = node
            Return element.GetAttribute("bnm")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Builds one template from its XML. Attributes are read by name from the bj, kjs, tab, bq, cl,
    ''' sj1 and sj2 elements under the pbzpr root. A missing element makes the next call on it
    ''' throw, and the Catch then returns the template as filled so far.
    ''' </summary>
    Private Function ParseTemplate(ByVal xml As String) As BillTemplate
        Dim template As BillTemplate = New BillTemplate
        Try
            Dim version As String
            Dim document As XmlDocument = New XmlDocument
            document.Load(New System.IO.StringReader(xml))
            Dim root As XmlNode = document.SelectSingleNode("pbzpr")
            Dim child As XmlNode
            Dim element As XmlElement

            Dim node As XmlNode = root.SelectSingleNode("bh")
            element = node
            version = element.GetAttribute("var")
            version = element.GetAttribute("dh")

            node = root.SelectSingleNode("bj")

            element = node
            template.TemplateName = element.GetAttribute("bnm")
            template.PageWidth = Val(element.GetAttribute("ww"))
            template.PageHeight = Val(element.GetAttribute("hh"))
            template.TicketsPerSet = FlagToBool(element.GetAttribute("fs"))
            template.HorizontalStack = FlagToBool(element.GetAttribute("ft"))
            template.HasBackground = FlagToBool(element.GetAttribute("bmtf"))
            template.LeftMargin = Val(element.GetAttribute("zbj"))
            template.TopMargin = Val(element.GetAttribute("sbj"))


            '获取页面打印说明相关信息
            If template.HasBackground Then
                ' The background file name, the image and PrintHeader are read only when the
                ' background flag is set; otherwise they keep their defaults of Nothing and False.
                template.BackgroundImage = LoadBackgroundImage(element.GetAttribute("bm"))
                template.BackgroundImageName = element.GetAttribute("bm")
                template.PrintHeader = FlagToBool(element.GetAttribute("dt"))
            End If

            '读取LOGO信息
            template.ShowLogo = FlagToBool(element.GetAttribute("lodt"))
            template.LogoTop = Val(element.GetAttribute("lotop"))
            template.LogoLeft = Val(element.GetAttribute("loleft"))
            template.LogoWidth = Val(element.GetAttribute("lowidth"))
            template.LogoHeight = Val(element.GetAttribute("loheight"))
            template.LogoFileName = element.GetAttribute("lobm")
            ' The logo image is loaded only when a file name is stored and the logo is shown; its
            ' position and size are read either way.
            If Not template.LogoFileName = "" And template.ShowLogo = True Then
                template.LogoImage = LoadBackgroundImage(template.LogoFileName)
            End If


            node = root.SelectSingleNode("kjs")
            ' Starts at -1 so the first increment gives index 0. Fields grows by one slot per
            ' child through ReDim Preserve, and stays Nothing when kjs has no children.
            Dim fieldIndex As Short = -1

            For Each child In node.ChildNodes
                fieldIndex += 1
                element = child
                Dim field As FieldDefinition = New FieldDefinition
                field.name = element.GetAttribute("name")
                ' The font attribute is converted with FontConverter; text it cannot convert
                ' throws and ends parsing through the Catch.
                Dim parsedFont As Font = New FontConverter().ConvertFromString(element.GetAttribute("font"))
                field.font = parsedFont
                ' The colour attribute is read as an ARGB integer, so an absent attribute gives 0,
                ' which is fully transparent black.
                field.ForeColor = Color.FromArgb(Val(element.GetAttribute("color")))
                field.BorderWidth = Val(element.GetAttribute("bg"))
                field.txt = element.GetAttribute("txt")
                field.Mode = Val(element.GetAttribute("ms"))
                field.KeyName = element.GetAttribute("nm")
                field.ColumnLink = element.GetAttribute("gnm")
                field.RowLink = element.GetAttribute("ghs")
                field.GroupHeight = Val(element.GetAttribute("gh"))
                field.ContentKind = Val(element.GetAttribute("ls"))
                field.Digits = Val(element.GetAttribute("xs"))
                field.ContentVariant = Val(element.GetAttribute("lsa"))
                field.top = Val(element.GetAttribute("top"))
                field.left = Val(element.GetAttribute("left"))
                field.width = Val(element.GetAttribute("width"))
                field.height = Val(element.GetAttribute("height"))
                field.TextFormat = ToStringFormat(element.GetAttribute("df"))
                ReDim Preserve template.Fields(fieldIndex)
                template.Fields(fieldIndex) = field
            Next

            '读取表格相关属性
            node = root.SelectSingleNode("tab")
            element = node
            Dim tableVisible As Boolean = FlagToBool(element.GetAttribute("tf"))

            template.Table.BorderWidth = Val(element.GetAttribute("bg"))
            template.Table.InnerBorderWidth = Val(element.GetAttribute("bgi"))
            template.Table.RowCount = Val(element.GetAttribute("zh"))
            template.Table.ColumnCount = Val(element.GetAttribute("zl"))
            template.Table.HasTitleRow = FlagToBool(element.GetAttribute("tsl"))
            template.Table.TitleRowHeight = Val(element.GetAttribute("slh"))
            '第一段说明参数
            template.Table.HasSubRow1 = FlagToBool(element.GetAttribute("tsj1"))
            template.Table.SubRow1Height = Val(element.GetAttribute("sth1"))
            template.Table.SubRow1Columns = Val(element.GetAttribute("sths1"))


            '第二段说明参数
            template.Table.HasSubRow2 = FlagToBool(element.GetAttribute("tsj2"))
            template.Table.SubRow2Height = Val(element.GetAttribute("sth2"))
            template.Table.SubRow2Columns = Val(element.GetAttribute("sths2"))

            '表格位置信息
            template.Table.Top = Val(element.GetAttribute("top"))
            template.Table.Left = Val(element.GetAttribute("left"))
            template.Table.Width = Val(element.GetAttribute("width"))
            template.Table.height = Val(element.GetAttribute("height"))

            template.Table.IsVisible = tableVisible

            ' The four cell arrays are sized from the counts read above. A count of 0 gives an
            ' empty array, and more children in bq, cl, sj1 or sj2 than slots raises an index
            ' error that ends parsing in the Catch.
            Dim titleCells(template.Table.ColumnCount - 1) As GridControl.GridCell
            Dim contentCells(template.Table.ColumnCount - 1) As GridControl.GridCell
            Dim subRow1Cells(template.Table.SubRow1Columns - 1) As GridControl.GridCell
            Dim subRow2Cells(template.Table.SubRow2Columns - 1) As GridControl.GridCell


            '获取标题的先关描述信息
            node = root.SelectSingleNode("bq")

            ' Title cells fill titleCells in document order. The cl, sj1 and sj2 loops below
            ' repeat the same attribute reads for their own arrays, each restarting cellIndex at
            ' 0.
            Dim cellIndex As Short = 0
            For Each child In node.ChildNodes
                element = child
                titleCells(cellIndex).name = element.GetAttribute("name")
                titleCells(cellIndex).txt = element.GetAttribute("txt")

                titleCells(cellIndex).KeyName = element.GetAttribute("nm")
                titleCells(cellIndex).ColumnLink = element.GetAttribute("gnm")
                titleCells(cellIndex).BoundIndex = element.GetAttribute("gh")
                titleCells(cellIndex).RowLink = element.GetAttribute("ghs")
                titleCells(cellIndex).TextFormat = ToStringFormat(element.GetAttribute("df"))
                titleCells(cellIndex).ContentKind = Val(element.GetAttribute("ls"))
                titleCells(cellIndex).Digits = Val(element.GetAttribute("xs"))
                titleCells(cellIndex).ContentVariant = Val(element.GetAttribute("lsa"))
                titleCells(cellIndex).Width = Val(element.GetAttribute("ww"))

                Dim parsedFont As Font = New FontConverter().ConvertFromString(element.GetAttribute("font"))
                titleCells(cellIndex).font = parsedFont
                titleCells(cellIndex).forecolor = Color.FromArgb(Val(element.GetAttribute("color")))
                cellIndex = cellIndex + 1

            Next


            node = root.SelectSingleNode("cl")

            cellIndex = 0
            For Each child In node.ChildNodes
                element = child
                contentCells(cellIndex).name = element.GetAttribute("name")
                contentCells(cellIndex).txt = element.GetAttribute("txt")
                contentCells(cellIndex).KeyName = element.GetAttribute("nm")
                contentCells(cellIndex).ColumnLink = element.GetAttribute("gnm")
                contentCells(cellIndex).BoundIndex = element.GetAttribute("gh")
                contentCells(cellIndex).RowLink = element.GetAttribute("ghs")
                contentCells(cellIndex).TextFormat = ToStringFormat(element.GetAttribute("df"))
                contentCells(cellIndex).ContentKind = Val(element.GetAttribute("ls"))
                contentCells(cellIndex).Digits = Val(element.GetAttribute("xs"))
                contentCells(cellIndex).ContentVariant = Val(element.GetAttribute("lsa"))
                contentCells(cellIndex).Width = Val(element.GetAttribute("ww"))

                Dim parsedFont As Font = New FontConverter().ConvertFromString(element.GetAttribute("font"))
                contentCells(cellIndex).font = parsedFont
                contentCells(cellIndex).forecolor = Color.FromArgb(Val(element.GetAttribute("color")))
                cellIndex = cellIndex + 1
            Next

            node = root.SelectSingleNode("sj1")

            cellIndex = 0
            For Each child In node.ChildNodes
                element = child
                subRow1Cells(cellIndex).name = element.GetAttribute("name")
                subRow1Cells(cellIndex).txt = element.GetAttribute("txt")
                subRow1Cells(cellIndex).KeyName = element.GetAttribute("nm")
                subRow1Cells(cellIndex).ColumnLink = element.GetAttribute("gnm")
                subRow1Cells(cellIndex).BoundIndex = element.GetAttribute("gh")
                subRow1Cells(cellIndex).RowLink = element.GetAttribute("ghs")
                subRow1Cells(cellIndex).TextFormat = ToStringFormat(element.GetAttribute("df"))
                subRow1Cells(cellIndex).ContentKind = Val(element.GetAttribute("ls"))
                subRow1Cells(cellIndex).Digits = Val(element.GetAttribute("xs"))
                subRow1Cells(cellIndex).ContentVariant = Val(element.GetAttribute("lsa"))
                subRow1Cells(cellIndex).Width = Val(element.GetAttribute("ww"))

                Dim parsedFont As Font = New FontConverter().ConvertFromString(element.GetAttribute("font"))
                subRow1Cells(cellIndex).font = parsedFont
                subRow1Cells(cellIndex).forecolor = Color.FromArgb(Val(element.GetAttribute("color")))
                cellIndex = cellIndex + 1
            Next

            node = root.SelectSingleNode("sj2")

            cellIndex = 0
            For Each child In node.ChildNodes
                element = child
                subRow2Cells(cellIndex).name = element.GetAttribute("name")
                subRow2Cells(cellIndex).txt = element.GetAttribute("txt")
                subRow2Cells(cellIndex).KeyName = element.GetAttribute("nm")
                subRow2Cells(cellIndex).ColumnLink = element.GetAttribute("gnm")
                subRow2Cells(cellIndex).BoundIndex = element.GetAttribute("gh")
                subRow2Cells(cellIndex).RowLink = element.GetAttribute("ghs")
                subRow2Cells(cellIndex).TextFormat = ToStringFormat(element.GetAttribute("df"))
                subRow2Cells(cellIndex).ContentKind = Val(element.GetAttribute("ls"))
                subRow2Cells(cellIndex).Digits = Val(element.GetAttribute("xs"))
                subRow2Cells(cellIndex).ContentVariant = Val(element.GetAttribute("lsa"))
                subRow2Cells(cellIndex).Width = Val(element.GetAttribute("ww"))

                Dim parsedFont As Font = New FontConverter().ConvertFromString(element.GetAttribute("font"))
                subRow2Cells(cellIndex).font = parsedFont
                subRow2Cells(cellIndex).forecolor = Color.FromArgb(Val(element.GetAttribute("color")))
                cellIndex = cellIndex + 1
            Next

            ' The cell arrays are attached only here, after all four loops, so if any loop throws,
            ' the returned template has none of them.
            template.TitleCells = titleCells
            template.ContentCells = contentCells
            template.SubRow1Cells = subRow1Cells
            template.SubRow2Cells = subRow2Cells

            node = root.SelectSingleNode("bgs")
            For Each child In root.ChildNodes
                element = child
            Next

            Return template
        Catch ex As Exception
            ' A failure anywhere returns the partly filled template without a message, and the
            ' Catch in ReadTemplates is not reached.
            Return template
        End Try

    End Function
End Module
