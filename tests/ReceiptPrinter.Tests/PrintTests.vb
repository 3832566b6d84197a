Imports System.Drawing.Printing

''' <summary>
''' Printing a saved template from the selected rows through PrintForm.
''' </summary>
Public Class PrintTests
    Inherits AddInTest

    ''' <summary>
    ''' A template with a page number field and a table whose first column lists column A,
    ''' saved through the designer; the table prints 4 rows a page.
    ''' </summary>
    Private Shared Sub SaveTemplate()
        Dim d As New TemplateDesignerForm
        d.Show()
        d.ToolStripButton7.PerformClick()
        Dim page = d.Canvas.ImagePanel.Controls.OfType(Of ResizableControl)().Single()
        page.ColumnLink = "页码       如打印第1页共几页"
        page.Bounds = New Rectangle(400, 10, 200, 30)
        Dim grid = d.Canvas.ImagePanel.Controls.OfType(Of GridControl)().Single()
        Dim cells = grid.ContentCells
        cells(0).ColumnLink = "A列"
        cells(0).RowLink = "表格行填充 在表格内容中行数递增填充"
        grid.ContentCells = cells
        Application.DoEvents() 'the grid fills in its cells' colours as it paints
        d.ToolStripButton1.PerformClick()
        Answering(AddressOf d.Close)
    End Sub

    ''' <summary>
    ''' The dark pixels of a band of a preview page, from top to bottom (mm), across the page.
    ''' </summary>
    Private Shared Function Band(ByVal page As Image, ByVal top As Single, ByVal bottom As Single) As String
        Dim b = DirectCast(page, Bitmap)
        Dim perMm = 100 / 25.4 'preview pages are drawn at 100 dots an inch
        Dim s As New System.Text.StringBuilder
        For y As Integer = CInt(top * perMm) To CInt(bottom * perMm)
            For x As Integer = 0 To b.Width - 1
                s.Append(If(b.GetPixel(x, y).GetBrightness() < 0.5, "#", "."))
            Next
        Next
        Return s.ToString
    End Function

    <Fact>
    Sub EachPageShowsItsOwnRowsAndPageNumber()
        SelectRows()
        SaveTemplate()
        Dim t = PrintMenu.Templates(0)
        Dim pageField = t.Fields(0)
        Dim pages As New PreviewPrintController
        Dim p As New PrintForm With {.BillName = "票据1"}
        p.Show()
        p.LeftMarginBox.Value = 0 'not the margins an earlier print saved
        p.TopMarginBox.Value = 0
        p.PrintDocument.PrintController = pages
        Click(p.PrintButton)
        Dim shots = pages.GetPreviewPageInfo()
        Assert.Equal(2, shots.Length)
        Dim numbers = shots.Select(Function(s) Band(s.Image, pageField.top, pageField.top + pageField.height)).ToList()
        'the first table row, under the title row (4 rows a page); its text is centred in it
        Dim rowTop = t.Table.Top + t.Table.TitleRowHeight
        Dim firstRows = shots.Select(Function(s) Band(s.Image, rowTop, rowTop + (t.Table.height - t.Table.TitleRowHeight) / 4)).ToList()
        Assert.Contains("#", numbers(0))
        Assert.NotEqual(numbers(0), numbers(1))
        Assert.Contains("#", firstRows(1))
        Assert.NotEqual(firstRows(0), firstRows(1))
        Assert.True(p.BillPrinted)
        Assert.True(p.IsDisposed)
    End Sub

    ''' <summary>
    ''' Prints a saved template to a preview with the copies given; returns the pages, and the
    ''' copies the printer was asked for in asked.
    ''' </summary>
    Private Shared Function Print(ByVal name As String, ByVal copies As Integer, ByRef asked As Integer) As PreviewPageInfo()
        Dim pages As New PreviewPrintController
        Dim p As New PrintForm With {.BillName = name}
        p.Show()
        p.CopiesBox.Value = copies
        p.PrintDocument.PrintController = pages
        Click(p.PrintButton)
        asked = p.PrintDocument.PrinterSettings.Copies
        Return pages.GetPreviewPageInfo()
    End Function

    <Fact>
    Sub PagesFollowTheRowsWithoutFieldsOrWithoutATableAndDatesPrintSplit()
        SelectRows()
        Dim d As New TemplateDesignerForm
        d.Show()
        Application.DoEvents()
        d.ToolStripButton1.PerformClick()
        Answering(AddressOf d.Close)
        Dim asked As Integer
        Assert.Equal({2, 1}, {Print("票据1", 1, asked).Length, asked})

        d = New TemplateDesignerForm
        d.Show()
        d.ToolStripButton7.PerformClick()
        Dim split = d.Canvas.ImagePanel.Controls.OfType(Of ResizableControl)().Single()
        split.KeyName = "2024-01-05"
        split.ContentKind = 3
        split.ContentVariant = 2
        d.Canvas.ImagePanel.Controls.OfType(Of GridControl)().Single().Visible = False
        d.ToolStripButton1.PerformClick()
        Answering(AddressOf d.Close)
        Dim pages = Print("票据2", 2, asked)
        Assert.Equal({7, 2}, {pages.Length, asked})
        Dim printed = PrintMenu.Templates.Single(Function(t) t.TemplateName = "票据2").Fields.Single(Function(x) x.KeyName = "2024-01-05")
        Assert.Contains("#", Band(pages(0).Image, printed.top + 1, printed.top + printed.height - 1))
    End Sub

    <Fact>
    Sub ThePrintTestOfTheDesignerKeepsTheMarginsPrintedWith()
        SelectRows()
        Dim d As New TemplateDesignerForm
        d.Show()
        d.ToolStripButton7.PerformClick()
        Application.DoEvents()
        Answering(AddressOf d.ToolStripButton6.PerformClick,
                  Sub(f)
                      Dim p = DirectCast(f, PrintForm)
                      p.LeftMarginBox.Value = 2
                      p.TopMarginBox.Value = 1.5D
                      p.PrintDocument.PrintController = New PreviewPrintController
                      Click(p.PrintButton)
                  End Sub)
        Assert.Equal({2.0!, 1.5!}, {d.Canvas.LeftMargin, d.Canvas.TopMargin})
        Assert.Equal({"票据1"}, PrintMenu.TemplateMenu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
        d.Dispose()
    End Sub

    <Fact>
    Sub TheMarginPictureOpensWithItsPicture()
        Dim f As New Form4
        f.Show()
        Assert.NotNull(f.PictureBox1.Image)
        f.Dispose()
    End Sub
End Class
