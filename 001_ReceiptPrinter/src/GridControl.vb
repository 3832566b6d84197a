''' <summary>
''' Draws a table as a WinForms user control: an optional title row, evenly split data rows and up
''' to two bottom sub rows, with column widths kept in GridCell arrays. The layout setters store a
''' value and repaint, and OnPaint draws lines, handles in mode 1, cell text through DrawCell and a
''' tint over the selection. Mouse handlers share Mode, activeHandle and the drag fields: a press
''' selects a cell and may start moving or resizing the control, snapping to sibling edges captured
''' on Enter, or dragging a row or column line. Resize refits every column array so its widths add
''' to Width - 1.
''' </summary>
Public Class GridControl

    '鼠标是否移动到了sb上 0~7左上-上-右上-右-右下-下-左下-左+10=8可变大10x10 9=13x6 10=6x13宽 -1不在
    Dim activeHandle As Short = -1
    ''' <summary>
    ''' minimumRowHeight is the least height for a data row or band while dragging row lines, and minimumColumnWidth the least
    ''' column width used when fitting columns.
    ''' </summary>
    Dim minimumRowHeight As Single = 10 '高，宽
    Dim minimumColumnWidth As Single = 15
    ''' <summary>
    ''' rescaling is True only while ApplyScale rescales. Setting Bounds and Font there triggers repaints, and
    ''' OnPaint skips them so half-scaled sizes are never drawn.
    ''' </summary>
    Dim rescaling As Boolean = False
    ''' <summary>
    ''' A value type, so reading an element of any cell array gives a copy, and edits must be stored
    ''' back through the array or the SelectedCell setter. A font of Nothing and a forecolor with
    ''' alpha 0 stand for CellFont and CellForeColor, which DrawCells writes into the array at the
    ''' first draw. Width counts for title and sub row cells; content cells are laid out with the
    ''' widths of TitleCells.
    ''' </summary>
    Public Structure GridCell
        Dim name, txt As String
        Dim KeyName As String
        Dim ColumnLink As String
        Dim BoundIndex As Short
        Dim RowLink As String
        Dim TextFormat As StringFormat
        Dim ContentKind, Digits, ContentVariant As Short
        Dim Width As Single
        Dim font As Font
        Dim forecolor As Color
    End Structure
    ''' <summary>
    ''' Last cell handed out or stored by SelectedCell; the getter reloads it from the arrays.
    ''' </summary>
    Dim _selectedCell As GridCell
    ''' <summary>
    ''' FitTitleColumns keeps TitleCells and ContentCells at ColumnCount elements; the sub row fit
    ''' routines keep SubRow1Cells at SubRow1Columns and SubRow2Cells at SubRow2Columns.
    ''' SubRow2Cells stays Nothing until FitSubRow2Columns first runs, because SplitColumnsEvenly
    ''' sizes it only when HasSubRow2 is True.
    ''' </summary>
    Public TitleCells(), ContentCells(), SubRow1Cells(), SubRow2Cells() As GridCell
    ''' <summary>
    ''' In mode 0, MouseMove returns at once. MouseEnter turns 0 into 2, where hovering only sets
    ''' cursors. A left press in mode 2, or Enter, gives 1: handles are drawn there and the control
    ''' can be dragged. Leave turns 1 back into 0.
    ''' </summary>
    Dim _mode As Short = 0 '鼠标状态 主 0 正常 1选择大小的4 2
    Public Property Mode As Short
        Get
            Return _mode
        End Get
        Set(value As Short)
            _mode = value
            Me.Refresh()
        End Set
    End Property
    Dim _borderKind As Short = 0 '边框 主 0 没有边框 1单边框 2带背影
    ''' <summary>
    ''' DrawBorder reads it: 0 draws a dotted outline, 1 a single solid outline and 2 two solid
    ''' outlines on adjacent pixels. The setter repaints at once.
    ''' </summary>
    Public Property BorderKind As Short
        Get
            Return _borderKind
        End Get
        Set(value As Short)
            _borderKind = value
            Me.Refresh()
        End Set
    End Property
    Dim _lineStyle As Short = 0 '标斜线 主 0 没有 1标题 2余行 3两者
    ''' <summary>
    ''' DrawHorizontalLines and DrawVerticalLines read it. 0 makes every line dotted and 1 every
    ''' line solid. With 2 the horizontal band lines are solid and the lines between data rows
    ''' dotted; with 3 every horizontal line is solid. Column lines are dotted for every value
    ''' except 1.
    ''' </summary>
    Public Property LineStyle As Short
        Get
            Return _lineStyle
        End Get
        Set(value As Short)
            _lineStyle = value
            Me.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' _appliedScale holds the factor already applied, and ApplyScale scales every size by _scale / _appliedScale. Example:
    ''' going from 1 to 1.5 turns a 40 wide column into 60, and going back to 1 gives 60 / 1.5 * 1 =
    ''' 40.
    ''' </summary>
    Dim _appliedScale As Single = 1
    Dim _scale As Single = 1
    ''' <summary>
    ''' Besides sizing, the factor also scales the 0.1 × PixelsPerMmX gap that the snapping routines
    ''' leave between neighbouring items.
    ''' </summary>
    Public Property ScaleFactor As Single
        Set(value As Single)
            _scale = value
            If _scale = _appliedScale Then Return 'if is not change ,so if disuseful return
            ApplyScale()
            ' This must run after ApplyScale, because ApplyScale divides by the previous factor.
            _appliedScale = _scale
            Me.Refresh()
        End Set
        Get
            Return _scale
        End Get
    End Property
    ''' <summary>
    ''' Rescales fonts, widths, band heights and the control's own bounds from _appliedScale to
    ''' _scale. Cells without a font get CellFont first, so each ends up with its own scaled copy
    ''' while CellFont itself stays unscaled. Content cells only get their fonts scaled, because
    ''' their widths come from TitleCells. Example: going from 1 to 2 turns a 9 point font into 18
    ''' and a 20 pixel title row into 40.
    ''' </summary>
    Private Sub ApplyScale()
        rescaling = True
        Dim rf As Rectangle
        '-------------
        For i = 0 To TitleCells.Length - 1 Step 1
            If TitleCells(i).font Is Nothing Then
                TitleCells(i).font = Me.CellFont
            End If
            TitleCells(i).font = New Font(TitleCells(i).font.FontFamily, TitleCells(i).font.Size / _appliedScale * _scale, TitleCells(i).font.Style)
            TitleCells(i).Width = TitleCells(i).Width / _appliedScale * _scale
        Next
        For i = 0 To ContentCells.Length - 1 Step 1
            If ContentCells(i).font Is Nothing Then
                ContentCells(i).font = Me.CellFont
            End If
            ContentCells(i).font = New Font(ContentCells(i).font.FontFamily, ContentCells(i).font.Size / _appliedScale * _scale, ContentCells(i).font.Style)
        Next
        For i = 0 To SubRow1Cells.Length - 1 Step 1
            If SubRow1Cells(i).font Is Nothing Then
                SubRow1Cells(i).font = Me.CellFont
            End If
            SubRow1Cells(i).font = New Font(SubRow1Cells(i).font.FontFamily, SubRow1Cells(i).font.Size / _appliedScale * _scale, SubRow1Cells(i).font.Style)
            SubRow1Cells(i).Width = SubRow1Cells(i).Width / _appliedScale * _scale
        Next
        For i = 0 To SubRow2Cells.Length - 1 Step 1
            If SubRow2Cells(i).font Is Nothing Then
                SubRow2Cells(i).font = Me.CellFont
            End If
            SubRow2Cells(i).font = New Font(SubRow2Cells(i).font.FontFamily, SubRow2Cells(i).font.Size / _appliedScale * _scale, SubRow2Cells(i).font.Style)
            SubRow2Cells(i).Width = SubRow2Cells(i).Width / _appliedScale * _scale
        Next
        ' The heights go through their property setters, each of which calls Refresh; OnPaint
        ' ignores those repaints because rescaling is still True.
        TitleRowHeight = TitleRowHeight / _appliedScale * _scale
        SubRow1Height = SubRow1Height / _appliedScale * _scale
        SubRow2Height = SubRow2Height / _appliedScale * _scale
        rf = New Rectangle
        rf = Me.Bounds
        Me.Font = New Font(Me.Font.FontFamily, Me.Font.Size / _appliedScale * _scale, Me.Font.Style)
        ' Position is scaled along with size, so the control moves within its parent by the same
        ' factor; the Single results are rounded to Integer for the Rectangle. The new size raises
        ' Resize, whose fit routines then stretch or trim the last columns so the scaled widths
        ' add up to the new Width - 1.
        Me.Bounds = New Rectangle(rf.Left / _appliedScale * _scale, rf.Top / _appliedScale * _scale, rf.Width / _appliedScale * _scale, rf.Height / _appliedScale * _scale)
        rescaling = False
    End Sub
    Dim _columnCount As Short = 8 '总列数
    Public Property ColumnCount As Short
        Get
            Return _columnCount
        End Get
        Set(ByVal value As Short)
            _columnCount = value
            ' Example: at Width 121 with eight columns 15 wide, raising the count to 9 adds a
            ' column of minimumColumnWidth 15. The sum of 135 exceeds 120, so every column stays
            ' at 15 and the control widens to 136.
            FitTitleColumns()
            Me.Refresh()
        End Set
    End Property
    '标题中的参数
    Dim _rowCount As Short = 6     '总行数（包括标题）
    Public Property RowCount As Short
        Get
            Return _rowCount
        End Get
        Set(ByVal value As Short)
            _rowCount = value
            ' RowCount also counts the title and sub rows. Example: 6 with the title row and sub
            ' row 1 shown leaves 4 data rows, and 4 is the value published as
            ' ReceiptData.DefaultPageSize.
            ReceiptData.DefaultPageSize = DataRowCount()
            Me.Refresh()
        End Set
    End Property
    Dim _showGuides As Boolean = False       '标题的下划线
    Dim _hasTitleRow As Boolean = True       '有标题栏
    Dim _titleRowHeight As Single = 20       '标题栏的高
    Public Property ShowGuides As Boolean
        Get
            Return _showGuides
        End Get
        Set(ByVal value As Boolean)
            _showGuides = value
            ReceiptData.DefaultPageSize = DataRowCount()
            Me.Refresh()
        End Set
    End Property
    Public Property HasTitleRow As Boolean
        Get
            Return _hasTitleRow
        End Get
        Set(ByVal value As Boolean)
            ' Showing or hiding a band changes how many of RowCount remain data rows, so every
            ' band flag publishes the count again.
            _hasTitleRow = value
            ReceiptData.DefaultPageSize = DataRowCount()
            Me.Refresh()
        End Set
    End Property
    Public Property TitleRowHeight As Single
        Get
            Return _titleRowHeight
        End Get
        Set(ByVal value As Single)
            If _titleRowHeight < 8 Then _titleRowHeight = 8
            _titleRowHeight = value
            Me.Refresh()
        End Set
    End Property
    '标题中的参数
    Dim _hasSubRow1 As Boolean = True  '有上数据栏
    Dim _subRow1Height As Single = 20  '数据栏的高
    Dim _subRow1Columns As Short = 2 '总行数
    Public Property HasSubRow1 As Boolean
        Get
            Return _hasSubRow1
        End Get
        Set(ByVal value As Boolean)
            _hasSubRow1 = value
            ' The refit runs before the count is published, so SubRow1Cells matches SubRow1Columns
            ' and the current width before the band is drawn.
            FitSubRow1Columns()
            ReceiptData.DefaultPageSize = DataRowCount()
            Me.Refresh()
        End Set
    End Property
    Public Property SubRow1Height As Single
        Get
            Return _subRow1Height
        End Get
        Set(ByVal value As Single)
            If _subRow1Height < 8 Then _subRow1Height = 8
            _subRow1Height = value
            Me.Refresh()
        End Set
    End Property
    Public Property SubRow1Columns As Short
        Get
            Return _subRow1Columns
        End Get
        Set(ByVal value As Short)
            _subRow1Columns = value
            ' ReDim Preserve inside FitSubRow1Columns keeps the widths of the remaining cells.
            ' Added cells start at width 0, are given minimumColumnWidth, and the last cell
            ' absorbs any slack.
            FitSubRow1Columns()
            Me.Refresh()
        End Set
    End Property
    '标题中的参数
    Dim _hasSubRow2 As Boolean = False  '有上数据栏
    Dim _subRow2Height As Single = 20  '数据栏的高
    Dim _subRow2Columns As Short = 3 '总行数
    Public Property HasSubRow2 As Boolean
        Get
            Return _hasSubRow2
        End Get
        Set(ByVal value As Boolean)
            ' FitSubRow2Columns sizes SubRow2Cells from SubRow2Columns alone, so the array is ready whichever
            ' way the flag changes.
            Call FitSubRow2Columns()
            _hasSubRow2 = value
            ReceiptData.DefaultPageSize = DataRowCount()
            Me.Refresh()
        End Set
    End Property
    Public Property SubRow2Height As Single
        Get
            Return _subRow2Height
        End Get
        Set(ByVal value As Single)
            If _subRow2Height < 8 Then _subRow2Height = 8
            _subRow2Height = value
            Me.Refresh()
        End Set
    End Property
    Public Property SubRow2Columns As Short
        Get
            Return _subRow2Columns
        End Get
        Set(ByVal value As Short)
            _subRow2Columns = value
            FitSubRow2Columns()
            Me.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Set from the control's font before the constructor body runs; the constructor then replaces
    ''' it. DrawCells copies it into each cell whose font is Nothing, and the copy stays, so a later
    ''' change only reaches cells that still have no font. The setter does not repaint.
    ''' </summary>
    Dim _cellFont As Font = Me.Font '默认字体
    Public Property CellFont As Font
        Get
            Return _cellFont
        End Get
        Set(ByVal value As Font)
            _cellFont = value
        End Set
    End Property
    ''' <summary>
    ''' Same lazy rule as CellFont. DrawCells replaces any cell color with alpha 0, the default
    ''' empty Color included, by CellForeColor and keeps it in the array.
    ''' </summary>
    Dim _cellForeColor As Color = Me.ForeColor '文字色
    Public Property CellForeColor As Color
        Get
            Return _cellForeColor
        End Get
        Set(ByVal value As Color)
            _cellForeColor = value
        End Set
    End Property
    ''' <summary>
    ''' Default TextFormat, centered both ways; with LineLimit only lines that fit whole are drawn.
    ''' DrawCell puts it into its own copy of a cell that has none, so the array element keeps
    ''' Nothing.
    ''' </summary>
    Public CenterFormat As StringFormat
    ''' <summary>
    ''' SplitColumnsEvenly runs before InitializeComponent so that TitleCells and ContentCells already exist
    ''' when the designer sets Size. That raises Resize, which calls FitTitleColumns, and SyncLock on a
    ''' Nothing array throws. The second call splits the columns again for the designer width.
    ''' </summary>
    Public Sub New()
        ' 此调用是设计器所必需的。
        Call SplitColumnsEvenly()
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Call SplitColumnsEvenly()
        CenterFormat = New StringFormat
        CenterFormat.Alignment = StringAlignment.Center
        CenterFormat.LineAlignment = StringAlignment.Center
        CenterFormat.FormatFlags = StringFormatFlags.LineLimit
        CellFont = New Font("宋体", 9)
        CellForeColor = Color.Black
        ' -1 means nothing is selected, so DrawSelection draws nothing.
        SelectedGroup = -1
    End Sub
    ''' <summary>
    ''' Gives each title column, and each sub row column of an enabled band, an equal share of Width
    ''' - 1, and resets every title name to the fixed prefix plus its index. Example: Width 161 with
    ''' 8 columns gives 20 each, and 2 sub row 1 columns get 80 each. ContentCells is only resized,
    ''' since content widths come from TitleCells.
    ''' </summary>
    Private Sub SplitColumnsEvenly()
        Dim columnWidth As Single
        '--------------------------标题拆分--------------------------
        columnWidth = (Me.Width - 1) / ColumnCount
        ReDim Preserve TitleCells(ColumnCount - 1)
        SyncLock TitleCells
            For i = 0 To ColumnCount - 1 Step 1
                TitleCells(i).name = "标题" & i.ToString
                TitleCells(i).Width = columnWidth
            Next
        End SyncLock
        '--------------------1------------------'列
        ReDim Preserve ContentCells(ColumnCount - 1)
        '--------------------2--------------------子标题
        If HasSubRow1 = True Then
            ReDim Preserve SubRow1Cells(SubRow1Columns - 1)
            SyncLock SubRow1Cells
                columnWidth = (Me.Width - 1) / SubRow1Columns
                For i = 0 To SubRow1Columns - 1 Step 1
                    SubRow1Cells(i).Width = columnWidth
                Next
            End SyncLock
        End If

        '-------------------3---------------------
        If HasSubRow2 = True Then
            ReDim Preserve SubRow2Cells(SubRow2Columns - 1)
            SyncLock SubRow2Cells
                columnWidth = (Me.Width - 1) / SubRow2Columns
                For i = 0 To SubRow2Columns - 1 Step 1
                    SubRow2Cells(i).Width = columnWidth
                Next
            End SyncLock
        End If
    End Sub
    ''' <summary>
    ''' Order matters: lines first, then handles and text, then the translucent selection fill last,
    ''' so it tints the selected cell's text as well.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If rescaling = True Then
            Return
        End If
        DrawBorder(e.Graphics) '边框
        DrawHorizontalLines(e.Graphics) '画水平线
        DrawVerticalLines(e.Graphics) '画垂线
        If Me.Mode = 1 Then
            DrawHandles(e.Graphics) '改变大小的方块
        End If
        DrawCells(e.Graphics) '画文字
        DrawSelection(e.Graphics) '画选择用的背影颜色
    End Sub
    Private Sub DrawSelection(g As Graphics)
        ' SelectionBounds supplies the rectangle. The fill is blue at alpha 60, so what lies under
        ' it stays readable.
        If SelectedGroup < 0 Then Return
        Dim selection As RectangleF
        selection = SelectionBounds()
        Dim brush As New SolidBrush(Color.FromArgb(60, 0, 0, 255))
        g.FillRectangle(brush, selection)
        brush.Dispose()
    End Sub
    ''' <summary>
    ''' The small cross centred at 8,8 is drawn for every BorderKind. It sits over the 10 × 10
    ''' square that FindHandle treats as the move area.
    ''' </summary>
    Private Sub DrawBorder(g As Graphics)
        Dim rf As Rectangle, linePen As Pen
        rf = New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        Select Case BorderKind
            Case 0 '不得边框
                linePen = New Pen(Color.Black, 1)
                linePen.DashStyle = Drawing2D.DashStyle.Dot
                g.DrawRectangle(linePen, rf)
            Case 1 '单线
                linePen = New Pen(Color.Black, 1)
                g.DrawRectangle(linePen, rf)
            Case 2 '双线
                linePen = New Pen(Color.Black, 1)
                g.DrawRectangle(linePen, rf)
                ' The inner rectangle is inset by one pixel on every side, so the two outlines lie
                ' on adjacent pixels.
                rf = New Rectangle(1, 1, Me.Width - 3, Me.Height - 3)
                g.DrawRectangle(linePen, rf)
        End Select
        Dim crossPen As Pen
        crossPen = New Pen(Color.Black, 1)
        g.DrawLine(crossPen, 0, 8, 16, 8)
        g.DrawLine(crossPen, 8, 0, 8, 16)
        crossPen.Dispose()
        If linePen IsNot Nothing Then linePen.Dispose()
    End Sub
    ''' <summary>
    ''' Column lines for the title and data area run from y 0 to the top of the sub rows and use
    ''' TitleCells widths; each sub row gets its own lines from its own widths. Only the inner lines
    ''' are drawn, because the border covers both outer edges. Example: Height 201 with both sub
    ''' rows 20 high puts title lines from 0 to 160, sub row 1 lines from 160 to 180 and sub row 2
    ''' lines from 180 to 200.
    ''' </summary>
    Private Sub DrawVerticalLines(g As Graphics) '画垂线
        Dim x, dataBottom, bandBottom As Single
        Dim linePen As Pen
        '-----------------
        linePen = New Pen(Color.Black, 1)
        If LineStyle <> 1 Then
            linePen.DashStyle = Drawing2D.DashStyle.Dot
        End If
        '最下面那条线起点
        dataBottom = Me.Height - 1
        If HasSubRow1 Then dataBottom -= SubRow1Height '最下面那条线起点-数据1
        If HasSubRow2 Then dataBottom -= SubRow2Height '最下面那条线起点-数据2
        bandBottom = dataBottom
        '------------1------
        x = 0
        For i = 0 To ColumnCount - 2 Step 1
            x += TitleCells(i).Width
            g.DrawLine(linePen, x, 0, x, dataBottom)
        Next
        'bandBottom = 标题index终点1
        '-----------2------
        If HasSubRow1 Then 'tsj1
            x = 0
            ' Without sub row 1, bandBottom stays equal to dataBottom, so sub row 2 lines start where the data
            ' area ends.
            bandBottom = dataBottom + SubRow1Height
            For iSub = 0 To SubRow1Columns - 2 Step 1
                x += SubRow1Cells(iSub).Width
                g.DrawLine(linePen, x, dataBottom, x, bandBottom)
            Next
        End If
        '----------------
        If HasSubRow2 Then 'tsj2
            x = 0
            dataBottom = bandBottom '子标题index3的起点
            bandBottom = dataBottom + SubRow2Height
            For isub = 0 To SubRow2Columns - 2 Step 1
                x += SubRow2Cells(isub).Width
                g.DrawLine(linePen, x, dataBottom, x, bandBottom)
            Next
        End If
        linePen.Dispose()
    End Sub
    ''' <summary>
    ''' Walks down from the top. It draws the title's bottom line, then DataRowCount() - 1 lines
    ''' between data rows spaced by DataRowHeight(), then the line above each enabled sub row.
    ''' Example: Height 201, a title 20 high, sub row 1 20 high and 4 data rows give th = 40, with
    ''' lines at 20, 60, 100, 140 and 180.
    ''' </summary>
    Private Sub DrawHorizontalLines(g As Graphics) '画水平线
        Dim y, th As Single
        Dim linePen As Pen
        Dim i, mah As Short
        Dim innerPen As Pen
        linePen = New Pen(Color.Black, 1)
        innerPen = New Pen(Color.Black, 1)
        If LineStyle = 0 Then
            linePen.DashStyle = Drawing2D.DashStyle.Dot '两头虚线
        End If
        If LineStyle = 2 Then
            innerPen.DashStyle = Drawing2D.DashStyle.Dot '中间虚线
        End If
        If LineStyle = 0 Then
            innerPen.DashStyle = Drawing2D.DashStyle.Dot '中间虚线
        End If
        '第一步：0--0到末
        y = 0  '判断行间隔
        If HasTitleRow = True Then
            y = TitleRowHeight
            g.DrawLine(linePen, 0, y, Me.Width, y)
        End If
        '第二步：找出数据区所有行线的位置
        th = DataRowHeight() '每行宽
        mah = DataRowCount() - 1
        '
        For i = 1 To mah Step 1
            y = y + th
            g.DrawLine(innerPen, 0, y, Me.Width, y)
        Next
        '第3步画子标题1 0--上到下
        If HasSubRow1 = True Then
            ' y is at the top of the last data row here, so one more th reaches the bottom of the
            ' data area, which is the top of sub row 1.
            y = y + th
            g.DrawLine(linePen, 0, y, Me.Width, y)
        End If
        If HasSubRow2 = True Then
            ' From the top of sub row 1, adding SubRow1Height reaches the top of sub row 2.
            ' Without sub row 1, one th from the last data row's top gets there.
            If HasSubRow1 = True Then
                y = y + SubRow1Height
            Else
                y = y + th
            End If
            g.DrawLine(linePen, 0, y, Me.Width, y)
        End If
        linePen.Dispose() : innerPen.Dispose()
    End Sub
    ''' <summary>
    ''' Counts RowCount minus one for each shown band. While the control is hidden it reports 1, so
    ''' a DefaultPageSize published then stays 1 until VisibleChanged publishes again. DataRowHeight
    ''' divides by this count.
    ''' </summary>
    Private Function DataRowCount() As Short
        '行数
        If Me.Visible = False Then
            Return 1
        End If
        Dim i As Short
        i = RowCount
        If HasTitleRow = True Then
            i -= 1
        End If
        If HasSubRow1 = True Then
            i -= 1
        End If
        If HasSubRow2 = True Then
            i -= 1
        End If
        Return i
    End Function
    ''' <summary>
    ''' Takes Height - 1, subtracts each shown band and splits the rest evenly over DataRowCount().
    ''' Example: Height 201 with a title and sub row 1 each 20 high and 4 data rows gives (200 - 40)
    ''' / 4 = 40. The result is often fractional, so row lines can fall between pixels.
    ''' </summary>
    Private Function DataRowHeight() As Single
        '取得每一行宽
        Dim i As Single
        i = Me.Height - 1
        If HasTitleRow = True Then
            i = i - TitleRowHeight '去标题区宽
        End If
        If HasSubRow1 = True Then
            i = i - SubRow1Height '去子标题1区
        End If
        If HasSubRow2 = True Then
            i = i - SubRow2Height
        End If
        '取得中间的空间宽
        i = i / DataRowCount()
        Return i
    End Function
    ''' <summary>
    ''' Draws eight handleSize squares, at the four corners and the middle of each edge, measured
    ''' against Width - 1 and Height - 1. They are the same rectangles FindHandle tests.
    ''' </summary>
    Private Sub DrawHandles(g As Graphics)
        Dim w, h As Single
        Dim sb As SolidBrush
        Dim rf As RectangleF
        w = Me.Width - 1
        h = Me.Height - 1
        sb = New SolidBrush(Color.Black)
        rf = New RectangleF(0, 0, handleSize, handleSize)
        g.FillRectangle(sb, rf)

        rf = New RectangleF((w - handleSize) / 2, 0, handleSize, handleSize)
        g.FillRectangle(sb, rf)

        rf = New RectangleF(w - handleSize, 0, handleSize, handleSize)
        g.FillRectangle(sb, rf)

        rf = New RectangleF(w - handleSize, (h - handleSize) / 2, handleSize, handleSize)
        g.FillRectangle(sb, rf)

        rf = New RectangleF(w - handleSize, h - handleSize, handleSize, handleSize)
        g.FillRectangle(sb, rf)

        rf = New RectangleF((w - handleSize) / 2, h - handleSize, handleSize, handleSize)
        g.FillRectangle(sb, rf)

        rf = New RectangleF(0, h - handleSize, handleSize, handleSize)
        g.FillRectangle(sb, rf)

        rf = New RectangleF(0, (h - handleSize) / 2, handleSize, handleSize)
        g.FillRectangle(sb, rf)
    End Sub
    Dim widthsChanged As Boolean = True
    ''' <summary>
    ''' Side length of each resize square, shared by DrawHandles and FindHandle.
    ''' </summary>
    Dim handleSize As Single = 5
    ''' <summary>
    ''' Pointer position at the left press in mode 1, in control coordinates; MouseMove passes the
    ''' offset from here to DragBy.
    ''' </summary>
    Dim pressX, pressY As Single
    Dim pressWidth, pressHeight As Single
    ''' <summary>
    ''' True from a left press in mode 1 until a left release in mode 1. While it is True, MouseMove
    ''' stops hit-testing handles, so activeHandle keeps the value chosen before the press.
    ''' </summary>
    Dim dragging As Boolean = False
    ''' <summary>
    ''' Snap distance: an edge snaps when it is strictly less than snapDistance pixels from a target.
    ''' </summary>
    Dim snapDistance As Short = 6
    Private Sub GridControl_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
    End Sub

    ''' <summary>
    ''' Clears both splitter hover flags so a split cursor from a previous visit does not linger. It
    ''' also moves idle mode 0 to hover mode 2 without showing handles.
    ''' </summary>
    Private Sub GridControl_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        overColumnSplit = False
        overRowSplit = False
        If Mode = 0 Then Mode = 2
    End Sub
    Private Sub GridControl_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        ' Ends a control drag on a left release; Splitters_MouseUp then ends any row or column
        ' line drag and repaints.
        If e.Button = Windows.Forms.MouseButtons.Left And Mode = 1 Then
            dragging = False
        End If
        Call Splitters_MouseUp(sender, e)
    End Sub
    Private Sub GridControl_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' The Mode setter repaints, so the handles appear on this press. The next test then sees
        ' mode 1 and starts the drag on the same press.
        If e.Button = Windows.Forms.MouseButtons.Left And Mode = 2 Then
            Mode = 1
        End If
        If e.Button = Windows.Forms.MouseButtons.Left And Mode = 1 Then
            dragging = True
            ' The size at the press is kept because right and bottom drags measure from the press
            ' point, and the control origin does not move during them. Left and top drags move the
            ' control itself, so e.X stays near pressX and each move applies only a small step to the
            ' current Left and Width.
            pressWidth = Me.Width
            pressHeight = Me.Height
            pressX = e.X
            pressY = e.Y
        End If
        ' Every press, of any button, also tries to select the cell under the pointer.
        Call SelectCellAt(e)
    End Sub
    Private Sub GridControl_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        If Mode = 0 Then Return
        ' Without a drag, each move hit-tests the handles and sets the cursor. During a drag,
        ' DragBy gets the offset from the press point and acts on activeHandle as it was before
        ' the press. The splitter routines run on every move after that, and they reset
        ' activeHandle only when it holds their own 9 or 10.
        If (Mode = 1 Or Mode = 2) And dragging = False Then
            Dim P As New Point(e.X, e.Y)
            FindHandle(P)
            SetHandleCursor(activeHandle)
        End If
        If Mode = 1 And dragging Then
            DragBy(e.X - pressX, e.Y - pressY)
        End If
        ColumnSplitters_MouseMove(sender, e)
        RowSplitters_MouseMove(sender, e)
    End Sub
    ''' <summary>
    ''' Opposite handles share a cursor: 1 and 5 get the NW-SE arrow, 3 and 7 the NE-SW arrow, 2 and
    ''' 6 the vertical one and 4 and 8 the horizontal one. 0 gets the four-way cursor and 9 to 11
    ''' the horizontal one. Any other value, -1 included, gives the default cursor.
    ''' </summary>
    Private Sub SetHandleCursor(s As Short)
        Me.Cursor = Cursors.Default
        Select Case s
            Case 0
                Me.Cursor = Cursors.SizeAll
            Case 1
                Me.Cursor = Cursors.SizeNWSE
            Case 5
                Me.Cursor = Cursors.SizeNWSE
            Case 2
                Me.Cursor = Cursors.SizeNS
            Case 6
                Me.Cursor = Cursors.SizeNS
            Case 3
                Me.Cursor = Cursors.SizeNESW
            Case 7
                Me.Cursor = Cursors.SizeNESW
            Case 4
                Me.Cursor = Cursors.SizeWE
            Case 8
                Me.Cursor = Cursors.SizeWE
            Case 9
                Me.Cursor = Cursors.SizeWE
            Case 10
                Me.Cursor = Cursors.SizeWE
            Case 11
                Me.Cursor = Cursors.SizeWE
            Case Else
                Me.Cursor = Cursors.Default
        End Select
    End Sub
    ''' <summary>
    ''' Tests the squares in order and stops at the first hit, so the 5 × 5 top-left handle wins
    ''' over the 10 × 10 move square that contains it. activeHandle 0 is therefore set only for
    ''' points in that square outside the handle. When nothing matches, activeHandle stays -1.
    ''' </summary>
    Private Sub FindHandle(p As Point)
        '鼠标是否移动到了sb上 0~7左上-上-右上-右-右下-下-左下-左+10=8可变大10x10 9=13x6 10=6x13宽 -1不在
        Dim w, h As Single
        Dim rf As RectangleF
        Dim r As Region
        w = Me.Width - 1
        h = Me.Height - 1
        activeHandle = -1
        '---------------左上---------------
        rf = New RectangleF(0, 0, handleSize, handleSize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            activeHandle = 1
            Return
        End If
        '--------------1上---------------
        rf = New RectangleF((w - handleSize) / 2, 0, handleSize, handleSize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            activeHandle = 2
            Return
        End If

        '-----------右上
        rf = New RectangleF(w - handleSize, 0, handleSize, handleSize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            activeHandle = 3
            Return
        End If
        '-----------------4右
        rf = New RectangleF(w - handleSize, (h - handleSize) / 2, handleSize, handleSize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            activeHandle = 4
            Return
        End If
        '----------------------2右下
        rf = New RectangleF(w - handleSize, h - handleSize, handleSize, handleSize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            activeHandle = 5
            Return
        End If
        '---------5下------------
        rf = New RectangleF((w - handleSize) / 2, h - handleSize, handleSize, handleSize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            activeHandle = 6
            Return
        End If
        '------------3左下
        rf = New RectangleF(0, h - handleSize, handleSize, handleSize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            activeHandle = 7
            Return
        End If
        '----------7左----
        rf = New RectangleF(0, (h - handleSize) / 2, handleSize, handleSize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            activeHandle = 8
            Return
        End If
        '---------------8整体------------
        rf = New RectangleF(0, 0, 10, 10)
        r = New Region(rf)
        If r.IsVisible(p) Then
            activeHandle = 0
            Return
        End If
    End Sub
    '自动固定格式
    Private Sub DragBy(x As Single, y As Single)
        If x = 0 And y = 0 Then Exit Sub
        Select Case activeHandle
            Case 0
                Me.Bounds = SnapMove(New Rectangle(Me.Left + x, Me.Top + y, Me.Width, Me.Height))
            Case 1
                Me.Bounds = SnapTopLeft(New Rectangle(Me.Left + x, Me.Top + y, Me.Width - x, Me.Height - y))
            Case 5
                Me.Bounds = SnapBottomRight(New Rectangle(Me.Left, Me.Top, pressWidth + x, pressHeight + y))
            Case 2
                Me.Bounds = SnapTop(New Rectangle(Me.Left, Me.Top + y, Me.Width, Me.Height - y))
            Case 6
                Me.Bounds = SnapBottom(New Rectangle(Me.Left, Me.Top, Me.Width, pressHeight + y))
            Case 3
                Me.Bounds = SnapTopRight(New Rectangle(Me.Left, Me.Top + y, pressWidth + x, Me.Height - y))
            Case 7
                Me.Bounds = SnapBottomLeft(New Rectangle(Me.Left + x, Me.Top, Me.Width - x, pressHeight + y))
            Case 4
                Me.Bounds = SnapRight(New Rectangle(Me.Left, Me.Top, pressWidth + x, Me.Height))
            Case 8
                Me.Bounds = SnapLeft(New Rectangle(Me.Left + x, Me.Top, Me.Width - x, Me.Height))
        End Select
        ' The minimum is applied after snapping, so it overrides a snap that would leave the
        ' control smaller than 10 pixels.
        If Me.Width < 10 Then Me.Width = 10
        If Me.Height < 10 Then Me.Height = 10

        Me.Refresh()
    End Sub
    ''' <summary>
    ''' IsAutoLayout 0 turns off every snap routine. Corner handles snap each moved edge on its own,
    ''' here left first and then top, and keep the other edges.
    ''' </summary>
    Private Function SnapTopLeft(rf As Rectangle) As Rectangle
        If IsAutoLayout = 0 Then Return rf
        rf = SnapLeft(rf)
        rf = SnapTop(rf)
        Return rf
    End Function
    ''' <summary>
    ''' Top-right handle: snaps the right edge, then the top edge.
    ''' </summary>
    Private Function SnapTopRight(rf As Rectangle) As Rectangle
        If IsAutoLayout = 0 Then Return rf
        rf = SnapRight(rf)
        rf = SnapTop(rf)
        Return rf
    End Function
    ''' <summary>
    ''' Bottom-right handle: snaps the right edge, then the bottom edge.
    ''' </summary>
    Private Function SnapBottomRight(rf As Rectangle) As Rectangle
        If IsAutoLayout = 0 Then Return rf
        '左右下
        rf = SnapRight(rf)
        rf = SnapBottom(rf)
        Return rf
    End Function
    ''' <summary>
    ''' Bottom-left handle: snaps the left edge, then the bottom edge.
    ''' </summary>
    Private Function SnapBottomLeft(rf As Rectangle) As Rectangle
        If IsAutoLayout = 0 Then Return rf
        '左下
        rf = SnapLeft(rf)
        rf = SnapBottom(rf)
        Return rf
    End Function
    ''' <summary>
    ''' Snaps the left edge to another item's left (z.X) or right (z.Width) edge when it is strictly
    ''' within snapDistance pixels, keeping the right edge where it was. The first matching item in
    ''' LabelPositions wins.
    ''' </summary>
    Private Function SnapLeft(rf As Rectangle) As Rectangle  'left
        If IsAutoLayout = 0 Then Return rf
        Dim snapped As Rectangle
        snapped = rf
        For Each target As LabelPosition In LabelPositions
            If rf.Left < target.X + snapDistance And rf.Left > target.X - snapDistance Then
                ' Example: Left 53 is within 6 of a target X of 50, so Left becomes 50 and Width
                ' grows by 3, leaving the right edge where it was.
                snapped = New Rectangle(target.X, snapped.Top, snapped.Width - (target.X - rf.Left), snapped.Height)
                Exit For
            End If
            If rf.Left < target.Width + snapDistance And rf.Left > target.Width - snapDistance Then
                ' Against a target's right coordinate, Left is set to that coordinate minus the
                ' gap, and Width changes by the opposite amount so the right edge still stays put.
                snapped = New Rectangle(target.Width - 0.1 * PixelsPerMmX * ScaleFactor, snapped.Top, snapped.Width - (target.Width - 0.1 * PixelsPerMmX * ScaleFactor - rf.Left), snapped.Height)
                Exit For
            End If
        Next
        Return snapped
    End Function
    ''' <summary>
    ''' Keeps Left and changes only Width. A right edge near a target's left (X) stops the gap short
    ''' of it; near a target's right coordinate it lines up exactly. Example: Left 50 and Width 98
    ''' give a right edge of 148, within 6 of a target X of 150, so Width becomes 100 less the gap.
    ''' </summary>
    Private Function SnapRight(rf As Rectangle) As Rectangle 'right
        If IsAutoLayout = 0 Then Return rf
        Dim snapped As Rectangle
        snapped = rf
        For Each target As LabelPosition In LabelPositions
            If rf.Left + rf.Width < target.X + snapDistance And rf.Left + rf.Width > target.X - snapDistance Then
                snapped = New Rectangle(rf.Left, snapped.Top, target.X - rf.Left - 0.1 * PixelsPerMmX * ScaleFactor, snapped.Height)
                Exit For
            End If
            If rf.Left + rf.Width < target.Width + snapDistance And rf.Left + rf.Width > target.Width - snapDistance Then
                snapped = New Rectangle(rf.Left, snapped.Top, target.Width - rf.Left, snapped.Height)
                Exit For
            End If
        Next
        Return snapped
    End Function
    ''' <summary>
    ''' Vertical counterpart of SnapLeft. The top edge moves to a target's Y, or to its bottom
    ''' coordinate less the gap, and Height changes so the bottom edge stays where it was.
    ''' </summary>
    Private Function SnapTop(rf As Rectangle) As Rectangle 'top
        If IsAutoLayout = 0 Then Return rf
        Dim snapped As Rectangle
        snapped = rf
        For Each target As LabelPosition In LabelPositions
            If rf.Top < target.Y + snapDistance And rf.Top > target.Y - snapDistance Then
                snapped = New Rectangle(snapped.Left, target.Y, snapped.Width, snapped.Height - (target.Y - rf.Top))
                Exit For
            End If
            If rf.Top < target.Height + snapDistance And rf.Top > target.Height - snapDistance Then
                snapped = New Rectangle(snapped.Left, target.Height - 0.1 * PixelsPerMmX * ScaleFactor, snapped.Width, snapped.Height - (target.Height - 0.1 * PixelsPerMmX * ScaleFactor - rf.Top))
                Exit For
            End If
        Next
        Return snapped
    End Function
    ''' <summary>
    ''' Vertical counterpart of SnapRight. Top stays, and Height is set so the bottom edge ends the
    ''' gap above a target's Y or exactly on its bottom coordinate.
    ''' </summary>
    Private Function SnapBottom(rf As Rectangle) As Rectangle 'bottom
        If IsAutoLayout = 0 Then Return rf
        Dim snapped As Rectangle
        snapped = rf
        For Each target As LabelPosition In LabelPositions
            If rf.Top + rf.Height < target.Y + snapDistance And rf.Top + rf.Height > target.Y - snapDistance Then
                snapped = New Rectangle(snapped.Left, snapped.Top, snapped.Width, target.Y - 0.1 * PixelsPerMmX * ScaleFactor - rf.Top)
                Exit For
            End If
            If rf.Top + rf.Height < target.Height + snapDistance And rf.Top + rf.Height > target.Height - snapDistance Then
                snapped = New Rectangle(snapped.Left, snapped.Top, snapped.Width, target.Height - rf.Top)
                Exit For
            End If
        Next
        Return snapped
    End Function
    ''' <summary>
    ''' Moves without resizing. Each of the eight edge relations fires at most once, for the first
    ''' target that matches it, and every test uses the unsnapped rf. When several relations match
    ''' on one axis, the one assigned last, by target order and then by test order, sets that
    ''' coordinate.
    ''' </summary>
    Private Function SnapMove(rf As Rectangle) As Rectangle '拉动边
        If IsAutoLayout = 0 Then Return rf
        Dim snapped As Rectangle
        Dim leftOnLeft, leftOnRight, topOnTop, topOnBottom, rightOnLeft, rightOnRight, bottomOnTop, bottomOnBottom As Boolean
        snapped = rf
        For Each target As LabelPosition In LabelPositions
            If rf.Left < target.X + snapDistance And rf.Left > target.X - snapDistance And leftOnLeft = False Then
                snapped = New Rectangle(target.X, snapped.Top, snapped.Width, snapped.Height)
                leftOnLeft = True
            End If
            If rf.Left < target.Width + snapDistance And rf.Left > target.Width - snapDistance And leftOnRight = False Then
                snapped = New Rectangle(target.Width - 0.1 * PixelsPerMmX * ScaleFactor, snapped.Top, snapped.Width, rf.Height)
                leftOnRight = True
            End If
            If rf.Top < target.Y + snapDistance And rf.Top > target.Y - snapDistance And topOnTop = False Then
                snapped = New Rectangle(snapped.Left, target.Y, snapped.Width, snapped.Height)
                topOnTop = True
            End If
            If rf.Top < target.Height + snapDistance And rf.Top > target.Height - snapDistance And topOnBottom = False Then
                snapped = New Rectangle(snapped.Left, target.Height - 0.1 * PixelsPerMmX * ScaleFactor, snapped.Width, snapped.Height)
                topOnBottom = True
            End If
            If rf.Left + rf.Width < target.X + snapDistance And rf.Left + rf.Width > target.X - snapDistance And rightOnLeft = False Then
                ' A right-edge match shifts Left so that the right edge lands on target.X, less the 0.1
                ' × PixelsPerMmX × ScaleFactor gap.
                snapped = New Rectangle(target.X - snapped.Width - 0.1 * PixelsPerMmX * ScaleFactor, snapped.Top, snapped.Width, snapped.Height)
                rightOnLeft = True
            End If
            If rf.Left + rf.Width < target.Width + snapDistance And rf.Left + rf.Width > target.Width - snapDistance And rightOnRight = False Then
                snapped = New Rectangle(target.Width - snapped.Width, snapped.Top, snapped.Width, rf.Height)
                rightOnRight = True
            End If
            If rf.Top + rf.Height < target.Y + snapDistance And rf.Top + rf.Height > target.Y - snapDistance And bottomOnTop = False Then
                ' Bottom matches shift Top so the bottom edge lands the gap above a target's Y, or
                ' exactly on a target's bottom coordinate.
                snapped = New Rectangle(snapped.Left, target.Y - snapped.Height - 0.1 * PixelsPerMmX * ScaleFactor, snapped.Width, snapped.Height)
                bottomOnTop = True
            End If
            If rf.Top + rf.Height < target.Height + snapDistance And rf.Top + rf.Height > target.Height - snapDistance And bottomOnBottom = False Then
                snapped = New Rectangle(snapped.Left, target.Height - snapped.Height, snapped.Width, snapped.Height)
                bottomOnBottom = True
            End If
        Next
        Return snapped
    End Function
    ''' <summary>
    ''' Takes a snapshot of the sibling controls on ActiveCanvas.ImagePanel for snapping. Width and Height
    ''' here hold right and bottom coordinates (Left + Width, Top + Height), not sizes. The snapshot
    ''' is only refreshed on Enter, so items moved later are not seen until the next Enter.
    ''' </summary>
    Private Sub TakeSnapTargets()
        Dim i As Short

        ' Sized to every control on the panel, this one included.
        ReDim LabelPositions(ActiveCanvas.ImagePanel.Controls.Count - 1)
        For i = 0 To ActiveCanvas.ImagePanel.Controls.Count - 1 Step 1
            ' Matched by Name, so this control's own edges are not copied into the array.
            If ActiveCanvas.ImagePanel.Controls(i).Name = Me.Name Then
                Continue For
            End If
            LabelPositions(i).name = ActiveCanvas.ImagePanel.Controls(i).Name
            LabelPositions(i).X = ActiveCanvas.ImagePanel.Controls(i).Left
            LabelPositions(i).Y = ActiveCanvas.ImagePanel.Controls(i).Top
            LabelPositions(i).Width = ActiveCanvas.ImagePanel.Controls(i).Width + ActiveCanvas.ImagePanel.Controls(i).Left
            LabelPositions(i).Height = ActiveCanvas.ImagePanel.Controls(i).Height + ActiveCanvas.ImagePanel.Controls(i).Top
        Next
    End Sub
    Private Sub GridControl_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        ' Leaving hides the handles; hover mode 2 is left as it is.
        If Mode = 1 Then Mode = 0
    End Sub

    Private Sub GridControl_Enter(sender As Object, e As EventArgs) Handles Me.Enter
        ' The snapshot is taken before Mode becomes 1, so snapping during this focus uses sibling
        ' positions as they were on entry.
        Call TakeSnapTargets()
        Mode = 1
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Each fit routine may widen the control to meet its minimum column widths, and the Resize
    ''' that causes runs this handler again at the new width. Sub row 2 is refitted even while it is
    ''' hidden.
    ''' </summary>
    Private Sub GridControl_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        '调整列数
        Call FitTitleColumns()
        Call FitSubRow1Columns()
        Call FitSubRow2Columns()

    End Sub
    ''' <summary>
    ''' Sizes TitleCells and ContentCells to ColumnCount, names new title cells, and gives
    ''' zero-width columns minimumColumnWidth. It then makes the widths add up to Width - 1. Example: Width 101
    ''' with columns 30 and 30 makes the last column 100 - 60 + 30 = 70.
    ''' </summary>
    Private Sub FitTitleColumns()
        SyncLock TitleCells
            SyncLock ContentCells
                '-----------第二步：按列数增加或减小bt和cl
                ReDim Preserve TitleCells(ColumnCount - 1)
                ReDim Preserve ContentCells(ColumnCount - 1)
                '-----------第三步：重新调整手动调整后的宽度
                Dim total As Single = 0
                For i = 0 To ColumnCount - 1 Step 1
                    If TitleCells(i).name Is Nothing Then
                        TitleCells(i).name = "标题" & i.ToString
                    End If
                    If TitleCells(i).Width <= 0 Then TitleCells(i).Width = minimumColumnWidth
                    total += TitleCells(i).Width
                Next
                If total < Me.Width - 1 Then
                    TitleCells(ColumnCount - 1).Width = Me.Width - 1 - total + TitleCells(ColumnCount - 1).Width
                End If
                If total > Me.Width - 1 Then
                    ' When too wide, it walks from the last column. Each column that cannot absorb
                    ' the excess is set to minimumColumnWidth, and the first one that can takes the remaining
                    ' space.
                    For i = ColumnCount - 1 To 0 Step -1
                        total -= TitleCells(i).Width
                        ' Example: Width 61 with columns 50, 50 and 30, 130 in total. The last two
                        ' cannot absorb the excess and become 15, then the first takes 60 - 30 =
                        ' 30, giving 30, 15 and 15.
                        If total + minimumColumnWidth <= Me.Width - 1 Then
                            TitleCells(i).Width = Me.Width - 1 - total
                            Exit For
                        End If
                        TitleCells(i).Width = minimumColumnWidth
                        total += minimumColumnWidth

                    Next

                End If
            End SyncLock
        End SyncLock
        ' If the width cannot give every column minimumColumnWidth, the control is widened, for example to 8 × 15
        ' + 1 = 121. That raises Resize, which runs this fitting again at the new width.
        If Me.Width - 1 < ColumnCount * minimumColumnWidth Then Me.Width = ColumnCount * minimumColumnWidth + 1
    End Sub
    ''' <summary>
    ''' Sizes SubRow1Cells to SubRow1Columns and fits it to the width in the same way as FitTitleColumns. It
    ''' also runs from Resize when HasSubRow1 is False, so hidden sub row columns can still widen
    ''' the control.
    ''' </summary>
    Private Sub FitSubRow1Columns()
        ' ReDim comes before SyncLock because the lock needs an array object. Resizing keeps the
        ' existing widths and adds cells of width 0.
        ReDim Preserve SubRow1Cells(SubRow1Columns - 1)
        SyncLock SubRow1Cells
            Dim total As Single
            total = 0
            For i = 0 To SubRow1Columns - 1 Step 1
                If SubRow1Cells(i).Width <= 0 Then SubRow1Cells(i).Width = minimumColumnWidth
                total += SubRow1Cells(i).Width
            Next
            If total < Me.Width - 1 Then
                ' Example: Width 201 with sub row 1 widths 80 and 60 makes the second 200 - 140 +
                ' 60 = 120.
                SubRow1Cells(SubRow1Columns - 1).Width = Me.Width - 1 - total + SubRow1Cells(SubRow1Columns - 1).Width
            End If
            If total > Me.Width - 1 Then
                For i = SubRow1Columns - 1 To 0 Step -1
                    total -= SubRow1Cells(i).Width
                    If total + minimumColumnWidth <= Me.Width - 1 Then
                        SubRow1Cells(i).Width = Me.Width - 1 - total
                        Exit For
                    End If
                    SubRow1Cells(i).Width = minimumColumnWidth
                    total += minimumColumnWidth
                Next
            End If
            ' Widening here happens inside SyncLock, and the Resize it raises re-enters FitSubRow1Columns on
            ' the same thread. Monitor locks are re-entrant, so this does not block.
            If Me.Width - 1 < SubRow1Columns * minimumColumnWidth Then Me.Width = SubRow1Columns * minimumColumnWidth + 1
        End SyncLock
    End Sub
    ''' <summary>
    ''' Same fitting as FitSubRow1Columns, applied to SubRow2Cells and SubRow2Columns.
    ''' </summary>
    Private Sub FitSubRow2Columns()
        ' The first call creates SubRow2Cells, which the constructor leaves Nothing while
        ' HasSubRow2 is False. SyncLock on Nothing would throw, so the ReDim must stay first.
        ReDim Preserve SubRow2Cells(SubRow2Columns - 1)
        SyncLock SubRow2Cells
            Dim total As Single
            total = 0
            For i = 0 To SubRow2Columns - 1 Step 1
                If SubRow2Cells(i).Width <= 0 Then SubRow2Cells(i).Width = minimumColumnWidth
                total += SubRow2Cells(i).Width
            Next
            If total < Me.Width - 1 Then
                SubRow2Cells(SubRow2Columns - 1).Width = Me.Width - 1 - total + SubRow2Cells(SubRow2Columns - 1).Width
            End If
            If total > Me.Width - 1 Then
                For i = SubRow2Columns - 1 To 0 Step -1
                    total -= SubRow2Cells(i).Width
                    If total + minimumColumnWidth <= Me.Width - 1 Then
                        SubRow2Cells(i).Width = Me.Width - 1 - total
                        Exit For
                    End If
                    SubRow2Cells(i).Width = minimumColumnWidth
                    total += minimumColumnWidth
                Next
            End If
            If Me.Width - 1 < SubRow2Columns * minimumColumnWidth Then Me.Width = SubRow2Columns * minimumColumnWidth + 1
        End SyncLock
    End Sub
    ''' <summary>
    ''' overColumnSplit is True on a move where the pointer is within 5 pixels of a column splitter.
    ''' draggingColumnSplit is True from a left press on one until release. The title and both sub
    ''' row splitter routines share both flags.
    ''' </summary>
    Dim overColumnSplit, draggingColumnSplit As Boolean '鼠标是否在边缘线附近 是否选中了边线
    ''' <summary>
    ''' Index of the cell to the left of the splitter being hovered or dragged. It keeps its last
    ''' value between moves, so a drag goes on after the pointer leaves the 5 pixel band.
    ''' </summary>
    Dim splitIndex As Short '线条的序号
    ''' <summary>
    ''' Each drag routine runs only on moves within 10 pixels of its line, and each clears
    ''' overRowSplit before its own 5 pixel test. A drag step therefore happens only when the
    ''' pointer is near the line's current position. Either flag sets the horizontal split cursor
    ''' and activeHandle 10; otherwise a 10 left by this routine is cleared.
    ''' </summary>
    Private Sub RowSplitters_MouseMove(sender As Object, e As MouseEventArgs) '移动数据线
        If IsNearTitleLine(e.Y) Then '标题字行间隔线
            DragTitleLine(e) '移动线的代码
        End If
        If IsNearSubRow1Line(e.Y) Then '数据区的第一行
            DragSubRow1Line(e)
        End If
        If IsNearSubRow2Line(e.Y) Then
            DragSubRow2Line(e)
        End If
        If draggingRowSplit Or overRowSplit Then
            activeHandle = 10
            Me.Cursor = Cursors.HSplit
        Else
            If activeHandle = 10 Then
                Me.Cursor = Cursors.Default
                activeHandle = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Pointer y at the previous drag step. Each step applies y - lastSplitY, so heights change by
    ''' the movement since the last move, not since the press.
    ''' </summary>
    Dim lastSplitY As Single
    ''' <summary>
    ''' Set True by each row line drag step; this class never resets it.
    ''' </summary>
    Public RowSplitDragged As Boolean
    Dim overRowSplit, draggingRowSplit As Boolean
    ''' <summary>
    ''' Largest height a band may take while every data row keeps at least minimumRowHeight. Example: Height 219
    ''' with 4 data rows gives maxh = 40. With sub row 1 at 20, the title can reach 218 - 40 - 20 =
    ''' 158.
    ''' </summary>
    Private Function MaxBandHeight(i As Short) As Single
        '返回能够移动线条的最下宽度
        Dim d As Single
        Dim maxh As Single = DataRowTotal() * minimumRowHeight
        d = 0
        Select Case i
            Case 0 '标题-算法保留头
                If HasSubRow1 Then d += SubRow1Height
                If HasSubRow2 Then d += SubRow2Height
                Return Me.Height - 1 - maxh - d
            Case 1 '子标题1--保留尾
                If HasSubRow2 Then d += SubRow2Height
                If HasTitleRow Then d += TitleRowHeight
                Return Me.Height - 1 - maxh - d
            Case 2 '子标题1--保留尾
                If HasSubRow1 Then d += SubRow1Height
                If HasTitleRow Then d += TitleRowHeight
                Return Me.Height - 1 - maxh - d
        End Select
        ' Any other index returns 0.
        Return d
    End Function
    ''' <summary>
    ''' Same count as DataRowCount, but without the value of 1 that DataRowCount reports while hidden.
    ''' </summary>
    Private Function DataRowTotal() As Short '行数(不包括正文所占的行）
        Dim i As Short
        i = RowCount
        If HasTitleRow Then
            i -= 1
        End If
        If HasSubRow1 Then
            i -= 1
        End If
        If HasSubRow2 Then
            i -= 1
        End If
        Return i
    End Function
    ''' <summary>
    ''' Sub row 2's splitter is its top line, at Height - 1 - SubRow2Height. Example: Height 201 and
    ''' SubRow2Height 20 put it at 180, matched for y strictly between 170 and 190.
    ''' </summary>
    Private Function IsNearSubRow2Line(Y As Single) As Boolean '是不是子标题2的序线的y坐标
        If HasSubRow2 = False Then Return False
        Dim f As Single
        f = Me.Height - 1
        f -= SubRow2Height
        If Y > f - 10 And Y < f + 10 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The line is the top of sub row 1, which lies above sub row 2 when that band is shown.
    ''' </summary>
    Private Function IsNearSubRow1Line(Y As Single) As Boolean '是不是子标题1的序线的y坐标
        If HasSubRow1 = False Then Return False
        Dim f As Single
        f = Me.Height - 1
        If HasSubRow2 Then f -= SubRow2Height
        f -= SubRow1Height
        If Y > f - 10 And Y < f + 10 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The title line is the bottom of the title row, at y = TitleRowHeight.
    ''' </summary>
    Private Function IsNearTitleLine(Y As Single) As Boolean '是不是字标题的序线的y坐标
        If HasTitleRow = False Then Return False
        If Y > TitleRowHeight - 10 And Y < TitleRowHeight + 10 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The splitter for sub row 1 is its top line. Dragging down by d makes the row d shorter,
    ''' clamped to minimumRowHeight below and MaxBandHeight(1) above.
    ''' </summary>
    Private Sub DragSubRow1Line(e As MouseEventArgs) '子标题1 
        If HasSubRow1 = False Then Exit Sub
        Dim y, f As Single
        overRowSplit = False
        y = e.Y
        f = Me.Height - 1
        If HasSubRow2 = True Then f -= SubRow2Height
        f -= SubRow1Height
        If y > f - 5 And y < f + 5 Then
            overRowSplit = True
            Me.Cursor = Cursors.HSplit
        End If
        ' Three states share draggingRowSplit. With the left button up, the drag ends. With it
        ' down and a drag running, the height changes by the movement. With it down over the line,
        ' the drag starts at this y without changing the height. Each height change goes through
        ' the property setter, which repaints.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If draggingRowSplit Then
                RowSplitDragged = True
                SubRow1Height -= y - lastSplitY
                If SubRow1Height < minimumRowHeight Then SubRow1Height = minimumRowHeight
                ' MaxBandHeight(1) is worked out from the current title and sub row 2 heights, so
                ' the data rows keep at least minimumRowHeight each.
                If SubRow1Height > MaxBandHeight(1) Then SubRow1Height = MaxBandHeight(1)
                lastSplitY = y
            Else
                If overRowSplit Then
                    draggingRowSplit = True
                    lastSplitY = y
                End If
            End If
        Else
            draggingRowSplit = False
        End If

    End Sub
    ''' <summary>
    ''' Same three-state drag as DragSubRow1Line, on sub row 2's top line: moving down by d shortens
    ''' the band by d, within minimumRowHeight and MaxBandHeight(2). Example: SubRow2Height 30 and a
    ''' move from y 170 to 176 leave 24.
    ''' </summary>
    Private Sub DragSubRow2Line(e As MouseEventArgs) '子标题2
        If HasSubRow2 = False Then Exit Sub
        Dim y, f As Single
        overRowSplit = False
        y = e.Y
        f = Me.Height - 1 - SubRow2Height
        If y > f - 5 And y < f + 5 Then
            overRowSplit = True
            Me.Cursor = Cursors.HSplit
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If draggingRowSplit Then
                RowSplitDragged = True
                SubRow2Height -= y - lastSplitY
                If SubRow2Height < minimumRowHeight Then SubRow2Height = minimumRowHeight
                If SubRow2Height > MaxBandHeight(2) Then SubRow2Height = MaxBandHeight(2)
                lastSplitY = y
            Else
                If overRowSplit Then
                    draggingRowSplit = True
                    lastSplitY = y
                End If
            End If
        Else
            draggingRowSplit = False
        End If

    End Sub
    ''' <summary>
    ''' The title line is the title's bottom, so the height grows as the pointer moves down.
    ''' Example: TitleRowHeight 20, lastSplitY 20 and a move to y 26 make it 26, then it is clamped
    ''' between minimumRowHeight and MaxBandHeight(0).
    ''' </summary>
    Private Sub DragTitleLine(e As MouseEventArgs) '标题
        If HasTitleRow = False Then Exit Sub
        Dim y As Single
        overRowSplit = False
        y = e.Y
        If y > TitleRowHeight - 5 And y < TitleRowHeight + 5 Then
            overRowSplit = True
            Me.Cursor = Cursors.HSplit
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If draggingRowSplit Then
                RowSplitDragged = True
                TitleRowHeight += y - lastSplitY
                If TitleRowHeight < minimumRowHeight Then TitleRowHeight = minimumRowHeight
                If TitleRowHeight > MaxBandHeight(0) Then TitleRowHeight = MaxBandHeight(0)
                lastSplitY = y
            Else
                If overRowSplit Then
                    draggingRowSplit = True
                    lastSplitY = y
                End If
            End If

        Else
            draggingRowSplit = False
        End If
    End Sub
    ''' <summary>
    ''' Pointer x at the previous column drag step, used for the same delta rule as lastSplitY.
    ''' </summary>
    Dim lastSplitX As Single
    ''' <summary>
    ''' Set True by each column drag step; this class never resets it.
    ''' </summary>
    Public ColumnSplitDragged As Boolean
    ''' <summary>
    ''' Routes by band. Above the sub rows it uses the title splitters, which also divide the data
    ''' rows because content shares TitleCells widths; each sub row band uses its own. Band edges
    ''' are exclusive, so a pointer exactly on a band line reaches none of them. The Nothing check
    ''' stops the routine while TitleCells has not been created.
    ''' </summary>
    Private Sub ColumnSplitters_MouseMove(sender As Object, e As MouseEventArgs)   '起点线
        If TitleCells Is Nothing Then
            Return
        End If
        Dim h As Single
        h = Me.Height - 1
        If HasSubRow1 Then h -= SubRow1Height
        If HasSubRow2 Then h -= SubRow2Height
        If e.Y > 0 And e.Y < h Then DragTitleSplit(e)
        If HasSubRow1 = True Then
            If e.Y > h And e.Y < h + SubRow1Height Then DragSubRow1Split(e)
            h += SubRow1Height
        End If
        If HasSubRow2 = True Then
            If e.Y > h And e.Y < h + SubRow2Height Then DragSubRow2Split(e)
        End If

        '---------------------------检查是否选中了线的四个------------------------
        If draggingColumnSplit = True Or overColumnSplit = True Then
            activeHandle = 9
            Me.Cursor = Cursors.VSplit
        Else
            If activeHandle = 9 Then
                Me.Cursor = Cursors.Default
                activeHandle = -1
            End If
        End If
        '---------------------------
    End Sub
    ''' <summary>
    ''' First the hover search: running sums of the widths give each inner splitter's x, and the
    ''' first within 5 pixels sets splitIndex. A drag step sets the left cell's width, at least 10,
    ''' and gives the difference to the right neighbour so the pair's sum stays the same, then
    ''' refits and repaints. Example: widths 50, 50 and 100 with a title splitter at 52 and the
    ''' pointer at 53 make the first cell 52 and the second 48.
    ''' </summary>
    Private Sub DragSubRow2Split(e As MouseEventArgs)
        overColumnSplit = False
        Dim mouseX, splitX As Single
        mouseX = e.X
        Dim i As Short
        For i = 0 To SubRow2Cells.Length - 2 Step 1
            splitX += SubRow2Cells(i).Width
            If mouseX > splitX - 5 And mouseX < splitX + 5 Then
                overColumnSplit = True
                splitIndex = i
                Me.Cursor = Cursors.VSplit
                Exit For
            End If
        Next
        '----------------------松右键时恢复-------------
        If splitIndex > SubRow2Cells.Length - 2 Then Return
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If draggingColumnSplit Then '抓住
                ColumnSplitDragged = True
                Dim oldWidth, snapX, firstSnap, secondSnap As Single
                oldWidth = SubRow2Cells(splitIndex).Width
                ' The dragged splitter snaps to a splitter within 5 pressX in the title row (firstSnap) or
                ' sub row 1 (secondSnap). secondSnap wins when both match, and 0 means no match.
                firstSnap = TitleSplitNear(mouseX)
                secondSnap = SubRow1SplitNear(mouseX)
                If firstSnap > 0 Then snapX = firstSnap
                If secondSnap > 0 Then snapX = secondSnap
                If snapX > 0 Then
                    SubRow2Cells(splitIndex).Width = snapX - LeftOfCell(SubRow2Cells, splitIndex)
                Else
                    SubRow2Cells(splitIndex).Width += mouseX - lastSplitX
                End If
                If SubRow2Cells(splitIndex).Width < 10 Then SubRow2Cells(splitIndex).Width = 10
                SubRow2Cells(splitIndex + 1).Width = SubRow2Cells(splitIndex + 1).Width - SubRow2Cells(splitIndex).Width + oldWidth
                widthsChanged = True
                Call FitSubRow2Columns()
                Me.Refresh()
                lastSplitX = mouseX
            Else
                If overColumnSplit Then '选中
                    draggingColumnSplit = True
                    lastSplitX = mouseX
                End If
            End If
        Else
            draggingColumnSplit = False
        End If
    End Sub
    ''' <summary>
    ''' Same hover search and width transfer as DragSubRow2Split, for sub row 1. It snaps to title
    ''' splitters or, taking precedence, to sub row 2 splitters.
    ''' </summary>
    Private Sub DragSubRow1Split(e As MouseEventArgs)
        overColumnSplit = False
        Dim mouseX, splitX As Single
        mouseX = e.X
        Dim i As Short
        For i = 0 To SubRow1Cells.Length - 2 Step 1
            splitX += SubRow1Cells(i).Width
            If mouseX > splitX - 5 And mouseX < splitX + 5 Then
                overColumnSplit = True
                splitIndex = i
                Me.Cursor = Cursors.VSplit
                Exit For
            End If
        Next
        '----------------------松右键时恢复-------------
        If splitIndex > SubRow1Cells.Length - 2 Then Return
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If draggingColumnSplit Then '抓住
                ColumnSplitDragged = True
                Dim oldWidth, snapX, firstSnap, secondSnap As Single
                oldWidth = SubRow1Cells(splitIndex).Width
                firstSnap = TitleSplitNear(mouseX)
                secondSnap = SubRow2SplitNear(mouseX)
                If firstSnap > 0 Then snapX = firstSnap
                If secondSnap > 0 Then snapX = secondSnap
                If snapX > 0 Then
                    SubRow1Cells(splitIndex).Width = snapX - LeftOfCell(SubRow1Cells, splitIndex)
                Else
                    SubRow1Cells(splitIndex).Width += mouseX - lastSplitX
                End If
                If SubRow1Cells(splitIndex).Width < 10 Then SubRow1Cells(splitIndex).Width = 10
                SubRow1Cells(splitIndex + 1).Width = SubRow1Cells(splitIndex + 1).Width - SubRow1Cells(splitIndex).Width + oldWidth
                widthsChanged = True
                Call FitSubRow1Columns()
                ' There is no Refresh here; the row is redrawn when Splitters_MouseUp sees draggingColumnSplit on
                ' release.
                lastSplitX = mouseX
            Else
                If overColumnSplit Then '选中
                    draggingColumnSplit = True
                    lastSplitX = mouseX
                End If
            End If
        Else
            draggingColumnSplit = False
        End If
    End Sub
    ''' <summary>
    ''' Same drag as the sub row versions, on TitleCells. It snaps to sub row 1 splitters, and sub
    ''' row 2 wins when both match. Content cells use TitleCells widths, so the data area columns
    ''' move too, and FitTitleColumns afterwards keeps ContentCells sized to ColumnCount.
    ''' </summary>
    Private Sub DragTitleSplit(e As MouseEventArgs) 'biaoti 线 横向
        overColumnSplit = False
        Dim mouseX, splitX As Single
        mouseX = e.X
        Dim i As Short
        For i = 0 To TitleCells.Length - 2 Step 1
            splitX += TitleCells(i).Width
            If mouseX > splitX - 5 And mouseX < splitX + 5 Then
                overColumnSplit = True
                splitIndex = i
                Me.Cursor = Cursors.VSplit
                Exit For
            End If
        Next
        '----------------------松右键时恢复-------------
        If splitIndex > TitleCells.Length - 2 Then Return
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If draggingColumnSplit Then '抓住
                ColumnSplitDragged = True
                Dim oldWidth, snapX, firstSnap, secondSnap As Single
                oldWidth = TitleCells(splitIndex).Width
                firstSnap = SubRow1SplitNear(mouseX)
                secondSnap = SubRow2SplitNear(mouseX)
                If firstSnap > 0 Then snapX = firstSnap
                If secondSnap > 0 Then snapX = secondSnap
                If snapX > 0 Then
                    TitleCells(splitIndex).Width = snapX - LeftOfCell(TitleCells, splitIndex)
                Else
                    TitleCells(splitIndex).Width += mouseX - lastSplitX
                End If
                If TitleCells(splitIndex).Width < 10 Then TitleCells(splitIndex).Width = 10
                TitleCells(splitIndex + 1).Width = TitleCells(splitIndex + 1).Width - TitleCells(splitIndex).Width + oldWidth
                widthsChanged = True
                Call FitTitleColumns()
                Me.Refresh()
                lastSplitX = mouseX
            Else
                If overColumnSplit Then '选中
                    draggingColumnSplit = True
                    lastSplitX = mouseX
                End If
            End If
        Else
            draggingColumnSplit = False
        End If
    End Sub
    Private Sub GridControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' A transparent back color lets the parent's background show through the empty parts of
        ' the grid.
        Me.BackColor = Color.Transparent
    End Sub

    ''' <summary>
    ''' Runs from MouseUp for any button. For each kind of line drag still running, it repaints once
    ''' and ends that drag.
    ''' </summary>
    Private Sub Splitters_MouseUp(sender As Object, e As MouseEventArgs) '鼠标左键松开
        If draggingColumnSplit = True Then
            Me.Refresh()
            draggingColumnSplit = False
        End If
        If draggingRowSplit = True Then
            Me.Refresh()
            draggingRowSplit = False
        End If
    End Sub
    ''' <summary>
    ''' This is the sum of the widths of the cells before index, which is the left x of cell index.
    ''' </summary>
    Private Function LeftOfCell(cells() As GridCell, index As Short) As Single '原始记录宽
        LeftOfCell = 0
        For i = 0 To index - 1 Step 1
            LeftOfCell = LeftOfCell + cells(i).Width
        Next
        Return LeftOfCell
    End Function
    ''' <summary>
    ''' Returns the x of a title splitter within 5 pressX of x. Return Nothing from a Single function
    ''' yields 0, which callers read as no match.
    ''' </summary>
    Private Function TitleSplitNear(x As Single) As Single '最动记录的宽度
        Dim d As Single
        For i = 0 To TitleCells.Length - 2 Step 1
            d += TitleCells(i).Width
            If x > d - 5 And x < d + 5 Then
                Return d
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Example: widths 40, 60 and 20 put the inner splitters at 40 and 100, so x 103 returns 100
    ''' and x 70 returns 0. A hidden sub row 1 always returns 0.
    ''' </summary>
    Private Function SubRow1SplitNear(x As Single) As Single '最动记录的宽度
        If HasSubRow1 = False Then Return Nothing
        Dim d As Single
        For i = 0 To SubRow1Cells.Length - 2 Step 1
            d += SubRow1Cells(i).Width
            If x > d - 5 And x < d + 5 Then
                Return d
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Same search over the sub row 2 splitters, returning 0 when the band is hidden or nothing is
    ''' within 5 pixels.
    ''' </summary>
    Private Function SubRow2SplitNear(x As Single) As Single '最动记录的宽度
        If HasSubRow2 = False Then Return Nothing
        Dim d As Single
        For i = 0 To SubRow2Cells.Length - 2 Step 1
            d += SubRow2Cells(i).Width
            If x > d - 5 And x < d + 5 Then
                Return d
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Draws every band in turn, advancing x across each row. Unlike DrawCell, this writes the
    ''' default font and color into the array elements themselves, so they stay set after the draw.
    ''' </summary>
    Private Sub DrawCells(ByVal g As Graphics)
        Dim rh, x, y, h As Single
        Dim rf As RectangleF
        Dim i, j As Short
        j = 0
        '----第一步：标题
        x = 0
        y = 0
        h = TitleRowHeight
        If HasTitleRow = True Then
            For i = 0 To TitleCells.Length - 1 Step 1 '写标题
                If TitleCells(i).font Is Nothing Then
                    TitleCells(i).font = Me.CellFont
                End If
                If TitleCells(i).forecolor.A = 0 Then
                    TitleCells(i).forecolor = Me.CellForeColor
                End If

                rf = New RectangleF(x, y, TitleCells(i).Width, h)
                Call DrawCell(g, rf, TitleCells(i), j)
                x += TitleCells(i).Width
            Next
        End If

        '----第二步：数据区
        'B0。每行数(2) 2。每行间隔h3.每行左线，4每行的文本和名称
        'for 每行（0到末尾)
        rh = DataRowHeight()
        h = rh
        y = 0
        If HasTitleRow Then y = TitleRowHeight
        Dim mah As Short = DataRowCount()
        ' Every data row draws the same ContentCells; only the row number j differs, and DrawCell
        ' resolves each row's text from it. Example: 4 data rows 40 high under a title 20 high
        ' start at 20, 60, 100 and 140.
        For j = 1 To mah Step 1
            x = 0
            ' Loops over TitleCells but indexes ContentCells; FitTitleColumns keeps both at ColumnCount.
            For i = 0 To TitleCells.Length - 1 Step 1
                If ContentCells(i).font Is Nothing Then
                    ContentCells(i).font = Me.CellFont
                End If
                If ContentCells(i).forecolor.A = 0 Then
                    ContentCells(i).forecolor = Me.CellForeColor
                End If
                rf = New RectangleF(x, y, TitleCells(i).Width, h)
                Call DrawCell(g, rf, ContentCells(i), j)
                x += TitleCells(i).Width
            Next
            y += h

        Next
        '----第三步：子标题 
        If HasSubRow1 = True Then
            x = 0
            ' Sub rows are placed up from the bottom edge, as DrawHorizontalLines and SelectCellAt
            ' place them.
            y = Me.Height - 1 - SubRow1Height
            h = SubRow1Height
            If HasSubRow2 Then
                y -= SubRow2Height
            End If
            For i = 0 To SubRow1Cells.Length - 1 Step 1
                If SubRow1Cells(i).font Is Nothing Then
                    SubRow1Cells(i).font = Me.CellFont
                End If
                If SubRow1Cells(i).forecolor.A = 0 Then
                    SubRow1Cells(i).forecolor = Me.CellForeColor
                End If
                rf = New RectangleF(x, y, SubRow1Cells(i).Width, h)
                Call DrawCell(g, rf, SubRow1Cells(i), DataRowCount)
                x += SubRow1Cells(i).Width
            Next
        End If
        '----第三步：子标题 
        If HasSubRow2 = True Then
            x = 0
            y = Me.Height - 1 - SubRow2Height
            h = SubRow2Height
            For i = 0 To SubRow2Cells.Length - 1 Step 1
                If SubRow2Cells(i).font Is Nothing Then
                    SubRow2Cells(i).font = Me.CellFont
                End If
                If SubRow2Cells(i).forecolor.A = 0 Then
                    SubRow2Cells(i).forecolor = Me.CellForeColor
                End If
                rf = New RectangleF(x, y, SubRow2Cells(i).Width, h)
                Call DrawCell(g, rf, SubRow2Cells(i), DataRowCount)
                x += SubRow2Cells(i).Width
            Next
        End If
    End Sub
    ''' <summary>
    ''' dz arrives by value, so the defaults and the txt filled in here last only for this one draw.
    ''' row is the row number handed to ResolveSummaryText: 0 for the title row, 1 to DataRowCount() for data
    ''' rows, and DataRowCount() for the sub rows.
    ''' </summary>
    Private Sub DrawCell(g As Graphics, rf As RectangleF, cell As GridCell, row As Short) '写文本
        ' These two local formats serve only the per-character and split-date layouts below; the
        ' other cases use the cell's TextFormat.
        Dim centered, leftAligned As StringFormat
        centered = New StringFormat
        leftAligned = New StringFormat
        centered.Alignment = StringAlignment.Center
        centered.LineAlignment = StringAlignment.Center
        leftAligned.Alignment = StringAlignment.Near
        leftAligned.LineAlignment = StringAlignment.Center


        If cell.TextFormat Is Nothing Then
            cell.TextFormat = Me.CenterFormat
        End If
        If cell.font Is Nothing Then
            cell.font = Me.CellFont
        End If
        ' A ColumnLink that is Nothing, empty or the fixed no-link text shows the cell's name as
        ' it is. VB string comparison treats Nothing as empty, so the first test does not throw on
        ' Nothing. Any other link gets its text from ReceiptData.ResolveSummaryText, given the row
        ' number and the data row count.
        If cell.ColumnLink = "无关联的列" Or cell.ColumnLink Is Nothing Or cell.ColumnLink = "" Then
            If cell.txt <> cell.name Then
                cell.txt = cell.name
            End If
        Else
            cell.txt = ReceiptData.ResolveSummaryText(cell.ColumnLink, cell.RowLink, row, DataRowCount(), cell.name)
        End If
        ' ContentKind 0 is plain text, 1 number, 2 amount, 3 date, 4 yes/no. ContentVariant picks
        ' the style within each kind.
        Select Case cell.ContentKind
            Case 0
                g.DrawString(cell.txt, cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
            Case 1 '数值
                ' Val reads the leading number and gives 0 for text that does not start with one.
                ' Example: "12abc" gives 12 and is drawn, while "abc" and "0" both leave the cell
                ' blank.
                If Val(cell.txt) = 0 Then
                    Return
                End If
                g.DrawString(FormatRoundedDigits(cell.txt, cell.Digits), cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
            Case 2
                If Val(cell.txt) = 0 Then
                    Return
                End If
                ' Variants 0 to 2 format the whole amount into the cell rectangle; variants 3 and
                ' 4 draw one character per slot.
                Select Case cell.ContentVariant
                    Case 0
                        g.DrawString(FormatAmount(cell.txt), cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
                    Case 1
                        g.DrawString(FormatYenAmount(cell.txt), cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
                    Case 2
                        g.DrawString(ToChineseCapitalAmount(cell.txt), cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
                    Case 3 '显元 
                        Dim x, w As Single
                        Dim ts As RectangleF
                        Dim paddedDigits As String
                        x = rf.Left
                        ' Splits the cell into Digits + 6 equal slots with one character each.
                        ' Example: Digits 4 and width 100 give 10 slots of 10. Mid past the end
                        ' yields "", so short strings leave the trailing slots empty.
                        w = rf.Width / (cell.Digits + 6)
                        '------------------------
                        paddedDigits = PadAmountWithYen(cell.txt, cell.Digits)
                        For i = 1 To cell.Digits + 6 Step 1
                            ts = New RectangleF(x, rf.Top, w, rf.Height)
                            g.DrawString(Mid(paddedDigits, i, 1), cell.font, New SolidBrush(cell.forecolor), ts, centered)
                            x += w
                        Next
                    ' Same slot layout as variant 3, with text from ToChineseDigitsPadded and each
                    ' character left-aligned in its slot.
                    Case 4
                        Dim x, w As Single
                        Dim ts As RectangleF
                        Dim paddedDigits As String
                        x = rf.Left
                        w = rf.Width / (cell.Digits + 6)
                        '------------------------
                        paddedDigits = ToChineseDigitsPadded(cell.txt, cell.Digits)
                        For i = 1 To cell.Digits + 6 Step 1
                            ts = New RectangleF(x, rf.Top, w, rf.Height)
                            g.DrawString(Mid(paddedDigits, i, 1), cell.font, New SolidBrush(cell.forecolor), ts, leftAligned)
                            x += w
                        Next
                End Select
                Return
            Case 3
                If cell.txt = "" Then
                    Return
                End If '/年月日星期时分秒季度
                Select Case cell.ContentVariant
                    Case 0
                        g.DrawString(FormatDateChinese(cell.txt), cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
                    Case 1
                        g.DrawString(FormatDateDashed(cell.txt), cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
                    Case 2 '年月日
                        ' The text is normalized by FormatDateDashed, full-width hyphens become
                        ' ASCII ones, and the result is converted under the current culture. Text
                        ' that does not convert leaves the cell blank.
                        Dim dateValue As Date
                        Try
                            dateValue = CType(FormatDateDashed(cell.txt).Replace("－", "-"), Date)
                        Catch ex As Exception
                            Return
                        End Try
                        Dim x, w As Single
                        Dim ts As RectangleF
                        x = rf.Left
                        ' Eleven slots: the year spans 4, then one is blank, the month spans 2,
                        ' one is blank and the day spans 2, with the last slot unused. Example:
                        ' width 110 puts the year at 0–40, the month at 50–70 and the day at
                        ' 80–100.
                        w = rf.Width / 11
                        '------------------------
                        ts = New RectangleF(x, rf.Top, w * 4, rf.Height)
                        g.DrawString(dateValue.Year.ToString, cell.font, New SolidBrush(cell.forecolor), ts, centered)
                        x += w * 5
                        ts = New RectangleF(x, rf.Top, w * 2, rf.Height)
                        g.DrawString(dateValue.Month.ToString, cell.font, New SolidBrush(cell.forecolor), ts, centered)
                        x += w * 3
                        ts = New RectangleF(x, rf.Top, w * 2, rf.Height)
                        g.DrawString(dateValue.Day.ToString, cell.font, New SolidBrush(cell.forecolor), ts, centered)


                    Case 3
                        g.DrawString(ToChineseDate(cell.txt), cell.font, New SolidBrush(cell.forecolor), rf, cell.TextFormat)
                    Case 4 '显示成拆分的16年 4月12日
                        Dim dateParts As ChineseDate
                        dateParts = SplitChineseDate(cell.txt)
                        Dim x, w As Single
                        Dim ts As RectangleF
                        x = rf.Left
                        ' Twelve slots: the year spans 4, the month 3 from slot 5 and the day 3
                        ' from slot 9. Example: width 120 gives 0–40, 50–80 and 90–120. The parts
                        ' come from SplitChineseDate as text.
                        w = rf.Width / 12
                        '------------------------
                        ts = New RectangleF(x, rf.Top, w * 4, rf.Height)
                        g.DrawString(dateParts.Year, cell.font, New SolidBrush(cell.forecolor), ts, centered)
                        x += w * 5
                        ts = New RectangleF(x, rf.Top, w * 3, rf.Height)
                        g.DrawString(dateParts.Month, cell.font, New SolidBrush(cell.forecolor), ts, centered)
                        x += w * 4
                        ts = New RectangleF(x, rf.Top, w * 3, rf.Height)
                        g.DrawString(dateParts.Day, cell.font, New SolidBrush(cell.forecolor), ts, centered)
                    Case 5 '显2012年3月
                        Dim dateValue As Date
                        Try
                            dateValue = CType(FormatDateDashed(cell.txt).Replace("－", "-"), Date)
                        Catch ex As Exception
                            Return
                        End Try
                        Dim x, w As Single
                        Dim ts As RectangleF
                        x = rf.Left
                        ' Nine slots: a two-digit year spans 2, the month 2 from slot 3 and the
                        ' day 2 from slot 6. Example: 2012 shows as 12 through Mid, and width 90
                        ' places the parts at 0–20, 30–50 and 60–80.
                        w = rf.Width / 9
                        '------------------------
                        ts = New RectangleF(x, rf.Top, w * 2, rf.Height)
                        g.DrawString(Mid(dateValue.Year.ToString, 3, 2), cell.font, New SolidBrush(cell.forecolor), ts, centered)
                        x += w * 3
                        ts = New RectangleF(x, rf.Top, w * 2, rf.Height)
                        g.DrawString(dateValue.Month.ToString, cell.font, New SolidBrush(cell.forecolor), ts, centered)
                        x += w * 3
                        ts = New RectangleF(x, rf.Top, w * 2, rf.Height)
                        g.DrawString(dateValue.Day.ToString, cell.font, New SolidBrush(cell.forecolor), ts, centered)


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
    ''' Raised with a copy of the cell, and only when the selection changes.
    ''' </summary>
    Public Event CellSelected(ByVal cell As GridCell)
    ''' <summary>
    ''' SelectedGroup is 0 for the title, 1 for the content columns, 2 for sub row 1, 3 for sub row
    ''' 2 and -1 for none. SelectedIndex is the cell within that group.
    ''' </summary>
    Public SelectedIndex, SelectedGroup As Short
    ''' <summary>
    ''' Each band and cell is shrunk by 3 pressX on every side, so presses on a line, where splitters
    ''' are dragged, select nothing.
    ''' </summary>
    Private Sub SelectCellAt(e As MouseEventArgs) '选择哪一行
        ' A press that hits no cell leaves the current selection as it was.
        Dim cellLeft As Single
        Dim i As Short
        cellLeft = 0
        Dim bandTop, bandBottom As Single
        '------------标题
        If HasTitleRow = True Then
            bandTop = 0
            bandBottom = TitleRowHeight
            ' Example: TitleRowHeight 20 accepts y strictly between 3 and 17. A press on the cell
            ' that is already selected raises no event and does not repaint.
            If e.Y > bandTop + 3 And e.Y < bandBottom - 3 Then
                For i = 0 To TitleCells.Length - 1 Step 1
                    If e.X > cellLeft + 3 And e.X < cellLeft + TitleCells(i).Width - 3 Then
                        If SelectedGroup <> 0 Or (SelectedIndex <> i) Then
                            SelectedGroup = 0
                            SelectedIndex = i
                            _selectedCell = TitleCells(i)
                            RaiseEvent CellSelected(Me.SelectedCell)
                            Me.Refresh()
                        End If
                        Exit Sub
                    End If
                    cellLeft += TitleCells(i).Width
                Next
            End If
        End If
        '---------行内容----------
        bandTop = 0
        bandBottom = Me.Height - 1
        If HasTitleRow Then bandTop = TitleRowHeight
        If HasSubRow1 Then bandBottom -= SubRow1Height
        If HasSubRow2 Then bandBottom -= SubRow2Height
        ' The data area selects a whole column, since every data row shares one ContentCells
        ' entry; the press can be in any data row.
        If e.Y > bandTop + 3 And e.Y < bandBottom - 3 Then
            For i = 0 To TitleCells.Length - 1 Step 1
                If e.X > cellLeft + 3 And e.X < cellLeft + TitleCells(i).Width - 3 Then
                    If SelectedGroup <> 1 Or (SelectedIndex <> i) Then
                        SelectedGroup = 1
                        SelectedIndex = i
                        _selectedCell = ContentCells(i)
                        RaiseEvent CellSelected(Me.SelectedCell)
                        Me.Refresh()
                    End If
                    Exit Sub
                End If
                cellLeft += TitleCells(i).Width
            Next
        End If
        '----------- 子标题1
        bandTop = Me.Height - 1
        bandBottom = Me.Height - 1
        If HasSubRow1 Then
            bandTop -= SubRow1Height
            If HasSubRow2 Then
                bandBottom -= SubRow2Height
                bandTop -= SubRow2Height
            End If
            If e.Y > bandTop + 3 And e.Y < bandBottom - 3 Then
                For i = 0 To SubRow1Cells.Length - 1 Step 1
                    If e.X > cellLeft + 3 And e.X < cellLeft + SubRow1Cells(i).Width - 3 Then
                        If SelectedGroup <> 2 Or (SelectedIndex <> i) Then
                            SelectedGroup = 2
                            SelectedIndex = i
                            _selectedCell = SubRow1Cells(i)
                            RaiseEvent CellSelected(Me.SelectedCell)
                            Me.Refresh()
                        End If
                        Exit Sub
                    End If
                    cellLeft += SubRow1Cells(i).Width
                Next
            End If
        End If
        ' 子标题2
        bandTop = Me.Height - 1
        bandBottom = Me.Height - 1
        If HasSubRow2 Then
            bandTop -= SubRow2Height
            If e.Y > bandTop + 3 And e.Y < bandBottom - 3 Then
                For i = 0 To SubRow2Cells.Length - 1 Step 1
                    If e.X > cellLeft + 3 And e.X < cellLeft + SubRow2Cells(i).Width - 3 Then
                        If SelectedGroup <> 3 Or (SelectedIndex <> i) Then
                            SelectedGroup = 3
                            SelectedIndex = i
                            _selectedCell = SubRow2Cells(i)
                            RaiseEvent CellSelected(Me.SelectedCell)
                            Me.Refresh()
                        End If
                        Exit For
                    End If
                    cellLeft += SubRow2Cells(i).Width
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same geometry as SelectCellAt, less 3 pressX on each side. A group with no matching case returns an
    ''' empty rectangle.
    ''' </summary>
    Private Function SelectionBounds() As RectangleF
        Dim cellLeft As Single
        Dim i As Short
        cellLeft = 0
        Dim bandTop, bandBottom As Single
        '------------标题
        Select Case SelectedGroup
            Case = 0
                bandTop = 0
                bandBottom = TitleRowHeight
                ' Example: title widths 40 and 60 with SelectedIndex 1 and TitleRowHeight 20 give
                ' a rectangle at 43, 3 that is 54 wide and 14 high.
                For i = 0 To SelectedIndex
                    If i = SelectedIndex Then
                        Return New RectangleF(cellLeft + 3, bandTop + 3, TitleCells(i).Width - 6, bandBottom - bandTop - 6)
                    End If
                    cellLeft += TitleCells(i).Width
                Next
            Case = 1
                bandTop = 0
                bandBottom = Me.Height - 1
                If HasTitleRow Then bandTop = TitleRowHeight
                If HasSubRow1 Then bandBottom -= SubRow1Height
                If HasSubRow2 Then bandBottom -= SubRow2Height
                For i = 0 To SelectedIndex
                    If i = SelectedIndex Then
                        ' A content selection covers the full data area height of its column.
                        Return New RectangleF(cellLeft + 3, bandTop + 3, TitleCells(i).Width - 6, bandBottom - bandTop - 6)
                    End If
                    cellLeft += TitleCells(i).Width
                Next
            Case 2 '子标题1
                bandTop = Me.Height - 1
                bandBottom = Me.Height - 1
                bandTop -= SubRow1Height
                If HasSubRow2 Then
                    bandBottom -= SubRow2Height
                    bandTop -= SubRow2Height
                End If
                For i = 0 To SelectedIndex
                    If i = SelectedIndex Then
                        Return New RectangleF(cellLeft + 3, bandTop + 3, SubRow1Cells(i).Width - 6, bandBottom - bandTop - 6)
                    End If
                    cellLeft += SubRow1Cells(i).Width
                Next
            Case 3 ' 子标题2
                bandTop = Me.Height - 1
                bandBottom = Me.Height - 1
                bandTop -= SubRow2Height
                For i = 0 To SelectedIndex
                    If i = SelectedIndex Then
                        Return New RectangleF(cellLeft + 3, bandTop + 3, SubRow2Cells(i).Width - 6, bandBottom - bandTop - 6)
                    End If
                    cellLeft += SubRow2Cells(i).Width
                Next
        End Select
    End Function
    ''' <summary>
    ''' The getter reads the array again, so it reflects edits made since selection. A bad index is
    ''' ignored and the last _selectedCell is returned. The setter is the way to store an edited copy back.
    ''' </summary>
    Public Property SelectedCell() As GridCell
        Get
            Try
                Select Case SelectedGroup
                    Case 0
                        _selectedCell = TitleCells(SelectedIndex)
                    Case 1
                        _selectedCell = ContentCells(SelectedIndex)
                    Case 2
                        _selectedCell = SubRow1Cells(SelectedIndex)
                    Case 3
                        _selectedCell = SubRow2Cells(SelectedIndex)
                End Select
            Catch ex As Exception
            End Try
            Return _selectedCell
        End Get

        Set(value As GridCell)
            _selectedCell = value
            ' A store that throws is reported in a message box. _selectedCell already holds the
            ' new value either way, and the control repaints.
            Try
                Select Case SelectedGroup
                    Case 0
                        TitleCells(SelectedIndex) = _selectedCell
                    Case 1
                        ContentCells(SelectedIndex) = _selectedCell
                    Case 2
                        SubRow1Cells(SelectedIndex) = _selectedCell
                    Case 3
                        SubRow2Cells(SelectedIndex) = _selectedCell
                End Select
            Catch ex As Exception
                MsgBox("更改数据时出现错误：" & vbCr & ex.ToString)
            End Try
            Me.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Published again here because DataRowCount reports 1 while the control is hidden.
    ''' </summary>
    Private Sub GridControl_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ReceiptData.DefaultPageSize = DataRowCount()
    End Sub
End Class
