Imports System.Text
Imports Microsoft.Win32
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing

Public Class PrintForm
    ''' <summary>
    ''' Offsets in millimetres that rx, ry and rff subtract from template positions when printing.
    ''' </summary>
    Private Structure PageOffset
        Dim OffsetX As Single
        Dim OffsetY As Single
    End Structure
    Dim axy As PageOffset
    Dim p1 As prmenu.BillTemplate

    Dim prtf As Boolean
    Dim fssa As Short
    Dim xx, yy As Single
    Dim xml As String
    Dim ym As Short
    Dim cjtf As Boolean

    ''' <summary>
    ''' This is what is persisted in the registry: the printer name and the left and top adjustments
    ''' in millimetres.
    ''' </summary>
    Public Structure SavedPrinter
        Dim PrinterName As String
        Dim left As Single
        Dim top As Single

    End Structure

    Public BillPrinted As Boolean
    Public BillName As String

    Private Sub ppr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' If no template matches BillName, p1 stays Nothing. BillName has to be set before the
        ' form loads.
        For Each pr As prmenu.BillTemplate In prmenu.Templates
            If pr.TemplateName = BillName Then
                p1 = pr
                Exit For
            End If
        Next

        setpr()

    End Sub
    Dim prset As SavedPrinter
    Private Sub setpr()
        Dim i, i1 As Short
        Dim xx As Boolean
        PrinterCombo.Items.Clear()
        prset = rebjpr()

        For i = 0 To Printing.PrinterSettings.InstalledPrinters.Count - 1

            PrinterCombo.Items.Add(Printing.PrinterSettings.InstalledPrinters(i))
            If prset.PrinterName = Printing.PrinterSettings.InstalledPrinters(i) Then xx = True
        Next
        ' If the saved printer is no longer installed, the default printer is shown and the
        ' offsets keep their current values.
        If xx = False Then
            PrinterCombo.Text = PrintDocument.PrinterSettings.PrinterName
        Else
            PrinterCombo.Text = prset.PrinterName
            axy.OffsetX = prset.left
            axy.OffsetY = prset.top
        End If
        ' Assigning a value outside -30..30 to these boxes throws. Saved offsets only stay in
        ' range because they were taken from these same boxes.
        LeftMarginBox.Value = axy.OffsetX
        TopMarginBox.Value = axy.OffsetY

    End Sub
    Private Sub Lan1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintButton.Click
        ' The combo text can be typed, so it is checked against the installed printers before use.
        If tfprnm() = False Then
            MsgBox("打印票据时错误：请选择正确的打印机。", MsgBoxStyle.Information, "小菜鸟票据")
            Return
        End If
        cjtf = False
        BillPrinted = True
        prtf = False


        ' setpag must run before setxy. It sets PrinterName, and the hard margins that setxy reads
        ' come from that printer.
        setpag()
        setxy()
        fssa = CopiesBox.Value
        PrintDocument.PrinterSettings.Copies = fssa
        PrintDocument.Print()
        ' This is only reached if Print returns without throwing. The printer and offsets are then
        ' saved and the form closes, even if saving fails.
        sabjpr(PrinterCombo.Text, LeftMarginBox.Value, TopMarginBox.Value)
        Me.Close()


    End Sub
    Private Function tfprnm() As Boolean
        Dim i As Integer
        For i = 0 To PrinterSettings.InstalledPrinters.Count - 1
            If PrinterCombo.Text = PrinterSettings.InstalledPrinters(i) Then Return True
        Next
        Return False
    End Function
    Private Sub setxy()
        ' HardMarginX is in hundredths of an inch, and /100*25.4 turns it into millimetres. For
        ' example, a hard margin of 25 gives 6.35 mm, so a left setting of 2.0 stores -4.35. rx
        ' then shifts every x by +4.35.
        axy.OffsetX = LeftMarginBox.Value - ((PrintDocument.DefaultPageSettings.HardMarginX / 100) * 25.4)
        axy.OffsetY = TopMarginBox.Value - ((PrintDocument.DefaultPageSettings.HardMarginY / 100) * 25.4)
    End Sub
    Private Sub Lan2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviewButton.Click

        If tfprnm() = False Then
            MsgBox("打印预览时错误：请选择正确的打印机。", MsgBoxStyle.Information, "小菜鸟票据")
            Return
        End If
        cjtf = False
        prtf = True
        setpag()
        ' Preview zeroes the offsets. rff then places the grid at its template position, and rx
        ' and ry ignore them anyway while prtf is True.
        axy.OffsetX = 0
        axy.OffsetY = 0
        fssa = CopiesBox.Value
        PreviewDialog.Document = PrintDocument
        PreviewDialog.ShowDialog()

    End Sub
    Private Sub setpag()
        PrintDocument.PrinterSettings.PrinterName = PrinterCombo.Text
        ' PaperSize takes hundredths of an inch, while PageWidth and PageHeight are in centimetres
        ' (elsewhere they are multiplied by 10 for millimetres). Each side gets 3 cm extra: a 21
        ' cm width becomes 24 / 2.54 * 100 ≈ 945.
        Dim papersize1 As New PaperSize("p ", (((p1.PageWidth + 3) / 2.54) * 100), (((p1.PageHeight + 3) / 2.54) * 100))
        PrintDocument.DefaultPageSettings.PaperSize = papersize1
        ' ym is the page counter that op advances. It has to be reset before every Print or
        ' preview, or row numbering would carry on from the last run.
        ym = 1
    End Sub
    Private Sub Pm_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument.PrintPage
        op(e)
    End Sub

    Private Sub op(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' cjtf routes the page to the margin test sheet instead of the bill.
        If cjtf = True Then prcj(e) : Return
        Dim g As Graphics = e.Graphics
        ' Every template position, size and pen width below is in millimetres, so 0.1 is a 0.1 mm
        ' line.
        g.PageUnit = GraphicsUnit.Millimeter
        Dim rf As RectangleF
        Dim rfA(0) As RectangleF
        Dim ha As Single
        Dim wa As Single
        Dim i As Short
        ' The background image and its frame are drawn only in preview (prtf True), so the image
        ' of the pre-printed form never reaches the paper.
        If p1.HasBackground = True And prtf = True Then
            rf = New RectangleF(xx, yy, p1.PageWidth * 10, p1.PageHeight * 10)
            rfA(0) = rf
            g.DrawRectangles(New Pen(Color.Black, 1), rfA)
            g.DrawImage(p1.BackgroundImage, rf)
        End If

        If p1.PrintHeader Then
            g.DrawString("此票据由小菜鸟票据软件 www.receipt-software.example", New Font("宋体", 12), New SolidBrush(Color.Black), _
                        New Rectangle(0, 0, 200, 20))


        End If
        If p1.LogoImage IsNot Nothing Then
            rf = New RectangleF(p1.LogoLeft, p1.LogoTop, p1.LogoWidth, p1.LogoHeight)
            rfA(0) = rf
            rf = New RectangleF(rx(rf.Left), ry(rf.Top), rf.Width, rf.Height)
            g.DrawImage(p1.LogoImage, rf)
        End If
        Dim sf, sf1 As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf1.Alignment = StringAlignment.Near
        sf1.LineAlignment = StringAlignment.Center

        prtxt(g)
        Dim field As prmenu.FieldDefinition
        If p1.Fields IsNot Nothing Then
        For Each field In p1.Fields
            ' ym * rhs is the last row index of the current page. On page 2 with 5 rows per page
            ' it is 10.
            field.txt = ReceiptData.ResolveSummaryText(field.ColumnLink, field.RowLink, ym * rhs, rhs, field.KeyName)

            rf = New RectangleF(rx(field.left), ry(field.top), field.width, field.height)


            rfA(0) = rf
            ' BorderWidth 1 draws a 0.1 mm box, 2 a 0.2 mm box and 3 only an underline. Any other value
            ' draws no border.
            Select Case field.BorderWidth
                Case 1
                    g.DrawRectangles(New Pen(Color.Black, 0.1), rfA)
                Case 2
                    g.DrawRectangles(New Pen(Color.Black, 0.2), rfA)
                Case 3
                    Dim p As New Pen(Color.Black, 0.1)
                    g.DrawLine(p, rf.Left, rf.Top + rf.Height, rf.Width + rf.Left, rf.Top + rf.Height)
            End Select
            ' ContentKind picks the kind as it does in dgtxt: 0 text, 1 digits, 2
            ' amount, 3 date, 4 yes/no.
            Select Case field.ContentKind
                Case 0
                    g.DrawString(field.txt, field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                Case 1
                    ' Val gives 0 for blank, zero and non-numeric text, so those amounts print
                    ' nothing.
                    If Val(field.txt) = 0 Then Continue For
                    g.DrawString(FormatRoundedDigits(field.txt, field.Digits), field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                Case 2
                    If Val(field.txt) = 0 Then Continue For
                    Select Case field.ContentVariant
                        Case 0
                            g.DrawString(FormatAmount(field.txt), field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                        Case 1
                            g.DrawString(FormatYenAmount(field.txt), field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                        Case 2
                            g.DrawString(ToChineseCapitalAmount(field.txt), field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                        Case 3
                            ha = rf.Left
                            ' The box is split into Digits + 6 equal cells with one character
                            ' each. With Digits 2 and width 40.1 that makes 8 cells of 5 mm.
                            ' Mid returns "" past the end of a shorter string, so the leftover
                            ' cells stay blank.
                            wa = (rf.Width - 0.1) / (field.Digits + 6)
                            Dim digits As String = PadAmountWithYen(field.txt, field.Digits)
                            For i = 1 To field.Digits + 6
                                rf = New RectangleF(ha, rf.Top, wa, rf.Height)
                                g.DrawString(Mid(digits, i, 1), Me.Font, New SolidBrush(Me.ForeColor), rf, sf)
                                ha += wa
                            Next
                        Case 4
                            ha = rf.Left
                            wa = (rf.Width) / (field.Digits + 6)
                            Dim digits As String = ToChineseDigitsPadded(field.txt, field.Digits)
                            For i = 1 To field.Digits + 6
                                rf = New RectangleF(ha, rf.Top, wa, rf.Height)
                                g.DrawString(Mid(digits, i, 1), field.font, New SolidBrush(field.ForeColor), rf, sf1)
                                ha += wa
                            Next
                    End Select
                Case 3
                    If Not field.txt = "" Then
                        Select Case field.ContentVariant
                            Case 0
                                g.DrawString(FormatDateChinese(field.txt), field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                            Case 1

                                g.DrawString(FormatDateDashed(field.txt), field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                            Case 2
                                Dim datt As Date
                                Dim rf1 As RectangleF
                                Dim x1, x2 As Single
                                ' If the date cannot be converted, only this field is skipped.
                                Try
                                    datt = FormatDateDashed(field.txt).Replace("－", "-")

                                Catch ex As Exception
                                    Continue For
                                End Try

                                x1 = 0
                                ' The width is cut into 11 units: year 4, gap 1, month 2, gap 1,
                                ' day 2. At 55 mm the year spans 0–20, the month 25–35 and the day
                                ' 40–50.
                                x2 = rf.Width / 11
                                rf1 = New RectangleF(x1 + rf.Left, rf.Top, x2 * 4, rf.Height)
                                g.DrawString(datt.Year.ToString, field.font, New SolidBrush(field.ForeColor), rf1, sf1)
                                x1 = x1 + x2 * 5
                                rf1 = New RectangleF(x1 + rf.Left, rf.Top, x2 * 2, rf.Height)
                                g.DrawString(datt.Month.ToString, field.font, New SolidBrush(field.ForeColor), rf1, sf1)
                                x1 = x1 + x2 * 3
                                rf1 = New RectangleF(x1 + rf.Left, rf.Top, x2 * 2, rf.Height)
                                g.DrawString(datt.Day.ToString, field.font, New SolidBrush(field.ForeColor), rf1, sf1)
                            Case 3
                                g.DrawString(ToChineseDate(field.txt), field.font, New SolidBrush(Me.ForeColor), rf, field.TextFormat)
                            Case 4
                                Dim cb As ChineseDate = SplitChineseDate(field.txt)
                                Dim rf1 As RectangleF
                                Dim x1, x2 As Single

                                x1 = rf.Left
                                ' The width is cut into 12 units: year 4, gap 1, month 3, gap 1,
                                ' day 3.
                                x2 = rf.Width / 12
                                rf1 = New RectangleF(x1, rf.Top, x2 * 4, rf.Height)
                                g.DrawString(cb.Year, Me.Font, New SolidBrush(Me.ForeColor), rf1, sf1)
                                x1 = x1 + x2 * 5
                                rf1 = New RectangleF(x1, rf.Top, x2 * 3, rf.Height)
                                g.DrawString(cb.Month, Me.Font, New SolidBrush(Me.ForeColor), rf1, sf1)
                                x1 = x1 + x2 * 4
                                rf1 = New RectangleF(x1, rf.Top, x2 * 3, rf.Height)
                                g.DrawString(cb.Day, Me.Font, New SolidBrush(Me.ForeColor), rf1, sf1)
                            Case 5
                                Dim datt As Date
                                Dim rf1 As RectangleF
                                Dim x1, x2 As Single
                                Try
                                    datt = FormatDateDashed(field.txt).Replace("－", "-")

                                Catch ex As Exception
                                    Continue For
                                End Try

                                x1 = 0
                                ' The width is cut into 9 units: year 2, gap 1, month 2, gap 1,
                                ' day 2. Mid(…, 3, 2) keeps the last two digits of a four-digit
                                ' year.
                                x2 = rf.Width / 9
                                rf1 = New RectangleF(x1 + rf.Left, rf.Top, x2 * 2, rf.Height)
                                g.DrawString(Mid(datt.Year.ToString, 3, 2), field.font, New SolidBrush(field.ForeColor), rf1, sf)
                                x1 = x1 + x2 * 3
                                rf1 = New RectangleF(x1 + rf.Left, rf.Top, x2 * 2, rf.Height)
                                g.DrawString(datt.Month.ToString, field.font, New SolidBrush(field.ForeColor), rf1, sf)
                                x1 = x1 + x2 * 3
                                rf1 = New RectangleF(x1 + rf.Left, rf.Top, x2 * 2, rf.Height)
                                g.DrawString(datt.Day.ToString, field.font, New SolidBrush(field.ForeColor), rf1, sf)
                        End Select

                    End If
                Case 4
                    Select Case field.ContentVariant
                        Case 0
                            g.DrawString(ToYesNo(field.txt), field.font, New SolidBrush(field.ForeColor), rf, field.TextFormat)
                        Case 1
                            Dim w, h, w1, h1, w2, h2, w3, h3, w4, h4 As Single
                            ' The mark is drawn in a centred square whose side h is the shorter
                            ' side of the box. w and w2 are its horizontal and vertical insets; a
                            ' 30×10 box gives w = 10, h = 10.
                            w = (rf.Width - rf.Height) / 2
                            w2 = 0
                            h = rf.Height

                            If rf.Width < rf.Height Then
                                w = 0
                                h = rf.Width
                                w2 = (rf.Height - rf.Width) / 2
                            End If
                            Dim p As New Pen(field.ForeColor, 2)
                            ' "是" draws a tick; any other value draws a cross.
                            If ToYesNo(field.txt) = "是" Then

                                w1 = w + h / 8
                                h1 = w2 + h / 2
                                w3 = w + h / 2 - h / 8
                                h3 = w2 + h - h / 4
                                g.DrawLine(p, w1 + rf.Left, h1 + rf.Top, w3 + rf.Left, h3 + rf.Top)
                                w1 = w + h - h / 8
                                h1 = w2 + h / 4
                                g.DrawLine(p, w1 + rf.Left, h1 + rf.Top, w3 + rf.Left, h3 + rf.Top)
                            Else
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
        ' More pages are requested while the rows already placed are fewer than the selected rows.
        ' With 5 rows per page and 12 selected, pages 1 and 2 continue; after page 3, 3*5 = 15 ≥
        ' 12 stops.
        ym = ym + 1
        If (ym - 1) * rhs < ReceiptData.GetSelectionRowCount() Then

            e.HasMorePages = True
        Else
            e.HasMorePages = False

        End If


    End Sub

    Private Function rx(ByVal x As Single) As Single
        ' In preview, positions are used as designed; when printing, the stored offset is
        ' subtracted.
        If prtf = True Then Return x
        Return x - axy.OffsetX
    End Function
    Private Function ry(ByVal y As Single) As Single
        If prtf = True Then Return y
        Return y - axy.OffsetY
    End Function

    Private Function rhs() As Short
        ' Without a table each page takes one row.
        If p1.Table.IsVisible = False Then Return 1

        ' Rows per page is the grid rows minus the title and sub rows. 8 rows with a title and sub
        ' row 1 give 6.
        rhs = p1.Table.RowCount
        If p1.Table.HasTitleRow = True Then rhs -= 1
        If p1.Table.HasSubRow2 = True Then rhs -= 1
        If p1.Table.HasSubRow1 = True Then rhs -= 1
    End Function
    ''' <summary>
    ''' This is the height of one data row. Example: grid height 60, title 10 and sub row 1 of 8
    ''' leave 42; with 6 rows that is 7 mm.
    ''' </summary>
    Private Function rhh() As Single
        rhh = p1.Table.height
        If p1.Table.HasTitleRow = True Then rhh -= p1.Table.TitleRowHeight
        If p1.Table.HasSubRow1 = True Then rhh -= p1.Table.SubRow1Height
        If p1.Table.HasSubRow2 = True Then rhh -= p1.Table.SubRow2Height
        rhh = rhh / rhs()

    End Function
    ''' <summary>
    ''' This converts a grid-relative rectangle to page coordinates: it adds the grid origin and
    ''' subtracts the stored offset.
    ''' </summary>
    Private Function rff(ByVal rf As RectangleF) As RectangleF
        Dim rf1 As RectangleF
        rf1 = New RectangleF(rf.Left + p1.Table.Left - axy.OffsetX, rf.Top + p1.Table.Top - axy.OffsetY, rf.Width, rf.Height)
        Return rf1

    End Function
    Private Function rff1(ByVal rf As Rectangle) As Rectangle
        Dim rf1 As Rectangle
        rf1 = New Rectangle(rf.Left + p1.Table.Left - axy.OffsetX, rf.Top + p1.Table.Top - axy.OffsetY, rf.Width, rf.Height)
        Return rf1

    End Function
    Private Function rff2(ByVal rf As RectangleF) As RectangleF
        Dim rf1 As RectangleF
        ' rff2 is used for lines, not boxes: callers pass x1, y1, x2, y2 in Left, Top, Width,
        ' Height and draw from (Left, Top) to (Width, Height). Both end points therefore get the
        ' grid origin and the offset.
        rf1 = New RectangleF(rf.Left + p1.Table.Left - axy.OffsetX, rf.Top + p1.Table.Top - axy.OffsetY, rf.Width + p1.Table.Left - axy.OffsetX, rf.Height + p1.Table.Top - axy.OffsetY)
        Return rf1

    End Function

    Private Sub prtxt(ByVal g As Graphics)
        If p1.Table.IsVisible = False Then Exit Sub

        gbx(g)
        Dim zh As Short
        Dim rf As RectangleF
        Dim left, top As Single
        Dim width, height As Single
        Dim i2, i As Short

        height = p1.Table.TitleRowHeight
        If p1.Table.HasTitleRow = True Then
            For i = 0 To p1.TitleCells.Length - 1
                rf = New RectangleF(left, top, p1.TitleCells(i).Width, height)
                rf = rff(rf)
                ' zh is still 0 here, so title cells resolve with row 0.
                dgtxt(g, rf, p1.TitleCells(i), zh)
                left += p1.TitleCells(i).Width
            Next
        End If



        i2 = rhs()
        height = rhh()
        top = 0
        If p1.Table.HasTitleRow = True Then top = p1.Table.TitleRowHeight

        For zh = 1 To i2
            left = 0

            For i = 0 To p1.TitleCells.Length - 1
                rf = New RectangleF(left, top, p1.TitleCells(i).Width, height)
                rf = rff(rf)
                ' Column widths come from TitleCells, so ContentCells needs at least as many
                ' entries as TitleCells.
                dgtxt(g, rf, p1.ContentCells(i), zh)
                left += p1.TitleCells(i).Width
            Next
            top += height
        Next
        If p1.Table.HasSubRow1 = True Then
            left = 0
            ' Sub rows are placed from the bottom of the grid, with sub row 1 above sub row 2 when
            ' both exist.
            top = p1.Table.height - p1.Table.SubRow1Height
            height = p1.Table.SubRow1Height
            If p1.Table.HasSubRow2 = True Then top = top - p1.Table.SubRow2Height
            For i = 0 To p1.SubRow1Cells.Length - 1
                rf = New RectangleF(left, top, p1.SubRow1Cells(i).Width, height)
                rf = rff(rf)
                ' Summary cells pass rhs() as their row, so they resolve against the last row
                ' position of the current page.
                dgtxt(g, rf, p1.SubRow1Cells(i), rhs())
                left += p1.SubRow1Cells(i).Width
            Next
        End If
        If p1.Table.HasSubRow2 = True Then
            left = 0
            top = p1.Table.height - p1.Table.SubRow2Height
            height = p1.Table.SubRow2Height
            For i = 0 To p1.SubRow2Cells.Length - 1
                rf = New RectangleF(left, top, p1.SubRow2Cells(i).Width, height)
                rf = rff(rf)
                dgtxt(g, rf, p1.SubRow2Cells(i), rhs())
                left += p1.SubRow2Cells(i).Width
            Next

        End If

    End Sub
    Private Sub gbx(ByVal g As Graphics)
        Dim rf As RectangleF
        rf = New RectangleF(0, 0, p1.Table.Width, p1.Table.height)
        Dim rfA(0) As RectangleF
        rf = rff(rf)
        rfA(0) = rf

        Dim p As Pen
        Select Case p1.Table.BorderWidth
            Case 1
                p = New Pen(Color.Black, 0.1)

                g.DrawRectangles(p, rfA)
            Case 2
                p = New Pen(Color.Black, 0.2)
                g.DrawRectangles(p, rfA)
        End Select
        gbsb(g)
        gbsa(g)


    End Sub

    Private Sub gbsa(ByVal g As Graphics)
        Dim p As New Pen(Color.Black, 0.1)
        ' Vertical dividers are drawn only for LineStyle 1. gbsb draws the section lines for any
        ' nonzero style, but the data-row lines only for style 1.
        If Not p1.Table.InnerBorderWidth = 1 Then Exit Sub
        Dim ps, pb As PointF
        Dim rf As RectangleF

        Dim i As Short
        Dim z As Single
        Dim lf As Single
        z = p1.Table.height
        If p1.Table.HasSubRow1 = True Then z = z - p1.Table.SubRow1Height
        If p1.Table.HasSubRow2 = True Then z = z - p1.Table.SubRow2Height
        lf = 0
        ' n columns have n − 1 inner dividers. The outer edges come from the box drawn in gbx.
        For i = 0 To p1.Table.ColumnCount - 2
            lf = lf + p1.TitleCells(i).Width

            rf = New RectangleF(lf, 0, lf, z)
            rf = rff2(rf)
            g.DrawLine(p, rf.Left, rf.Top, rf.Width, rf.Height)
        Next
        Dim tp, xp As Single
        tp = z
        If p1.Table.HasSubRow1 = True Then
            lf = 0
            tp = z + p1.Table.SubRow1Height
            For i = 0 To p1.Table.SubRow1Columns - 2
                lf = lf + p1.SubRow1Cells(i).Width
                rf = New RectangleF(lf, z, lf, tp)
                rf = rff2(rf)
                g.DrawLine(p, rf.Left, rf.Top, rf.Width, rf.Height)
            Next
        End If
        If p1.Table.HasSubRow2 = True Then
            lf = 0
            z = tp
            tp = z + p1.Table.SubRow2Height
            For i = 0 To p1.Table.SubRow2Columns - 2
                lf = lf + p1.SubRow2Cells(i).Width
                rf = New RectangleF(lf, z, lf, tp)
                rf = rff2(rf)
                g.DrawLine(p, rf.Left, rf.Top, rf.Width, rf.Height)
            Next
        End If
    End Sub
    Private Sub gbsb(ByVal g As Graphics)
        If p1.Table.InnerBorderWidth = 0 Then Exit Sub
        Dim p As New Pen(Color.Black, 0.1)
        Dim rf As RectangleF
        Dim z As Single
        Dim lzh As Short
        z = 0
        If p1.Table.HasTitleRow = True Then
            z = p1.Table.TitleRowHeight
            rf = New RectangleF(0, z, p1.Table.Width, z)
            rf = rff2(rf)
            g.DrawLine(p, rf.Left, rf.Top, rf.Width, rf.Height)
        End If
        Dim lx As Single
        lx = rhh()
        For i = 1 To rhs() - 1
            z = z + lx
            rf = New RectangleF(0, z, p1.Table.Width, z)
            rf = rff2(rf)
            If p1.Table.InnerBorderWidth = 1 Then g.DrawLine(p, rf.Left, rf.Top, rf.Width, rf.Height)
        Next
        If p1.Table.HasSubRow1 = True Then
            ' After the loop, z is at the top of the last data row. Adding one row height reaches
            ' the top of sub row 1.
            z = z + lx
            rf = New RectangleF(0, z, p1.Table.Width, z)
            rf = rff2(rf)
            g.DrawLine(p, rf.Left, rf.Top, rf.Width, rf.Height)

        End If
        If p1.Table.HasSubRow2 = True Then
            z = z + p1.Table.SubRow1Height
            rf = New RectangleF(0, z, p1.Table.Width, z)
            rf = rff2(rf)
            g.DrawLine(p, rf.Left, rf.Top, rf.Width, rf.Height)

        End If

    End Sub
    Private Sub dgtxt(ByVal g As Graphics, ByVal rf As RectangleF, ByVal dz As GridControl.GridCell, ByVal ki As Short)
        Dim sf, sf1 As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf1.Alignment = StringAlignment.Near
        sf1.LineAlignment = StringAlignment.Center
        ' Unbound cells always print their own name.
        If dz.ColumnLink = "无关联的列" Or dz.ColumnLink Is Nothing Or dz.ColumnLink = "" Then
            If dz.txt <> dz.name Then dz.txt = dz.name
        Else
            ' The row index is the page-relative row plus the rows of earlier pages. With ki 3,
            ' page 2 and 5 rows per page this gives 8.
            dz.txt = ReceiptData.ResolveSummaryText(dz.ColumnLink, dz.RowLink, ki + ((ym - 1) * rhs), rhs, dz.name)

        End If
        Select Case dz.ContentKind
            Case 0
                g.DrawString(dz.txt, dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
            Case 1
                If Val(dz.txt) = 0 Then Exit Select
                g.DrawString(FormatRoundedDigits(dz.txt, dz.Digits), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
            Case 2
                If Val(dz.txt) = 0 Then Exit Select
                Select Case dz.ContentVariant
                    Case 0
                        g.DrawString(FormatAmount(dz.txt), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
                    Case 1
                        g.DrawString(FormatYenAmount(dz.txt), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
                    Case 2

                        g.DrawString(ToChineseCapitalAmount(dz.txt), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
                    Case 3
                        Dim wa, ha As Single
                        Dim rf1 As RectangleF
                        Dim i As Short
                        ha = rf.Left
                        wa = rf.Width / (dz.Digits + 6)
                        Dim digits As String = PadAmountWithYen(dz.txt, dz.Digits)
                        For i = 1 To dz.Digits + 6

                            rf1 = New RectangleF(ha, rf.Top, wa, rf.Height)
                            g.DrawString(Mid(digits, i, 1), dz.font, New SolidBrush(dz.forecolor), rf1, sf)
                            ha += wa
                        Next
                    Case 4
                        Dim wa, ha As Single
                        Dim rf1 As RectangleF
                        Dim i As Short
                        ha = rf.Left
                        wa = rf.Width / (dz.Digits + 6)
                        Dim digits As String = ToChineseDigitsPadded(dz.txt, dz.Digits)
                        For i = 1 To dz.Digits + 6

                            rf1 = New RectangleF(ha, rf.Top, wa, rf.Height)
                            g.DrawString(Mid(digits, i, 1), dz.font, New SolidBrush(dz.forecolor), rf1, sf1)
                            ha += wa
                        Next
                End Select
            Case 3
                If dz.txt = "" Then Exit Select
                Select Case dz.ContentVariant
                    Case 0
                        g.DrawString(FormatDateChinese(dz.txt), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
                    Case 1
                        g.DrawString(FormatDateDashed(dz.txt), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
                    Case 2
                        Dim datt As Date
                        Dim rf1 As RectangleF
                        Dim x1, x2 As Single
                        Try
                            datt = FormatDateDashed(dz.txt).Replace("－", "-")

                        Catch ex As Exception
                            ' Here Return leaves dgtxt only, so only this cell is skipped.
                            Return
                        End Try

                        x1 = rf.Left
                        x2 = rf.Width / 11
                        rf1 = New RectangleF(x1, rf.Top, x2 * 4, rf.Height)
                        g.DrawString(datt.Year.ToString, dz.font, New SolidBrush(dz.forecolor), rf1, sf)
                        x1 = x1 + x2 * 5
                        rf1 = New RectangleF(x1, rf.Top, x2 * 2, rf.Height)
                        g.DrawString(datt.Month.ToString, dz.font, New SolidBrush(dz.forecolor), rf1, sf)
                        x1 = x1 + x2 * 3
                        rf1 = New RectangleF(x1, rf.Top, x2 * 2, rf.Height)
                        g.DrawString(datt.Day.ToString, dz.font, New SolidBrush(dz.forecolor), rf1, sf)
                    Case 3

                        g.DrawString(ToChineseDate(dz.txt), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
                    Case 4
                        Dim cb As ChineseDate = SplitChineseDate(dz.txt)


                        Dim rf1 As RectangleF
                        Dim x1, x2 As Single

                        x1 = rf.Left
                        x2 = rf.Width / 12
                        rf1 = New RectangleF(x1, rf.Top, x2 * 4, rf.Height)
                        g.DrawString(cb.Year, dz.font, New SolidBrush(dz.forecolor), rf1, sf)
                        x1 = x1 + x2 * 5
                        rf1 = New RectangleF(x1, rf.Top, x2 * 3, rf.Height)
                        g.DrawString(cb.Month, dz.font, New SolidBrush(dz.forecolor), rf1, sf)
                        x1 = x1 + x2 * 4
                        rf1 = New RectangleF(x1, rf.Top, x2 * 3, rf.Height)
                        g.DrawString(cb.Day, dz.font, New SolidBrush(dz.forecolor), rf1, sf)
                    Case 5

                        Dim datt As Date
                        Dim rf1 As RectangleF
                        Dim x1, x2 As Single
                        Try
                            datt = FormatDateDashed(dz.txt).Replace("－", "-")

                        Catch ex As Exception
                            Return
                        End Try

                        x1 = rf.Left
                        x2 = rf.Width / 9
                        rf1 = New RectangleF(x1, rf.Top, x2 * 2, rf.Height)
                        g.DrawString(Mid(datt.Year.ToString, 3, 2), dz.font, New SolidBrush(dz.forecolor), rf1, sf)
                        x1 = x1 + x2 * 3
                        rf1 = New RectangleF(x1, rf.Top, x2 * 2, rf.Height)
                        g.DrawString(datt.Month.ToString, dz.font, New SolidBrush(dz.forecolor), rf1, sf)
                        x1 = x1 + x2 * 3
                        rf1 = New RectangleF(x1, rf.Top, x2 * 2, rf.Height)
                        g.DrawString(datt.Day.ToString, dz.font, New SolidBrush(dz.forecolor), rf1, sf)

                End Select
            Case 4
                Select Case dz.ContentVariant
                    Case 0
                        g.DrawString(ToYesNo(dz.txt), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
                    Case 1
                End Select
        End Select

    End Sub
    Private Sub Lan3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Me.Close()
    End Sub

    Private Sub Lan4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarginTestButton.Click
        Dim msgo As MsgBoxResult
        If tfprnm() = False Then
            MsgBox("打印边距测试时错误：请选择正确的打印机。", MsgBoxStyle.Information, "小菜鸟票据")
            Return
        End If

        msgo = MsgBox("如果要打印边距测试请放入一张A4纸，按确定打印，然后按打印的文字说明输入左边距和上边距。", _
                        MsgBoxStyle.OkCancel + MsgBoxStyle.Information, _
                       "打印边距测试")

        If msgo = MsgBoxResult.Ok Then
            cjtf = True
            BillPrinted = True
            prtf = False
            setpag()
            setxy()
            ' The test sheet is a single page, so fssa is set to 1.
            fssa = 1
            PrintDocument.Print()
            Dim f As New Form18
            f.ShowDialog()
            ' Form18's Text being "ok" is taken as confirmation. Otherwise the margin boxes keep
            ' their values.
            If f.Text = "ok" Then
                LeftMarginBox.Value = f.LeftMarginInput.Value
                TopMarginBox.Value = f.TopMarginInput.Value
            End If

        Else

        End If

    End Sub
    Private Sub setpag1()
        PrintDocument.PrinterSettings.PrinterName = PrinterCombo.Text
        Dim papersize1 As New PaperSize("p ", 827, 1169)
        PrintDocument.DefaultPageSettings.PaperSize = papersize1
    End Sub
    Private Sub prcj(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        g.PageUnit = GraphicsUnit.Millimeter
        Dim rf As RectangleF
        Dim x1, y1, x2, y2 As Single
        Dim x, y As Single
        x1 = (PrintDocument.DefaultPageSettings.HardMarginX / 100) * 25.4
        y1 = (PrintDocument.DefaultPageSettings.HardMarginY / 100) * 25.4
        ' The test lines start 20 mm past the hard margin and stop 25 mm short of the template
        ' width. A 21 cm width with a 6.35 mm hard margin ends at x = 185.
        x2 = (p1.PageWidth * 10 - x1) - 25
        y2 = (p1.PageHeight * 10 - y1) - 25

        g.DrawLine(New Pen(Color.Black, 0.01), 20 + x1, 20 + y1, x2 + x1, 20 + y1)
        g.DrawLine(New Pen(Color.Black, 0.01), 20 + x1, 20 + y1, 20 + x1, y2 + y1)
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
        ' The test sheet is always exactly one page.
        e.HasMorePages = False
    End Sub
    Private Function rebjpr() As SavedPrinter
        rebjpr = Nothing
        Dim pr As SavedPrinter
        Try
            Dim reg As RegistryKey = My.Computer.Registry.CurrentUser


            ' The key is opened writable and created on first read, so later saves find it.
            Dim regKey As RegistryKey = reg.OpenSubKey("bjnmpr", True)
            If regKey Is Nothing Then
                regKey = reg.CreateSubKey("bjnmpr")

            End If

            Dim db As New StringBuilder
            ' A missing value reads as Nothing: CStr gives "" and CSng gives 0. Any registry error
            ' returns the same defaults.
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
    Private Function sabjpr(ByVal pnpnm As String, ByVal pnleft As Single, ByVal pntop As Single) As Boolean
        Try
            Dim reg As RegistryKey = My.Computer.Registry.CurrentUser


            Dim regKey As RegistryKey = reg.OpenSubKey("bjnmpr", True)
            If regKey Is Nothing Then
                regKey = reg.CreateSubKey("bjnmpr")

            End If

            regKey.SetValue("pnm", pnpnm)
            ' A Single is stored as text, and rebjpr reads it back with CSng.
            regKey.SetValue("left", pnleft)
            regKey.SetValue("top", pntop)
            regKey.Close()


        Catch ex As Exception

            Return False

        End Try
        Return True

    End Function
End Class
