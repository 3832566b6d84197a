Imports Microsoft.Office.Tools.Ribbon

''' <summary>
''' The checks of the designer's dialogs, and the ribbon's edit and delete of templates.
''' </summary>
Public Class DialogTests
    Inherits AddInTest

    ''' <summary>
    ''' Each of the four entries fails a different check: empty name, zero width, empty height, and
    ''' a name taken by another saved template. The messages come back in that order.
    ''' </summary>
    <Fact>
    Sub PageSettingsNeedAUniqueNameAndASize()
        Fresh()
        ReceiptData.SaveNewReceiptData("票据1", "<a/>")
        ReceiptData.SaveNewReceiptData("票据2", "<a/>")
        Dim f As New Form1 With {.SavedTemplateName = "票据2", .SavedWidth = 18, .SavedHeight = 8}
        Dim said = Answering(Sub()
                                 f.Show()
                                 For Each entry In {({"", "18", "8"}), ({"票据3", "0", "8"}), ({"票据3", "18", ""}), ({"票据1", "18", "8"})}
                                     f.TemplateNameBox.Text = entry(0)
                                     f.WidthBox.Text = entry(1)
                                     f.HeightBox.Text = entry(2)
                                     Click(f.SaveButton)
                                 Next
                             End Sub)
        Assert.Equal({"票据模板名称不能为空，请输入票据模板名称", "票据宽度不能为0，请输入票据宽度",
                      "票据高度不能为0，请输入票据高度", "不能有相同的票据模板名称，请修改票据模板名称"}, said)
        ' Failed saves leave the saved values untouched and never set the form's Text to ok.
        Assert.Equal("票据2", f.SavedTemplateName)
        Assert.NotEqual("ok", f.Text)
        ' The other add-in's page settings dialog, saved with its boxes untouched, gives exactly
        ' one message and does not accept.
        Dim wps As New selnevel.Form1
        Assert.Single(Answering(Sub()
                                    wps.Show()
                                    Click(wps.SaveButton)
                                End Sub))
        Assert.NotEqual("ok", wps.Text)
        wps.Dispose()
        ' Keeping the template's own name is not a duplicate, so this save goes through and stores
        ' the new width.
        f.TemplateNameBox.Text = "票据2"
        f.WidthBox.Text = "21"
        Click(f.SaveButton)
        Assert.Equal(21.0!, f.SavedWidth)
    End Sub

    ''' <summary>
    ''' A 1200 by 100 bitmap is much wider than tall. With CheckBox2 checked, the crop frame is cut
    ''' to the image, so both the cropped picture and the confirmed result keep the height of 100.
    ''' </summary>
    <Fact>
    Sub TheCropFrameIsCutToTheImage()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".bmp")
        Using wide As New Bitmap(1200, 100)
            wide.Save(file, Imaging.ImageFormat.Bmp)
        End Using
        Dim f As New Form2
        f.Show()
        ' fileName is private, so it is set by reflection, as if the file had been chosen in the
        ' dialog.
        GetType(Form2).GetField("fileName", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, file)
        f.CheckBox2.Checked = True
        Click(f.CropButton)
        Assert.Equal(100, f.PictureBox1.BackgroundImage.Height)
        Click(f.ConfirmButton)
        Assert.True(f.HasCroppedImage)
        Assert.Equal(100, f.CroppedImage.Height)
        IO.File.Delete(file)
    End Sub

    ''' <summary>
    ''' Three columns, a first total row of four columns, and a header over two rows fail two checks
    ''' at once. Both reasons arrive in one message, each ended by vbCr; with four cut to three and
    ''' three rows, the settings are accepted.
    ''' </summary>
    <Fact>
    Sub TableSettingsKeepTotalsWithinTheTable()
        Dim f As New Form10
        Dim said = Answering(Sub()
                                 f.Show()
                                 f.TotalColumnCount.Value = 3
                                 f.HasTotalRow1CheckBox.Checked = True
                                 f.TotalRow1Columns.Value = 4
                                 f.HasHeaderCheckBox.Checked = True
                                 f.TotalRowCount.Value = 2
                                 f.Button1.PerformClick()
                             End Sub)
        Assert.Equal({"合计行1列数不能大于总列数。" & vbCr & "总行数太小，请增加总行数。" & vbCr}, said)
        Assert.NotEqual("ok", f.Text)
        f.TotalRow1Columns.Value = 3
        f.TotalRowCount.Value = 3
        f.Button1.PerformClick()
        Assert.Equal("ok", f.Text)
    End Sub

    ''' <summary>
    ''' With 票据1 and 票据3 stored, a new designer takes the lowest unused number, 票据2, in its title.
    ''' </summary>
    <Fact>
    Sub NewTemplatesTakeTheFirstFreeNumber()
        Fresh()
        ReceiptData.SaveNewReceiptData("票据1", "<a/>")
        ReceiptData.SaveNewReceiptData("票据3", "<a/>")
        Dim f As New TemplateDesignerForm
        f.Show()
        Assert.Equal("新增票据模板—票据2", f.Text)
        f.Dispose()
    End Sub

    <Fact>
    Sub TemplatesAreEditedAndDeletedFromTheRibbon()
        Dim app = Fresh()
        Dim ribbon As RibbonBase = New ThisAddIn(app).Startup()
        Dim buttons = ribbon.Tabs(0).Groups.SelectMany(Function(g) g.Items).OfType(Of RibbonButton).ToDictionary(Function(b) b.Label)
        ' Two clicks of the add button create 票据1 and 票据2, and the print menu lists both.
        Answering(AddressOf buttons("新增模板").PerformClick)
        Answering(AddressOf buttons("新增模板").PerformClick)
        Assert.Equal({"票据1", "票据2"}, PrintMenu.TemplateMenu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))

        ' In the pick dialog, Edit with no selection gives a message. Deleting the second template
        ' clears the selection, so the second Delete gives the other message. Edit on the first
        ' template then opens the designer, whose title is recorded before it closes.
        Dim opened As String = Nothing
        Dim said = Answering(AddressOf buttons("修改模板").PerformClick,
                             Sub(d)
                                 If TypeOf d Is TemplateDesignerForm Then
                                     opened = d.Text
                                     d.Close()
                                     Return
                                 End If
                                 Dim pick = DirectCast(d, Form3)
                                 Click(pick.EditButton)
                                 pick.ListBox1.SelectedIndex = 1
                                 Click(pick.DeleteButton)
                                 Click(pick.DeleteButton)
                                 pick.ListBox1.SelectedIndex = 0
                                 Click(pick.EditButton)
                             End Sub)
        Assert.Equal({"请选择要修改的票据", "请选择要删除的票据"}, said)
        Assert.Equal("修改票据模板—票据1", opened)
        ' The delete reaches both the sheet and the print menu.
        Assert.Equal({"票据1"}, ReceiptData.ListReceiptNames())
        Assert.Equal({"票据1"}, PrintMenu.TemplateMenu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
    End Sub
End Class

''' <summary>
''' Moving a field by mouse snaps it to its neighbours' edges when smart alignment is on.
''' </summary>
Public Class SnappingTests
    Inherits AddInTest

    ''' <summary>
    ''' Builds a designer with two fields placed 200 and 100 pixels apart. It drags the second by
    ''' (-197, -97) from a press at (50, 12) inside it, landing 3 pixels right of and below the
    ''' first field's corner, at (103, 103).
    ''' </summary>
    Private Shared Function Drag(ByVal smart As Boolean) As Rectangle
        Fresh()
        IsAutoLayout = smart
        Dim f As New TemplateDesignerForm
        f.Show()
        ' Two clicks add two fields; ordering by Name keeps fields(0) and fields(1) the same
        ' between runs.
        f.ToolStripButton7.PerformClick()
        f.ToolStripButton7.PerformClick()
        Dim fields = f.Canvas.ImagePanel.Controls.OfType(Of ResizableControl)().OrderBy(Function(c) c.Name).ToList()
        fields(0).Bounds = New Rectangle(100, 100, 120, 25)
        Dim b = fields(1)
        b.Bounds = New Rectangle(300, 200, 120, 25)
        ' Enter and a move with no button precede the press, in the order a real pointer sends
        ' them.
        Raise(b, "OnEnter", EventArgs.Empty)
        Raise(b, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 50, 12, 0))
        Raise(b, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 50, 12, 0))
        Raise(b, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 50 - 197, 12 - 97, 0))
        Dim moved = b.Bounds
        f.Dispose()
        Return moved
    End Function

    <Fact>
    Sub SmartAlignmentSnapsToTheNeighbour()
        ' With smart alignment on, the 3-pixel gap snaps to the neighbour's left and top edges;
        ' with it off, the field stays where the drag put it.
        Assert.Equal(New Rectangle(100, 100, 120, 25), Drag(True))
        Assert.Equal(New Rectangle(103, 103, 120, 25), Drag(False))
    End Sub
End Class
