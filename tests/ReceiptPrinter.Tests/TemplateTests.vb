''' <summary>
''' Drives the template designer through xUnit facts. Each fact resets state with Fresh, opens a
''' TemplateDesignerForm, and works it through toolbar clicks and raised protected events. It then
''' checks either the controls on the canvas or the templates kept in PrintMenu. The first fact
''' saves an edited field and reads it back twice: through a second designer opened by template
''' name, and through PrintMenu.Templates in millimetre units. The other facts check text editing in
''' the field boxes, and that dragging a grid's total-row splitter keeps every cell width positive
''' with widths summing to the grid width.
''' </summary>
Public Class TemplateTests
    Inherits AddInTest

    ''' <summary>
    ''' Sorting by Name makes indexing deterministic across sessions, so index 0 is the same field
    ''' before and after reopening.
    ''' </summary>
    Private Shared Function Fields(ByVal f As TemplateDesignerForm) As List(Of ResizableControl)
        Return f.Canvas.ImagePanel.Controls.OfType(Of ResizableControl)().OrderBy(Function(c) c.Name).ToList()
    End Function

    <Fact>
    Sub SavedTemplatesReopenAsTheyWereSaved()
        Fresh()
        Dim f As New TemplateDesignerForm
        f.Show()
        Assert.Equal("新增票据模板—票据1", f.Text)
        ' Two clicks add two fields; after reopening, exactly two fields, named 打印1 and 打印2, are
        ' expected.
        f.ToolStripButton7.PerformClick()
        f.ToolStripButton7.PerformClick()
        Dim a = Fields(f)(0)
        a.KeyName = "合计"
        a.ColumnLink = "C列"
        a.RowLink = "列总求和   打印总合计"
        a.ContentKind = 2
        a.ContentVariant = 1
        a.BorderWidth = 1
        a.Font = New Font("宋体", 12, FontStyle.Bold)
        a.ForeColor = Color.Red
        a.TextFormat = ToStringFormat("31")
        a.Bounds = New Rectangle(40, 30, 150, 28)
        ' ToolStripButton1 is the click that stores the template; the form is closed so the next
        ' designer reads only what was stored.
        f.ToolStripButton1.PerformClick()
        f.Close()

        ' Setting TemplateName before Show opens the stored template for editing, which the
        ' changed title confirms.
        Dim g As New TemplateDesignerForm With {.TemplateName = "票据1"}
        g.Show()
        Assert.Equal("修改票据模板—票据1", g.Text)
        Dim b = Fields(g)
        Assert.Equal({"打印1", "打印2"}, b.Select(Function(c) c.Name))
        ' b(0) is the field edited above, because sorting by name places it first.
        Assert.Equal({"合计", "C列", "列总求和   打印总合计"}, {b(0).KeyName, b(0).ColumnLink, b(0).RowLink})
        Assert.Equal({2, 1, 1}, {CInt(b(0).ContentKind), CInt(b(0).ContentVariant), CInt(b(0).BorderWidth)})
        Assert.Equal(New Rectangle(40, 30, 150, 28), b(0).Bounds)
        Assert.Equal(12.0!, b(0).Font.Size)
        Assert.True(b(0).Font.Bold)
        Assert.Equal(Color.Red.ToArgb, b(0).ForeColor.ToArgb)
        Assert.Equal("31", StringFormatToCode(b(0).TextFormat))
        g.Close()

        Dim t = PrintMenu.Templates(0)
        Assert.Equal("票据1", t.TemplateName)
        ' Page width 18 is never set in this test, so it comes from the new template's defaults.
        Assert.Equal(18.0!, t.PageWidth)
        Dim sum = t.Fields.Single(Function(x) x.name = "打印1")
        Assert.Equal({"合计", "C列", "列总求和   打印总合计"}, {sum.KeyName, sum.ColumnLink, sum.RowLink})
        ' Stored positions are in millimetres, for example left = 40 × MmPerPixelX, compared to
        ' two decimal places.
        Assert.Equal(40 * MmPerPixelX, sum.left, 2)
        Assert.Equal(150 * MmPerPixelX, sum.width, 2)
    End Sub

    <Fact>
    Sub KeysTypedInTheFieldBoxesEditTheirText()
        Fresh()
        Dim f As New TemplateDesignerForm
        f.Show()
        f.ToolStripButton7.PerformClick()
        f.ActiveControl = f.NameBox
        Raise(f, "OnKeyDown", New KeyEventArgs(Keys.Delete))
        ' Delete while NameBox is active must leave the field in place, so the single field added
        ' still remains.
        Assert.Single(Fields(f))
        f.LeftBox.Focus()
        ' Lets the focus change be processed before the text is edited.
        Application.DoEvents()
        f.LeftBox.Text = "1"
        f.LeftBox.SelectionStart = 1
        ' Inserting "2" at caret position 1 of "1" must give "12", so the keystroke edits the text
        ' rather than being taken as a command.
        f.LeftBox.SelectedText = "2"
        Assert.Equal("12", f.LeftBox.Text)
        f.LeftBox.Text = ""
        Assert.Equal("", f.LeftBox.Text)
        f.Dispose()
    End Sub

    <Fact>
    Sub DraggingATotalRowSplitterKeepsTheRowWithinTheTable()
        Fresh()
        Dim f As New TemplateDesignerForm
        f.Show()
        Dim grid = f.Canvas.ImagePanel.Controls.OfType(Of GridControl)().Single()
        grid.SubRow1Columns = 3
        grid.HasSubRow2 = True
        Raise(grid, "OnEnter", EventArgs.Empty)
        ' The y values fall at the middle of the sub-row 1 band and of the sub-row 2 band. For
        ' example, Height 101 with both sub-row heights 20 gives 70 and 90.
        For Each y In {grid.Height - 1 - grid.SubRow2Height - grid.SubRow1Height / 2, grid.Height - 1 - grid.SubRow2Height / 2}
            ' A lambda, so the row's cells are fetched again after the drag; y above the top of
            ' the sub-row 2 band selects sub-row 1.
            Dim row = Function() If(y < grid.Height - 1 - grid.SubRow2Height, grid.SubRow1Cells, grid.SubRow2Cells)
            ' The press starts at the right edge of the row's first cell, then drags to five
            ' pixels short of the grid's right side and releases there.
            Raise(grid, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, row()(0).Width, y, 0))
            Raise(grid, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, grid.Width - 5, y, 0))
            Raise(grid, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, grid.Width - 5, y, 0))
            Assert.All(row(), Sub(c) Assert.True(c.Width > 0))
            ' Even after dragging almost to the edge, the widths must still total Width − 1.
            Assert.Equal(grid.Width - 1, row().Sum(Function(c) c.Width), 2)
        Next
        f.Dispose()
    End Sub
End Class

Public Class TemplateSettingsTests
    Inherits AddInTest

    <Fact>
    Sub PageTableAndLogoSettingsAreSavedAndRestored()
        ' Solid fills let a single pixel identify the background and the logo after reload.
        Dim background As New Bitmap(40, 20)
        Graphics.FromImage(background).Clear(Color.Red)
        Dim logo As New Bitmap(16, 16)
        Graphics.FromImage(logo).Clear(Color.Blue)
        Fresh()
        Dim f As New TemplateDesignerForm
        f.Show()
        ' Answering performs the click and passes the dialog it opens to the lambda, which fills
        ' in the dialog and confirms it.
        Answering(AddressOf f.ToolStripButton2.PerformClick,
                  Sub(d)
                      Dim p = DirectCast(d, Form1)
                      p.TemplateNameBox.Text = "收据"
                      p.WidthBox.Text = "20"
                      p.HeightBox.Text = "10"
                      p.PrintHeaderCheck.Checked = True
                      p.BackgroundImage = background
                      p.HasBackgroundFile = True
                      p.BackgroundFileName = "bg.bmp"
                      Click(p.SaveButton)
                  End Sub)
        Answering(AddressOf f.ToolStripButton3.PerformClick,
                  Sub(d)
                      Dim s = DirectCast(d, Form10)
                      s.TotalColumnCount.Value = 5
                      s.TotalRowCount.Value = 7
                      s.InnerBorderStyle.SelectedIndex = 1
                      s.TotalRow1Columns.Value = 2
                      s.Button1.PerformClick()
                  End Sub)
        Answering(AddressOf f.ToolStripButton9.PerformClick,
                  Sub(d)
                      Dim l = DirectCast(d, Form12)
                      l.EnableLogoCheck.Checked = True
                      l.LogoBitmap = logo
                      l.Button3.PerformClick()
                  End Sub)
        ' An empty result means closing opened no dialog; the template menu must then list only
        ' the new name.
        Assert.Empty(Answering(AddressOf f.Close))
        Assert.Equal({"收据"}, PrintMenu.TemplateMenu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))

        Dim g As New TemplateDesignerForm With {.TemplateName = "收据"}
        g.Show()
        Assert.Equal({20.0!, 10.0!}, {g.Canvas.PageWidth, g.Canvas.PageHeight})
        Assert.True(g.Canvas.ShowBitmap)
        Assert.True(g.Canvas.PrintHeader)
        Assert.Equal(Color.Red.ToArgb, DirectCast(g.Canvas.Picture, Bitmap).GetPixel(5, 5).ToArgb)
        Dim grid = g.Canvas.ImagePanel.Controls.OfType(Of GridControl).Single()
        Assert.Equal({5, 7, 1, 2}, {CInt(grid.ColumnCount), CInt(grid.RowCount), CInt(grid.LineStyle), CInt(grid.SubRow1Columns)})
        Dim logoPanel = g.Canvas.ImagePanel.Controls.OfType(Of ResizablePanel).Single()
        Assert.True(logoPanel.Visible)
        Assert.Equal(Color.Blue.ToArgb, DirectCast(logoPanel.BackgroundImage, Bitmap).GetPixel(5, 5).ToArgb)
        ' Captured inside the dialog, then checked after ExitButton closes it.
        Dim shown As String = Nothing
        Answering(AddressOf g.ToolStripButton2.PerformClick,
                  Sub(d)
                      Dim p = DirectCast(d, Form1)
                      shown = p.TemplateNameBox.Text & " " & p.WidthBox.Text & "x" & p.HeightBox.Text
                      Click(p.ExitButton)
                  End Sub)
        Assert.Equal("收据 20x10", shown)
        Assert.Empty(Answering(AddressOf g.Close))

        Dim t = PrintMenu.Templates(0)
        Assert.True(t.HasBackground)
        Assert.True(t.ShowLogo)
        Assert.NotNull(t.LogoImage)
        Assert.True(t.Table.IsVisible)
        ' Inner border width 1 comes from the border style index chosen in the table dialog.
        Assert.Equal({7, 1}, {CInt(t.Table.RowCount), CInt(t.Table.InnerBorderWidth)})
    End Sub
End Class
