Public Class GridControl

    '鼠标是否移动到了sb上 0~7左上-上-右上-右-右下-下-左下-左+10=8可变大10x10 9=13x6 10=6x13宽 -1不在
    Dim tms As Short = -1
    ''' <summary>
    ''' mzh is the least height for a data row or band while dragging row lines, and mzw the least
    ''' column width used when fitting columns.
    ''' </summary>
    Dim mzh As Single = 10 '高，宽
    Dim mzw As Single = 15
    ''' <summary>
    ''' rsx is True only while setpi rescales. Setting Bounds and Font there triggers repaints, and
    ''' OnPaint skips them so half-scaled sizes are never drawn.
    ''' </summary>
    Dim rsx As Boolean = False
    ''' <summary>
    ''' GridCell is a structure, so every read of an array element, SelectedCell or an event
    ''' argument is a copy. A change made to a copy reaches the grid only when it is assigned back
    ''' into the array or through the SelectedCell setter.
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
    Dim _dzi As GridCell
    Public TitleCells(), ContentCells(), SubRow1Cells(), SubRow2Cells() As GridCell
    ''' <summary>
    ''' Mode 0 is idle and ignores moves, and 1 shows handles and allows resizing. Entering the
    ''' control turns 0 into 2, and a left press turns 2 into 1.
    ''' </summary>
    Dim _ms As Short = 0 '鼠标状态 主 0 正常 1选择大小的4 2
    Public Property Mode As Short
        Get
            Return _ms
        End Get
        Set(value As Short)
            _ms = value
            Me.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' 0 draws a dotted outline, 1 a single line and 2 a double line. Other values draw no outline,
    ''' but the corner cross is always drawn.
    ''' </summary>
    Dim _bg As Short = 0 '边框 主 0 没有边框 1单边框 2带背影
    Public Property BorderKind As Short
        Get
            Return _bg
        End Get
        Set(value As Short)
            _bg = value
            Me.Refresh()
        End Set
    End Property
    Dim _bgi As Short = 0 '标斜线 主 0 没有 1标题 2余行 3两者
    Public Property LineStyle As Short
        Get
            Return _bgi
        End Get
        Set(value As Short)
            _bgi = value
            Me.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' _pibk holds the factor already applied, and setpi scales every size by _pi / _pibk. Example:
    ''' going from 1 to 1.5 turns a 40 wide column into 60, and going back to 1 gives 60 / 1.5 * 1 =
    ''' 40.
    ''' </summary>
    Dim _pibk As Single = 1
    Dim _pi As Single = 1
    Public Property ScaleFactor As Single
        Set(value As Single)
            _pi = value
            If _pi = _pibk Then Return 'if is not change ,so if disuseful return
            setpi()
            ' This must run after setpi, because setpi divides by the previous factor.
            _pibk = _pi
            Me.Refresh()
        End Set
        Get
            Return _pi
        End Get
    End Property
    Private Sub setpi()
        rsx = True
        Dim rf As Rectangle
        '-------------
        For i = 0 To TitleCells.Length - 1 Step 1
            If TitleCells(i).font Is Nothing Then
                TitleCells(i).font = Me.CellFont
            End If
            TitleCells(i).font = New Font(TitleCells(i).font.FontFamily, TitleCells(i).font.Size / _pibk * _pi, TitleCells(i).font.Style)
            TitleCells(i).Width = TitleCells(i).Width / _pibk * _pi
        Next
        ' ContentCells widths are not scaled because data rows are drawn and hit-tested with the
        ' TitleCells widths.
        For i = 0 To ContentCells.Length - 1 Step 1
            If ContentCells(i).font Is Nothing Then
                ContentCells(i).font = Me.CellFont
            End If
            ContentCells(i).font = New Font(ContentCells(i).font.FontFamily, ContentCells(i).font.Size / _pibk * _pi, ContentCells(i).font.Style)
        Next
        For i = 0 To SubRow1Cells.Length - 1 Step 1
            If SubRow1Cells(i).font Is Nothing Then
                SubRow1Cells(i).font = Me.CellFont
            End If
            SubRow1Cells(i).font = New Font(SubRow1Cells(i).font.FontFamily, SubRow1Cells(i).font.Size / _pibk * _pi, SubRow1Cells(i).font.Style)
            SubRow1Cells(i).Width = SubRow1Cells(i).Width / _pibk * _pi
        Next
        For i = 0 To SubRow2Cells.Length - 1 Step 1
            If SubRow2Cells(i).font Is Nothing Then
                SubRow2Cells(i).font = Me.CellFont
            End If
            SubRow2Cells(i).font = New Font(SubRow2Cells(i).font.FontFamily, SubRow2Cells(i).font.Size / _pibk * _pi, SubRow2Cells(i).font.Style)
            SubRow2Cells(i).Width = SubRow2Cells(i).Width / _pibk * _pi
        Next
        TitleRowHeight = TitleRowHeight / _pibk * _pi
        SubRow1Height = SubRow1Height / _pibk * _pi
        SubRow2Height = SubRow2Height / _pibk * _pi
        rf = New Rectangle
        rf = Me.Bounds
        Me.Font = New Font(Me.Font.FontFamily, Me.Font.Size / _pibk * _pi, Me.Font.Style)
        ' Position is scaled as well as size. Rectangle takes Integers, so each Single result is
        ' rounded to even: a Left of 15 at 1 → 1.5 gives 22.5, which becomes 22.
        Me.Bounds = New Rectangle(rf.Left / _pibk * _pi, rf.Top / _pibk * _pi, rf.Width / _pibk * _pi, rf.Height / _pibk * _pi)
        rsx = False
    End Sub
    ''' <summary>
    ''' TitleCells and ContentCells always share this count.
    ''' </summary>
    Dim _zl As Short = 8 '总列数
    Public Property ColumnCount As Short
        Get
            Return _zl
        End Get
        Set(ByVal value As Short)
            _zl = value
            setbtcl()
            Me.Refresh()
        End Set
    End Property
    '标题中的参数
    Dim _zh As Short = 6     '总行数（包括标题）
    ''' <summary>
    ''' RowCount includes the title row and shown sub rows; setting it publishes the data row count
    ''' to ReceiptData.DefaultPageSize.
    ''' </summary>
    Public Property RowCount As Short
        Get
            Return _zh
        End Get
        Set(ByVal value As Short)
            _zh = value
            ReceiptData.DefaultPageSize = rhs()
            Me.Refresh()
        End Set
    End Property
    Dim _xlt As Boolean = False       '标题的下划线
    Dim _tsl As Boolean = True       '有标题栏
    Dim _slh As Single = 20       '标题栏的高
    Public Property ShowGuides As Boolean
        Get
            Return _xlt
        End Get
        Set(ByVal value As Boolean)
            _xlt = value
            ReceiptData.DefaultPageSize = rhs()
            Me.Refresh()
        End Set
    End Property
    Public Property HasTitleRow As Boolean
        Get
            Return _tsl
        End Get
        Set(ByVal value As Boolean)
            _tsl = value
            ReceiptData.DefaultPageSize = rhs()
            Me.Refresh()
        End Set
    End Property
    Public Property TitleRowHeight As Single
        Get
            Return _slh
        End Get
        Set(ByVal value As Single)
            If _slh < 8 Then _slh = 8
            _slh = value
            Me.Refresh()
        End Set
    End Property
    '标题中的参数
    Dim _tsj1 As Boolean = True  '有上数据栏
    Dim _sth1 As Single = 20  '数据栏的高
    Dim _sths1 As Short = 2 '总行数
    Public Property HasSubRow1 As Boolean
        Get
            Return _tsj1
        End Get
        Set(ByVal value As Boolean)
            _tsj1 = value
            setsj1()
            ReceiptData.DefaultPageSize = rhs()
            Me.Refresh()
        End Set
    End Property
    Public Property SubRow1Height As Single
        Get
            Return _sth1
        End Get
        Set(ByVal value As Single)
            If _sth1 < 8 Then _sth1 = 8
            _sth1 = value
            Me.Refresh()
        End Set
    End Property
    Public Property SubRow1Columns As Short
        Get
            Return _sths1
        End Get
        Set(ByVal value As Short)
            _sths1 = value
            setsj1()
            Me.Refresh()
        End Set
    End Property
    '标题中的参数
    Dim _tsj2 As Boolean = False  '有上数据栏
    Dim _sth2 As Single = 20  '数据栏的高
    Dim _sths2 As Short = 3 '总行数
    Public Property HasSubRow2 As Boolean
        Get
            Return _tsj2
        End Get
        Set(ByVal value As Boolean)
            ' setsj2 sizes SubRow2Cells from SubRow2Columns alone, so the array is ready whichever
            ' way the flag changes.
            Call setsj2()
            _tsj2 = value
            ReceiptData.DefaultPageSize = rhs()
            Me.Refresh()
        End Set
    End Property
    Public Property SubRow2Height As Single
        Get
            Return _sth2
        End Get
        Set(ByVal value As Single)
            If _sth2 < 8 Then _sth2 = 8
            _sth2 = value
            Me.Refresh()
        End Set
    End Property
    Public Property SubRow2Columns As Short
        Get
            Return _sths2
        End Get
        Set(ByVal value As Short)
            _sths2 = value
            setsj2()
            Me.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Runs before the constructor body, and the constructor then replaces it with 宋体 9.
    ''' </summary>
    Dim _fnt As Font = Me.Font '默认字体
    Public Property CellFont As Font
        Get
            Return _fnt
        End Get
        Set(ByVal value As Font)
            _fnt = value
        End Set
    End Property
    Dim _fntc As Color = Me.ForeColor '文字色
    Public Property CellForeColor As Color
        Get
            Return _fntc
        End Get
        Set(ByVal value As Color)
            _fntc = value
        End Set
    End Property
    Public CenterFormat As StringFormat
    ''' <summary>
    ''' Setbyclsj runs before InitializeComponent so that TitleCells and ContentCells already exist
    ''' when the designer sets Size. That raises Resize, which calls setbtcl, and SyncLock on a
    ''' Nothing array throws. The second call splits the columns again for the designer width.
    ''' </summary>
    Public Sub New()
        ' 此调用是设计器所必需的。
        Call Setbyclsj()
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Call Setbyclsj()
        CenterFormat = New StringFormat
        CenterFormat.Alignment = StringAlignment.Center
        CenterFormat.LineAlignment = StringAlignment.Center
        CenterFormat.FormatFlags = StringFormatFlags.LineLimit
        CellFont = New Font("宋体", 9)
        CellForeColor = Color.Black
        ' -1 means nothing is selected, so prselectbg draws nothing.
        SelectedGroup = -1
    End Sub
    ''' <summary>
    ''' Splits the width evenly and renames every title cell. Example: Width 589 with 8 columns
    ''' gives (589 - 1) / 8 = 73.5. Sub rows are split only when their flag is on.
    ''' </summary>
    Private Sub Setbyclsj()
        Dim th As Single
        '--------------------------标题拆分--------------------------
        th = (Me.Width - 1) / ColumnCount
        ReDim Preserve TitleCells(ColumnCount - 1)
        SyncLock TitleCells
            For i = 0 To ColumnCount - 1 Step 1
                TitleCells(i).name = "标题" & i.ToString
                TitleCells(i).Width = th
            Next
        End SyncLock
        '--------------------1------------------'列
        ReDim Preserve ContentCells(ColumnCount - 1)
        '--------------------2--------------------子标题
        If HasSubRow1 = True Then
            ReDim Preserve SubRow1Cells(SubRow1Columns - 1)
            SyncLock SubRow1Cells
                th = (Me.Width - 1) / SubRow1Columns
                For i = 0 To SubRow1Columns - 1 Step 1
                    SubRow1Cells(i).Width = th
                Next
            End SyncLock
        End If

        '-------------------3---------------------
        If HasSubRow2 = True Then
            ReDim Preserve SubRow2Cells(SubRow2Columns - 1)
            SyncLock SubRow2Cells
                th = (Me.Width - 1) / SubRow2Columns
                For i = 0 To SubRow2Columns - 1 Step 1
                    SubRow2Cells(i).Width = th
                Next
            End SyncLock
        End If
    End Sub
    ''' <summary>
    ''' The selection tint is painted last so that it covers the text.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If rsx = True Then
            Return
        End If
        gbx(e.Graphics) '边框
        gbsb(e.Graphics) '画水平线
        gbsa(e.Graphics) '画垂线
        If Me.Mode = 1 Then
            prsb(e.Graphics) '改变大小的方块
        End If
        prtxt(e.Graphics) '画文字
        prselectbg(e.Graphics) '画选择用的背影颜色
    End Sub
    Private Sub prselectbg(g As Graphics)
        If SelectedGroup < 0 Then Return
        Dim _rf As RectangleF
        _rf = rebgref()
        ' Alpha 60 of 255 lets the text show through the selection.
        Dim sbr As New SolidBrush(Color.FromArgb(60, 0, 0, 255))
        g.FillRectangle(sbr, _rf)
        sbr.Dispose()
    End Sub
    Private Sub gbx(g As Graphics)
        Dim rf As Rectangle, po As Pen
        rf = New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        Select Case BorderKind
            Case 0 '不得边框
                po = New Pen(Color.Black, 1)
                po.DashStyle = Drawing2D.DashStyle.Dot
                g.DrawRectangle(po, rf)
            Case 1 '单线
                po = New Pen(Color.Black, 1)
                g.DrawRectangle(po, rf)
            Case 2 '双线
                po = New Pen(Color.Black, 1)
                g.DrawRectangle(po, rf)
                rf = New Rectangle(1, 1, Me.Width - 3, Me.Height - 3)
                g.DrawRectangle(po, rf)
        End Select
        Dim pp As Pen
        pp = New Pen(Color.Black, 1)
        g.DrawLine(pp, 0, 8, 16, 8)
        g.DrawLine(pp, 8, 0, 8, 16)
        pp.Dispose()
        If po IsNot Nothing Then po.Dispose()
    End Sub
    Private Sub gbsa(g As Graphics) '画垂线
        Dim x, phi, phi2 As Single
        Dim po As Pen
        '-----------------
        po = New Pen(Color.Black, 1)
        ' Vertical lines are solid only for LineStyle 1.
        If LineStyle <> 1 Then
            po.DashStyle = Drawing2D.DashStyle.Dot
        End If
        '最下面那条线起点
        phi = Me.Height - 1
        If HasSubRow1 Then phi -= SubRow1Height '最下面那条线起点-数据1
        If HasSubRow2 Then phi -= SubRow2Height '最下面那条线起点-数据2
        phi2 = phi
        '------------1------
        x = 0
        ' Stops one column short because the right edge of the last column is the border.
        For i = 0 To ColumnCount - 2 Step 1
            x += TitleCells(i).Width
            g.DrawLine(po, x, 0, x, phi)
        Next
        'phi2 = 标题index终点1
        '-----------2------
        If HasSubRow1 Then 'tsj1
            x = 0
            ' Without sub row 1, phi2 stays equal to phi, so sub row 2 lines start where the data
            ' area ends.
            phi2 = phi + SubRow1Height
            For iSub = 0 To SubRow1Columns - 2 Step 1
                x += SubRow1Cells(iSub).Width
                g.DrawLine(po, x, phi, x, phi2)
            Next
        End If
        '----------------
        If HasSubRow2 Then 'tsj2
            x = 0
            phi = phi2 '子标题index3的起点
            phi2 = phi + SubRow2Height
            For isub = 0 To SubRow2Columns - 2 Step 1
                x += SubRow2Cells(isub).Width
                g.DrawLine(po, x, phi, x, phi2)
            Next
        End If
        po.Dispose()
    End Sub
    Private Sub gbsb(g As Graphics) '画水平线
        Dim y, th As Single
        Dim po As Pen
        Dim i, mah As Short
        Dim ppi As Pen
        po = New Pen(Color.Black, 1)
        ppi = New Pen(Color.Black, 1)
        ' Outer band lines are dotted only for LineStyle 0, and lines between data rows for 0 or
        ' 2.
        If LineStyle = 0 Then
            po.DashStyle = Drawing2D.DashStyle.Dot '两头虚线
        End If
        If LineStyle = 2 Then
            ppi.DashStyle = Drawing2D.DashStyle.Dot '中间虚线
        End If
        If LineStyle = 0 Then
            ppi.DashStyle = Drawing2D.DashStyle.Dot '中间虚线
        End If
        '第一步：0--0到末
        y = 0  '判断行间隔
        If HasTitleRow = True Then
            y = TitleRowHeight
            g.DrawLine(po, 0, y, Me.Width, y)
        End If
        '第二步：找出数据区所有行线的位置
        th = rhh() '每行宽
        ' Only the separators between data rows; the last data row is closed by the sub row line
        ' or by the border.
        mah = rhs() - 1
        '
        For i = 1 To mah Step 1
            y = y + th
            g.DrawLine(ppi, 0, y, Me.Width, y)
        Next
        '第3步画子标题1 0--上到下
        If HasSubRow1 = True Then
            ' This line closes the last data row, so it adds the data row height; sub row 1 starts
            ' here.
            y = y + th
            g.DrawLine(po, 0, y, Me.Width, y)
        End If
        If HasSubRow2 = True Then
            If HasSubRow1 = True Then
                y = y + SubRow1Height
            Else
                ' Without sub row 1, this line closes the last data row and sub row 2 starts
                ' there.
                y = y + th
            End If
            g.DrawLine(po, 0, y, Me.Width, y)
        End If
        po.Dispose() : ppi.Dispose()
    End Sub
    ''' <summary>
    ''' Number of data rows: RowCount minus the title row and the sub rows that are shown. Example:
    ''' RowCount 6 with a title and sub row 1 gives 4. While hidden it reports 1.
    ''' </summary>
    Private Function rhs() As Short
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
    ''' Height of one data row. Example: Height 219, title 20, sub row 1 20 and 4 data rows give
    ''' (218 - 40) / 4 = 44.5.
    ''' </summary>
    Private Function rhh() As Single
        '取得每一行宽
        Dim i As Single
        i = CType(Me.Height, Single) - 1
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
        i = i / rhs()
        Return i
    End Function
    Private Sub prsb(g As Graphics)
        Dim w, h As Single
        Dim sb As SolidBrush
        Dim rf As RectangleF
        w = CType(Me.Width - 1, Single)
        h = CType(Me.Height - 1, Single)
        sb = New SolidBrush(Color.Black)
        rf = New RectangleF(0, 0, sbsize, sbsize)
        g.FillRectangle(sb, rf)

        rf = New RectangleF((w - sbsize) / 2, 0, sbsize, sbsize)
        g.FillRectangle(sb, rf)

        rf = New RectangleF(w - sbsize, 0, sbsize, sbsize)
        g.FillRectangle(sb, rf)

        rf = New RectangleF(w - sbsize, (h - sbsize) / 2, sbsize, sbsize)
        g.FillRectangle(sb, rf)

        rf = New RectangleF(w - sbsize, h - sbsize, sbsize, sbsize)
        g.FillRectangle(sb, rf)

        rf = New RectangleF((w - sbsize) / 2, h - sbsize, sbsize, sbsize)
        g.FillRectangle(sb, rf)

        rf = New RectangleF(0, h - sbsize, sbsize, sbsize)
        g.FillRectangle(sb, rf)

        rf = New RectangleF(0, (h - sbsize) / 2, sbsize, sbsize)
        g.FillRectangle(sb, rf)
    End Sub
    Dim tjs As Boolean = True
    Dim sbsize As Single = 5
    Dim px, py As Single
    Dim w, h As Single
    Dim pt As Boolean = False
    ''' <summary>
    ''' Snap distance: an edge snaps when it is strictly less than sx pixels from a target.
    ''' </summary>
    Dim sx As Short = 6
    Private Sub ltx_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
    End Sub

    Private Sub ltx_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        pbt = False
        pbty = False
        If Mode = 0 Then Mode = 2
    End Sub
    Private Sub ltx_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left And Mode = 1 Then
            pt = False
        End If
        Call Pb_MouseUp(sender, e)
    End Sub
    Private Sub ltx_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' A left press in mode 2 switches to mode 1, and the next If then also holds. The same
        ' press therefore starts a resize or move at once.
        If e.Button = Windows.Forms.MouseButtons.Left And Mode = 2 Then
            Mode = 1
        End If
        If e.Button = Windows.Forms.MouseButtons.Left And Mode = 1 Then
            pt = True
            ' The size at the press is kept because right and bottom drags measure from the press
            ' point, and the control origin does not move during them. Left and top drags move the
            ' control itself, so e.X stays near px and each move applies only a small step to the
            ' current Left and Width.
            w = Me.Width
            h = Me.Height
            px = e.X
            py = e.Y
        End If
        Call selbg(e)
    End Sub
    Private Sub ltx_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        If Mode = 0 Then Return
        ' Handles are hit-tested only while no drag is running, so the grabbed handle stays fixed
        ' for the whole drag.
        If (Mode = 1 Or Mode = 2) And pt = False Then
            Dim P As New Point(e.X, e.Y)
            settms(P)
            settmsb(tms)
        End If
        If Mode = 1 And pt Then
            rsize(e.X - px, e.Y - py)
        End If
        Pb_MouseMove(sender, e)
        Pc_MouseMove(sender, e)
    End Sub
    Private Sub settmsb(s As Short)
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
    Private Sub settms(p As Point)
        '鼠标是否移动到了sb上 0~7左上-上-右上-右-右下-下-左下-左+10=8可变大10x10 9=13x6 10=6x13宽 -1不在
        Dim w, h As Single
        Dim rf As RectangleF
        Dim r As Region
        w = CType(Me.Width - 1, Single)
        h = CType(Me.Height - 1, Single)
        ' -1 means no handle. The codes are 1 to 8 clockwise from top-left and 0 for the move
        ' grip. Codes 9 and 10 are set elsewhere for column and row splitters.
        tms = -1
        '---------------左上---------------
        rf = New RectangleF(0, 0, sbsize, sbsize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            tms = 1
            Return
        End If
        '--------------1上---------------
        rf = New RectangleF((w - sbsize) / 2, 0, sbsize, sbsize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            tms = 2
            Return
        End If

        '-----------右上
        rf = New RectangleF(w - sbsize, 0, sbsize, sbsize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            tms = 3
            Return
        End If
        '-----------------4右
        rf = New RectangleF(w - sbsize, (h - sbsize) / 2, sbsize, sbsize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            tms = 4
            Return
        End If
        '----------------------2右下
        rf = New RectangleF(w - sbsize, h - sbsize, sbsize, sbsize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            tms = 5
            Return
        End If
        '---------5下------------
        rf = New RectangleF((w - sbsize) / 2, h - sbsize, sbsize, sbsize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            tms = 6
            Return
        End If
        '------------3左下
        rf = New RectangleF(0, h - sbsize, sbsize, sbsize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            tms = 7
            Return
        End If
        '----------7左----
        rf = New RectangleF(0, (h - sbsize) / 2, sbsize, sbsize)
        r = New Region(rf)
        If r.IsVisible(p) Then
            tms = 8
            Return
        End If
        '---------------8整体------------
        rf = New RectangleF(0, 0, 10, 10)
        r = New Region(rf)
        If r.IsVisible(p) Then
            tms = 0
            Return
        End If
    End Sub
    '自动固定格式
    Private Sub rsize(x As Single, y As Single)
        If x = 0 And y = 0 Then Exit Sub
        Select Case tms
            Case 0
                Me.Bounds = rxy0(New Rectangle(Me.Left + x, Me.Top + y, Me.Width, Me.Height))
            Case 1
                Me.Bounds = rxy1(New Rectangle(Me.Left + x, Me.Top + y, Me.Width - x, Me.Height - y))
            Case 5
                Me.Bounds = rxy5(New Rectangle(Me.Left, Me.Top, w + x, h + y))
            Case 2
                Me.Bounds = rxy2(New Rectangle(Me.Left, Me.Top + y, Me.Width, Me.Height - y))
            Case 6
                Me.Bounds = rxy6(New Rectangle(Me.Left, Me.Top, Me.Width, h + y))
            Case 3
                Me.Bounds = rxy3(New Rectangle(Me.Left, Me.Top + y, w + x, Me.Height - y))
            Case 7
                Me.Bounds = rxy7(New Rectangle(Me.Left + x, Me.Top, Me.Width - x, h + y))
            Case 4
                Me.Bounds = rxy4(New Rectangle(Me.Left, Me.Top, w + x, Me.Height))
            Case 8
                Me.Bounds = rxy8(New Rectangle(Me.Left + x, Me.Top, Me.Width - x, Me.Height))
        End Select
        If Me.Width < 10 Then Me.Width = 10
        If Me.Height < 10 Then Me.Height = 10

        Me.Refresh()
    End Sub
    Private Function rxy1(rf As Rectangle) As Rectangle
        If IsAutoLayout = 0 Then Return rf
        rf = rxy8(rf)
        rf = rxy2(rf)
        Return rf
    End Function
    Private Function rxy3(rf As Rectangle) As Rectangle
        If IsAutoLayout = 0 Then Return rf
        rf = rxy4(rf)
        rf = rxy2(rf)
        Return rf
    End Function
    Private Function rxy5(rf As Rectangle) As Rectangle
        If IsAutoLayout = 0 Then Return rf
        '左右下
        rf = rxy4(rf)
        rf = rxy6(rf)
        Return rf
    End Function
    Private Function rxy7(rf As Rectangle) As Rectangle
        If IsAutoLayout = 0 Then Return rf
        '左下
        rf = rxy8(rf)
        rf = rxy6(rf)
        Return rf
    End Function
    ''' <summary>
    ''' Snaps the left edge to another item's left (z.X) or right (z.Width) edge when it is strictly
    ''' within sx pixels, keeping the right edge where it was. The first matching item in
    ''' LabelPositions wins.
    ''' </summary>
    Private Function rxy8(rf As Rectangle) As Rectangle  'left
        If IsAutoLayout = 0 Then Return rf
        Dim rt As Rectangle
        rt = rf
        For Each z As LabelPosition In LabelPositions
            If rf.Left < z.X + sx And rf.Left > z.X - sx Then
                rt = New Rectangle(z.X, rt.Top, rt.Width - (z.X - rf.Left), rt.Height)
                Exit For
            End If
            If rf.Left < z.Width + sx And rf.Left > z.Width - sx Then
                ' When snapping onto another item's right edge, the left edge is placed 0.1 ×
                ' PixelsPerMmX × ScaleFactor before it.
                rt = New Rectangle(z.Width - 0.1 * PixelsPerMmX * ScaleFactor, rt.Top, rt.Width - (z.Width - 0.1 * PixelsPerMmX * ScaleFactor - rf.Left), rt.Height)
                Exit For
            End If
        Next
        Return rt
    End Function
    Private Function rxy4(rf As Rectangle) As Rectangle 'right
        If IsAutoLayout = 0 Then Return rf
        Dim rt As Rectangle
        rt = rf
        For Each z As LabelPosition In LabelPositions
            If rf.Left + rf.Width < z.X + sx And rf.Left + rf.Width > z.X - sx Then
                rt = New Rectangle(rf.Left, rt.Top, z.X - rf.Left - 0.1 * PixelsPerMmX * ScaleFactor, rt.Height)
                Exit For
            End If
            If rf.Left + rf.Width < z.Width + sx And rf.Left + rf.Width > z.Width - sx Then
                rt = New Rectangle(rf.Left, rt.Top, z.Width - rf.Left, rt.Height)
                Exit For
            End If
        Next
        Return rt
    End Function
    Private Function rxy2(rf As Rectangle) As Rectangle 'top
        If IsAutoLayout = 0 Then Return rf
        Dim rt As Rectangle
        rt = rf
        For Each z As LabelPosition In LabelPositions
            If rf.Top < z.Y + sx And rf.Top > z.Y - sx Then
                rt = New Rectangle(rt.Left, z.Y, rt.Width, rt.Height - (z.Y - rf.Top))
                Exit For
            End If
            If rf.Top < z.Height + sx And rf.Top > z.Height - sx Then
                rt = New Rectangle(rt.Left, z.Height - 0.1 * PixelsPerMmX * ScaleFactor, rt.Width, rt.Height - (z.Height - 0.1 * PixelsPerMmX * ScaleFactor - rf.Top))
                Exit For
            End If
        Next
        Return rt
    End Function
    Private Function rxy6(rf As Rectangle) As Rectangle 'bottom
        If IsAutoLayout = 0 Then Return rf
        Dim rt As Rectangle
        rt = rf
        For Each z As LabelPosition In LabelPositions
            If rf.Top + rf.Height < z.Y + sx And rf.Top + rf.Height > z.Y - sx Then
                rt = New Rectangle(rt.Left, rt.Top, rt.Width, z.Y - 0.1 * PixelsPerMmX * ScaleFactor - rf.Top)
                Exit For
            End If
            If rf.Top + rf.Height < z.Height + sx And rf.Top + rf.Height > z.Height - sx Then
                rt = New Rectangle(rt.Left, rt.Top, rt.Width, z.Height - rf.Top)
                Exit For
            End If
        Next
        Return rt
    End Function
    ''' <summary>
    ''' Snaps a moved rectangle without changing its size. Each of the eight edge tests fires at
    ''' most once, and every test uses the unsnapped rf. A later match can therefore override the
    ''' Left or Top chosen by an earlier one.
    ''' </summary>
    Private Function rxy0(rf As Rectangle) As Rectangle '拉动边
        If IsAutoLayout = 0 Then Return rf
        Dim rt As Rectangle
        Dim lr, rl, ru, rd, br, bl, bu, bd As Boolean
        rt = rf
        For Each z As LabelPosition In LabelPositions
            If rf.Left < z.X + sx And rf.Left > z.X - sx And lr = False Then
                rt = New Rectangle(z.X, rt.Top, rt.Width, rt.Height)
                lr = True
            End If
            If rf.Left < z.Width + sx And rf.Left > z.Width - sx And rl = False Then
                rt = New Rectangle(z.Width - 0.1 * PixelsPerMmX * ScaleFactor, rt.Top, rt.Width, rf.Height)
                rl = True
            End If
            If rf.Top < z.Y + sx And rf.Top > z.Y - sx And ru = False Then
                rt = New Rectangle(rt.Left, z.Y, rt.Width, rt.Height)
                ru = True
            End If
            If rf.Top < z.Height + sx And rf.Top > z.Height - sx And rd = False Then
                rt = New Rectangle(rt.Left, z.Height - 0.1 * PixelsPerMmX * ScaleFactor, rt.Width, rt.Height)
                rd = True
            End If
            If rf.Left + rf.Width < z.X + sx And rf.Left + rf.Width > z.X - sx And br = False Then
                ' A right-edge match shifts Left so that the right edge lands on z.X, less the 0.1
                ' × PixelsPerMmX × ScaleFactor gap.
                rt = New Rectangle(z.X - rt.Width - 0.1 * PixelsPerMmX * ScaleFactor, rt.Top, rt.Width, rt.Height)
                br = True
            End If
            If rf.Left + rf.Width < z.Width + sx And rf.Left + rf.Width > z.Width - sx And bl = False Then
                rt = New Rectangle(z.Width - rt.Width, rt.Top, rt.Width, rf.Height)
                bl = True
            End If
            If rf.Top + rf.Height < z.Y + sx And rf.Top + rf.Height > z.Y - sx And bu = False Then
                rt = New Rectangle(rt.Left, z.Y - rt.Height - 0.1 * PixelsPerMmX * ScaleFactor, rt.Width, rt.Height)
                bu = True
            End If
            If rf.Top + rf.Height < z.Height + sx And rf.Top + rf.Height > z.Height - sx And bd = False Then
                rt = New Rectangle(rt.Left, z.Height - rt.Height, rt.Width, rt.Height)
                bd = True
            End If
        Next
        Return rt
    End Function
    ''' <summary>
    ''' Takes a snapshot of the sibling controls on ActiveCanvas.ImagePanel for snapping. Width and Height
    ''' here hold right and bottom coordinates (Left + Width, Top + Height), not sizes. The snapshot
    ''' is only refreshed on Enter, so items moved later are not seen until the next Enter.
    ''' </summary>
    Private Sub setxyw()
        Dim i As Short

        ReDim LabelPositions(ActiveCanvas.ImagePanel.Controls.Count - 1)
        For i = 0 To ActiveCanvas.ImagePanel.Controls.Count - 1 Step 1
            ' The slot for this control keeps its default values because Continue skips it. The
            ' array stays indexed like Controls.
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
    ''' <summary>
    ''' Leaving hides the handles; Enter shows them again and refreshes the snap targets.
    ''' </summary>
    Private Sub ltx_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        If Mode = 1 Then Mode = 0
    End Sub

    Private Sub ltx_Enter(sender As Object, e As EventArgs) Handles Me.Enter
        Call setxyw()
        Mode = 1
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Every resize refits the widths of all three cell arrays.
    ''' </summary>
    Private Sub GridControl_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        '调整列数
        Call setbtcl()
        Call setsj1()
        Call setsj2()

    End Sub
    ''' <summary>
    ''' Sizes TitleCells and ContentCells to ColumnCount, names new title cells, and gives
    ''' zero-width columns mzw. It then makes the widths add up to Width - 1. Example: Width 101
    ''' with columns 30 and 30 makes the last column 100 - 60 + 30 = 70.
    ''' </summary>
    Private Sub setbtcl()
        SyncLock TitleCells
            SyncLock ContentCells
                '-----------第二步：按列数增加或减小bt和cl
                ReDim Preserve TitleCells(ColumnCount - 1)
                ReDim Preserve ContentCells(ColumnCount - 1)
                '-----------第三步：重新调整手动调整后的宽度
                Dim k As Single = 0
                For i = 0 To ColumnCount - 1 Step 1
                    If TitleCells(i).name Is Nothing Then
                        TitleCells(i).name = "标题" & i.ToString
                    End If
                    If TitleCells(i).Width <= 0 Then TitleCells(i).Width = mzw
                    k += TitleCells(i).Width
                Next
                If k < CType(Me.Width - 1, Single) Then
                    TitleCells(ColumnCount - 1).Width = CType(Me.Width - 1, Single) - k + TitleCells(ColumnCount - 1).Width
                End If
                If k > CType(Me.Width - 1, Single) Then
                    ' When too wide, it walks from the last column. Each column that cannot absorb
                    ' the excess is set to mzw, and the first one that can takes the remaining
                    ' space.
                    For i = ColumnCount - 1 To 0 Step -1
                        k -= TitleCells(i).Width
                        If k + mzw <= CType(Me.Width - 1, Single) Then
                            TitleCells(i).Width = CType(Me.Width - 1, Single) - k
                            Exit For
                        End If
                        TitleCells(i).Width = mzw
                        k += mzw

                    Next

                End If
            End SyncLock
        End SyncLock
        ' If the width cannot give every column mzw, the control is widened, for example to 8 × 15
        ' + 1 = 121. That raises Resize, which runs this fitting again at the new width.
        If CType(Me.Width - 1, Single) < ColumnCount * mzw Then Me.Width = CType((ColumnCount * mzw + 1), Single)
    End Sub
    ''' <summary>
    ''' Sizes SubRow1Cells to SubRow1Columns and fits it to the width in the same way as setbtcl. It
    ''' also runs from Resize when HasSubRow1 is False, so hidden sub row columns can still widen
    ''' the control.
    ''' </summary>
    Private Sub setsj1()
        ReDim Preserve SubRow1Cells(SubRow1Columns - 1)
        SyncLock SubRow1Cells
            Dim tw As Single
            tw = 0
            For i = 0 To SubRow1Columns - 1 Step 1
                If SubRow1Cells(i).Width <= 0 Then SubRow1Cells(i).Width = mzw
                tw += SubRow1Cells(i).Width
            Next
            If tw < CType(Me.Width - 1, Single) Then
                SubRow1Cells(SubRow1Columns - 1).Width = CType(Me.Width - 1, Single) - tw + SubRow1Cells(SubRow1Columns - 1).Width
            End If
            If tw > CType(Me.Width - 1, Single) Then
                For i = SubRow1Columns - 1 To 0 Step -1
                    tw -= SubRow1Cells(i).Width
                    If tw + mzw <= CType(Me.Width - 1, Single) Then
                        SubRow1Cells(i).Width = CType(Me.Width - 1, Single) - tw
                        Exit For
                    End If
                    SubRow1Cells(i).Width = mzw
                    tw += mzw
                Next
            End If
            ' Widening here happens inside SyncLock, and the Resize it raises re-enters setsj1 on
            ' the same thread. Monitor locks are re-entrant, so this does not block.
            If CType(Me.Width - 1, Single) < SubRow1Columns * mzw Then Me.Width = CType((SubRow1Columns * mzw + 1), Single)
        End SyncLock
    End Sub
    Private Sub setsj2()
        ReDim Preserve SubRow2Cells(SubRow2Columns - 1)
        SyncLock SubRow2Cells
            Dim tw As Single
            tw = 0
            For i = 0 To SubRow2Columns - 1 Step 1
                If SubRow2Cells(i).Width <= 0 Then SubRow2Cells(i).Width = mzw
                tw += SubRow2Cells(i).Width
            Next
            If tw < CType(Me.Width - 1, Single) Then
                SubRow2Cells(SubRow2Columns - 1).Width = CType(Me.Width - 1, Single) - tw + SubRow2Cells(SubRow2Columns - 1).Width
            End If
            If tw > CType(Me.Width - 1, Single) Then
                For i = SubRow2Columns - 1 To 0 Step -1
                    tw -= SubRow2Cells(i).Width
                    If tw + mzw <= CType(Me.Width - 1, Single) Then
                        SubRow2Cells(i).Width = CType(Me.Width - 1, Single) - tw
                        Exit For
                    End If
                    SubRow2Cells(i).Width = mzw
                    tw += mzw
                Next
            End If
            If CType(Me.Width - 1, Single) < SubRow2Columns * mzw Then Me.Width = CType((SubRow2Columns * mzw + 1), Single)
        End SyncLock
    End Sub
    Dim pbt, pban As Boolean '鼠标是否在边缘线附近 是否选中了边线
    Dim pbxi As Short '线条的序号
    Private Sub Pc_MouseMove(sender As Object, e As MouseEventArgs) '移动数据线
        If RFT1(e.Y) Then '标题字行间隔线
            tslymove(e) '移动线的代码
        End If
        If RFT2(e.Y) Then '数据区的第一行
            sj1ymove(e)
        End If
        If RFT3(e.Y) Then
            sj2ymove(e)
        End If
        ' Code 10 marks the row-splitter cursor. The default cursor is restored only if this code
        ' set it, so handle cursors are left alone.
        If pbany Or pbty Then
            tms = 10
            Me.Cursor = Cursors.HSplit
        Else
            If tms = 10 Then
                Me.Cursor = Cursors.Default
                tms = -1
            End If
        End If
    End Sub
    Dim pby As Single
    Dim pbyi As Short
    Public pbtty As Boolean
    Dim pbty, pbany As Boolean
    ''' <summary>
    ''' Largest height a band may take while every data row keeps at least mzh. Example: Height 219
    ''' with 4 data rows gives maxh = 40. With sub row 1 at 20, the title can reach 218 - 40 - 20 =
    ''' 158.
    ''' </summary>
    Private Function rmaxch(i As Short) As Single
        '返回能够移动线条的最下宽度
        Dim d As Single
        Dim maxh As Single = rmch() * mzh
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
        Return d
    End Function
    ''' <summary>
    ''' Same count as rhs, but without the value of 1 that rhs reports while hidden.
    ''' </summary>
    Private Function rmch() As Short '行数(不包括正文所占的行）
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
    Private Function RFT3(Y As Single) As Boolean '是不是子标题2的序线的y坐标
        If HasSubRow2 = False Then Return False
        Dim f As Single
        f = Me.Height - 1
        f -= SubRow2Height
        ' A wide ±10 band picks which handler runs; the handler uses ±5 to decide hover.
        If Y > f - 10 And Y < f + 10 Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Function RFT2(Y As Single) As Boolean '是不是子标题1的序线的y坐标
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
    Private Function RFT1(Y As Single) As Boolean '是不是字标题的序线的y坐标
        If HasTitleRow = False Then Return False
        If Y > TitleRowHeight - 10 And Y < TitleRowHeight + 10 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The splitter for sub row 1 is its top line. Dragging down by d makes the row d shorter,
    ''' clamped to mzh below and rmaxch(1) above.
    ''' </summary>
    Private Sub sj1ymove(e As MouseEventArgs) '子标题1 
        If HasSubRow1 = False Then Exit Sub
        Dim y, f As Single
        pbty = False
        y = e.Y
        f = Me.Height - 1
        If HasSubRow2 = True Then f -= SubRow2Height
        f -= SubRow1Height
        If y > f - 5 And y < f + 5 Then
            pbty = True
            Me.Cursor = Cursors.HSplit
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If pbany Then
                pbtty = True
                SubRow1Height -= y - pby
                If SubRow1Height < mzh Then SubRow1Height = mzh
                If SubRow1Height > rmaxch(1) Then SubRow1Height = rmaxch(1)
                pby = y
            Else
                If pbty Then
                    pbany = True
                    pby = y
                End If
            End If
        Else
            ' Any move without the left button drops the grab.
            pbany = False
        End If

    End Sub
    Private Sub sj2ymove(e As MouseEventArgs) '子标题2
        If HasSubRow2 = False Then Exit Sub
        Dim y, f As Single
        pbty = False
        y = e.Y
        f = Me.Height - 1 - SubRow2Height
        If y > f - 5 And y < f + 5 Then
            pbty = True
            Me.Cursor = Cursors.HSplit
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If pbany Then
                pbtty = True
                SubRow2Height -= y - pby
                If SubRow2Height < mzh Then SubRow2Height = mzh
                If SubRow2Height > rmaxch(2) Then SubRow2Height = rmaxch(2)
                pby = y
            Else
                If pbty Then
                    pbany = True
                    pby = y
                End If
            End If
        Else
            pbany = False
        End If

    End Sub
    Private Sub tslymove(e As MouseEventArgs) '标题
        If HasTitleRow = False Then Exit Sub
        Dim y As Single
        pbty = False
        y = e.Y
        If y > TitleRowHeight - 5 And y < TitleRowHeight + 5 Then
            pbty = True
            Me.Cursor = Cursors.HSplit
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If pbany Then
                pbtty = True
                ' The title splitter is its bottom line, so dragging down makes the title taller.
                TitleRowHeight += y - pby
                If TitleRowHeight < mzh Then TitleRowHeight = mzh
                If TitleRowHeight > rmaxch(0) Then TitleRowHeight = rmaxch(0)
                pby = y
            Else
                If pbty Then
                    pbany = True
                    pby = y
                End If
            End If

        Else
            pbany = False
        End If
    End Sub
    Dim pbx As Single
    Public ColumnSplitDragged As Boolean
    Private Sub Pb_MouseMove(sender As Object, e As MouseEventArgs)   '起点线
        If TitleCells Is Nothing Then
            Return
        End If
        Dim h As Single
        h = Me.Height - 1
        If HasSubRow1 Then h -= SubRow1Height
        If HasSubRow2 Then h -= SubRow2Height
        ' Bands are tested with strict bounds, so a point exactly on a band edge moves no
        ' splitter.
        If e.Y > 0 And e.Y < h Then bqmove(e)
        If HasSubRow1 = True Then
            If e.Y > h And e.Y < h + SubRow1Height Then sj1move(e)
            h += SubRow1Height
        End If
        If HasSubRow2 = True Then
            If e.Y > h And e.Y < h + SubRow2Height Then sj2move(e)
        End If

        '---------------------------检查是否选中了线的四个------------------------
        If pban = True Or pbt = True Then
            tms = 9
            Me.Cursor = Cursors.VSplit
        Else
            If tms = 9 Then
                Me.Cursor = Cursors.Default
                tms = -1
            End If
        End If
        '---------------------------
    End Sub
    Private Sub sj2move(e As MouseEventArgs)
        pbt = False
        Dim rx, th As Single
        rx = e.X
        Dim i As Short
        For i = 0 To SubRow2Cells.Length - 2 Step 1
            th += SubRow2Cells(i).Width
            If rx > th - 5 And rx < th + 5 Then
                pbt = True
                pbxi = i
                Me.Cursor = Cursors.VSplit
                Exit For
            End If
        Next
        '----------------------松右键时恢复-------------
        If pbxi > SubRow2Cells.Length - 2 Then Return
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If pban Then '抓住
                ColumnSplitDragged = True
                Dim tth, tthl, lv0, lv1 As Single
                tth = SubRow2Cells(pbxi).Width
                ' The dragged splitter snaps to a splitter within 5 px in the title row (lv0) or
                ' sub row 1 (lv1). lv1 wins when both match, and 0 means no match.
                lv0 = rzd0(rx)
                lv1 = rzd1(rx)
                If lv0 > 0 Then tthl = lv0
                If lv1 > 0 Then tthl = lv1
                If tthl > 0 Then
                    ' The new width is the snapped x minus the widths of the cells before it.
                    ' Example: cells before it total 100 and the snap x is 150, so the width
                    ' becomes 50.
                    SubRow2Cells(pbxi).Width = tthl - rww(SubRow2Cells, pbxi)
                Else
                    SubRow2Cells(pbxi).Width += rx - pbx
                End If
                If SubRow2Cells(pbxi).Width < 10 Then SubRow2Cells(pbxi).Width = 10
                ' The next cell takes up the change so the row total stays the same. Example: old
                ' width 50, new 60, so the neighbour shrinks by 10.
                SubRow2Cells(pbxi + 1).Width = SubRow2Cells(pbxi + 1).Width - SubRow2Cells(pbxi).Width + tth
                tjs = True
                Call setsj2()
                Me.Refresh()
                pbx = rx
            Else
                If pbt Then '选中
                    pban = True
                    pbx = rx
                End If
            End If
        Else
            pban = False
        End If
    End Sub
    Private Sub sj1move(e As MouseEventArgs)
        pbt = False
        Dim rx, th As Single
        rx = e.X
        Dim i As Short
        For i = 0 To SubRow1Cells.Length - 2 Step 1
            th += SubRow1Cells(i).Width
            If rx > th - 5 And rx < th + 5 Then
                pbt = True
                pbxi = i
                Me.Cursor = Cursors.VSplit
                Exit For
            End If
        Next
        '----------------------松右键时恢复-------------
        If pbxi > SubRow1Cells.Length - 2 Then Return
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If pban Then '抓住
                ColumnSplitDragged = True
                Dim tth, tthl, lv0, lv1 As Single
                tth = SubRow1Cells(pbxi).Width
                lv0 = rzd0(rx)
                lv1 = rzd2(rx)
                If lv0 > 0 Then tthl = lv0
                If lv1 > 0 Then tthl = lv1
                If tthl > 0 Then
                    SubRow1Cells(pbxi).Width = tthl - rww(SubRow1Cells, pbxi)
                Else
                    SubRow1Cells(pbxi).Width += rx - pbx
                End If
                If SubRow1Cells(pbxi).Width < 10 Then SubRow1Cells(pbxi).Width = 10
                SubRow1Cells(pbxi + 1).Width = SubRow1Cells(pbxi + 1).Width - SubRow1Cells(pbxi).Width + tth
                tjs = True
                Call setsj1()
                ' There is no Refresh here; the row is redrawn when Pb_MouseUp sees pban on
                ' release.
                pbx = rx
            Else
                If pbt Then '选中
                    pban = True
                    pbx = rx
                End If
            End If
        Else
            pban = False
        End If
    End Sub
    Private Sub bqmove(e As MouseEventArgs) 'biaoti 线 横向
        pbt = False
        Dim rx, th As Single
        rx = e.X
        Dim i As Short
        For i = 0 To TitleCells.Length - 2 Step 1
            th += TitleCells(i).Width
            If rx > th - 5 And rx < th + 5 Then
                pbt = True
                pbxi = i
                Me.Cursor = Cursors.VSplit
                Exit For
            End If
        Next
        '----------------------松右键时恢复-------------
        If pbxi > TitleCells.Length - 2 Then Return
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If pban Then '抓住
                ColumnSplitDragged = True
                Dim tth, tthl, lv0, lv1 As Single
                tth = TitleCells(pbxi).Width
                lv0 = rzd1(rx)
                lv1 = rzd2(rx)
                If lv0 > 0 Then tthl = lv0
                If lv1 > 0 Then tthl = lv1
                If tthl > 0 Then
                    TitleCells(pbxi).Width = tthl - rww(TitleCells, pbxi)
                Else
                    TitleCells(pbxi).Width += rx - pbx
                End If
                If TitleCells(pbxi).Width < 10 Then TitleCells(pbxi).Width = 10
                TitleCells(pbxi + 1).Width = TitleCells(pbxi + 1).Width - TitleCells(pbxi).Width + tth
                tjs = True
                Call setbtcl()
                Me.Refresh()
                pbx = rx
            Else
                If pbt Then '选中
                    pban = True
                    pbx = rx
                End If
            End If
        Else
            pban = False
        End If
    End Sub
    ''' <summary>
    ''' A transparent back colour lets the parent show between the grid lines.
    ''' </summary>
    Private Sub GridControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.BackColor = Color.Transparent
    End Sub

    Private Sub Pb_MouseUp(sender As Object, e As MouseEventArgs) '鼠标左键松开
        If pban = True Then
            Me.Refresh()
            pban = False
        End If
        If pbany = True Then
            Me.Refresh()
            pbany = False
        End If
    End Sub
    ''' <summary>
    ''' This is the sum of the widths of the cells before ix, which is the left x of cell ix.
    ''' </summary>
    Private Function rww(dz() As GridCell, ix As Short) As Single '原始记录宽
        rww = 0
        For i = 0 To ix - 1 Step 1
            rww = rww + dz(i).Width
        Next
        Return rww
    End Function
    ''' <summary>
    ''' Returns the x of a title splitter within 5 px of x. Return Nothing from a Single function
    ''' yields 0, which callers read as no match.
    ''' </summary>
    Private Function rzd0(x As Single) As Single '最动记录的宽度
        Dim d As Single
        For i = 0 To TitleCells.Length - 2 Step 1
            d += TitleCells(i).Width
            If x > d - 5 And x < d + 5 Then
                Return d
            End If
        Next
        Return Nothing
    End Function
    Private Function rzd1(x As Single) As Single '最动记录的宽度
        ' With sub row 1 off there is nothing to align to, so 0 is returned.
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
    Private Function rzd2(x As Single) As Single '最动记录的宽度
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
    Private Sub prtxt(ByVal g As Graphics)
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
                ' Defaults are written into the array element itself, so they persist. forecolor.A
                ' = 0 covers Color.Empty and any fully transparent colour.
                If TitleCells(i).font Is Nothing Then
                    TitleCells(i).font = Me.CellFont
                End If
                If TitleCells(i).forecolor.A = 0 Then
                    TitleCells(i).forecolor = Me.CellForeColor
                End If

                rf = New RectangleF(x, y, TitleCells(i).Width, h)
                Call dgtxt(g, rf, TitleCells(i), j)
                x += TitleCells(i).Width
            Next
        End If

        '----第二步：数据区
        'B0。每行数(2) 2。每行间隔h3.每行左线，4每行的文本和名称
        'for 每行（0到末尾)
        rh = rhh()
        h = rh
        y = 0
        If HasTitleRow Then y = TitleRowHeight
        Dim mah As Short = rhs()
        For j = 1 To mah Step 1
            x = 0
            ' Loops over TitleCells but indexes ContentCells; setbtcl keeps both at ColumnCount.
            For i = 0 To TitleCells.Length - 1 Step 1
                If ContentCells(i).font Is Nothing Then
                    ContentCells(i).font = Me.CellFont
                End If
                If ContentCells(i).forecolor.A = 0 Then
                    ContentCells(i).forecolor = Me.CellForeColor
                End If
                ' Data cells use the title column widths.
                rf = New RectangleF(x, y, TitleCells(i).Width, h)
                Call dgtxt(g, rf, ContentCells(i), j)
                x += TitleCells(i).Width
            Next
            y += h

        Next
        '----第三步：子标题 
        If HasSubRow1 = True Then
            x = 0
            y = CType(Me.Height - 1, Single) - SubRow1Height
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
                Call dgtxt(g, rf, SubRow1Cells(i), rhs)
                x += SubRow1Cells(i).Width
            Next
        End If
        '----第三步：子标题 
        If HasSubRow2 = True Then
            x = 0
            y = CType(Me.Height - 1, Single) - SubRow2Height
            h = SubRow2Height
            For i = 0 To SubRow2Cells.Length - 1 Step 1
                If SubRow2Cells(i).font Is Nothing Then
                    SubRow2Cells(i).font = Me.CellFont
                End If
                If SubRow2Cells(i).forecolor.A = 0 Then
                    SubRow2Cells(i).forecolor = Me.CellForeColor
                End If
                rf = New RectangleF(x, y, SubRow2Cells(i).Width, h)
                Call dgtxt(g, rf, SubRow2Cells(i), rhs)
                x += SubRow2Cells(i).Width
            Next
        End If
    End Sub
    ''' <summary>
    ''' dz arrives by value, so the defaults and the txt filled in here last only for this one draw.
    ''' ki is the row number handed to ResolveSummaryText: 0 for the title row, 1 to rhs() for data
    ''' rows, and rhs() for the sub rows.
    ''' </summary>
    Private Sub dgtxt(g As Graphics, rf As RectangleF, dz As GridCell, ki As Short) '写文本
        Dim mdf, mdf2 As StringFormat
        mdf = New StringFormat
        mdf2 = New StringFormat
        mdf.Alignment = StringAlignment.Center
        mdf.LineAlignment = StringAlignment.Center
        mdf2.Alignment = StringAlignment.Near
        mdf2.LineAlignment = StringAlignment.Center


        If dz.TextFormat Is Nothing Then
            dz.TextFormat = Me.CenterFormat
        End If
        If dz.font Is Nothing Then
            dz.font = Me.CellFont
        End If
        ' VB string = treats Nothing as "", so these tests do not throw. An unbound cell shows its
        ' name.
        If dz.ColumnLink = "无关联的列" Or dz.ColumnLink Is Nothing Or dz.ColumnLink = "" Then
            If dz.txt <> dz.name Then
                dz.txt = dz.name
            End If
        Else
            dz.txt = ReceiptData.ResolveSummaryText(dz.ColumnLink, dz.RowLink, ki, rhs(), dz.name)
        End If
        ' ContentKind 0 is plain text, 1 number, 2 amount, 3 date, 4 yes/no. ContentVariant picks
        ' the style within each kind.
        Select Case dz.ContentKind
            Case 0
                g.DrawString(dz.txt, dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
            Case 1 '数值
                ' Val reads only the leading number, so "12abc" gives 12. Text that is not
                ' numeric, or that is zero, leaves the cell blank.
                If Val(dz.txt) = 0 Then
                    Return
                End If
                g.DrawString(FormatRoundedDigits(dz.txt, dz.Digits), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
            Case 2
                If Val(dz.txt) = 0 Then
                    Return
                End If
                Select Case dz.ContentVariant
                    Case 0
                        g.DrawString(FormatAmount(dz.txt), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
                    Case 1
                        g.DrawString(FormatYenAmount(dz.txt), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
                    Case 2
                        g.DrawString(ToChineseCapitalAmount(dz.txt), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
                    Case 3 '显元 
                        Dim x, w As Single
                        Dim ts As RectangleF
                        Dim txs As String
                        x = rf.Left
                        ' Splits the cell into Digits + 6 equal slots with one character each.
                        ' Example: Digits 4 and width 100 give 10 slots of 10. Mid past the end
                        ' yields "", so short strings leave the trailing slots empty.
                        w = rf.Width / (dz.Digits + 6)
                        '------------------------
                        txs = PadAmountWithYen(dz.txt, dz.Digits)
                        For i = 1 To dz.Digits + 6 Step 1
                            ts = New RectangleF(x, rf.Top, w, rf.Height)
                            g.DrawString(Mid(txs, i, 1), dz.font, New SolidBrush(dz.forecolor), ts, mdf)
                            x += w
                        Next
                    Case 4
                        Dim x, w As Single
                        Dim ts As RectangleF
                        Dim txs As String
                        x = rf.Left
                        w = rf.Width / (dz.Digits + 6)
                        '------------------------
                        txs = ToChineseDigitsPadded(dz.txt, dz.Digits)
                        For i = 1 To dz.Digits + 6 Step 1
                            ts = New RectangleF(x, rf.Top, w, rf.Height)
                            g.DrawString(Mid(txs, i, 1), dz.font, New SolidBrush(dz.forecolor), ts, mdf2)
                            x += w
                        Next
                End Select
                Return
            Case 3
                If dz.txt = "" Then
                    Return
                End If '/年月日星期时分秒季度
                Select Case dz.ContentVariant
                    Case 0
                        g.DrawString(FormatDateChinese(dz.txt), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
                    Case 1
                        g.DrawString(FormatDateDashed(dz.txt), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
                    Case 2 '年月日
                        Dim tsj As Date
                        ' If the text cannot become a Date the cell stays blank.
                        Try
                            tsj = CType(FormatDateDashed(dz.txt).Replace("－", "-"), Date)
                        Catch ex As Exception
                            Return
                        End Try
                        Dim x, w As Single
                        Dim ts As RectangleF
                        x = rf.Left
                        ' Eleven units: year 0–4, month 5–7, day 8–10. Example: width 110 gives w
                        ' = 10.
                        w = rf.Width / 11
                        '------------------------
                        ts = New RectangleF(x, rf.Top, w * 4, rf.Height)
                        g.DrawString(tsj.Year.ToString, dz.font, New SolidBrush(dz.forecolor), ts, mdf)
                        x += w * 5
                        ts = New RectangleF(x, rf.Top, w * 2, rf.Height)
                        g.DrawString(tsj.Month.ToString, dz.font, New SolidBrush(dz.forecolor), ts, mdf)
                        x += w * 3
                        ts = New RectangleF(x, rf.Top, w * 2, rf.Height)
                        g.DrawString(tsj.Day.ToString, dz.font, New SolidBrush(dz.forecolor), ts, mdf)


                    Case 3
                        g.DrawString(ToChineseDate(dz.txt), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
                    Case 4 '显示成拆分的16年 4月12日
                        Dim mcbbj As ChineseDate
                        mcbbj = SplitChineseDate(dz.txt)
                        Dim x, w As Single
                        Dim ts As RectangleF
                        x = rf.Left
                        ' Twelve units: year 0–4, month 5–8, day 9–12.
                        w = rf.Width / 12
                        '------------------------
                        ts = New RectangleF(x, rf.Top, w * 4, rf.Height)
                        g.DrawString(mcbbj.Year, dz.font, New SolidBrush(dz.forecolor), ts, mdf)
                        x += w * 5
                        ts = New RectangleF(x, rf.Top, w * 3, rf.Height)
                        g.DrawString(mcbbj.Month, dz.font, New SolidBrush(dz.forecolor), ts, mdf)
                        x += w * 4
                        ts = New RectangleF(x, rf.Top, w * 3, rf.Height)
                        g.DrawString(mcbbj.Day, dz.font, New SolidBrush(dz.forecolor), ts, mdf)
                    Case 5 '显2012年3月
                        Dim tsj As Date
                        Try
                            tsj = CType(FormatDateDashed(dz.txt).Replace("－", "-"), Date)
                        Catch ex As Exception
                            Return
                        End Try
                        Dim x, w As Single
                        Dim ts As RectangleF
                        x = rf.Left
                        ' Nine units: two-digit year 0–2, month 3–5, day 6–8. Mid(…, 3, 2) keeps
                        ' the last two digits of a four-digit year.
                        w = rf.Width / 9
                        '------------------------
                        ts = New RectangleF(x, rf.Top, w * 2, rf.Height)
                        g.DrawString(Mid(tsj.Year.ToString, 3, 2), dz.font, New SolidBrush(dz.forecolor), ts, mdf)
                        x += w * 3
                        ts = New RectangleF(x, rf.Top, w * 2, rf.Height)
                        g.DrawString(tsj.Month.ToString, dz.font, New SolidBrush(dz.forecolor), ts, mdf)
                        x += w * 3
                        ts = New RectangleF(x, rf.Top, w * 2, rf.Height)
                        g.DrawString(tsj.Day.ToString, dz.font, New SolidBrush(dz.forecolor), ts, mdf)


                End Select
            Case 4
                Select Case dz.ContentVariant
                    Case 0
                        g.DrawString(ToYesNo(dz.txt), dz.font, New SolidBrush(dz.forecolor), rf, dz.TextFormat)
                    Case 1

                End Select
        End Select
    End Sub
    ''' <summary>
    ''' The handler receives a copy of the cell.
    ''' </summary>
    Public Event CellSelected(ByVal dzi As GridCell)
    Public SelectedIndex, SelectedGroup As Short
    ''' <summary>
    ''' Each band and cell is shrunk by 3 px on every side, so presses on a line, where splitters
    ''' are dragged, select nothing.
    ''' </summary>
    Private Sub selbg(e As MouseEventArgs) '选择哪一行
        Dim rw As Single
        Dim i As Short
        rw = 0
        Dim _rs, _rt As Single
        '------------标题
        If HasTitleRow = True Then
            _rs = 0
            _rt = TitleRowHeight
            If e.Y > _rs + 3 And e.Y < _rt - 3 Then
                For i = 0 To TitleCells.Length - 1 Step 1
                    If e.X > rw + 3 And e.X < rw + TitleCells(i).Width - 3 Then
                        ' Pressing the cell already selected raises no event and causes no
                        ' refresh.
                        If SelectedGroup <> 0 Or (SelectedIndex <> i) Then
                            SelectedGroup = 0
                            SelectedIndex = i
                            _dzi = TitleCells(i)
                            RaiseEvent CellSelected(Me.SelectedCell)
                            Me.Refresh()
                        End If
                        Exit Sub
                    End If
                    rw += TitleCells(i).Width
                Next
            End If
        End If
        '---------行内容----------
        _rs = 0
        _rt = CType(Me.Height - 1, Single)
        If HasTitleRow Then _rs = TitleRowHeight
        If HasSubRow1 Then _rt -= SubRow1Height
        If HasSubRow2 Then _rt -= SubRow2Height
        If e.Y > _rs + 3 And e.Y < _rt - 3 Then
            For i = 0 To TitleCells.Length - 1 Step 1
                If e.X > rw + 3 And e.X < rw + TitleCells(i).Width - 3 Then
                    If SelectedGroup <> 1 Or (SelectedIndex <> i) Then
                        SelectedGroup = 1
                        SelectedIndex = i
                        _dzi = ContentCells(i)
                        RaiseEvent CellSelected(Me.SelectedCell)
                        Me.Refresh()
                    End If
                    Exit Sub
                End If
                rw += TitleCells(i).Width
            Next
        End If
        '----------- 子标题1
        _rs = CType(Me.Height - 1, Single)
        _rt = CType(Me.Height - 1, Single)
        If HasSubRow1 Then
            _rs -= SubRow1Height
            If HasSubRow2 Then
                _rt -= SubRow2Height
                _rs -= SubRow2Height
            End If
            If e.Y > _rs + 3 And e.Y < _rt - 3 Then
                For i = 0 To SubRow1Cells.Length - 1 Step 1
                    If e.X > rw + 3 And e.X < rw + SubRow1Cells(i).Width - 3 Then
                        If SelectedGroup <> 2 Or (SelectedIndex <> i) Then
                            SelectedGroup = 2
                            SelectedIndex = i
                            _dzi = SubRow1Cells(i)
                            RaiseEvent CellSelected(Me.SelectedCell)
                            Me.Refresh()
                        End If
                        Exit Sub
                    End If
                    rw += SubRow1Cells(i).Width
                Next
            End If
        End If
        ' 子标题2
        _rs = CType(Me.Height - 1, Single)
        _rt = CType(Me.Height - 1, Single)
        If HasSubRow2 Then
            _rs -= SubRow2Height
            If e.Y > _rs + 3 And e.Y < _rt - 3 Then
                For i = 0 To SubRow2Cells.Length - 1 Step 1
                    If e.X > rw + 3 And e.X < rw + SubRow2Cells(i).Width - 3 Then
                        If SelectedGroup <> 3 Or (SelectedIndex <> i) Then
                            SelectedGroup = 3
                            SelectedIndex = i
                            _dzi = SubRow2Cells(i)
                            RaiseEvent CellSelected(Me.SelectedCell)
                            Me.Refresh()
                        End If
                        Exit For
                    End If
                    rw += SubRow2Cells(i).Width
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same geometry as selbg, less 3 px on each side. A group with no matching case returns an
    ''' empty rectangle.
    ''' </summary>
    Private Function rebgref() As RectangleF
        Dim rw As Single
        Dim i As Short
        rw = 0
        Dim _rs, _rt As Single
        '------------标题
        Select Case SelectedGroup
            Case = 0
                _rs = 0
                _rt = TitleRowHeight
                For i = 0 To SelectedIndex
                    If i = SelectedIndex Then
                        Return New RectangleF(rw + 3, _rs + 3, TitleCells(i).Width - 6, _rt - _rs - 6)
                    End If
                    rw += TitleCells(i).Width
                Next
            Case = 1
                _rs = 0
                _rt = CType(Me.Height - 1, Single)
                If HasTitleRow Then _rs = TitleRowHeight
                If HasSubRow1 Then _rt -= SubRow1Height
                If HasSubRow2 Then _rt -= SubRow2Height
                For i = 0 To SelectedIndex
                    If i = SelectedIndex Then
                        Return New RectangleF(rw + 3, _rs + 3, TitleCells(i).Width - 6, _rt - _rs - 6)
                    End If
                    rw += TitleCells(i).Width
                Next
            Case 2 '子标题1
                _rs = CType(Me.Height - 1, Single)
                _rt = CType(Me.Height - 1, Single)
                _rs -= SubRow1Height
                If HasSubRow2 Then
                    _rt -= SubRow2Height
                    _rs -= SubRow2Height
                End If
                For i = 0 To SelectedIndex
                    If i = SelectedIndex Then
                        Return New RectangleF(rw + 3, _rs + 3, SubRow1Cells(i).Width - 6, _rt - _rs - 6)
                    End If
                    rw += SubRow1Cells(i).Width
                Next
            Case 3 ' 子标题2
                _rs = CType(Me.Height - 1, Single)
                _rt = CType(Me.Height - 1, Single)
                _rs -= SubRow2Height
                For i = 0 To SelectedIndex
                    If i = SelectedIndex Then
                        Return New RectangleF(rw + 3, _rs + 3, SubRow2Cells(i).Width - 6, _rt - _rs - 6)
                    End If
                    rw += SubRow2Cells(i).Width
                Next
        End Select
    End Function
    ''' <summary>
    ''' The getter reads the array again, so it reflects edits made since selection. A bad index is
    ''' ignored and the last _dzi is returned. The setter is the way to store an edited copy back.
    ''' </summary>
    Public Property SelectedCell() As GridCell
        Get
            Try
                Select Case SelectedGroup
                    Case 0
                        _dzi = TitleCells(SelectedIndex)
                    Case 1
                        _dzi = ContentCells(SelectedIndex)
                    Case 2
                        _dzi = SubRow1Cells(SelectedIndex)
                    Case 3
                        _dzi = SubRow2Cells(SelectedIndex)
                End Select
            Catch ex As Exception
            End Try
            Return _dzi
        End Get

        Set(value As GridCell)
            _dzi = value
            Try
                Select Case SelectedGroup
                    Case 0
                        TitleCells(SelectedIndex) = _dzi
                    Case 1
                        ContentCells(SelectedIndex) = _dzi
                    Case 2
                        SubRow1Cells(SelectedIndex) = _dzi
                    Case 3
                        SubRow2Cells(SelectedIndex) = _dzi
                End Select
            Catch ex As Exception
                MsgBox("更改数据时出现错误：" & vbCr & ex.ToString)
            End Try
            Me.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Published again here because rhs reports 1 while the control is hidden.
    ''' </summary>
    Private Sub GridControl_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ReceiptData.DefaultPageSize = rhs()
    End Sub
End Class
