' Prints or previews one bill from a template chosen by BillName, drawing in millimetres on pages
' of a custom paper size. PrintButton, PreviewButton and MarginTestButton each set the shared
' flags previewing and marginTest, size the paper, then start PrintDocument. Its PrintPage handler
' reads those flags, plus page and offset, to draw either the margin test sheet or the bill. A
' bill page draws the table grid through DrawCells, then each free field. Both resolve their text
' through ReceiptData for the rows of the current page, and the page asks for another page while
' selected rows remain. Left and top margins are kept per printer under the current user's
' registry key bjnmpr, read when the form loads and written after a real print.
Imports System.Text
Imports Microsoft.Win32
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing

Public Class PrintForm
    ''' <summary>
    ''' Offsets in millimetres that PageX, PageY and ToPage subtract from template positions when printing.
    ''' </summary>
    Private Structure PageOffset
        Dim OffsetX As Single
        Dim OffsetY As Single
    End Structure
    ''' <summary>
    ''' Shared by the buttons and the drawing code. LoadPrinters fills it from the saved margins,
    ''' SetOffsets replaces it with hard-margin-adjusted values before a real print or margin test,
    ''' and preview sets it to zero. PageX, PageY, ToPage, ToPageRect and ToPageLine subtract it
    ''' from template positions.
    ''' </summary>
    Dim offset As PageOffset
    ''' <summary>
    ''' Found by name in PrintForm_Load and read by the drawing methods for page size, table layout,
    ''' cells and fields.
    ''' </summary>
    Dim template As PrintMenu.BillTemplate

    ''' <summary>
    ''' Set True by preview and False by print and margin test. While True, PageX and PageY return
    ''' positions unshifted and the background image is drawn.
    ''' </summary>
    Dim previewing As Boolean
    Dim copies As Short
    Dim pageLeft, pageTop As Single
    Dim xml As String
    ''' <summary>
    ''' A 1-based page counter, set to 1 by SetPaperSize and advanced at the end of each bill page.
    ''' DrawCell and the field loop use it to turn page-relative rows into absolute row indices.
    ''' </summary>
    Dim page As Short
    ''' <summary>
    ''' When True, PrintPage draws the margin test sheet instead of the bill. Only
    ''' MarginTestButton_Click sets it True; print and preview clear it.
    ''' </summary>
    Dim marginTest As Boolean

    ''' <summary>
    ''' One saved printer choice as kept in the registry: the printer name and the left and top
    ''' margins in millimetres, exactly as typed in the margin boxes and before any hard-margin
    ''' adjustment.
    ''' </summary>
    Public Structure SavedPrinter
        Dim PrinterName As String
        Dim left As Single
        Dim top As Single

    End Structure

    ''' <summary>
    ''' Set True when a real print or a margin test starts; preview does not touch it.
    ''' </summary>
    Public BillPrinted As Boolean
    Public BillName As String

    Private Sub PrintForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' If no template matches BillName, template stays Nothing. BillName has to be set before the
        ' form loads.
        For Each pr As PrintMenu.BillTemplate In PrintMenu.Templates
            If pr.TemplateName = BillName Then
                template = pr
                ' Exit For keeps the first template whose name matches, so later templates with
                ' the same name are ignored.
                Exit For
            End If
        Next

        ' LoadPrinters runs after the template lookup but does not read the template; it only
        ' restores the printer choice and the margin boxes.
        LoadPrinters()

    End Sub
    ''' <summary>
    ''' The last saved printer, read on each LoadPrinters call. Its margins reach offset only when
    ''' its printer is still installed.
    ''' </summary>
    Dim storedPrinter As SavedPrinter
    ''' <summary>
    ''' Fills the printer list and restores the saved choice. The saved name counts only if it
    ''' equals an installed printer name exactly. Otherwise the combo shows PrintDocument's printer
    ''' name and offset keeps its current values, zero on first load, which are then copied into the
    ''' margin boxes.
    ''' </summary>
    Private Sub LoadPrinters()
        Dim i, i1 As Short
        Dim found As Boolean
        PrinterCombo.Items.Clear()
        storedPrinter = ReadSavedPrinter()

        ' found stays True once any name matches, and the loop still adds every installed printer
        ' to the list.
        For i = 0 To Printing.PrinterSettings.InstalledPrinters.Count - 1

            PrinterCombo.Items.Add(Printing.PrinterSettings.InstalledPrinters(i))
            If storedPrinter.PrinterName = Printing.PrinterSettings.InstalledPrinters(i) Then found = True
        Next
        If found = False Then
            PrinterCombo.Text = PrintDocument.PrinterSettings.PrinterName
        Else
            PrinterCombo.Text = storedPrinter.PrinterName
            offset.OffsetX = storedPrinter.left
            offset.OffsetY = storedPrinter.top
        End If
        ' The boxes show offset as it stands: the saved margins when the printer was found.
        ' SetOffsets later reads these boxes back, so the values shown are the ones adjusted for
        ' the hard margin.
        LeftMarginBox.Value = offset.OffsetX
        TopMarginBox.Value = offset.OffsetY

    End Sub
    ''' <summary>
    ''' The real print path. It validates the printer and clears marginTest and previewing so
    ''' PrintPage draws the bill with offsets applied. It then sizes the paper, computes offsets,
    ''' prints, saves the margins that were used and closes the form.
    ''' </summary>
    Private Sub PrintButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintButton.Click
        If PrinterIsInstalled() = False Then
            MsgBox("打印票据时错误：请选择正确的打印机。", MsgBoxStyle.Information, "小菜鸟票据")
            Return
        End If
        marginTest = False
        BillPrinted = True
        previewing = False


        ' SetPaperSize must run before SetOffsets. It sets PrinterName, and the hard margins that SetOffsets reads
        ' come from that printer.
        SetPaperSize()
        SetOffsets()
        copies = CopiesBox.Value
        PrintDocument.PrinterSettings.Copies = copies
        ' Print raises PrintPage once per page until a page sets HasMorePages to False.
        PrintDocument.Print()
        ' The saved margins are the raw box values, not offset. SetOffsets derives offset from
        ' them again on each print, so the hard margin is taken off once per print.
        SavePrinter(PrinterCombo.Text, LeftMarginBox.Value, TopMarginBox.Value)
        Me.Close()


    End Sub
    ''' <summary>
    ''' Compares the combo text with each installed name as an exact string match, so a typed name
    ''' must match in full. With no printers installed it returns False.
    ''' </summary>
    Private Function PrinterIsInstalled() As Boolean
        Dim i As Integer
        For i = 0 To PrinterSettings.InstalledPrinters.Count - 1
            If PrinterCombo.Text = PrinterSettings.InstalledPrinters(i) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Turns the margins typed in the boxes, measured from the paper edge, into offsets relative to
    ''' the printable area by removing the printer's hard margin.
    ''' </summary>
    Private Sub SetOffsets()
        ' HardMarginX is in hundredths of an inch, and /100*25.4 turns it into millimetres. For
        ' example, a hard margin of 25 gives 6.35 mm, so a left setting of 2.0 stores -4.35. PageX
        ' then shifts every x by +4.35.
        offset.OffsetX = LeftMarginBox.Value - ((PrintDocument.DefaultPageSettings.HardMarginX / 100) * 25.4)
        offset.OffsetY = TopMarginBox.Value - ((PrintDocument.DefaultPageSettings.HardMarginY / 100) * 25.4)
    End Sub
    ''' <summary>
    ''' The preview path runs the same printer check and paper sizing as a print, but it applies no
    ''' offsets and saves no margins. ShowDialog renders the pages through the same PrintPage
    ''' handler.
    ''' </summary>
    Private Sub PreviewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviewButton.Click

        If PrinterIsInstalled() = False Then
            MsgBox("打印预览时错误：请选择正确的打印机。", MsgBoxStyle.Information, "小菜鸟票据")
            Return
        End If
        marginTest = False
        previewing = True
        SetPaperSize()
        ' Preview zeroes the offsets. ToPage then places the grid at its template position, and PageX
        ' and PageY ignore them anyway while previewing is True.
        offset.OffsetX = 0
        offset.OffsetY = 0
        copies = CopiesBox.Value
        PreviewDialog.Document = PrintDocument
        PreviewDialog.ShowDialog()

    End Sub
    ''' <summary>
    ''' Builds a custom paper size 3 cm larger than the template in each direction. It treats
    ''' PageWidth and PageHeight as centimetres, as PrintPage does when it multiplies them by 10 to
    ''' get millimetres. PaperSize takes hundredths of an inch, so a 21 cm width becomes (21 + 3) /
    ''' 2.54 * 100 = 944.88 before the conversion to the integer the constructor takes. It relies on
    ''' template having been found at load.
    ''' </summary>
    Private Sub SetPaperSize()
        PrintDocument.PrinterSettings.PrinterName = PrinterCombo.Text
        Dim billPaper As New PaperSize("p ", (((template.PageWidth + 3) / 2.54) * 100), (((template.PageHeight + 3) / 2.54) * 100))
        PrintDocument.DefaultPageSettings.PaperSize = billPaper
        ' page is the page counter that PrintPage advances. It has to be reset before every Print or
        ' preview, or row numbering would carry on from the last run.
        page = 1
    End Sub
    ''' <summary>
    ''' Raised once per page while PrintDocument prints or the preview renders; it only forwards the
    ''' event args.
    ''' </summary>
    Private Sub PrintDocument_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument.PrintPage
        PrintPage(e)
    End Sub

    ''' <summary>
    ''' Draws one bill page in this order: the preview background, the header line, the logo, the
    ''' table grid, then the free fields, so fields land on top of the grid. At the end it advances
    ''' page and sets HasMorePages from how many selected rows remain.
    ''' </summary>
    Private Sub PrintPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' marginTest routes the page to the margin test sheet instead of the bill.
        If marginTest = True Then PrintMarginTest(e) : Return
        Dim g As Graphics = e.Graphics
        ' Everything below is in millimetres, including template positions, widths and pen widths
        ' such as 0.1.
        g.PageUnit = GraphicsUnit.Millimeter
        Dim rf As RectangleF
        ' DrawRectangles takes an array, so this one-element array is reused and element 0 is
        ' overwritten before each use.
        Dim rects(0) As RectangleF
        Dim cellLeft As Single
        Dim cellWidth As Single
        Dim i As Short
        ' The background image and its frame are drawn only in preview (previewing True), so the image
        ' of the pre-printed form never reaches the paper.
        If template.HasBackground = True And previewing = True Then
            ' The frame and image sit at pageLeft and pageTop, sized PageWidth * 10 by PageHeight
            ' * 10 mm, and are not shifted by PageX or PageY.
            rf = New RectangleF(pageLeft, pageTop, template.PageWidth * 10, template.PageHeight * 10)
            rects(0) = rf
            g.DrawRectangles(New Pen(Color.Black, 1), rects)
            g.DrawImage(template.BackgroundImage, rf)
        End If

        If template.PrintHeader Then
            ' The header goes at the graphics origin in a 200 by 20 mm box without PageX or PageY,
            ' so the user margins do not move it.
            g.DrawString("此票据由小菜鸟票据软件 www.receipt-software.example", New Font("宋体", 12), New SolidBrush(Color.Black), _
                        New Rectangle(0, 0, 200, 20))


        End If
        If template.LogoImage IsNot Nothing Then
            ' The logo rectangle comes straight from template millimetres. Only its corner is
            ' shifted by PageX and PageY, like the fields.
            rf = New RectangleF(template.LogoLeft, template.LogoTop, template.LogoWidth, template.LogoHeight)
            rects(0) = rf
            rf = New RectangleF(PageX(rf.Left), PageY(rf.Top), rf.Width, rf.Height)
            g.DrawImage(template.LogoImage, rf)
        End If
        ' sf centres text both ways for per-character cells; sf1 keeps text at the left but
        ' centres it vertically.
        Dim sf, sf1 As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf1.Alignment = StringAlignment.Near
        sf1.LineAlignment = StringAlignment.Center

        DrawCells(g)
        Dim field As PrintMenu.FieldDefinition
        ' With no field list the loop is skipped, and only the grid and the page count logic run.
        If template.Fields IsNot Nothing Then
        For Each field In template.Fields
            ' page * DataRowCount is the last row index of the current page. On page 2 with 5 rows per page
            ' it is 10.
            field.txt = ReceiptData.ResolveSummaryText(field.ColumnLink, field.RowLink, page * DataRowCount, DataRowCount, field.KeyName)

            ' Only the position is shifted; width and height stay in template millimetres.
            rf = New RectangleF(PageX(field.left), PageY(field.top), field.width, field.height)


            rects(0) = rf
            ' BorderWidth 1 draws a 0.1 mm box, 2 a 0.2 mm box and 3 only an underline. Any other value
            ' draws no border.
            Select Case field.BorderWidth
                Case 1
                    g.DrawRectangles(New Pen(Color.Black, 0.1), rects)
                Case 2
                    g.DrawRectangles(New Pen(Color.Black, 0.2), rects)
                Case 3
                    Dim p As New Pen(Color.Black, 0.1)
                    ' The underline runs along the bottom edge of the box, from Left to Left +
                    ' Width.
                    g.DrawLine(p, rf.Left, rf.Top + rf.Height, rf.Width + rf.Left, rf.Top + rf.Height)
            End Select
            ' ContentKind picks the kind as it does in DrawCell: 0 text, 1 digits, 2
            ' amount, 3 date, 4 yes/no.
            Select Case field.ContentKind
                Case 0
                    g.DrawString(field.txt, field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                Case 1
                    ' Val turns zero or non-numeric text into 0, so such a field prints nothing,
                    ' and Continue For moves straight to the next field.
                    If Val(field.txt) = 0 Then Continue For
                    g.DrawString(FormatRoundedDigits(field.txt, field.Digits), field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                Case 2
                    If Val(field.txt) = 0 Then Continue For
                    ' ContentVariant picks the amount layout. Variants 0 to 2 draw one formatted
                    ' string in the box, from FormatAmount, FormatYenAmount or
                    ' ToChineseCapitalAmount. Variants 3 and 4 draw one character per equal cell.
                    Select Case field.ContentVariant
                        Case 0
                            g.DrawString(FormatAmount(field.txt), field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                        Case 1
                            g.DrawString(FormatYenAmount(field.txt), field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                        Case 2
                            g.DrawString(ToChineseCapitalAmount(field.txt), field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                        Case 3
                            cellLeft = rf.Left
                            ' The box is split into Digits + 6 equal cells with one character
                            ' each. With Digits 2 and width 40.1 that makes 8 cells of 5 mm.
                            ' Mid returns "" past the end of a shorter string, so the leftover
                            ' cells stay blank.
                            cellWidth = (rf.Width - 0.1) / (field.Digits + 6)
                            Dim digits As String = PadAmountWithYen(field.txt, field.Digits)
                            ' Mid is 1-based, so character i of the padded string goes into cell
                            ' i, counting from the left.
                            For i = 1 To field.Digits + 6
                                rf = New RectangleF(cellLeft, rf.Top, cellWidth, rf.Height)
                                g.DrawString(Mid(digits, i, 1), Me.Font, New SolidBrush(Me.ForeColor), rf, sf)
                                cellLeft += cellWidth
                            Next
                        Case 4
                            cellLeft = rf.Left
                            ' Unlike variant 3, the full width is shared out with nothing trimmed,
                            ' and each character is left-aligned with sf1. Digits 2 and a 40 mm
                            ' box give 8 cells of 5 mm.
                            cellWidth = (rf.Width) / (field.Digits + 6)
                            Dim digits As String = ToChineseDigitsPadded(field.txt, field.Digits)
                            For i = 1 To field.Digits + 6
                                rf = New RectangleF(cellLeft, rf.Top, cellWidth, rf.Height)
                                g.DrawString(Mid(digits, i, 1), field.font, New SolidBrush(field.ForeColor), rf, sf1)
                                cellLeft += cellWidth
                            Next
                    End Select
                Case 3
                    ' An empty resolved text draws nothing; any other text goes to one of six
                    ' layouts chosen by ContentVariant.
                    If Not field.txt = "" Then
                        Select Case field.ContentVariant
                            Case 0
                                g.DrawString(FormatDateChinese(field.txt), field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                            Case 1

                                g.DrawString(FormatDateDashed(field.txt), field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                            Case 2
                                Dim dateValue As Date
                                Dim rf1 As RectangleF
                                Dim x1, x2 As Single
                                ' If the date cannot be converted, only this field is skipped.
                                Try
                                    ' The text from FormatDateDashed has its full-width dashes
                                    ' replaced by ASCII ones and is then converted implicitly to
                                    ' Date. Text that cannot be read as a date throws here.
                                    dateValue = FormatDateDashed(field.txt).Replace("－", "-")

                                Catch ex As Exception
                                    Continue For
                                End Try

                                ' The box is cut into 11 equal units. The year takes units 0 to 4,
                                ' the month 5 to 7 and the day 8 to 10, with one-unit gaps between
                                ' them. In a 55 mm box each unit is 5 mm, so the month starts 25
                                ' mm in and the day 40 mm in.
                                x1 = 0
                                x2 = rf.Width / 11
                                rf1 = New RectangleF(x1 + rf.Left, rf.Top, x2 * 4, rf.Height)
                                g.DrawString(dateValue.Year.ToString, field.font, New SolidBrush(field.ForeColor), rf1, sf1)
                                x1 = x1 + x2 * 5
                                rf1 = New RectangleF(x1 + rf.Left, rf.Top, x2 * 2, rf.Height)
                                g.DrawString(dateValue.Month.ToString, field.font, New SolidBrush(field.ForeColor), rf1, sf1)
                                x1 = x1 + x2 * 3
                                rf1 = New RectangleF(x1 + rf.Left, rf.Top, x2 * 2, rf.Height)
                                g.DrawString(dateValue.Day.ToString, field.font, New SolidBrush(field.ForeColor), rf1, sf1)
                            Case 3
                                g.DrawString(ToChineseDate(field.txt), field.font, New SolidBrush(Me.ForeColor), rf, field.TextFormat)
                            Case 4
                                ' SplitChineseDate yields separate year, month and day parts that
                                ' are drawn as they are. There is no Date conversion, so this
                                ' layout has no Try.
                                Dim dateParts As ChineseDate = SplitChineseDate(field.txt)
                                Dim rf1 As RectangleF
                                Dim x1, x2 As Single

                                ' The box is cut into 12 units: year 0 to 4, month 5 to 8, day 9
                                ' to 12. Here x1 starts at rf.Left, while variants 2 and 5 start
                                ' at zero and add rf.Left when drawing; both ways give page
                                ' positions.
                                x1 = rf.Left
                                x2 = rf.Width / 12
                                rf1 = New RectangleF(x1, rf.Top, x2 * 4, rf.Height)
                                g.DrawString(dateParts.Year, Me.Font, New SolidBrush(Me.ForeColor), rf1, sf1)
                                x1 = x1 + x2 * 5
                                rf1 = New RectangleF(x1, rf.Top, x2 * 3, rf.Height)
                                g.DrawString(dateParts.Month, Me.Font, New SolidBrush(Me.ForeColor), rf1, sf1)
                                x1 = x1 + x2 * 4
                                rf1 = New RectangleF(x1, rf.Top, x2 * 3, rf.Height)
                                g.DrawString(dateParts.Day, Me.Font, New SolidBrush(Me.ForeColor), rf1, sf1)
                            Case 5
                                Dim dateValue As Date
                                Dim rf1 As RectangleF
                                Dim x1, x2 As Single
                                Try
                                    dateValue = FormatDateDashed(field.txt).Replace("－", "-")

                                Catch ex As Exception
                                    Continue For
                                End Try

                                ' The box is cut into 9 units, with each part two units wide and
                                ' one-unit gaps: year 0 to 2, month 3 to 5, day 6 to 8. Mid from
                                ' character 3 keeps the last two digits of a four-digit year.
                                x1 = 0
                                x2 = rf.Width / 9
                                rf1 = New RectangleF(x1 + rf.Left, rf.Top, x2 * 2, rf.Height)
                                g.DrawString(Mid(dateValue.Year.ToString, 3, 2), field.font, New SolidBrush(field.ForeColor), rf1, sf)
                                x1 = x1 + x2 * 3
                                rf1 = New RectangleF(x1 + rf.Left, rf.Top, x2 * 2, rf.Height)
                                g.DrawString(dateValue.Month.ToString, field.font, New SolidBrush(field.ForeColor), rf1, sf)
                                x1 = x1 + x2 * 3
                                rf1 = New RectangleF(x1 + rf.Left, rf.Top, x2 * 2, rf.Height)
                                g.DrawString(dateValue.Day.ToString, field.font, New SolidBrush(field.ForeColor), rf1, sf)
                        End Select

                    End If
                Case 4
                    ' Variant 0 prints the ToYesNo text, and variant 1 draws a tick or a cross
                    ' instead of text.
                    Select Case field.ContentVariant
                        Case 0
                            g.DrawString(ToYesNo(field.txt), field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                        Case 1
                            Dim w, h, w1, h1, w2, h2, w3, h3, w4, h4 As Single
                            ' The mark is drawn in a square of side h, the shorter side of the
                            ' box, centred along the longer side; w is the horizontal inset and w2
                            ' the vertical one. A 20 by 10 mm box gives h = 10 and w = 5, so the
                            ' square spans 5 to 15 mm across.
                            w = (rf.Width - rf.Height) / 2
                            w2 = 0
                            h = rf.Height

                            If rf.Width < rf.Height Then
                                w = 0
                                h = rf.Width
                                w2 = (rf.Height - rf.Width) / 2
                            End If
                            ' In millimetre units a pen width of 2 draws 2 mm strokes.
                            Dim p As New Pen(field.ForeColor, 2)
                            ' The tick is drawn only when ToYesNo returns "是"; any other result
                            ' gets the cross.
                            If ToYesNo(field.txt) = "是" Then

                                ' The tick is a short stroke from (h/8, h/2) down to (3h/8, 3h/4)
                                ' inside the square, then a long stroke from (7h/8, h/4) to that
                                ' same lower point.
                                w1 = w + h / 8
                                h1 = w2 + h / 2
                                w3 = w + h / 2 - h / 8
                                h3 = w2 + h - h / 4
                                g.DrawLine(p, w1 + rf.Left, h1 + rf.Top, w3 + rf.Left, h3 + rf.Top)
                                w1 = w + h - h / 8
                                h1 = w2 + h / 4
                                g.DrawLine(p, w1 + rf.Left, h1 + rf.Top, w3 + rf.Left, h3 + rf.Top)
                            Else
                                ' The cross is the two diagonals of the square, each inset h/8
                                ' from its corners.
                                w1 = w + h / 8
                                h1 = w2 + h / 8
                                w3 = w + h - h / 8
                                h3 = w2 + h - h / 8
                                g.DrawLine(p, w1 + rf.Left, h1 + rf.Top, w3 + rf.Left, h3 + rf.Top)
                                w1 = w + h / 8
                                h1 = w2 + h - h / 8
                                w3 = w + h - h / 8
                                h3 = w2 + h / 8
                                g.DrawLine(p, w1 + rf.Left, h1 + rf.Top, w3 + rf.Left, h3 + rf.Top)
                            End If
                    End Select
            End Select
        Next
        End If
        ' page is advanced first, so (page - 1) * DataRowCount counts the rows already printed.
        ' With 5 rows per page and 12 selected rows, more pages are requested after pages 1 and 2,
        ' and printing stops after page 3 because 15 is not below 12. Without a table, each
        ' selected row gets its own page.
        page = page + 1
        If (page - 1) * DataRowCount < ReceiptData.GetSelectionRowCount() Then

            e.HasMorePages = True
        Else
            e.HasMorePages = False

        End If


    End Sub

    ''' <summary>
    ''' For a real print, shifts a template x by the stored offset; while previewing, x comes back
    ''' unchanged. PageY does the same for y.
    ''' </summary>
    Private Function PageX(ByVal x As Single) As Single
        If previewing = True Then Return x
        Return x - offset.OffsetX
    End Function
    Private Function PageY(ByVal y As Single) As Single
        If previewing = True Then Return y
        Return y - offset.OffsetY
    End Function

    ''' <summary>
    ''' The number of data rows per page is the table's row count less the title and sub rows. Eight
    ''' rows with a title row and both sub rows leave 5 data rows.
    ''' </summary>
    Private Function DataRowCount() As Short
        ' Without a table each page takes one row.
        If template.Table.IsVisible = False Then Return 1

        DataRowCount = template.Table.RowCount
        If template.Table.HasTitleRow = True Then DataRowCount -= 1
        If template.Table.HasSubRow2 = True Then DataRowCount -= 1
        If template.Table.HasSubRow1 = True Then DataRowCount -= 1
    End Function
    ''' <summary>
    ''' The height of one data row is the space left after the title and sub rows, shared equally. A
    ''' height of 60 with title 10, sub rows of 8 and 8 and 4 data rows gives 8.5 mm per row.
    ''' </summary>
    Private Function DataRowHeight() As Single
        DataRowHeight = template.Table.height
        If template.Table.HasTitleRow = True Then DataRowHeight -= template.Table.TitleRowHeight
        If template.Table.HasSubRow1 = True Then DataRowHeight -= template.Table.SubRow1Height
        If template.Table.HasSubRow2 = True Then DataRowHeight -= template.Table.SubRow2Height
        DataRowHeight = DataRowHeight / DataRowCount()

    End Function
    ''' <summary>
    ''' Moves a grid-relative rectangle onto the page by adding the table origin and subtracting
    ''' offset, leaving width and height as they are. It subtracts offset without checking
    ''' previewing.
    ''' </summary>
    Private Function ToPage(ByVal rf As RectangleF) As RectangleF
        Dim rf1 As RectangleF
        rf1 = New RectangleF(rf.Left + template.Table.Left - offset.OffsetX, rf.Top + template.Table.Top - offset.OffsetY, rf.Width, rf.Height)
        Return rf1

    End Function
    ''' <summary>
    ''' The Integer version of ToPage. The sums are stored in an Integer Rectangle, so fractions of
    ''' a millimetre are lost.
    ''' </summary>
    Private Function ToPageRect(ByVal rf As Rectangle) As Rectangle
        Dim rf1 As Rectangle
        rf1 = New Rectangle(rf.Left + template.Table.Left - offset.OffsetX, rf.Top + template.Table.Top - offset.OffsetY, rf.Width, rf.Height)
        Return rf1

    End Function
    Private Function ToPageLine(ByVal rf As RectangleF) As RectangleF
        Dim rf1 As RectangleF
        ' ToPageLine is used for lines, not boxes: callers pass x1, y1, x2, y2 in Left, Top, Width,
        ' Height and draw from (Left, Top) to (Width, Height). Both end points therefore get the
        ' grid origin and the offset.
        rf1 = New RectangleF(rf.Left + template.Table.Left - offset.OffsetX, rf.Top + template.Table.Top - offset.OffsetY, rf.Width + template.Table.Left - offset.OffsetX, rf.Height + template.Table.Top - offset.OffsetY)
        Return rf1

    End Function

    ''' <summary>
    ''' Draws the table for one page: the border and inner lines, the title row, DataRowCount data
    ''' rows and the optional sub rows. Positions are accumulated relative to the table's top-left
    ''' and moved onto the page by ToPage. Cells in each row are laid left to right by adding their
    ''' widths.
    ''' </summary>
    Private Sub DrawCells(ByVal g As Graphics)
        If template.Table.IsVisible = False Then Exit Sub

        DrawBorder(g)
        Dim row As Short
        Dim rf As RectangleF
        Dim left, top As Single
        Dim width, height As Single
        Dim rowCount, i As Short

        ' left and top start at 0 from their declarations, and only the title row relies on that.
        height = template.Table.TitleRowHeight
        If template.Table.HasTitleRow = True Then
            For i = 0 To template.TitleCells.Length - 1
                rf = New RectangleF(left, top, template.TitleCells(i).Width, height)
                rf = ToPage(rf)
                ' row is still 0 here, so title cells resolve with row 0.
                DrawCell(g, rf, template.TitleCells(i), row)
                left += template.TitleCells(i).Width
            Next
        End If



        rowCount = DataRowCount()
        ' All data rows share one height, so row n starts at the title height plus (n - 1) row
        ' heights.
        height = DataRowHeight()
        top = 0
        If template.Table.HasTitleRow = True Then top = template.Table.TitleRowHeight

        For row = 1 To rowCount
            left = 0

            For i = 0 To template.TitleCells.Length - 1
                rf = New RectangleF(left, top, template.TitleCells(i).Width, height)
                rf = ToPage(rf)
                ' Column widths come from TitleCells, so ContentCells needs at least as many
                ' entries as TitleCells.
                DrawCell(g, rf, template.ContentCells(i), row)
                left += template.TitleCells(i).Width
            Next
            top += height
        Next
        If template.Table.HasSubRow1 = True Then
            left = 0
            ' Sub rows are placed from the bottom of the table upward: sub row 2 on the bottom
            ' edge and sub row 1 just above it. With a table height of 60 and both sub rows 8 mm
            ' tall, sub row 1 starts at 44 and sub row 2 at 52.
            top = template.Table.height - template.Table.SubRow1Height
            height = template.Table.SubRow1Height
            If template.Table.HasSubRow2 = True Then top = top - template.Table.SubRow2Height
            For i = 0 To template.SubRow1Cells.Length - 1
                rf = New RectangleF(left, top, template.SubRow1Cells(i).Width, height)
                rf = ToPage(rf)
                ' Summary cells pass DataRowCount() as their row, so they resolve against the last row
                ' position of the current page.
                DrawCell(g, rf, template.SubRow1Cells(i), DataRowCount())
                left += template.SubRow1Cells(i).Width
            Next
        End If
        If template.Table.HasSubRow2 = True Then
            left = 0
            top = template.Table.height - template.Table.SubRow2Height
            height = template.Table.SubRow2Height
            For i = 0 To template.SubRow2Cells.Length - 1
                rf = New RectangleF(left, top, template.SubRow2Cells(i).Width, height)
                rf = ToPage(rf)
                DrawCell(g, rf, template.SubRow2Cells(i), DataRowCount())
                left += template.SubRow2Cells(i).Width
            Next

        End If

    End Sub
    ''' <summary>
    ''' Draws the outer box for BorderWidth 1 (0.1 mm) or 2 (0.2 mm); other values draw no box. The
    ''' two line helpers run whatever BorderWidth is.
    ''' </summary>
    Private Sub DrawBorder(ByVal g As Graphics)
        Dim rf As RectangleF
        rf = New RectangleF(0, 0, template.Table.Width, template.Table.height)
        Dim rects(0) As RectangleF
        rf = ToPage(rf)
        rects(0) = rf

        Dim p As Pen
        Select Case template.Table.BorderWidth
            Case 1
                p = New Pen(Color.Black, 0.1)

                g.DrawRectangles(p, rects)
            Case 2
                p = New Pen(Color.Black, 0.2)
                g.DrawRectangles(p, rects)
        End Select
        DrawHorizontalLines(g)
        DrawVerticalLines(g)


    End Sub

    Private Sub DrawVerticalLines(ByVal g As Graphics)
        Dim p As New Pen(Color.Black, 0.1)
        ' Vertical dividers are drawn only for LineStyle 1. DrawHorizontalLines draws the section lines for any
        ' nonzero style, but the data-row lines only for style 1.
        If Not template.Table.InnerBorderWidth = 1 Then Exit Sub
        Dim ps, pb As PointF
        Dim rf As RectangleF

        Dim i As Short
        Dim dataBottom As Single
        Dim x As Single
        dataBottom = template.Table.height
        If template.Table.HasSubRow1 = True Then dataBottom = dataBottom - template.Table.SubRow1Height
        If template.Table.HasSubRow2 = True Then dataBottom = dataBottom - template.Table.SubRow2Height
        x = 0
        ' n columns have n − 1 inner dividers. The outer edges come from the box drawn in DrawBorder.
        For i = 0 To template.Table.ColumnCount - 2
            x = x + template.TitleCells(i).Width

            ' The rectangle carries a line from (x, 0) to (x, dataBottom), so column dividers run
            ' through the title and data rows but stop above the sub rows.
            rf = New RectangleF(x, 0, x, dataBottom)
            rf = ToPageLine(rf)
            g.DrawLine(p, rf.Left, rf.Top, rf.Width, rf.Height)
        Next
        Dim bandBottom, xp As Single
        bandBottom = dataBottom
        If template.Table.HasSubRow1 = True Then
            x = 0
            bandBottom = dataBottom + template.Table.SubRow1Height
            ' Sub row dividers use that row's own cell widths and SubRow1Columns, so sub row
            ' columns need not line up with the data columns.
            For i = 0 To template.Table.SubRow1Columns - 2
                x = x + template.SubRow1Cells(i).Width
                rf = New RectangleF(x, dataBottom, x, bandBottom)
                rf = ToPageLine(rf)
                g.DrawLine(p, rf.Left, rf.Top, rf.Width, rf.Height)
            Next
        End If
        If template.Table.HasSubRow2 = True Then
            x = 0
            ' Sub row 2's band starts where sub row 1 ended. Without sub row 1, bandBottom is
            ' still dataBottom, so the band starts at the end of the data rows.
            dataBottom = bandBottom
            bandBottom = dataBottom + template.Table.SubRow2Height
            For i = 0 To template.Table.SubRow2Columns - 2
                x = x + template.SubRow2Cells(i).Width
                rf = New RectangleF(x, dataBottom, x, bandBottom)
                rf = ToPageLine(rf)
                g.DrawLine(p, rf.Left, rf.Top, rf.Width, rf.Height)
            Next
        End If
    End Sub
    Private Sub DrawHorizontalLines(ByVal g As Graphics)
        If template.Table.InnerBorderWidth = 0 Then Exit Sub
        Dim p As New Pen(Color.Black, 0.1)
        Dim rf As RectangleF
        Dim y As Single
        ' y starts at 0 and moves to the title height when there is a title row. It then advances
        ' through every data row even when a row's line is skipped, because the sub row lines are
        ' placed from it.
        y = 0
        If template.Table.HasTitleRow = True Then
            y = template.Table.TitleRowHeight
            rf = New RectangleF(0, y, template.Table.Width, y)
            rf = ToPageLine(rf)
            g.DrawLine(p, rf.Left, rf.Top, rf.Width, rf.Height)
        End If
        Dim rowHeight As Single
        rowHeight = DataRowHeight()
        ' DataRowCount rows need DataRowCount - 1 lines between them. The last row's lower edge is
        ' the sub row 1 line or the outer box.
        For i = 1 To DataRowCount() - 1
            y = y + rowHeight
            rf = New RectangleF(0, y, template.Table.Width, y)
            rf = ToPageLine(rf)
            If template.Table.InnerBorderWidth = 1 Then g.DrawLine(p, rf.Left, rf.Top, rf.Width, rf.Height)
        Next
        If template.Table.HasSubRow1 = True Then
            ' After the loop, y is at the top of the last data row. Adding one row height reaches
            ' the top of sub row 1.
            y = y + rowHeight
            rf = New RectangleF(0, y, template.Table.Width, y)
            rf = ToPageLine(rf)
            g.DrawLine(p, rf.Left, rf.Top, rf.Width, rf.Height)

        End If
        If template.Table.HasSubRow2 = True Then
            y = y + template.Table.SubRow1Height
            rf = New RectangleF(0, y, template.Table.Width, y)
            rf = ToPageLine(rf)
            g.DrawLine(p, rf.Left, rf.Top, rf.Width, rf.Height)

        End If

    End Sub
    ''' <summary>
    ''' Resolves one cell's text, then draws it by ContentKind and ContentVariant, following the
    ''' field code in PrintPage. row is 0 for title cells, 1 to DataRowCount for data rows and
    ''' DataRowCount for sub rows.
    ''' </summary>
    Private Sub DrawCell(ByVal g As Graphics, ByVal rf As RectangleF, ByVal cell As GridControl.GridCell, ByVal row As Short)
        Dim sf, sf1 As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf1.Alignment = StringAlignment.Near
        sf1.LineAlignment = StringAlignment.Center
        ' A cell whose link is empty, Nothing or the placeholder value prints its own name as
        ' fixed text; only linked cells ask ReceiptData for data.
        If cell.ColumnLink = "无关联的列" Or cell.ColumnLink Is Nothing Or cell.ColumnLink = "" Then
            If cell.txt <> cell.name Then cell.txt = cell.name
        Else
            ' The row index is the page-relative row plus the rows of earlier pages. With row 3,
            ' page 2 and 5 rows per page this gives 8.
            cell.txt = ReceiptData.ResolveSummaryText(cell.ColumnLink, cell.RowLink, row + ((page - 1) * DataRowCount), DataRowCount, cell.name)

        End If
        Select Case cell.ContentKind
            Case 0
                g.DrawString(cell.txt, cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
            Case 1
                ' Exit Select leaves only the kind switch, so a zero or non-numeric value draws
                ' nothing and DrawCell returns normally.
                If Val(cell.txt) = 0 Then Exit Select
                g.DrawString(FormatRoundedDigits(cell.txt, cell.Digits), cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
            Case 2
                If Val(cell.txt) = 0 Then Exit Select
                Select Case cell.ContentVariant
                    Case 0
                        g.DrawString(FormatAmount(cell.txt), cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
                    Case 1
                        g.DrawString(FormatYenAmount(cell.txt), cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
                    Case 2

                        g.DrawString(ToChineseCapitalAmount(cell.txt), cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
                    Case 3
                        Dim cellWidth, cellLeft As Single
                        Dim rf1 As RectangleF
                        Dim i As Short
                        cellLeft = rf.Left
                        ' Each cell is Width / (Digits + 6) wide, so Digits 2 in a 40 mm box gives
                        ' 8 cells of 5 mm, each with its character centred by sf.
                        cellWidth = rf.Width / (cell.Digits + 6)
                        Dim digits As String = PadAmountWithYen(cell.txt, cell.Digits)
                        For i = 1 To cell.Digits + 6

                            rf1 = New RectangleF(cellLeft, rf.Top, cellWidth, rf.Height)
                            g.DrawString(Mid(digits, i, 1), cell.font, New SolidBrush(cell.forecolor), rf1, sf)
                            cellLeft += cellWidth
                        Next
                    Case 4
                        Dim cellWidth, cellLeft As Single
                        Dim rf1 As RectangleF
                        Dim i As Short
                        cellLeft = rf.Left
                        cellWidth = rf.Width / (cell.Digits + 6)
                        Dim digits As String = ToChineseDigitsPadded(cell.txt, cell.Digits)
                        For i = 1 To cell.Digits + 6

                            rf1 = New RectangleF(cellLeft, rf.Top, cellWidth, rf.Height)
                            g.DrawString(Mid(digits, i, 1), cell.font, New SolidBrush(cell.forecolor), rf1, sf1)
                            cellLeft += cellWidth
                        Next
                End Select
            Case 3
                ' An empty date text draws nothing.
                If cell.txt = "" Then Exit Select
                Select Case cell.ContentVariant
                    Case 0
                        g.DrawString(FormatDateChinese(cell.txt), cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
                    Case 1
                        g.DrawString(FormatDateDashed(cell.txt), cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
                    Case 2
                        Dim dateValue As Date
                        Dim rf1 As RectangleF
                        Dim x1, x2 As Single
                        Try
                            dateValue = FormatDateDashed(cell.txt).Replace("－", "-")

                        Catch ex As Exception
                            ' Here Return leaves DrawCell only, so only this cell is skipped.
                            Return
                        End Try

                        ' The same 11-unit split as the field version: year 0 to 4, month 5 to 7,
                        ' day 8 to 10, each centred with sf.
                        x1 = rf.Left
                        x2 = rf.Width / 11
                        rf1 = New RectangleF(x1, rf.Top, x2 * 4, rf.Height)
                        g.DrawString(dateValue.Year.ToString, cell.font, New SolidBrush(cell.forecolor), rf1, sf)
                        x1 = x1 + x2 * 5
                        rf1 = New RectangleF(x1, rf.Top, x2 * 2, rf.Height)
                        g.DrawString(dateValue.Month.ToString, cell.font, New SolidBrush(cell.forecolor), rf1, sf)
                        x1 = x1 + x2 * 3
                        rf1 = New RectangleF(x1, rf.Top, x2 * 2, rf.Height)
                        g.DrawString(dateValue.Day.ToString, cell.font, New SolidBrush(cell.forecolor), rf1, sf)
                    Case 3

                        g.DrawString(ToChineseDate(cell.txt), cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
                    Case 4
                        Dim dateParts As ChineseDate = SplitChineseDate(cell.txt)


                        Dim rf1 As RectangleF
                        Dim x1, x2 As Single

                        x1 = rf.Left
                        ' The same 12-unit split as the field version: year 0 to 4, month 5 to 8,
                        ' day 9 to 12.
                        x2 = rf.Width / 12
                        rf1 = New RectangleF(x1, rf.Top, x2 * 4, rf.Height)
                        g.DrawString(dateParts.Year, cell.font, New SolidBrush(cell.forecolor), rf1, sf)
                        x1 = x1 + x2 * 5
                        rf1 = New RectangleF(x1, rf.Top, x2 * 3, rf.Height)
                        g.DrawString(dateParts.Month, cell.font, New SolidBrush(cell.forecolor), rf1, sf)
                        x1 = x1 + x2 * 4
                        rf1 = New RectangleF(x1, rf.Top, x2 * 3, rf.Height)
                        g.DrawString(dateParts.Day, cell.font, New SolidBrush(cell.forecolor), rf1, sf)
                    Case 5

                        Dim dateValue As Date
                        Dim rf1 As RectangleF
                        Dim x1, x2 As Single
                        Try
                            dateValue = FormatDateDashed(cell.txt).Replace("－", "-")

                        Catch ex As Exception
                            Return
                        End Try

                        x1 = rf.Left
                        ' The same 9-unit split as the field version, with the year cut to its
                        ' last two digits.
                        x2 = rf.Width / 9
                        rf1 = New RectangleF(x1, rf.Top, x2 * 2, rf.Height)
                        g.DrawString(Mid(dateValue.Year.ToString, 3, 2), cell.font, New SolidBrush(cell.forecolor), rf1, sf)
                        x1 = x1 + x2 * 3
                        rf1 = New RectangleF(x1, rf.Top, x2 * 2, rf.Height)
                        g.DrawString(dateValue.Month.ToString, cell.font, New SolidBrush(cell.forecolor), rf1, sf)
                        x1 = x1 + x2 * 3
                        rf1 = New RectangleF(x1, rf.Top, x2 * 2, rf.Height)
                        g.DrawString(dateValue.Day.ToString, cell.font, New SolidBrush(cell.forecolor), rf1, sf)

                End Select
            Case 4
                Select Case cell.ContentVariant
                    Case 0
                        g.DrawString(ToYesNo(cell.txt), cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
                    Case 1
                End Select
        End Select

    End Sub
    ''' <summary>
    ''' Closes without printing; BillPrinted keeps whatever value it had.
    ''' </summary>
    Private Sub ExitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Margin calibration. After confirmation it prints the test sheet with offsets computed as for
    ''' a real print, then shows Form18 modally. Only when Form18's Text reads "ok" are its two
    ''' margin inputs copied into the boxes. Nothing is saved here; the next real print saves the
    ''' new margins.
    ''' </summary>
    Private Sub MarginTestButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarginTestButton.Click
        Dim answer As MsgBoxResult
        If PrinterIsInstalled() = False Then
            MsgBox("打印边距测试时错误：请选择正确的打印机。", MsgBoxStyle.Information, "小菜鸟票据")
            Return
        End If

        answer = MsgBox("如果要打印边距测试请放入一张A4纸，按确定打印，然后按打印的文字说明输入左边距和上边距。", _
                        MsgBoxStyle.OkCancel + MsgBoxStyle.Information, _
                       "打印边距测试")

        If answer = MsgBoxResult.Ok Then
            marginTest = True
            BillPrinted = True
            previewing = False
            SetPaperSize()
            SetOffsets()
            ' The test sheet is a single page, so copies is set to 1.
            copies = 1
            PrintDocument.Print()
            Dim f As New Form18
            f.ShowDialog()
            If f.Text = "ok" Then
                LeftMarginBox.Value = f.LeftMarginInput.Value
                TopMarginBox.Value = f.TopMarginInput.Value
            End If

        Else

        End If

    End Sub
    Private Sub SetA4PaperSize()
        PrintDocument.PrinterSettings.PrinterName = PrinterCombo.Text
        ' A4 in hundredths of an inch, 827 by 1169, on the printer named in the combo.
        Dim a4Paper As New PaperSize("p ", 827, 1169)
        PrintDocument.DefaultPageSettings.PaperSize = a4Paper
    End Sub
    Private Sub PrintMarginTest(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        g.PageUnit = GraphicsUnit.Millimeter
        Dim rf As RectangleF
        Dim x1, y1, x2, y2 As Single
        Dim x, y As Single
        x1 = (PrintDocument.DefaultPageSettings.HardMarginX / 100) * 25.4
        y1 = (PrintDocument.DefaultPageSettings.HardMarginY / 100) * 25.4
        x2 = (template.PageWidth * 10 - x1) - 25
        y2 = (template.PageHeight * 10 - y1) - 25

        g.DrawLine(New Pen(Color.Black, 0.01), 20 + x1, 20 + y1, x2 + x1, 20 + y1)
        g.DrawLine(New Pen(Color.Black, 0.01), 20 + x1, 20 + y1, 20 + x1, y2 + y1)
        ' Each instruction line is 5 mm below the last. Rectangle takes Integer coordinates, so y
        ' is converted when each box is built.
        y = 20 + 8
        g.DrawString("距离Y=纸张上边缘到打印横线的距离", New Font("宋体", 16), New SolidBrush(Color.Black), _
                   New Rectangle(20 + 8, y, 200, 10))
        y = y + 5

        g.DrawString("距离X=纸张左边缘到打印竖线的距离", New Font("宋体", 16), New SolidBrush(Color.Black), _
                   New Rectangle(20 + 8, y, 200, 10))
        y = y + 5
        g.DrawString(" 距离X与距离Y请在边距测试纸上用直尺量出实际距离", New Font("宋体", 16), New SolidBrush(Color.Black), _
                  New Rectangle(20 + 8, y, 200, 10))
        y = y + 5
        g.DrawString("左边距＝X-20", New Font("宋体", 16), New SolidBrush(Color.Black), _
                 New Rectangle(20 + 8, y, 200, 10))
        y = y + 5
        g.DrawString("上边距=Y-20", New Font("宋体", 16), New SolidBrush(Color.Black), _
                 New Rectangle(20 + 8, y, 200, 10))
        y = y + 5
        g.DrawString("边距测试纸    边距测试纸    边距测试纸    ", New Font("宋体", 16), New SolidBrush(Color.Black), _
                  New Rectangle(20 + 8, y, 200, 10))
        ' The test sheet is always a single page.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Reads the saved printer from HKCU\bjnmpr, creating the key when it is missing. Any
    ''' exception, such as a value that CSng cannot convert, gives an empty name and zero margins.
    ''' </summary>
    Private Function ReadSavedPrinter() As SavedPrinter
        ReadSavedPrinter = Nothing
        Dim pr As SavedPrinter
        Try
            Dim reg As RegistryKey = My.Computer.Registry.CurrentUser


            Dim regKey As RegistryKey = reg.OpenSubKey("bjnmpr", True)
            If regKey Is Nothing Then
                regKey = reg.CreateSubKey("bjnmpr")

            End If

            pr.PrinterName = CStr(regKey.GetValue("pnm"))
            pr.left = CSng(regKey.GetValue("left"))
            pr.top = CSng(regKey.GetValue("top"))
            regKey.Close()


        Catch ex As Exception
            pr.PrinterName = ""
            pr.left = 0
            pr.top = 0

        End Try
        Return pr
    End Function
    ''' <summary>
    ''' Writes the name and margins under HKCU\bjnmpr, creating the key when it is missing. Returns
    ''' False on any exception and True otherwise.
    ''' </summary>
    Private Function SavePrinter(ByVal printerName As String, ByVal left As Single, ByVal top As Single) As Boolean
        Try
            Dim reg As RegistryKey = My.Computer.Registry.CurrentUser


            Dim regKey As RegistryKey = reg.OpenSubKey("bjnmpr", True)
            If regKey Is Nothing Then
                regKey = reg.CreateSubKey("bjnmpr")

            End If

            regKey.SetValue("pnm", printerName)
            ' A Single is stored as text, and ReadSavedPrinter reads it back with CSng.
            regKey.SetValue("left", left)
            regKey.SetValue("top", top)
            regKey.Close()


        Catch ex As Exception

            Return False

        End Try
        Return True

    End Function
End Class
