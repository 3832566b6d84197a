Imports excel = Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.IO
Public Class TemplateDesignerForm
    ''' <summary>
    ''' The print field that the property boxes and buttons act on. It starts as a fresh control
    ''' that is never added to the canvas. Field_Click, the add and copy commands and
    ''' LoadTemplateXml replace it with a real field.
    ''' </summary>
    Dim selectedField As New ResizableControl
    ''' <summary>
    ''' Title text put in front of the template name. Load picks one for a new or an edited
    ''' template, and the page settings dialog reuses it when the template is renamed.
    ''' </summary>
    Dim titlePrefix As String
    ''' <summary>
    ''' LoadTemplateXml fills this from the bm attribute when the template has a background picture.
    ''' </summary>
    Dim backgroundName As String
    ''' <summary>
    ''' The one grid on the canvas. It is created with the form and added in Load, and
    ''' LoadTemplateXml rebuilds it in place rather than replacing it. Every handler and ToXml work
    ''' on this same instance.
    ''' </summary>
    Dim table As New GridControl ''表格控件
    ''' <summary>
    ''' The one logo panel on the canvas. It is created with the form, and its picture goes to the
    ''' workbook through SaveLogoPicture.
    ''' </summary>
    Dim logo As New ResizablePanel ''LOGO控件
    ''' <summary>
    ''' Decides what the property boxes edit: -1 nothing, 0 the selected print field, 1 the selected
    ''' grid cell, 2 the logo. FillLinkBoxes, EnableSettingBoxes and the box handlers all branch on
    ''' this value.
    ''' </summary>
    Dim selectionKind As Short = -1 ''-1标识没有选择控件
    '' 0为普通控件，1只标样表格，2为LOGO控件
    Dim updatingBoxes As Boolean = False
    ''' <summary>
    ''' Fallback format, font and color for grid cells. Load builds them once, and ToXml uses them
    ''' when a cell has no format or font of its own.
    ''' </summary>
    Dim defaultFormat As StringFormat
    Dim defaultFont As Font
    Dim defaultForeColor As Color

    ''' <summary>
    ''' The caller sets this before the form is shown. Empty means a new template; otherwise it
    ''' names the stored template to open.
    ''' </summary>
    Public TemplateName As String = ""
    ''' <summary>
    ''' True from Load until the first save of a new template succeeds. Save then switches from
    ''' inserting a record to updating it.
    ''' </summary>
    Private isNew As Boolean
    ''' <summary>
    ''' Order matters here. The defaults, the grid and logo, ScaleY and the DPI factors must all be
    ''' ready before LoadTemplateXml runs, because loading converts every stored length with
    ''' MmPerPixelX and ScaleY.
    ''' </summary>
    Private Sub TemplateDesignerForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        defaultFormat = New StringFormat
        defaultFormat.Alignment = StringAlignment.Center
        defaultFormat.LineAlignment = StringAlignment.Center
        defaultFormat.FormatFlags = StringFormatFlags.LineLimit
        defaultFont = New Font("宋体", 9)
        defaultForeColor = Color.Black


        ' The grid is hidden while it is placed and parented, then shown. Its position is in
        ' pixels inside the image panel, 60 px from the top-left corner.
        table.Visible = False
        table.Top = 60
        table.Left = 60
        Canvas.ImagePanel.Controls.Add(table)
        ' Clicking a grid cell goes to Table_CellSelected, which switches the property boxes to
        ' cell mode.
        AddHandler table.CellSelected, AddressOf Table_CellSelected
        table.Visible = True

        logo.Visible = False
        logo.Top = 20
        logo.Left = 20
        Canvas.ImagePanel.Controls.Add(logo)
        logo.Visible = True

        ' Zoom always starts at 1, so a template opens unscaled and stored millimetres turn
        ' straight into pixels.
        ScaleY = 1
        If IsAutoLayout = False Then
            ToolStripDropDownButton1.Text = " 禁用智能对齐"
        Else
            ToolStripDropDownButton1.Text = " 启用智能对齐"
        End If


        ' Screen DPI gives the factors that every millimetre and pixel conversion in this form
        ' uses. At 96 DPI, MmPerPixelX is 25.4 / 96 ≈ 0.2646 and PixelsPerMmX is 96 / 25.4 ≈ 3.78,
        ' so 100 px is about 26.5 mm.
        Dim g As Graphics = CreateGraphics()
        MmPerPixelX = 1.0 / g.DpiX * 25.4#
        MmPerPixelY = 1.0 / g.DpiY * 25.4#
        PixelsPerMmX = g.DpiX / 25.4#
        PixelsPerMmY = g.DpiY / 25.4#
        g.Dispose()

        ShowSampleData = True
        ' With KeyPreview on, TemplateDesignerForm_KeyDown sees Delete and Insert before the
        ' focused control does.
        Me.KeyPreview = True

        backgroundName = ""
        ' An empty TemplateName means a new template: it gets the default page size of 18 by 8 and
        ' the first free name from NextTemplateName. Otherwise the stored XML is read back and the
        ' canvas is redrawn.
        If TemplateName = "" Then ''不是修改的时候
            ''插入时才有效 
            Canvas.PageWidth = 18
            Canvas.PageHeight = 8
            isNew = True
            TemplateName = NextTemplateName()
            ' The old and new names on the canvas start equal. Save passes both, so a template
            ' renamed in the settings dialog can replace its stored entry.
            Canvas.TemplateName = TemplateName
            Canvas.NewTemplateName = TemplateName
            titlePrefix = "新增票据模板—"
            Me.Text = titlePrefix + Canvas.NewTemplateName
        Else

            Canvas.TemplateName = TemplateName
            Canvas.NewTemplateName = TemplateName
            titlePrefix = "修改票据模板—"
            Me.Text = titlePrefix + Canvas.NewTemplateName
            ' ReadReceiptData returns the XML string that ToXml produced on an earlier save.
            ' LoadTemplateXml also overwrites the canvas names from its bj element.
            LoadTemplateXml(ReceiptData.ReadReceiptData(TemplateName)) ''重新恢复票据
            Canvas.Refresh()
        End If

        ' Publishes this canvas as the active one for code outside the form.
        ActiveCanvas = Canvas
    End Sub
    ''' <summary>
    ''' Tries 票据1, 票据2 and so on against the stored template names and returns the first one not
    ''' taken. With stored names 票据1 and 票据2, numbers 1 and 2 match, 3 does not, and the result is
    ''' 票据3. If ReadReceiptData lists no names (Nothing), the result is 票据1 at once.
    ''' </summary>
    Private Function NextTemplateName() As String
        Dim names() As String = ReceiptData.ListReceiptNames()
        If names Is Nothing Then
            Return "票据1"
        Else
            Dim prefix As String = "票据"
            Dim number As Short = 0
            Dim searching As Boolean = True
            Dim taken As Boolean

            taken = True
            While searching
                taken = False
                number += 1
                For Each name As String In names
                    If name = prefix + number.ToString Then
                        taken = True
                        Exit For
                    End If
                Next
                ' The loop goes on only while the current candidate matched a stored name, so it
                ' ends on the first free number.
                searching = taken
            End While

            Return prefix + number.ToString
        End If
    End Function
    '专门控制窗体滚动 后边的线滚动
    Private Sub Canvas_PositionChanged(ByVal x As Single, ByVal y As Single) Handles Canvas.PositionChanged
        ' The canvas reports the pointer position, and both rulers draw their moving marker at it.
        HorizontalRuler.Marker = x
        VerticalRuler.Marker = y
    End Sub
    ''' <summary>
    ''' Keeps the rulers lined up with the scrolled canvas. Each scroll event passes its new offset
    ''' to the ruler for that direction, then the image panel is repainted.
    ''' </summary>
    Private Sub Canvas_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Canvas.Scroll

        If e.ScrollOrientation = ScrollOrientation.HorizontalScroll Then
            HorizontalRuler.PixelOffsetX = e.NewValue
        End If
        If e.ScrollOrientation = ScrollOrientation.VerticalScroll Then
            VerticalRuler.PixelOffsetY = e.NewValue

        End If
        Canvas.ImagePanel.Refresh()
    End Sub

    Private Sub TemplateDesignerForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' AutoScrollPosition is negative once the canvas has scrolled, so negating it gives
            ' the positive pixel offset the rulers expect. The empty Catch lets the resize go on
            ' if reading it fails.
            HorizontalRuler.PixelOffsetX = -Canvas.AutoScrollPosition.X
            VerticalRuler.PixelOffsetY = -Canvas.AutoScrollPosition.Y
        Catch ex As Exception

        End Try
        HorizontalRuler.Refresh()
        VerticalRuler.Refresh()
    End Sub

    Private Sub ToolStripButton7_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        ''添加打印
        IsModified = True ''设置文档已修改
        ' Adds a new print field at 100,100, sized 120 by 25 px. It gets the first free 打印n name,
        ' which also serves as its key and its first display text, and takes the canvas default
        ' font and color and the current zoom.
        Dim field As New ResizableControl
        field.Name = NextFieldName()
        field.DisplayText = field.Name
        field.Font = Canvas.TextFont
        field.ForeColor = Canvas.TextColor
        field.KeyName = field.Name
        Canvas.ImagePanel.Controls.Add(field)
        field.TextFormat.LineAlignment = StringAlignment.Center
        field.TextFormat.Alignment = StringAlignment.Near
        field.Bounds = New Rectangle(100, 100, 120, 25)
        field.ScaleFactor = ScaleY
        ' CopyField and LoadTemplateXml attach the same four handlers. A field created without
        ' them would neither move the ruler markers nor become the selection when clicked.
        AddHandler field.BoundsChanged, AddressOf Field_BoundsChanged
        AddHandler field.Click, AddressOf Field_Click
        AddHandler field.Enter, AddressOf Field_Enter
        AddHandler field.Leave, AddressOf Field_Leave
        field.BringToFront()
        field.Focus()
        ' The new field becomes the selection, so ShowFieldSettings shows its values in the boxes
        ' straight away.
        selectedField = field
        ShowFieldSettings()
    End Sub

    Private Sub ToolStripButton8_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        '复制打印
        CopyField()
    End Sub
    Private Sub CopyField()
        ' Duplicates the selected field just below it, copying border, text, mode, links, content
        ' settings, font and color. updatingBoxes stays true for the whole copy, so the boxes that
        ' ShowFieldSettings refreshes do not feed back into the field through their change
        ' handlers.
        updatingBoxes = True

        IsModified = True ''设置文档已修改
        Dim field As New ResizableControl
        field.Name = NextFieldName()
        field.ScaleFactor = ScaleY
        field.BorderWidth = selectedField.BorderWidth
        field.DisplayText = selectedField.DisplayText
        field.Mode = selectedField.Mode
        field.ColumnLink = selectedField.ColumnLink

        field.KeyName = field.Name
        ' The copy gets its own StringFormat with the original's alignment and flags, so later
        ' alignment edits on one field do not change the other.
        Dim format As New StringFormat
        format.Alignment = selectedField.TextFormat.Alignment
        format.LineAlignment = selectedField.TextFormat.LineAlignment
        format.FormatFlags = selectedField.TextFormat.FormatFlags
        field.ContentKind = selectedField.ContentKind
        field.Digits = selectedField.Digits
        field.ContentVariant = selectedField.ContentVariant
        field.RowLink = selectedField.RowLink
        Try
            ' Moves the copy's row link one entry down the list, so a copy of a field on 第1行 links
            ' to 第2行, and one on 空 无关联 links to 列总求和. On the last entry the index runs past the
            ' end; the empty Catch absorbs that and the copy keeps the original's link.
            field.RowLink = RowLinkBox.Items(RowLinkBox.SelectedIndex + 1)
        Catch ex As Exception

        End Try

        field.Font = selectedField.Font
        field.ForeColor = selectedField.ForeColor

        Canvas.ImagePanel.Controls.Add(field)

        ' The copy's top is the original's bottom minus 0.1 mm in pixels. With top 100, height 25
        ' and 3.78 px/mm, 125 - 0.378 = 124.62, stored as the integer 125, so the copy sits on the
        ' original's lower edge.
        field.Top = selectedField.Top + selectedField.Height - 0.1 * PixelsPerMmX
        field.Size = selectedField.Size

        field.Left = selectedField.Left
        AddHandler field.BoundsChanged, AddressOf Field_BoundsChanged
        AddHandler field.Click, AddressOf Field_Click
        AddHandler field.Enter, AddressOf Field_Enter
        AddHandler field.Leave, AddressOf Field_Leave
        field.Focus()
        field.BringToFront()
        selectedField = field
        ' selectedField already points at the copy here, so only the copy gets the new format.
        selectedField.TextFormat = format

        ShowFieldSettings()

        updatingBoxes = False
    End Sub
    ''' <summary>
    ''' Returns 打印 followed by the lowest number from 1 to 50000 that no control on the image panel
    ''' uses as its name. With 打印1 and 打印3 present the result is 打印2. If every number is taken, the
    ''' For loop ends with the counter at 50001, and that number is used.
    ''' </summary>
    Private Function NextFieldName() As String
        Dim number As Integer
        For number = 1 To 50000
            If FieldNameIsFree(Canvas, number) Then
                Exit For
            End If
        Next
        Return "打印" + number.ToString
    End Function

    ''' <summary>
    ''' Checks every child of the image panel, the grid and logo included, so a number is free only
    ''' when no control of any kind carries that name.
    ''' </summary>
    Private Function FieldNameIsFree(ByVal canvasView As ImageViewer, ByVal number As Integer) As Boolean
        For index As Integer = 0 To canvasView.ImagePanel.Controls.Count - 1
            If canvasView.ImagePanel.Controls(index).Name = "打印" + number.ToString Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' While a field is moved or resized, its left/right edges and top/bottom edges appear as the
    ''' two marker pairs on the rulers.
    ''' </summary>
    Private Sub Field_BoundsChanged(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        HorizontalRuler.MarkerA = x1
        HorizontalRuler.MarkerB = x2
        VerticalRuler.MarkerA = y1
        VerticalRuler.MarkerB = y2
    End Sub
    Private Sub Field_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Field_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Field_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) ''装载文本
        ' Makes the clicked field the selection and brings it in front of overlapping controls.
        ' Its values are loaded into the boxes inside an updatingBoxes block, so the change
        ' handlers ignore them.
        updatingBoxes = True
        selectedField = sender
        selectedField.BringToFront()
        EnableSettingBoxes()
        ShowFieldSettings()

        updatingBoxes = False
    End Sub
    '设置文本控件的数据
    Private Sub ShowFieldSettings()
        ' Switches the boxes to field mode and shows the selected field's key name, links, border
        ' and bounds. Bounds are shown in centimetres at zoom 1: a left of 189 px × 0.2646 mm/px ÷
        ' 10 ÷ ScaleY 1 shows as 5, and at ScaleY 2 the same 5 cm is 378 px.
        selectionKind = 0
        ' The link lists must be filled for field mode before the index lookups below, because
        ' ColumnLinkIndex and RowLinkIndex search the current items.
        FillLinkBoxes()
        NameBox.Text = selectedField.KeyName
        ColumnLinkBox.SelectedIndex = ColumnLinkIndex(selectedField.ColumnLink)
        Dim n As Single = PixelsPerMmX * 10
        ' The TextChanged handlers of these four boxes do not check updatingBoxes. Each assignment
        ' therefore also writes the shown, rounded value back into the field's bounds and marks
        ' the template modified.
        LeftBox.Text = selectedField.Left * MmPerPixelX / 10 / ScaleY
        TopBox.Text = selectedField.Top * MmPerPixelY / 10 / ScaleY
        WidthBox.Text = selectedField.Width * MmPerPixelX / 10 / ScaleY
        HeightBox.Text = selectedField.Height * MmPerPixelY / 10 / ScaleY

        ' The border width is used directly as the combo index, so width 0 is the first list
        ' entry, width 1 the second, and so on.
        BorderTypeBox.SelectedIndex = selectedField.BorderWidth
        RowLinkBox.SelectedIndex = RowLinkIndex(selectedField.RowLink)
    End Sub

    ''' <summary>
    ''' Returns the position of the list item whose text equals the stored link. Links are stored as
    ''' the full item text, so changing an item's wording in FillLinkBoxes makes older templates
    ''' fall back to index 0, the 空 无关联 entry.
    ''' </summary>
    Private Function RowLinkIndex(ByVal linkText As String) As Short

        For index As Short = 0 To RowLinkBox.Items.Count - 1
            If RowLinkBox.Items(index) = linkText Then
                Return index
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Works like RowLinkIndex for the column list. No match gives 0, which in every variant
    ''' FillLinkBoxes builds is a no-link entry.
    ''' </summary>
    Private Function ColumnLinkIndex(ByVal linkText As String) As Short
        For index As Short = 0 To ColumnLinkBox.Items.Count - 1
            If ColumnLinkBox.Items(index) = linkText Then
                Return index
            End If
        Next
        Return 0 ''找不到相应的关联目录
    End Function

    ''确定能操作的单元
    Private Sub EnableSettingBoxes()
        ' Enables only the boxes that fit the current selection. A field allows everything. Grid
        ' cells never allow delete, border or position edits; group 0 allows a name but no links,
        ' group 1 links but no name, and groups 2 and 3 both. The logo case changes nothing, so
        ' the boxes keep the state the last selection left.
        Select Case selectionKind
            Case 0  ''普通控件
                ''所有的控件都可用
                AlignButton.Enabled = True
                FormatButton.Enabled = True
                FontColorButton.Enabled = True
                DeleteButton.Enabled = True
                ColumnLinkBox.Enabled = True
                RowLinkBox.Enabled = True
                NameBox.Enabled = True
                BorderTypeBox.Enabled = True
                LeftBox.Enabled = True
                TopBox.Enabled = True
                WidthBox.Enabled = True
                HeightBox.Enabled = True
            Case 1   ''只在表格线中
                ' The link lists are rebuilt for the selected cell group first. FillLinkBoxes also
                ' sets the link boxes' Enabled state, which the Select below may then change.
                FillLinkBoxes()
                Select Case table.SelectedGroup
                    Case 0 ''不管
                        AlignButton.Enabled = True
                        FormatButton.Enabled = True
                        FontColorButton.Enabled = True
                        DeleteButton.Enabled = False
                        ColumnLinkBox.Enabled = False
                        RowLinkBox.Enabled = False
                        NameBox.Enabled = True
                        BorderTypeBox.Enabled = False
                        LeftBox.Enabled = False
                        TopBox.Enabled = False
                        WidthBox.Enabled = False
                        HeightBox.Enabled = False
                    Case 1
                        AlignButton.Enabled = True
                        FormatButton.Enabled = True
                        FontColorButton.Enabled = True
                        DeleteButton.Enabled = False
                        ColumnLinkBox.Enabled = True
                        RowLinkBox.Enabled = True
                        NameBox.Enabled = False
                        BorderTypeBox.Enabled = False
                        LeftBox.Enabled = False
                        TopBox.Enabled = False
                        WidthBox.Enabled = False
                        HeightBox.Enabled = False
                    Case 2
                        AlignButton.Enabled = True
                        FormatButton.Enabled = True
                        FontColorButton.Enabled = True
                        DeleteButton.Enabled = False
                        ColumnLinkBox.Enabled = True
                        RowLinkBox.Enabled = True
                        NameBox.Enabled = True
                        BorderTypeBox.Enabled = False
                        LeftBox.Enabled = False
                        TopBox.Enabled = False
                        WidthBox.Enabled = False
                        HeightBox.Enabled = False
                    Case 3
                        AlignButton.Enabled = True
                        FormatButton.Enabled = True
                        FontColorButton.Enabled = True
                        DeleteButton.Enabled = False
                        ColumnLinkBox.Enabled = True
                        RowLinkBox.Enabled = True
                        NameBox.Enabled = True
                        BorderTypeBox.Enabled = False
                        LeftBox.Enabled = False
                        TopBox.Enabled = False
                        WidthBox.Enabled = False
                        HeightBox.Enabled = False
                End Select
            Case 2 ''LOGO 暂时无设置

        End Select
    End Sub
    ''BG处于表格时选择的控件
    Private Sub Table_CellSelected(ByVal cell As GridControl.GridCell)
        ' Called when the user picks a grid cell. It switches to cell mode and shows the cell's
        ' name and links according to the cell's group. Group 1 cells show an empty name because
        ' the name box is disabled for them.
        selectionKind = 1
        updatingBoxes = True
        EnableSettingBoxes()
        ' FillLinkBoxes runs again after EnableSettingBoxes, so for cells the Enabled values it
        ' gives the two link boxes are the ones that stay.
        FillLinkBoxes()
        Select Case table.SelectedGroup
            Case 0 ''不管
                NameBox.Text = cell.name
            Case 1
                NameBox.Text = ""
                ColumnLinkBox.SelectedIndex = ColumnLinkIndex(cell.ColumnLink)
                RowLinkBox.SelectedIndex = RowLinkIndex(cell.RowLink)
            Case 2
                NameBox.Text = cell.name
                ColumnLinkBox.SelectedIndex = ColumnLinkIndex(cell.ColumnLink)
                RowLinkBox.SelectedIndex = RowLinkIndex(cell.RowLink)
            Case 3
                NameBox.Text = cell.name
                ColumnLinkBox.SelectedIndex = ColumnLinkIndex(cell.ColumnLink)
                RowLinkBox.SelectedIndex = RowLinkIndex(cell.RowLink)
        End Select
        updatingBoxes = False

    End Sub

    Private Sub TemplateDesignerForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If TypeOf Me.ActiveControl Is TextBoxBase Then Exit Sub ''keys typed in a text box edit its text
        ' Delete removes and disposes the selected field, and Insert duplicates it below. With
        ' KeyPreview on, these keys reach the form whichever control has focus.
        If e.KeyValue = Keys.Delete Then ''delete
            IsModified = True
            ' The field is taken off the image panel before it is disposed. ToXml walks only the
            ' panel's children, so the field is gone from the next save.
            Canvas.ImagePanel.Controls.Remove(Me.selectedField)
            Me.selectedField.Dispose()
        End If
        If e.KeyValue = Keys.Insert Then ''insert
            CopyField()
        End If
    End Sub
    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        ''删除此控件
        IsModified = True
        ' Taking the field off the panel is enough to leave it out of the next save, since ToXml
        ' writes only the panel's children.
        Canvas.ImagePanel.Controls.Remove(Me.selectedField)
    End Sub
    Private Sub BorderTypeBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorderTypeBox.SelectedIndexChanged

        ' Ignored while the boxes are being filled. Otherwise the chosen index becomes the field's
        ' border width, and the field is repainted only when the width actually changes.
        If updatingBoxes Then
            Exit Sub
        End If
        IsModified = True ''设置文档已修改
        If selectedField.BorderWidth = BorderTypeBox.SelectedIndex Then
            Exit Sub
        End If
        Me.selectedField.BorderWidth = BorderTypeBox.SelectedIndex
        Me.selectedField.Refresh()

    End Sub

    Private Sub NameBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameBox.Leave
        ' Commits the typed name when focus leaves the box, not on each keystroke. In field mode
        ' it goes to the field's key name, in cell mode to the selected cell's name. A failing
        ' field update is reported; errors on the cell path are swallowed.
        If updatingBoxes Then
            Exit Sub
        End If
        IsModified = True ''设置文档已修改
        Select Case selectionKind
            Case 0
                Try
                    selectedField.KeyName = NameBox.Text
                Catch ex As Exception
                    MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "错误")
                End Try
            Case 1 ''表格
                Try
                    ' The cell is read, changed and assigned back through SelectedCell, so the
                    ' grid receives the new values. The same read, change, write-back pattern is
                    ' used for every cell edit in this form.
                    Dim cell As GridControl.GridCell = table.SelectedCell
                    cell.name = NameBox.Text
                    table.SelectedCell = cell
                Catch ex As Exception
                End Try
        End Select
    End Sub

    Private Sub ColumnLinkBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColumnLinkBox.SelectedIndexChanged
        ' Stores the chosen column link as the item's full text, which ColumnLinkIndex later
        ' matches to restore the selection.
        If updatingBoxes Then
            Exit Sub
        End If
        IsModified = True ''设置文档已修改
        Select Case selectionKind
            Case 0
                Try
                    If ColumnLinkBox.SelectedIndex > -1 Then
                        selectedField.ColumnLink = ColumnLinkBox.Items(ColumnLinkBox.SelectedIndex)
                        selectedField.Refresh()
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "错误")
                End Try
            Case 1 ''表格
                Try
                    Dim cell As GridControl.GridCell = table.SelectedCell
                    cell.ColumnLink = ColumnLinkBox.Items(ColumnLinkBox.SelectedIndex)
                    ' In cell group 1, picking a column also sets the row link to the table row
                    ' fill text. That text is the second item of group 1's row list, so the cell
                    ' is filled row by row down the grid.
                    If table.SelectedGroup = 1 Then
                        cell.RowLink = "表格行填充 在表格内容中行数递增填充"
                    End If
                    table.SelectedCell = cell
                Catch ex As Exception
                End Try
        End Select
    End Sub
    Private Sub RowLinkBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowLinkBox.SelectedIndexChanged
        ' Stores the chosen row link text for the field or the selected cell, or an empty link
        ' when the box is disabled.
        If updatingBoxes Then Exit Sub
        Select Case selectionKind
            Case 0
                If RowLinkBox.Enabled Then
                    selectedField.RowLink = RowLinkBox.Items(RowLinkBox.SelectedIndex)
                Else
                    selectedField.RowLink = ""
                End If
            Case 1
                If RowLinkBox.Enabled Then
                    Dim cell As GridControl.GridCell = table.SelectedCell
                    cell.RowLink = RowLinkBox.Items(RowLinkBox.SelectedIndex)
                    table.SelectedCell = cell
                Else
                    Dim cell As GridControl.GridCell = table.SelectedCell
                    cell.RowLink = ""
                    table.SelectedCell = cell
                End If
        End Select
    End Sub

    ''修改左边界
    Private Sub LeftBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftBox.TextChanged
        ' Turns the centimetres typed into pixels at the current zoom: 5 × 3.78 px/mm × 10 ×
        ' ScaleY 1 ≈ 189 px. Val reads only a leading number and gives 0 for text that does not
        ' start with one, so an empty box puts the field at 0.
        IsModified = True ''设置文档已修改

        Try

            selectedField.Left = Val(LeftBox.Text) * PixelsPerMmX * 10 * ScaleY
            selectedField.Refresh()

        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "错误")
        End Try
    End Sub

    ''修改上边界
    Private Sub TopBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopBox.TextChanged
        ' Same conversion for the top edge, with the vertical factor: 2.5 cm at ScaleY 2 becomes
        ' 2.5 × 3.78 × 10 × 2 ≈ 189 px.
        IsModified = True ''设置文档已修改

        Try

            selectedField.Top = Val(TopBox.Text) * PixelsPerMmY * 10 * ScaleY
            selectedField.Refresh()

        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "错误")
        End Try
    End Sub
    ''修改宽度
    Private Sub WidthBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WidthBox.TextChanged
        ' Width in centimetres to pixels: 3.2 cm at ScaleY 1.5 gives 3.2 × 3.78 × 10 × 1.5 ≈ 181
        ' px.
        IsModified = True ''设置文档已修改

        Try

            selectedField.Width = Val(WidthBox.Text) * PixelsPerMmX * 10 * ScaleY
            selectedField.Refresh()

        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "错误")
        End Try
    End Sub
    ''修改高度
    Private Sub HeightBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeightBox.TextChanged
        ' Height in centimetres to pixels with the vertical factor. The field's own bounds, not
        ' the stored XML, change here; ToXml converts them back to millimetres on save.
        IsModified = True ''设置文档已修改

        Try

            selectedField.Height = Val(HeightBox.Text) * PixelsPerMmY * 10 * ScaleY
            selectedField.Refresh()

        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "错误")
        End Try
    End Sub

    Private Sub AlignButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlignButton.Click
        ' Opens the alignment dialog on the current format of the field or cell. The dialog
        ' signals acceptance by setting its own Text to "ok", and only then is its format taken
        ' back.
        Select Case selectionKind
            Case 0
                Dim dialog As New AlignmentForm
                Dim format As StringFormat = selectedField.TextFormat
                dialog.TextFormat = format
                dialog.ShowDialog()
                If dialog.Text = "ok" Then
                    IsModified = True ''设置文档已修改
                    format = dialog.TextFormat
                    selectedField.TextFormat = format
                End If
            Case 1
                Dim dialog As New AlignmentForm
                Dim format As StringFormat = table.SelectedCell.TextFormat
                dialog.TextFormat = format
                dialog.ShowDialog()
                If dialog.Text = "ok" Then
                    format = dialog.TextFormat
                    Dim cell As GridControl.GridCell = table.SelectedCell
                    cell.TextFormat = format
                    table.SelectedCell = cell
                End If
        End Select

    End Sub

    Private Sub FontColorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontColorButton.Click
        ' Canvas font sizes include the zoom, so the dialog is shown the size divided by ScaleY
        ' and the result is multiplied back. At ScaleY 2, an 18 pt field shows as 9 pt, and
        ' picking 12 pt stores 24 pt.
        Select Case selectionKind
            Case 0
                Dim dialog As New FontDialog
                dialog.ShowColor = True
                ' Bounds, location and size are captured before the dialog and put back after the
                ' new font is set. The field keeps its place and size whatever the font assignment
                ' does to them.
                Dim fieldBounds As Rectangle = selectedField.Bounds

                dialog.Font = New Font(selectedField.Font.FontFamily, selectedField.Font.Size / ScaleY, selectedField.Font.Style)
                dialog.Color = selectedField.ForeColor
                Dim fieldLocation As Point = selectedField.Location
                Dim fieldSize As Size = selectedField.Size
                If dialog.ShowDialog() = DialogResult.OK Then
                    IsModified = True ''设置文档已修改

                    selectedField.Font = New Font(dialog.Font.FontFamily, dialog.Font.Size * ScaleY, dialog.Font.Style)
                    selectedField.ForeColor = dialog.Color
                    selectedField.Location = fieldLocation
                    selectedField.Size = fieldSize
                    selectedField.Bounds = fieldBounds

                End If
            Case 1
                Dim dialog As New FontDialog
                dialog.ShowColor = True
                ' Same zoom scaling for a grid cell's font. The cell is then written back through
                ' SelectedCell.
                dialog.Font = New Font(table.SelectedCell.font.FontFamily, table.SelectedCell.font.Size / ScaleY, table.SelectedCell.font.Style)
                dialog.Color = table.SelectedCell.forecolor
                Dim fieldLocation As Point = selectedField.Location
                Dim fieldSize As Size = selectedField.Size
                If dialog.ShowDialog() = DialogResult.OK Then
                    Dim cell As GridControl.GridCell = table.SelectedCell
                    cell.font = New Font(dialog.Font.FontFamily, dialog.Font.Size * ScaleY, dialog.Font.Style)
                    cell.forecolor = dialog.Color
                    table.SelectedCell = cell

                End If
        End Select

    End Sub

    Private Sub FormatButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormatButton.Click
        ' Edits the content kind, variant and digit count through the format dialog for the field
        ' or the cell. The dialog signals acceptance by setting its Text to "ok".
        Select Case selectionKind
            Case 0

                Dim dialog As New Form9
                dialog.ContentKind = selectedField.ContentKind
                dialog.ContentVariant = selectedField.ContentVariant
                dialog.Digits = selectedField.Digits
                dialog.ShowDialog()
                If dialog.Text = "ok" Then
                    IsModified = True ''设置文档已修改

                    selectedField.ContentKind = dialog.ContentKind
                    selectedField.ContentVariant = dialog.ContentVariant
                    selectedField.Digits = dialog.Digits
                End If
            Case 1
                Dim dialog As New Form9
                dialog.ContentKind = table.SelectedCell.ContentKind
                dialog.ContentVariant = table.SelectedCell.ContentVariant
                dialog.Digits = table.SelectedCell.Digits
                dialog.ShowDialog()
                If dialog.Text = "ok" Then
                    Dim cell As GridControl.GridCell = table.SelectedCell
                    cell.ContentKind = dialog.ContentKind
                    cell.ContentVariant = dialog.ContentVariant
                    cell.Digits = dialog.Digits
                    table.SelectedCell = cell
                End If
        End Select

    End Sub

    ''票据设置
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        ' Fills the page settings dialog with the canvas values. On "ok" they are copied back, the
        ' canvas is repainted and the form is retitled with the possibly new template name.
        Dim dialog As New Form1

        dialog.SavedWidth = Canvas.PageWidth
        dialog.SavedHeight = Canvas.PageHeight
        dialog.SavedTicketsPerSet = Canvas.TicketsPerSet
        dialog.SavedPrintHeader = Canvas.PrintHeader
        dialog.SavedHorizontalStack = Canvas.HorizontalStack
        dialog.BackgroundFileName = Canvas.DataFileName
        dialog.DefaultFontLabel.Font = Canvas.TextFont
        dialog.DefaultFontLabel.ForeColor = Canvas.TextColor
        dialog.SavedTemplateName = Canvas.NewTemplateName
        dialog.ShowDialog()
        If dialog.Text = "ok" Then


            ' The background picture is replaced only when the dialog holds one. A non-empty file
            ' name marks the bitmap as changed, so the next Save writes it into the workbook.
            If dialog.HasBackgroundFile Then
                Canvas.ShowBitmap = dialog.HasBackgroundFile
                Canvas.Picture = dialog.BackgroundImage

            End If
            Canvas.PageWidth = dialog.SavedWidth
            Canvas.PageHeight = dialog.SavedHeight
            Canvas.TicketsPerSet = dialog.SavedTicketsPerSet
            Canvas.PrintHeader = dialog.SavedPrintHeader
            Canvas.HorizontalStack = dialog.SavedHorizontalStack
            If dialog.BackgroundFileName <> "" Then
                Canvas.BitmapChanged = True
            End If
            Canvas.TextFont = dialog.DefaultFontLabel.Font
            Canvas.TextColor = dialog.DefaultFontLabel.ForeColor
            ' Only NewTemplateName changes here. TemplateName keeps the stored name until Save, so
            ' the rename can replace the old entry.
            Canvas.NewTemplateName = dialog.SavedTemplateName
            Canvas.Refresh()
            Canvas.ImagePanel.Refresh()
            Me.Text = titlePrefix + Canvas.NewTemplateName
        End If

    End Sub
    ''保存
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Save()
    End Sub
    Private Sub Save()
        ' Steps run in order: make sure the data sheet exists, store the background and logo
        ' pictures, then write the XML. ToXml reads the picture names those two steps just
        ' assigned, so it must come after them.
        Try
            ReceiptData.CreateDataSheetIfMissing() ''如果文档不存在创建文档
            SaveBackgroundPicture()
            SaveLogoPicture()
            If isNew Then ''不是修改
                ' A new template is inserted once under its name. Later saves pass both the
                ' current and the previously stored name, so a rename replaces the old record.
                ReceiptData.SaveNewReceiptData(Canvas.NewTemplateName, ToXml())
                isNew = False
            Else
                ReceiptData.SaveReceiptData(Canvas.NewTemplateName, Canvas.TemplateName, ToXml())
            End If
            ' After a save the stored name equals the current one, and later saves pass it as the
            ' old name.
            Canvas.TemplateName = Canvas.NewTemplateName ''以前时的名称
        Catch ex As Exception
            ' On failure the error is shown and the method returns, so the menu is not rebuilt.
            MsgBox("错误：保存票据模板时出现错误。" + vbCrLf + "详情：" + ex.ToString + vbCrLf + "错误号：0X80001", MsgBoxStyle.Critical, "小菜鸟票据软件")
            Exit Sub
        End Try

        ' Rebuilds the template menu so a new or renamed template shows up there.
        PrintMenu.BuildTemplateMenu()
    End Sub
    Private Sub SaveBackgroundPicture()
        ' Runs only when the background changed. It deletes the workbook shape named after the old
        ' picture, writes the new image to a temporary file, inserts it as a sheet picture named
        ' with that file path, then deletes the file. The path becomes DataFileName, which ToXml
        ' writes as bm and LoadTemplateXml uses to find the picture again.
        Try
            If Canvas.BitmapChanged Then
                ''保存图片 保存到指定的单元中
                Dim sheet As excel.Worksheet = ReceiptData.app.Worksheets(DataSheetName)
                ' Sheet protection is lifted only around the shape changes and put back
                ' afterwards.
                sheet.Unprotect(SheetPassword)
                If Canvas.DataFileName <> "" Then ''存在原图片
                    For Each s As excel.Shape In sheet.Shapes
                        If s.Name = Canvas.DataFileName Then
                            s.Delete()
                            Exit For
                        End If
                    Next
                End If

                Dim fileName As String = NewPictureFileName()
                Canvas.DataFileName = fileName
                Canvas.Picture.Save(fileName)
                Dim pictureWidth As Single = Canvas.Picture.Width
                Dim pictureHeight As Single = Canvas.Picture.Height
                Dim shape As excel.Shape = sheet.Shapes.AddPicture(fileName, Microsoft.Office.Core.MsoTriState.msoTrue, Microsoft.Office.Core.MsoTriState.msoTrue, 100, 5800, pictureWidth, pictureHeight)
                shape.Name = fileName
                sheet.Protect(SheetPassword)
                ' The temporary file is deleted right after the picture is inserted. From then on
                ' its path serves only as the shape's name.
                IO.File.Delete(fileName)
                Canvas.BitmapChanged = False ''是新图片
            End If
        Catch ex As Exception
            MsgBox("错误：保存票据底图时出现错误。" + vbCrLf + "详情：" + ex.ToString + vbCrLf + "错误号：0X80002", MsgBoxStyle.Critical, "小菜鸟票据软件")
        End Try
    End Sub
    Private Sub SaveLogoPicture()
        ' Runs on every save. Any earlier logo shape is removed, then, if a logo image is set, the
        ' image is stored under a new temporary path name and sized to the logo control's pixel
        ' size.
        Try
            Dim sheet As excel.Worksheet = ReceiptData.app.Worksheets(DataSheetName)
            sheet.Unprotect(SheetPassword)
            If logo.DataFileName <> "" Then ''存在原图片
                For Each s As excel.Shape In sheet.Shapes
                    If s.Name = logo.DataFileName Then
                        s.Delete()
                        Exit For
                    End If
                Next
            End If
            If Not logo.BackgroundImage Is Nothing Then
                Dim fileName As String = NewPictureFileName()
                logo.DataFileName = fileName
                logo.BackgroundImage.Save(fileName)
                Dim pictureWidth As Single = logo.Width
                Dim pictureHeight As Single = logo.Height
                Dim shape As excel.Shape = sheet.Shapes.AddPicture(fileName, Microsoft.Office.Core.MsoTriState.msoTrue, Microsoft.Office.Core.MsoTriState.msoTrue, 100, 6800, pictureWidth, pictureHeight)
                shape.Name = fileName
                IO.File.Delete(fileName)
            End If
            sheet.Protect(SheetPassword)

        Catch ex As Exception
            MsgBox("错误：保存票据LOGO时出现错误。" + vbCrLf + "详情：" + ex.ToString + vbCrLf + "错误号：0X80003", MsgBoxStyle.Critical, "小菜鸟票据软件")
        End Try
    End Sub
    Private Function NewPictureFileName() As String
        ' Builds a new .jpg path in the temp folder. GetTempFileName creates an empty file, which
        ' is deleted at once. The last four characters, the .tmp extension, are cut off, and the
        ' current time in binary form plus a random fraction from Rnd are appended.
        Dim fileName As String = IO.Path.GetTempFileName()
        IO.File.Delete(fileName)

        fileName = Mid(fileName, 1, fileName.Length - 4)
        fileName = fileName + DateTime.Now.ToBinary.ToString + Rnd(1000).ToString + ".jpg"
        Return fileName
    End Function
    ''保存模板的XML格式
    Private Function ToXml() As String
        ' Serializes the whole template into one XML string under the root pbzpr. bh holds version
        ' info; bj page, background and logo settings; kjs one kj per print field; tab the grid
        ' layout; bq, cl, sj1 and sj2 the cells of the grid's four groups; and bgs a fixed item.
        ' LoadTemplateXml reads the same names back.
        Dim xml As String
        Try
            xml = "<pbzpr></pbzpr>"
            Dim xmlDoc As New XmlDocument
            Dim root As XmlNode
            Dim elem As XmlElement
            xmlDoc.Load(New StringReader(xml))
            root = xmlDoc.SelectSingleNode("pbzpr") ' 定位票据根目录 pbzpr

            elem = xmlDoc.CreateElement("bh") ''保存版本号等
            elem.SetAttribute("var", "2.0版") ''版本
            elem.SetAttribute("dh", "http://www.template-site.example") ''网址
            root.AppendChild(elem)

            elem = xmlDoc.CreateElement("bj") ''保存背景信息
            elem.SetAttribute("bnm", Canvas.NewTemplateName) '背景名 
            ' Lengths are stored as pixels × MmPerPixelX ÷ ScaleY, which is millimetres at zoom 1:
            ' a field 189 px wide at ScaleY 1 is stored as about 50. LoadTemplateXml reverses this
            ' with ÷ MmPerPixelX × ScaleY, using the horizontal factor for vertical lengths too.
            elem.SetAttribute("ww", Canvas.PageWidth.ToString) '背景宽
            elem.SetAttribute("hh", Canvas.PageHeight.ToString) '背景高
            elem.SetAttribute("fs", BoolToFlag(Canvas.TicketsPerSet)) '是否分栏
            Dim item As XmlElement
            Dim converter As New FontConverter
            ' Fonts are stored in FontConverter's string form, which LoadTemplateXml turns back
            ' with ConvertFromString.
            Dim fontText As String = converter.ConvertToString(Canvas.TextFont) '字体
            elem.SetAttribute("fnt", fontText)


            ' Colors are stored as the signed ARGB integer, which Color.FromArgb restores on load.
            elem.SetAttribute("fntc", Canvas.TextColor.ToArgb.ToString)
            elem.SetAttribute("ft", BoolToFlag(Canvas.HorizontalStack)) ''是否在打印前显示打印属性
            elem.SetAttribute("bmtf", BoolToFlag(Canvas.ShowBitmap)) ''是否有背景图片
            elem.SetAttribute("zbj", Canvas.LeftMargin.ToString) ''整体左边界
            elem.SetAttribute("sbj", Canvas.TopMargin.ToString) ''整体上边界

            ' The picture name and its print flag are written only when a background is shown.
            ' Otherwise bm is empty and dt is left out.
            If Canvas.ShowBitmap Then
                elem.SetAttribute("bm", Canvas.DataFileName) ''背景工作表中的图片名称
                elem.SetAttribute("dt", BoolToFlag(Canvas.PrintHeader)) '是否打印背景图片
            Else
                elem.SetAttribute("bm", "") ''背景工作表中的图片名称
            End If
            'logo 保存LOGO信息
            elem.SetAttribute("lodt", BoolToFlag(logo.Visible)) '是否显示LOGO
            ' The logo's bounds use the same millimetre conversion as the fields. LoadTemplateXml
            ' applies only nonzero values.
            elem.SetAttribute("lotop", logo.Top * MmPerPixelX / Module1.ScaleY.ToString) ''logo的顶部
            elem.SetAttribute("loleft", logo.Left * MmPerPixelX / Module1.ScaleY.ToString)
            elem.SetAttribute("lowidth", logo.Width * MmPerPixelX / Module1.ScaleY.ToString)
            elem.SetAttribute("loheight", logo.Height * MmPerPixelX / Module1.ScaleY.ToString)
            elem.SetAttribute("lobm", logo.DataFileName) ''logo在工作表中的图片名称
            root.AppendChild(elem)


            elem = xmlDoc.CreateElement("kjs") ''保存所有控件信息

            ' Walks every child of the image panel. A child that fails the conversion to
            ' ResizableControl throws, and the empty Catch skips it, so kjs gets one kj only for
            ' children that convert and have a name.
            For index As Short = 0 To Canvas.ImagePanel.Controls.Count - 1
                Try
                    Dim field As ResizableControl = Canvas.ImagePanel.Controls(index)
                    If field.Name <> "" Then
                        item = xmlDoc.CreateElement("kj")
                        item.SetAttribute("name", field.Name)
                        item.SetAttribute("bg", field.BorderWidth.ToString)
                        item.SetAttribute("txt", field.DisplayText)
                        item.SetAttribute("ms", field.Mode.ToString)
                        item.SetAttribute("nm", field.KeyName)
                        item.SetAttribute("gnm", field.ColumnLink)
                        item.SetAttribute("ghs", field.RowLink.ToString)
                        item.SetAttribute("df", StringFormatToCode(field.TextFormat))
                        item.SetAttribute("ls", field.ContentKind.ToString)
                        item.SetAttribute("xs", field.Digits.ToString)
                        item.SetAttribute("lsa", field.ContentVariant.ToString)
                        item.SetAttribute("top", field.Top * MmPerPixelX / Module1.ScaleY.ToString) ''顶部
                        item.SetAttribute("left", field.Left * MmPerPixelX / Module1.ScaleY.ToString) ''左部
                        item.SetAttribute("width", field.Width * MmPerPixelX / Module1.ScaleY.ToString) ''宽度
                        item.SetAttribute("height", field.Height * MmPerPixelX / Module1.ScaleY.ToString) '高度
                        converter = New FontConverter
                        ' The stored size excludes the zoom: at ScaleY 1.5 a 15 pt font is stored
                        ' as 10 pt.
                        Dim scaledFont As New Font(field.Font.FontFamily, field.Font.Size / Module1.ScaleY, field.Font.Style)
                        fontText = converter.ConvertToString(scaledFont) '字体

                        item.SetAttribute("font", fontText)
                        item.SetAttribute("color", field.ForeColor.ToArgb.ToString)
                        elem.AppendChild(item)

                    End If
                Catch ex As Exception

                End Try

            Next

            root.AppendChild(elem) ''将子部分与实体合到一块
            ' The grid's settings, counts and bounds go into tab. The counts set the array sizes
            ' LoadTemplateXml uses when it reads the cell groups.
            elem = xmlDoc.CreateElement("tab") '保存表格信息
            elem.SetAttribute("tf", BoolToFlag(table.Visible))
            elem.SetAttribute("bg", table.BorderKind.ToString)
            elem.SetAttribute("bgi", table.LineStyle.ToString)
            elem.SetAttribute("zl", table.ColumnCount.ToString) ''总列数
            elem.SetAttribute("zh", table.RowCount.ToString) ''总行数
            elem.SetAttribute("tsl", BoolToFlag(table.HasTitleRow)) '选择列
            elem.SetAttribute("slh", table.TitleRowHeight * MmPerPixelX / Module1.ScaleY.ToString) ''选择列的宽 
            elem.SetAttribute("tsj1", BoolToFlag(table.HasSubRow1)) '是否分页拆分

            elem.SetAttribute("sth1", table.SubRow1Height * MmPerPixelX / Module1.ScaleY.ToString) ''单页的顶部高度
            elem.SetAttribute("sths1", table.SubRow1Columns.ToString) ''单页的顶部行数
            elem.SetAttribute("tsj2", BoolToFlag(table.HasSubRow2)) ''是否第二页继续
            elem.SetAttribute("sth2", table.SubRow2Height * MmPerPixelX / Module1.ScaleY.ToString) ''单页的顶部高度
            elem.SetAttribute("sths2", table.SubRow2Columns.ToString) ''单页的顶部行数
            '保存表格的位置等信息
            elem.SetAttribute("top", table.Top * MmPerPixelX / Module1.ScaleY.ToString) ''顶部
            elem.SetAttribute("left", table.Left * MmPerPixelX / Module1.ScaleY.ToString) ''左部
            elem.SetAttribute("width", table.Width * MmPerPixelX / Module1.ScaleY.ToString) ''宽度
            elem.SetAttribute("height", table.Height * MmPerPixelX / Module1.ScaleY.ToString) '高度


            root.AppendChild(elem)

            elem = xmlDoc.CreateElement("bq") ''标签部分
            ' Each title cell becomes a dz element. All four groups use the same attributes, and
            ' LoadTemplateXml reads them back in document order into arrays, so the element order
            ' is the cell order.
            For Each cell As GridControl.GridCell In table.TitleCells
                item = xmlDoc.CreateElement("dz")
                item.SetAttribute("name", OrEmpty(cell.name))
                item.SetAttribute("txt", OrEmpty(cell.txt))
                item.SetAttribute("nm", OrEmpty(cell.KeyName))
                item.SetAttribute("gnm", OrEmpty(cell.ColumnLink))
                item.SetAttribute("gh", OrEmpty(cell.BoundIndex))
                item.SetAttribute("ghs", OrEmpty(cell.RowLink))
                ' A cell without a format falls back to the centered default built in Load before
                ' encoding.
                If cell.TextFormat Is Nothing Then
                    cell.TextFormat = defaultFormat
                End If
                item.SetAttribute("df", StringFormatToCode(cell.TextFormat))
                item.SetAttribute("ls", cell.ContentKind.ToString)
                item.SetAttribute("xs", cell.Digits.ToString)
                item.SetAttribute("lsa", cell.ContentVariant.ToString)
                item.SetAttribute("ww", cell.Width * MmPerPixelX / Module1.ScaleY.ToString)
                ' Title cells without a font write no font attribute. The other three groups
                ' instead fall back to the default font from Load.
                If Not cell.font Is Nothing Then
                    converter = New FontConverter
                    Dim scaledFont As New Font(cell.font.FontFamily, cell.font.Size / Module1.ScaleY, cell.font.Style)
                    fontText = converter.ConvertToString(scaledFont) '字体
                    item.SetAttribute("font", fontText)
                End If

                item.SetAttribute("color", cell.forecolor.ToArgb.ToString)
                elem.AppendChild(item)
            Next
            root.AppendChild(elem)
            elem = xmlDoc.CreateElement("cl") ''表头部分
            For Each cell As GridControl.GridCell In table.ContentCells
                item = xmlDoc.CreateElement("dz")
                item.SetAttribute("name", OrEmpty(cell.name))
                item.SetAttribute("txt", OrEmpty(cell.txt))
                item.SetAttribute("nm", OrEmpty(cell.KeyName))
                item.SetAttribute("gnm", OrEmpty(cell.ColumnLink))
                item.SetAttribute("gh", OrEmpty(cell.BoundIndex))
                item.SetAttribute("ghs", OrEmpty(cell.RowLink))
                If cell.TextFormat Is Nothing Then
                    cell.TextFormat = defaultFormat
                End If
                item.SetAttribute("df", StringFormatToCode(cell.TextFormat))
                item.SetAttribute("ls", cell.ContentKind.ToString)
                item.SetAttribute("xs", cell.Digits.ToString)
                item.SetAttribute("lsa", cell.ContentVariant.ToString)
                item.SetAttribute("ww", cell.Width * MmPerPixelX / Module1.ScaleY.ToString)
                If cell.font Is Nothing Then
                    cell.font = defaultFont
                End If
                converter = New FontConverter
                Dim scaledFont As New Font(cell.font.FontFamily, cell.font.Size / Module1.ScaleY, cell.font.Style)
                fontText = converter.ConvertToString(scaledFont) '字体
                item.SetAttribute("font", fontText)
                item.SetAttribute("color", cell.forecolor.ToArgb.ToString)
                elem.AppendChild(item)
            Next
            root.AppendChild(elem)

            elem = xmlDoc.CreateElement("sj1") ''数据部分
            For Each cell As GridControl.GridCell In table.SubRow1Cells
                item = xmlDoc.CreateElement("dz")
                item.SetAttribute("name", OrEmpty(cell.name))
                item.SetAttribute("txt", OrEmpty(cell.txt))
                item.SetAttribute("nm", OrEmpty(cell.KeyName))
                item.SetAttribute("gnm", OrEmpty(cell.ColumnLink))
                item.SetAttribute("gh", OrEmpty(cell.BoundIndex))
                item.SetAttribute("ghs", OrEmpty(cell.RowLink))
                If cell.TextFormat Is Nothing Then
                    cell.TextFormat = defaultFormat
                End If
                item.SetAttribute("df", StringFormatToCode(cell.TextFormat))
                item.SetAttribute("ls", cell.ContentKind.ToString)
                item.SetAttribute("xs", cell.Digits.ToString)
                item.SetAttribute("lsa", cell.ContentVariant.ToString)
                item.SetAttribute("ww", cell.Width * MmPerPixelX / Module1.ScaleY.ToString)
                If cell.font Is Nothing Then
                    cell.font = defaultFont
                End If
                converter = New FontConverter
                Dim scaledFont As New Font(cell.font.FontFamily, cell.font.Size / Module1.ScaleY, cell.font.Style)
                fontText = converter.ConvertToString(scaledFont) '字体
                item.SetAttribute("font", fontText)
                item.SetAttribute("color", cell.forecolor.ToArgb.ToString)
                elem.AppendChild(item)
            Next
            root.AppendChild(elem)

            elem = xmlDoc.CreateElement("sj2") ''数据部分
            For Each cell As GridControl.GridCell In table.SubRow2Cells
                item = xmlDoc.CreateElement("dz")
                item.SetAttribute("name", OrEmpty(cell.name))
                item.SetAttribute("txt", OrEmpty(cell.txt))
                item.SetAttribute("nm", OrEmpty(cell.KeyName))
                item.SetAttribute("gnm", OrEmpty(cell.ColumnLink))
                item.SetAttribute("gh", OrEmpty(cell.BoundIndex))
                item.SetAttribute("ghs", OrEmpty(cell.RowLink))
                If cell.TextFormat Is Nothing Then
                    cell.TextFormat = defaultFormat
                End If
                item.SetAttribute("df", StringFormatToCode(cell.TextFormat))
                item.SetAttribute("ls", cell.ContentKind.ToString)
                item.SetAttribute("xs", cell.Digits.ToString)
                item.SetAttribute("lsa", cell.ContentVariant.ToString)
                item.SetAttribute("ww", cell.Width * MmPerPixelX / Module1.ScaleY.ToString)
                If cell.font Is Nothing Then
                    cell.font = defaultFont
                End If
                converter = New FontConverter
                Dim scaledFont As New Font(cell.font.FontFamily, cell.font.Size / Module1.ScaleY, cell.font.Style)
                fontText = converter.ConvertToString(scaledFont) '字体
                item.SetAttribute("font", fontText)
                item.SetAttribute("color", cell.forecolor.ToArgb.ToString)
                elem.AppendChild(item)
            Next
            root.AppendChild(elem)

            ''保存各打印属性
            elem = xmlDoc.CreateElement("bgs") '保存所有属性菜单
            ' bgs always holds one fixed bg item. LoadTemplateXml does not take any value from it.
            item = xmlDoc.CreateElement("bg") ''控件
            item.SetAttribute("name", "设置票据各属性")
            elem.AppendChild(item)
            root.AppendChild(elem)

            ' The string is returned by assigning to the function name.
            ToXml = xmlDoc.OuterXml
        Catch ex As Exception
            MsgBox("错误：保存票据模板时出现错误。" + vbCrLf + "详情：" + ex.ToString + vbCrLf + "错误号：0X80003", MsgBoxStyle.Critical, "小菜鸟票据软件")
            ' After the message the error is rethrown, so Save's Catch also reports it and stops
            ' before the menu rebuild.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Turns Nothing into "" so SetAttribute always gets a string for cell values that were never
    ''' set.
    ''' </summary>
    Private Function OrEmpty(ByVal text As String) As String
        If text Is Nothing Then
            Return ""
        Else
            Return text
        End If
    End Function
    ''恢复票据模板的XML格式
    ''会有很多值，从模板中自动获取，并不是在模板中能设定的，如页数等
    Public Function LoadTemplateXml(ByVal xml As String) As String
        ' Rebuilds the canvas, logo, fields and grid from a string made by ToXml. The result is ""
        ' both on success and after an error, which is shown in a message box. A failure part-way
        ' leaves whatever was already applied.
        Dim result As String
        Try
            Dim root, node, child As XmlNode
            Dim elem As XmlElement
            Dim xmlDoc As New XmlDocument
            ' With XmlResolver set to Nothing, no external DTD or entity is fetched while loading.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(New StringReader(xml))
            root = xmlDoc.SelectSingleNode("pbzpr") ' 定位票据根目录 pbzpr
            node = root.SelectSingleNode("bh") ''版本号

            elem = node
            result = elem.GetAttribute("var")
            result = elem.GetAttribute("dh")
            node = root.SelectSingleNode("bj") ''背景信息
            elem = node
            Canvas.TemplateName = elem.GetAttribute("bnm")
            Canvas.NewTemplateName = elem.GetAttribute("bnm")
            ' Val gives 0 for a missing or non-numeric attribute, so an absent number loads as 0.
            Canvas.PageWidth = Val(elem.GetAttribute("ww")) ''背景宽
            Canvas.PageHeight = Val(elem.GetAttribute("hh")) ''背景高
            Canvas.TicketsPerSet = FlagToBool(elem.GetAttribute("fs")) ''是否分栏
            Dim value As Single = 0
            Dim converter As New FontConverter
            Dim textFont As Font = converter.ConvertFromString(elem.GetAttribute("fnt")) '字体
            Canvas.TextFont = textFont
            Canvas.TextColor = Color.FromArgb(Val(elem.GetAttribute("fntc")))

            Canvas.HorizontalStack = FlagToBool(elem.GetAttribute("ft")) ''是否在打印前显示打印属性
            Canvas.ShowBitmap = FlagToBool(elem.GetAttribute("bmtf"))

            Canvas.LeftMargin = Val(elem.GetAttribute("zbj")) ''整体左边界
            Canvas.TopMargin = Val(elem.GetAttribute("sbj")) ''整体上边界

            ' The background picture is fetched from the workbook, by the shape name stored in bm,
            ' only when the template shows one.
            If Canvas.ShowBitmap Then '与纸张模式和背景图片有关。
                backgroundName = elem.GetAttribute("bm") ''背景工作表中的图片名称
                Canvas.Picture = ReceiptData.LoadBackgroundImage(backgroundName)
                Canvas.DataFileName = backgroundName
                Canvas.PrintHeader = FlagToBool(elem.GetAttribute("dt")) '是否打印背景图片
            Else
            End If

            'logo 保存LOGO信息
            logo.Visible = FlagToBool(elem.GetAttribute("lodt")) '是否显示LOGO
            ' Stored millimetres turn back into pixels. Example: lotop 5.29 at 0.2646 mm/px and
            ' ScaleY 1 gives 20 px. A zero or missing value keeps the logo's current bound, 20,20
            ' from Load.
            value = Val(elem.GetAttribute("lotop")) / MmPerPixelX * ScaleY
            If value <> 0 Then logo.Top = value ''logo的顶部
            value = Val(elem.GetAttribute("loleft")) / MmPerPixelX * ScaleY
            If value <> 0 Then logo.Left = value
            value = Val(elem.GetAttribute("lowidth")) / MmPerPixelX * ScaleY
            If value <> 0 Then logo.Width = value
            value = Val(elem.GetAttribute("loheight")) / MmPerPixelX * ScaleY
            If value <> 0 Then logo.Height = value

            logo.DataFileName = elem.GetAttribute("lobm") ''logo在工作表中的图片名称
            If logo.DataFileName <> "" Then
                logo.BackgroundImage = ReceiptData.LoadBackgroundImage(logo.DataFileName)
            End If

            node = root.SelectSingleNode("kjs") ''控件信息
            ' Each kj element becomes a new field with the same four handlers as a toolbar-made
            ' field. selectedField ends on the last field loaded.
            For Each child In node.ChildNodes
                Dim field As New ResizableControl
                elem = CType(child, XmlElement)
                field.Name = elem.GetAttribute("name")

                Dim fieldConverter As New FontConverter
                Dim fieldFont As Font = fieldConverter.ConvertFromString(elem.GetAttribute("font")) '字体
                field.Font = fieldFont
                field.ForeColor = Color.FromArgb(Val(elem.GetAttribute("color")))
                field.BorderWidth = Val(elem.GetAttribute("bg"))
                field.DisplayText = elem.GetAttribute("txt")
                field.Mode = Val(elem.GetAttribute("ms"))
                field.KeyName = elem.GetAttribute("nm")
                field.ColumnLink = elem.GetAttribute("gnm")
                field.GroupHeight = Val(elem.GetAttribute("gh"))
                field.RowLink = elem.GetAttribute("ghs")
                field.ContentKind = Val(elem.GetAttribute("ls"))
                field.Digits = Val(elem.GetAttribute("xs"))
                field.ContentVariant = Val(elem.GetAttribute("lsa"))
                field.Top = Val(elem.GetAttribute("top")) / MmPerPixelX * ScaleY
                field.Left = Val(elem.GetAttribute("left")) / MmPerPixelX * ScaleY

                field.Width = Val(elem.GetAttribute("width")) / MmPerPixelX * ScaleY
                field.Height = Val(elem.GetAttribute("height")) / MmPerPixelX * ScaleY
                ' The format is assigned after the field is on the panel, and Mode is reset to 0
                ' whatever ms held.
                Canvas.ImagePanel.Controls.Add(field)

                field.TextFormat = ToStringFormat(elem.GetAttribute("df"))
                field.Mode = 0
                AddHandler field.BoundsChanged, AddressOf Field_BoundsChanged
                AddHandler field.Click, AddressOf Field_Click
                AddHandler field.Enter, AddressOf Field_Enter
                AddHandler field.Leave, AddressOf Field_Leave
                field.BringToFront()
                selectedField = field
            Next
            ' The grid is hidden while it is rebuilt. The visibility read from tf is applied only
            ' after all cell groups are in place.
            table.Visible = False
            node = root.SelectSingleNode("tab") ''表格的信息
            elem = node
            Dim tableVisible As Boolean = FlagToBool(elem.GetAttribute("tf"))
            table.BorderKind = Val(elem.GetAttribute("bg"))
            table.LineStyle = Val(elem.GetAttribute("bgi"))
            table.ColumnCount = Val(elem.GetAttribute("zl")) ''总列数
            table.RowCount = Val(elem.GetAttribute("zh")) ''总行数
            table.HasTitleRow = FlagToBool(elem.GetAttribute("tsl"))
            table.TitleRowHeight = Val(elem.GetAttribute("slh")) / MmPerPixelX * ScaleY
            table.HasSubRow1 = FlagToBool(elem.GetAttribute("tsj1")) '是否分页拆分
            table.SubRow1Height = Val(elem.GetAttribute("sth1")) / MmPerPixelX * ScaleY
            table.SubRow1Columns = Val(elem.GetAttribute("sths1"))
            table.HasSubRow2 = FlagToBool(elem.GetAttribute("tsj2"))
            table.SubRow2Height = Val(elem.GetAttribute("sth2")) / MmPerPixelX * ScaleY
            table.SubRow2Columns = Val(elem.GetAttribute("sths2"))

            table.Top = Val(elem.GetAttribute("top")) / MmPerPixelX * ScaleY
            table.Left = Val(elem.GetAttribute("left")) / MmPerPixelX * ScaleY
            table.Width = Val(elem.GetAttribute("width")) / MmPerPixelX * ScaleY
            table.Height = Val(elem.GetAttribute("height")) / MmPerPixelX * ScaleY

            ' Array sizes come from the counts just read: title and content rows hold ColumnCount
            ' cells, and the two total rows their own column counts. A count of 0 gives an empty
            ' array. More dz elements than slots raise an index error, which the outer Catch
            ' reports.
            Dim titleCells(table.ColumnCount - 1) As GridControl.GridCell
            Dim contentCells(table.ColumnCount - 1) As GridControl.GridCell
            Dim subRow1Cells(table.SubRow1Columns - 1) As GridControl.GridCell
            Dim subRow2Cells(table.SubRow2Columns - 1) As GridControl.GridCell
            '标签
            node = root.SelectSingleNode("bq") ''标签部分
            Dim index As Short = 0
            For Each child In node.ChildNodes
                elem = CType(child, XmlElement)
                titleCells(index).name = elem.GetAttribute("name")
                titleCells(index).txt = elem.GetAttribute("txt")
                titleCells(index).KeyName = elem.GetAttribute("nm")
                titleCells(index).ColumnLink = elem.GetAttribute("gnm")
                ' BoundIndex takes the attribute text as stored, without Val.
                titleCells(index).BoundIndex = elem.GetAttribute("gh")
                titleCells(index).RowLink = elem.GetAttribute("ghs")
                titleCells(index).TextFormat = ToStringFormat(elem.GetAttribute("df"))
                titleCells(index).ContentKind = Val(elem.GetAttribute("ls"))
                titleCells(index).Digits = Val(elem.GetAttribute("xs"))
                titleCells(index).ContentVariant = Val(elem.GetAttribute("lsa"))
                titleCells(index).Width = Val(elem.GetAttribute("ww")) / MmPerPixelX * ScaleY
                converter = New FontConverter
                Dim cellFont As Font = converter.ConvertFromString(elem.GetAttribute("font")) '字体
                titleCells(index).font = cellFont
                titleCells(index).forecolor = Color.FromArgb(Val(elem.GetAttribute("color")))
                index += 1
            Next

            node = root.SelectSingleNode("cl") ''表头部分
            ''使用自定义表头
            index = 0
            For Each child In node.ChildNodes
                elem = CType(child, XmlElement)
                contentCells(index).name = elem.GetAttribute("name")
                contentCells(index).txt = elem.GetAttribute("txt")
                contentCells(index).KeyName = elem.GetAttribute("nm")
                contentCells(index).ColumnLink = elem.GetAttribute("gnm")
                contentCells(index).BoundIndex = elem.GetAttribute("gh")
                contentCells(index).RowLink = elem.GetAttribute("ghs")
                contentCells(index).TextFormat = ToStringFormat(elem.GetAttribute("df"))
                contentCells(index).ContentKind = Val(elem.GetAttribute("ls"))
                contentCells(index).Digits = Val(elem.GetAttribute("xs"))
                contentCells(index).ContentVariant = Val(elem.GetAttribute("lsa"))
                contentCells(index).Width = Val(elem.GetAttribute("ww")) / MmPerPixelX * ScaleY
                converter = New FontConverter
                Dim cellFont As Font = converter.ConvertFromString(elem.GetAttribute("font")) '字体
                contentCells(index).font = cellFont
                contentCells(index).forecolor = Color.FromArgb(Val(elem.GetAttribute("color")))
                index += 1
            Next
            node = root.SelectSingleNode("sj1") ''表内容部分
            index = 0
            For Each child In node.ChildNodes
                elem = CType(child, XmlElement)
                subRow1Cells(index).name = elem.GetAttribute("name")
                subRow1Cells(index).txt = elem.GetAttribute("txt")
                subRow1Cells(index).KeyName = elem.GetAttribute("nm")
                subRow1Cells(index).ColumnLink = elem.GetAttribute("gnm")
                subRow1Cells(index).BoundIndex = elem.GetAttribute("gh")
                subRow1Cells(index).RowLink = elem.GetAttribute("ghs")
                subRow1Cells(index).TextFormat = ToStringFormat(elem.GetAttribute("df"))
                subRow1Cells(index).ContentKind = Val(elem.GetAttribute("ls"))
                subRow1Cells(index).Digits = Val(elem.GetAttribute("xs"))
                subRow1Cells(index).ContentVariant = Val(elem.GetAttribute("lsa"))
                subRow1Cells(index).Width = Val(elem.GetAttribute("ww")) / MmPerPixelX * ScaleY
                converter = New FontConverter
                Dim cellFont As Font = converter.ConvertFromString(elem.GetAttribute("font")) '字体
                subRow1Cells(index).font = cellFont
                subRow1Cells(index).forecolor = Color.FromArgb(Val(elem.GetAttribute("color")))
                index += 1
            Next

            node = root.SelectSingleNode("sj2") ''表内容部分
            index = 0
            For Each child In node.ChildNodes
                elem = CType(child, XmlElement)
                subRow2Cells(index).name = elem.GetAttribute("name")
                subRow2Cells(index).txt = elem.GetAttribute("txt")
                subRow2Cells(index).KeyName = elem.GetAttribute("nm")
                subRow2Cells(index).ColumnLink = elem.GetAttribute("gnm")
                subRow2Cells(index).BoundIndex = elem.GetAttribute("gh")
                subRow2Cells(index).RowLink = elem.GetAttribute("ghs")
                subRow2Cells(index).TextFormat = ToStringFormat(elem.GetAttribute("df"))
                subRow2Cells(index).ContentKind = Val(elem.GetAttribute("ls"))
                subRow2Cells(index).Digits = Val(elem.GetAttribute("xs"))
                subRow2Cells(index).ContentVariant = Val(elem.GetAttribute("lsa"))
                subRow2Cells(index).Width = Val(elem.GetAttribute("ww")) / MmPerPixelX * ScaleY
                converter = New FontConverter
                Dim cellFont As Font = converter.ConvertFromString(elem.GetAttribute("font")) '字体
                subRow2Cells(index).font = cellFont
                subRow2Cells(index).forecolor = Color.FromArgb(Val(elem.GetAttribute("color")))
                index += 1
            Next
            '各项生成后将其置入
            table.TitleCells = titleCells
            table.ContentCells = contentCells
            table.SubRow1Cells = subRow1Cells
            table.SubRow2Cells = subRow2Cells
            table.Visible = tableVisible

            node = root.SelectSingleNode("bgs") ''属生信息
            For Each child In root.ChildNodes
                elem = CType(child, XmlElement)

            Next


            result = ""
        Catch ex As Exception
            MsgBox("错误：读取票据模板时出现错误。" + vbCrLf + "详情：" + ex.ToString + vbCrLf + "错误号：0X80005", MsgBoxStyle.Critical, "小菜鸟票据软件")
            result = ""
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Decodes a Base64 string into a Bitmap read from a MemoryStream. The stream stays open, as a
    ''' Bitmap made from a stream needs it for its lifetime. Text that is not valid Base64 raises a
    ''' FormatException from Convert.
    ''' </summary>
    Public Function PictureFromBase64(ByVal base64 As String) As Bitmap
        '恢复图片用

        Dim bytes() As Byte = Convert.FromBase64String(base64)

        Dim stream As New MemoryStream(bytes)
        Dim picture As New Bitmap(stream)

        Return picture
    End Function

    Private Sub 按控件名称显示ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 按控件名称显示ToolStripMenuItem.Click
        ' Switches the canvas to drawing field names. Nothing happens if names are already shown.
        If Module1.ShowSampleData = False Then Exit Sub
        DisplayModeButton.Text = "按打印名称显示"
        Module1.ShowSampleData = False
        Canvas.Refresh()
    End Sub

    Private Sub 按例子数据显示ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 按例子数据显示ToolStripMenuItem.Click
        ' Switches the canvas to drawing sample data. Nothing happens if sample data is already
        ' shown.
        If Module1.ShowSampleData Then Exit Sub
        DisplayModeButton.Text = "按实际打印显示"
        Module1.ShowSampleData = True
        Canvas.Refresh()
    End Sub

    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        ' Closing raises the Closed event, which saves the template.
        Me.Close()
    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        ' Saves first, so PrintForm finds the current template under TemplateName. After a
        ' completed print the chosen margins become the template's margins, stored as zbj and sbj
        ' by the next save.
        Save() ''保存
        Dim dialog As New PrintForm
        dialog.BillName = Canvas.TemplateName
        dialog.ShowDialog()

        ''启用打印测试
        PrintTestEnabled = True
        If dialog.BillPrinted Then
            Canvas.LeftMargin = dialog.LeftMarginBox.Value
            Canvas.TopMargin = dialog.TopMarginBox.Value
        End If

    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        System.Diagnostics.Process.Start("http://www.receipt-help.example/help/xclsy.aspx")
    End Sub
    '属性测试
    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Writes the current XML into a workbook property and shows its length in characters.
        Dim st As String = ToXml()
        TestProperties(st)
        MsgBox(st.Length.ToString)
    End Sub
    ''' <summary>
    ''' Stores the XML in the active workbook's custom property "Project Name". Any existing
    ''' property of that name is deleted first, so Add does not meet a duplicate name.
    ''' </summary>
    Private Sub TestProperties(ByVal xml As String)
        Dim app As Microsoft.Office.Interop.Excel.Application = ReceiptData.app
        Dim docprops As Microsoft.Office.Core.DocumentProperties
        docprops = app.ActiveWorkbook.CustomDocumentProperties

        If ReadDocumentProperty("Project Name") Is Nothing Then
        Else
            docprops("Project Name").Delete()
        End If

        docprops.Add("Project Name", False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, xml)
    End Sub
    ''' <summary>
    ''' Searches the active workbook's custom properties by name and returns the first match's value
    ''' as text, or Nothing when none matches.
    ''' </summary>
    Private Function ReadDocumentProperty(ByVal propertyName As String) As String
        ' Get value of requested custom property
        Dim app As Microsoft.Office.Interop.Excel.Application = ReceiptData.app
        Dim docprops As Microsoft.Office.Core.DocumentProperties = app.ActiveWorkbook.CustomDocumentProperties
        For Each docprop As Microsoft.Office.Core.DocumentProperty In docprops
            If docprop.Name = propertyName Then
                Return docprop.Value.ToString
            End If
        Next
        Return Nothing ' Property not found
    End Function
    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim st As String = ReadDocumentProperty("Project Name")
        MsgBox(st.Length.ToString)
        MsgBox(st)

    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        ' Each zoom item sets ScaleY, relabels the button and calls ApplyZoom. Stored lengths and
        ' font sizes are divided by ScaleY, so zooming does not change what is saved.
        ScaleY = 0.5
        ToolStripSplitButton1.Text = "缩放比例0.5"
        ApplyZoom()
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        ScaleY = 0.75
        ToolStripSplitButton1.Text = "缩放比例0.75"
        ApplyZoom()
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        ScaleY = 1
        ToolStripSplitButton1.Text = "缩放比例1.0"
        ApplyZoom()
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        ScaleY = 1.5
        ToolStripSplitButton1.Text = "缩放比例1.5"
        ApplyZoom()
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        ScaleY = 2
        ToolStripSplitButton1.Text = "缩放比例2.0"
        ApplyZoom()
    End Sub

    Private Sub 绽放比例20ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 绽放比例20ToolStripMenuItem.Click
        ScaleY = 3
        ToolStripSplitButton1.Text = "缩放比例3.0"
        ApplyZoom()
    End Sub
    Private Sub ApplyZoom()
        ' Passes the current ScaleY to both rulers, the canvas, every field on the image panel,
        ' the grid and the logo. The Try skips any child that is not a field and the index one
        ' past the last child.
        HorizontalRuler.Scale = ScaleY
        VerticalRuler.Scale = ScaleY
        Canvas.Scale = ScaleY
        Dim field As ResizableControl
        For index As Short = 0 To Canvas.ImagePanel.Controls.Count
            Try
                field = Canvas.ImagePanel.Controls(index)
                field.ScaleFactor = ScaleY
            Catch ex As Exception

            End Try
        Next
        table.ScaleFactor = ScaleY
        logo.Scale = ScaleY
    End Sub
    ''启用智能对齐
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        ' Turns smart alignment on through the shared IsAutoLayout flag, which Load reads to label
        ' this button.
        ToolStripDropDownButton1.Text = "启用智能对齐"
        Module1.IsAutoLayout = True
    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        ToolStripDropDownButton1.Text = " 禁用智能对齐"
        Module1.IsAutoLayout = False
    End Sub

    Private Sub TemplateDesignerForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Every close saves, so edits are kept without asking. A save error is shown by Save, and
        ' the form still closes.
        Save()
    End Sub

    Private Sub ToolStripButton9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click
        ' Edits whether the logo is shown and its picture. Unlike the other dialogs here,
        ' acceptance is signalled by an empty Text.
        Dim dialog As New Form12
        dialog.EnableLogoCheck.Checked = logo.Visible
        dialog.LogoBitmap = logo.BackgroundImage
        dialog.ShowDialog()
        If dialog.Text = "" Then
            logo.Visible = dialog.EnableLogoCheck.Checked
            logo.BackgroundImage = dialog.LogoBitmap
        End If

    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        ' 表格设置
        Dim dialog As New Form10
        ' Fills the grid settings dialog with the grid's current values. The second total row
        ' checkbox is usable only while the first is checked.
        dialog.EnableTableCheckBox.Checked = table.Visible
        dialog.TotalColumnCount.Value = table.ColumnCount
        dialog.TotalRowCount.Value = table.RowCount
        dialog.OuterBorderStyle.SelectedIndex = table.BorderKind
        dialog.InnerBorderStyle.SelectedIndex = table.LineStyle

        dialog.HasHeaderCheckBox.Checked = table.HasTitleRow
        dialog.HasTotalRow1CheckBox.Checked = table.HasSubRow1 ''表格分页拆分

        dialog.HasTotalRow2CheckBox.Checked = table.HasSubRow2 ''表格分页拆分

        dialog.TotalRow1Columns.Value = table.SubRow1Columns
        dialog.TotalRow2Columns.Value = table.SubRow2Columns
        dialog.HasTotalRow2CheckBox.Enabled = dialog.HasTotalRow1CheckBox.Checked
        dialog.ShowDialog()
        If dialog.Text = "ok" Then
            table.Visible = dialog.EnableTableCheckBox.Checked
            table.ColumnCount = dialog.TotalColumnCount.Value
            table.RowCount = dialog.TotalRowCount.Value
            table.BorderKind = dialog.OuterBorderStyle.SelectedIndex
            table.LineStyle = dialog.InnerBorderStyle.SelectedIndex
            table.HasTitleRow = dialog.HasHeaderCheckBox.Checked
            table.HasSubRow1 = dialog.HasTotalRow1CheckBox.Checked ''表格分页拆分
            ' A second total row cannot exist without the first, so it is cleared whenever the
            ' first is off.
            If table.HasSubRow1 Then ''表格分页拆分
                table.HasSubRow2 = dialog.HasTotalRow2CheckBox.Checked ''表格分页拆分
            Else
                table.HasSubRow2 = False
            End If

            table.SubRow1Columns = dialog.TotalRow1Columns.Value
            table.SubRow2Columns = dialog.TotalRow2Columns.Value
        End If
        ' The dialog is disposed here because it is shown modally and not used again.
        dialog.Dispose()
    End Sub

    Private Sub Canvas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Canvas.Load

    End Sub


    Private Sub setgh()

    End Sub
    Private Sub FillLinkBoxes()
        ' Refills the column and row link lists for the current selection. Item text is what gets
        ' stored as a link, and ColumnLinkIndex and RowLinkIndex match it exactly, so changing the
        ' wording or order changes how existing templates load.
        Select Case selectionKind
            ' With nothing selected, or the logo selected, both lists are emptied and disabled.
            Case -1
                ColumnLinkBox.Items.Clear()
                ColumnLinkBox.Enabled = False
                RowLinkBox.Items.Clear()
                RowLinkBox.Enabled = False
            Case 2
                ColumnLinkBox.Items.Clear()
                ColumnLinkBox.Enabled = False
                RowLinkBox.Items.Clear()
                RowLinkBox.Enabled = False

            ' Field mode offers 4 special entries plus columns A to Z, 30 in all, and 3 special
            ' entries plus rows 1 to 39, 42 in all. CopyField steps through this row list.
            Case 0
                ColumnLinkBox.Items.Clear()
                ColumnLinkBox.Items.Add("无关联列   直接打印名称")
                ColumnLinkBox.Items.Add("行统计     打印选择的行数")
                ColumnLinkBox.Items.Add("行分页统计 打印分页行数")
                ColumnLinkBox.Items.Add("页码       如打印第1页共几页")
                ColumnLinkBox.Items.Add("A列")
                ColumnLinkBox.Items.Add("B列")
                ColumnLinkBox.Items.Add("C列")
                ColumnLinkBox.Items.Add("D列")
                ColumnLinkBox.Items.Add("E列")
                ColumnLinkBox.Items.Add("F列")
                ColumnLinkBox.Items.Add("G列")
                ColumnLinkBox.Items.Add("H列")
                ColumnLinkBox.Items.Add("I列")
                ColumnLinkBox.Items.Add("J列")
                ColumnLinkBox.Items.Add("K列")
                ColumnLinkBox.Items.Add("L列")
                ColumnLinkBox.Items.Add("M列")
                ColumnLinkBox.Items.Add("N列")
                ColumnLinkBox.Items.Add("O列")
                ColumnLinkBox.Items.Add("P列")
                ColumnLinkBox.Items.Add("Q列")
                ColumnLinkBox.Items.Add("R列")
                ColumnLinkBox.Items.Add("S列")
                ColumnLinkBox.Items.Add("T列")
                ColumnLinkBox.Items.Add("U列")
                ColumnLinkBox.Items.Add("V列")
                ColumnLinkBox.Items.Add("W列")
                ColumnLinkBox.Items.Add("X列")
                ColumnLinkBox.Items.Add("Y列")
                ColumnLinkBox.Items.Add("Z列")
                ColumnLinkBox.Enabled = True
                ''设置选择的行 列总求和
                RowLinkBox.Items.Clear()
                RowLinkBox.Items.Add("空 无关联")
                RowLinkBox.Items.Add("列总求和   打印总合计")
                RowLinkBox.Items.Add("列分页求和 打印分页合计")
                RowLinkBox.Items.Add("第1行      打印当前选择列中的第1行数据")
                RowLinkBox.Items.Add("第2行")
                RowLinkBox.Items.Add("第3行")
                RowLinkBox.Items.Add("第4行")
                RowLinkBox.Items.Add("第5行")
                RowLinkBox.Items.Add("第6行")
                RowLinkBox.Items.Add("第7行")
                RowLinkBox.Items.Add("第8行")
                RowLinkBox.Items.Add("第9行")
                RowLinkBox.Items.Add("第10行")
                RowLinkBox.Items.Add("第11行")
                RowLinkBox.Items.Add("第12行")
                RowLinkBox.Items.Add("第13行")
                RowLinkBox.Items.Add("第14行")
                RowLinkBox.Items.Add("第15行")
                RowLinkBox.Items.Add("第16行")
                RowLinkBox.Items.Add("第17行")
                RowLinkBox.Items.Add("第18行")
                RowLinkBox.Items.Add("第19行")
                RowLinkBox.Items.Add("第20行")
                RowLinkBox.Items.Add("第21行")
                RowLinkBox.Items.Add("第22行")
                RowLinkBox.Items.Add("第23行")
                RowLinkBox.Items.Add("第24行")
                RowLinkBox.Items.Add("第25行")
                RowLinkBox.Items.Add("第26行")
                RowLinkBox.Items.Add("第27行")
                RowLinkBox.Items.Add("第28行")
                RowLinkBox.Items.Add("第29行")
                RowLinkBox.Items.Add("第30行")
                RowLinkBox.Items.Add("第31行")
                RowLinkBox.Items.Add("第32行")
                RowLinkBox.Items.Add("第33行")
                RowLinkBox.Items.Add("第34行")
                RowLinkBox.Items.Add("第35行")
                RowLinkBox.Items.Add("第36行")
                RowLinkBox.Items.Add("第37行")
                RowLinkBox.Items.Add("第38行")
                RowLinkBox.Items.Add("第39行")
                RowLinkBox.Enabled = True
            Case 1
                Select Case table.SelectedGroup
                    ' Group 0 cells can print only their name: a single no-link column entry is
                    ' selected and both lists are disabled.
                    Case 0 ''不管
                        ColumnLinkBox.Items.Clear()
                        ColumnLinkBox.Items.Add("无关联列   直接打印名称")
                        ColumnLinkBox.SelectedIndex = 0
                        ColumnLinkBox.Enabled = False
                        RowLinkBox.Items.Clear()
                        RowLinkBox.Enabled = False
                    ' Group 1 offers numbering and columns A to Z, 29 entries. The row list holds
                    ' only the no-link and row fill entries and stays disabled;
                    ' ColumnLinkBox_SelectedIndexChanged sets the row fill itself.
                    Case 1
                        ColumnLinkBox.Items.Clear()
                        ColumnLinkBox.Items.Add("空 无关联")
                        ColumnLinkBox.Items.Add("序号填充1  如在表格中打印 1 2 3")
                        ColumnLinkBox.Items.Add("序号填充2  如在表格中打印 1. 2. 3.")
                        ColumnLinkBox.Items.Add("A列")
                        ColumnLinkBox.Items.Add("B列")
                        ColumnLinkBox.Items.Add("C列")
                        ColumnLinkBox.Items.Add("D列")
                        ColumnLinkBox.Items.Add("E列")
                        ColumnLinkBox.Items.Add("F列")
                        ColumnLinkBox.Items.Add("G列")
                        ColumnLinkBox.Items.Add("H列")
                        ColumnLinkBox.Items.Add("I列")
                        ColumnLinkBox.Items.Add("J列")
                        ColumnLinkBox.Items.Add("K列")
                        ColumnLinkBox.Items.Add("L列")
                        ColumnLinkBox.Items.Add("M列")
                        ColumnLinkBox.Items.Add("N列")
                        ColumnLinkBox.Items.Add("O列")
                        ColumnLinkBox.Items.Add("P列")
                        ColumnLinkBox.Items.Add("Q列")
                        ColumnLinkBox.Items.Add("R列")
                        ColumnLinkBox.Items.Add("S列")
                        ColumnLinkBox.Items.Add("T列")
                        ColumnLinkBox.Items.Add("U列")
                        ColumnLinkBox.Items.Add("V列")
                        ColumnLinkBox.Items.Add("W列")
                        ColumnLinkBox.Items.Add("X列")
                        ColumnLinkBox.Items.Add("Y列")
                        ColumnLinkBox.Items.Add("Z列")
                        ColumnLinkBox.Enabled = True

                        ''设置选择的行 列总求和

                        RowLinkBox.Items.Clear()
                        RowLinkBox.Items.Add("空 无关联")
                        RowLinkBox.Items.Add("表格行填充 在表格内容中行数递增填充")
                        RowLinkBox.SelectedIndex = 0
                        RowLinkBox.Enabled = False
                    ' Groups 2 and 3 get the same lists: 29 column entries, and 4 row entries
                    ' ending at 第1行.
                    Case 2
                        ColumnLinkBox.Items.Clear()
                        ColumnLinkBox.Items.Add("无关联列   直接打印名称")
                        ColumnLinkBox.Items.Add("行统计     打印选择的行数")
                        ColumnLinkBox.Items.Add("行分页统计 打印分页行数")
                        ColumnLinkBox.Items.Add("A列")
                        ColumnLinkBox.Items.Add("B列")
                        ColumnLinkBox.Items.Add("C列")
                        ColumnLinkBox.Items.Add("D列")
                        ColumnLinkBox.Items.Add("E列")
                        ColumnLinkBox.Items.Add("F列")
                        ColumnLinkBox.Items.Add("G列")
                        ColumnLinkBox.Items.Add("H列")
                        ColumnLinkBox.Items.Add("I列")
                        ColumnLinkBox.Items.Add("J列")
                        ColumnLinkBox.Items.Add("K列")
                        ColumnLinkBox.Items.Add("L列")
                        ColumnLinkBox.Items.Add("M列")
                        ColumnLinkBox.Items.Add("N列")
                        ColumnLinkBox.Items.Add("O列")
                        ColumnLinkBox.Items.Add("P列")
                        ColumnLinkBox.Items.Add("Q列")
                        ColumnLinkBox.Items.Add("R列")
                        ColumnLinkBox.Items.Add("S列")
                        ColumnLinkBox.Items.Add("T列")
                        ColumnLinkBox.Items.Add("U列")
                        ColumnLinkBox.Items.Add("V列")
                        ColumnLinkBox.Items.Add("W列")
                        ColumnLinkBox.Items.Add("X列")
                        ColumnLinkBox.Items.Add("Y列")
                        ColumnLinkBox.Items.Add("Z列")
                        ColumnLinkBox.Enabled = True

                        ''设置选择的行 列总求和
                        RowLinkBox.Items.Clear()
                        RowLinkBox.Items.Add("空 无关联")
                        RowLinkBox.Items.Add("列总求和   打印总合计")
                        RowLinkBox.Items.Add("列分页求和 打印分页合计")
                        RowLinkBox.Items.Add("第1行      打印当前选择列中的第1行数据")
                        RowLinkBox.Enabled = True
                    Case 3
                        ColumnLinkBox.Items.Clear()
                        ColumnLinkBox.Items.Add("无关联列   直接打印名称")
                        ColumnLinkBox.Items.Add("行统计     打印选择的行数")
                        ColumnLinkBox.Items.Add("行分页统计 打印分页行数")
                        ColumnLinkBox.Items.Add("A列")
                        ColumnLinkBox.Items.Add("B列")
                        ColumnLinkBox.Items.Add("C列")
                        ColumnLinkBox.Items.Add("D列")
                        ColumnLinkBox.Items.Add("E列")
                        ColumnLinkBox.Items.Add("F列")
                        ColumnLinkBox.Items.Add("G列")
                        ColumnLinkBox.Items.Add("H列")
                        ColumnLinkBox.Items.Add("I列")
                        ColumnLinkBox.Items.Add("J列")
                        ColumnLinkBox.Items.Add("K列")
                        ColumnLinkBox.Items.Add("L列")
                        ColumnLinkBox.Items.Add("M列")
                        ColumnLinkBox.Items.Add("N列")
                        ColumnLinkBox.Items.Add("O列")
                        ColumnLinkBox.Items.Add("P列")
                        ColumnLinkBox.Items.Add("Q列")
                        ColumnLinkBox.Items.Add("R列")
                        ColumnLinkBox.Items.Add("S列")
                        ColumnLinkBox.Items.Add("T列")
                        ColumnLinkBox.Items.Add("U列")
                        ColumnLinkBox.Items.Add("V列")
                        ColumnLinkBox.Items.Add("W列")
                        ColumnLinkBox.Items.Add("X列")
                        ColumnLinkBox.Items.Add("Y列")
                        ColumnLinkBox.Items.Add("Z列")
                        ColumnLinkBox.Enabled = True

                        ''设置选择的行 列总求和
                        RowLinkBox.Items.Clear()
                        RowLinkBox.Items.Add("空 无关联")
                        RowLinkBox.Items.Add("列总求和   打印总合计")
                        RowLinkBox.Items.Add("列分页求和 打印分页合计")
                        RowLinkBox.Items.Add("第1行      打印当前选择列中的第1行数据")
                        RowLinkBox.Enabled = True
                End Select
        End Select
    End Sub

    Private Sub ToolStripSplitButton1_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButton1.ButtonClick

    End Sub

    Private Sub NameBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameBox.TextChanged
    End Sub
End Class
