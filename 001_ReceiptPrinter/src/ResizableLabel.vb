''' <summary>
''' A label-like control that draws its own border, eight square handles and text, and that the user
''' can select, move and resize with the mouse. SelectState drives both the painting and the mouse
''' logic. Entering the control sets hover (2); a click, left press or focus gain sets selected (1);
''' losing focus returns it to 0. While the label is selected, MouseDown records the press point and
''' size. MouseMove then passes the offset from that point to DragBy, which rewrites Bounds for the
''' handle FindHandle picked before the press. Each DragBy step with movement, and each focus gain,
''' raises BoundsChanged.
''' </summary>
Public Class ResizableLabel
    ''' <summary>
    ''' Smallest width and height, in pixels, that DragBy leaves; it is checked after the new bounds
    ''' are applied.
    ''' </summary>
    Private minimumSide As Single = 10.0
    ''' <summary>
    ''' Side of the eight square handles. DrawHandles and FindHandle must use the same squares, or the cursor
    ''' will not match what is drawn.
    ''' </summary>
    Private handleSize As Single = 5.0
    ''' <summary>
    ''' Handle under the mouse: 0 is the body and 1 to 8 go clockwise from top-left. While it stays
    ''' -1, DragBy matches no case, so a drag does nothing.
    ''' </summary>
    Private activeHandle As Int16 = -1
    ''' <summary>
    ''' Backing for SelectState. Besides the values noted on the property, Paint treats 3 as a
    ''' border-only look, and any other value paints nothing.
    ''' </summary>
    Private _mode As Int16 = 0
    Private _borderWidth As Int16 = 2
    Private _displayText As String = "控件"

    ''' <summary>
    ''' Shared format object used by DrawValue. Load sets its alignment, so replacing it through
    ''' TextFormat discards those settings.
    ''' </summary>
    Private _textFormat As New StringFormat
    Private _contentKind As Int16
    Private _digits As Int16
    Private _contentVariant As Int16

    ''' <summary>
    ''' Mouse position at the left press, in control coordinates; MouseMove subtracts it from the
    ''' current position to get the drag offset.
    ''' </summary>
    Private pressX As Single
    Private pressY As Single
    ''' <summary>
    ''' Size at the press. The right and bottom handles size from these plus the offset, because for
    ''' them the control does not move under the mouse.
    ''' </summary>
    Private pressWidth As Single
    Private pressHeight As Single
    ''' <summary>
    ''' True from a selected left press until the left release. While it is set, MouseMove resizes
    ''' instead of hit-testing, so activeHandle stays fixed.
    ''' </summary>
    Private dragging As Boolean = False

    ''' <summary>
    ''' Reports left, top and the last pixel column and row; e.g. Left 20 and Width 100 give x2 =
    ''' 119.
    ''' </summary>
    Public Event BoundsChanged(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
    'forecolor 是文字颜色

    '设置控件状态，改变该状态会重绘 0 无 、1 选中、2 鼠标停留
    Public Property SelectState() As Int16
        Get
            Return _mode
        End Get
        Set(ByVal value As Int16)
            _mode = value
            Me.Refresh()
        End Set
    End Property

    '边框线宽度，0 虚线，否则为线宽象素数
    Public Property BorderWidth() As Int16
        Get
            Return _borderWidth
        End Get
        Set(ByVal value As Int16)
            _borderWidth = value
            Me.Refresh()
        End Set
    End Property

    '设置显示文本
    Public Property DisplayText() As String
        Get
            Return _displayText
        End Get
        Set(ByVal value As String)
            _displayText = value
            Me.Refresh()
        End Set
    End Property

    '设置标题,title name
    Public Property KeyName() As String
        Get
            Return _keyName
        End Get
        Set(ByVal value As String)
            ' Stored only, with no repaint, since no drawing code here reads KeyName or
            ' ColumnLink.
            _keyName = value
        End Set
    End Property

    Private _keyName As String
    '设置控件组群名
    Public Property ColumnLink() As String
        Get
            Return _columnLink
        End Get
        Set(ByVal value As String)
            _columnLink = value
        End Set
    End Property
    Private _columnLink As String

    Public Property TextFormat() As StringFormat
        Get
            Return _textFormat
        End Get
        Set(ByVal value As StringFormat)
            _textFormat = value
            Me.Refresh()
        End Set
    End Property

    Public Property ContentKind() As Int16
        Get
            Return _contentKind
        End Get
        Set(ByVal value As Int16)
            _contentKind = value
            Me.Refresh()
        End Set
    End Property

    Public Property Digits() As Int16
        Get
            Return _digits
        End Get
        Set(ByVal value As Int16)
            _digits = value
            Me.Refresh()
        End Set
    End Property

    Public Property ContentVariant() As Int16
        Get
            Return _contentVariant
        End Get
        Set(ByVal value As Int16)
            _contentVariant = value
            Me.Refresh()
        End Set
    End Property

    '绘制控件
    Private Sub ResizableLabel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim g As Graphics = e.Graphics
        ' State 2 (hover) looks the same as 0.
        Select Case SelectState
            Case 0 '正常显示
                PaintNormal(g)
            Case 1 '选中后
                PaintSelected(g)
            Case 2
                PaintNormal(g)
            Case 3
                PaintBorderOnly(g)
        End Select
    End Sub

    Private Sub DrawBorder(ByVal g As Graphics)
        ' One pixel smaller than the control, because a one-pixel DrawRectangle outline covers
        ' Width + 1 pixels; this keeps the dotted line inside the visible area.
        Dim rc As New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        Dim p As Pen
        If Me.BorderWidth = 0 Then
            p = New Pen(Color.Black, 1.0)
            p.DashStyle = Drawing2D.DashStyle.Dot
            g.DrawRectangle(p, rc)
        Else
            p = New Pen(Color.Black, BorderWidth)
            FillBorder(g, rc)
        End If
        p.Dispose()
    End Sub

    Private Sub FillBorder(ByVal g As Graphics, ByVal rc As Rectangle)
        Dim sb As New SolidBrush(Color.Black)
        ' Four filled bands of BorderWidth pixels inside rc; e.g. rc.Height 29 and BorderWidth 2
        ' put the bottom band on rows 27 and 28.
        Dim rcc As New Rectangle(0, 0, rc.Width, Me.BorderWidth)
        g.FillRectangle(sb, rcc)
        rcc = New Rectangle(0, rc.Height - Me.BorderWidth, rc.Width, Me.BorderWidth)
        g.FillRectangle(sb, rcc)
        rcc = New Rectangle(0, 0, Me.BorderWidth, rc.Height)
        g.FillRectangle(sb, rcc)
        rcc = New Rectangle(rc.Width - Me.BorderWidth, 0, Me.BorderWidth, rc.Height)
        g.FillRectangle(sb, rcc)
        sb.Dispose()
    End Sub

    Private Sub DrawContent(ByVal g As Graphics)
        ' When ShowSampleData is False, the text is always centered with a fresh format, and
        ' TextFormat, ContentKind, Digits and ContentVariant have no effect here.
        If Module1.ShowSampleData = False Then

            Dim rectF As New RectangleF(0, 0, Me.Width, Me.Height)
            Dim centered As New StringFormat
            centered.Alignment = StringAlignment.Center
            centered.LineAlignment = StringAlignment.Center
            g.DrawString(DisplayText, Me.Font, New SolidBrush(Me.ForeColor), rectF, centered)
        Else
            DrawValue(g)
        End If

    End Sub
    Private Sub DrawValue(ByVal g As Graphics)
        ' Unlike the plain branch, layout here follows the TextFormat property, so alignment and
        ' flags set on it take effect.
        Dim rectF As New RectangleF(0, 0, Me.Width, Me.Height)
        Dim centered As New StringFormat
        centered.Alignment = StringAlignment.Center
        centered.LineAlignment = StringAlignment.Center

        g.DrawString(DisplayText, Me.Font, New SolidBrush(Me.ForeColor), rectF, TextFormat)
    End Sub
    Private Sub PaintNormal(ByVal g As Graphics)
        ' Content is drawn last here, over handles and border; PaintSelected reverses this so
        ' handles and border lie over the text.
        DrawHandles(g)
        DrawBorder(g)
        DrawContent(g)
    End Sub

    Private Sub PaintBorderOnly(ByVal g As Graphics)
        DrawHandles(g)
        ' Only filled bands are drawn; with BorderWidth 0 this state has no dotted outline.
        If Me.BorderWidth <> 0 Then
            Dim rc As New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
            FillBorder(g, rc)
        End If

        DrawContent(g)
    End Sub

    Private Sub PaintSelected(ByVal g As Graphics)
        DrawContent(g)
        DrawHandles(g)
        DrawBorder(g)
    End Sub

    Private Sub DrawHandles(ByVal g As Graphics)
        ' Positions use the last pixel index, as FindHandle does, so each drawn square matches its
        ' hit area; e.g. Width 101 gives wd 100 and the top-middle square at x 47.5.
        Dim wd As Single
        Dim hg As Single
        wd = Me.Width - 1
        hg = Me.Height - 1

        Dim sb As New SolidBrush(Color.Black)

        ' Drawn in FindHandle's order: 1 top-left, 2 top-middle, 3 top-right, 4 right-middle, 5
        ' bottom-right, 6 bottom-middle, 7 bottom-left, 8 left-middle.
        Dim rc As New RectangleF(0, 0, handleSize, handleSize)
        g.FillRectangle(sb, rc)

        rc = New RectangleF((wd - handleSize) / 2, 0, handleSize, handleSize)
        g.FillRectangle(sb, rc)

        rc = New RectangleF(wd - handleSize, 0, handleSize, handleSize)
        g.FillRectangle(sb, rc)

        rc = New RectangleF(wd - handleSize, (hg - handleSize) / 2, handleSize, handleSize)
        g.FillRectangle(sb, rc)

        rc = New RectangleF(wd - handleSize, hg - handleSize, handleSize, handleSize)
        g.FillRectangle(sb, rc)

        rc = New RectangleF((wd - handleSize) / 2, hg - handleSize, handleSize, handleSize)
        g.FillRectangle(sb, rc)

        rc = New RectangleF(0, hg - handleSize, handleSize, handleSize)
        g.FillRectangle(sb, rc)

        rc = New RectangleF(0, (hg - handleSize) / 2, handleSize, handleSize)
        g.FillRectangle(sb, rc)
        sb.Dispose()
    End Sub

    Private Sub ResizableLabel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.BackColor = Color.Transparent

        TextFormat.Alignment = StringAlignment.Center
        TextFormat.LineAlignment = StringAlignment.Center
        TextFormat.FormatFlags = StringFormatFlags.FitBlackBox
        TextFormat.FormatFlags = StringFormatFlags.LineLimit
        TextFormat.FormatFlags = StringFormatFlags.NoWrap

    End Sub

    Private Sub ResizableLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' Only idle or hover labels become selected; state 3 is left as it is.
        If Me.SelectState = 0 Or Me.SelectState = 2 Then
            Me.SelectState = 1
            Me.Refresh()
        End If

    End Sub

    Private Sub ResizableLabel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave

    End Sub

    Private Sub ResizableLabel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter

        ' Only an idle label shows hover; a selected one keeps state 1.
        If Me.SelectState = 0 Then
            Me.SelectState = 2
        End If

    End Sub

    Private Sub ResizableLabel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left And Me.SelectState = 1 Then
            Me.dragging = False
        End If
    End Sub

    Private Sub ResizableLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Hover is promoted to selected first, so the check below starts a drag on this same
        ' press.
        If e.Button = Windows.Forms.MouseButtons.Left And Me.SelectState = 2 Then
            Me.SelectState = 1

        End If

        If e.Button = Windows.Forms.MouseButtons.Left And Me.SelectState = 1 Then
            Me.dragging = True
            Me.pressWidth = Me.Width
            Me.pressHeight = Me.Height
            Me.pressX = e.X
            Me.pressY = e.Y

        End If
    End Sub

    '选中，非选中状态MouseMove，设置光标，变大小
    Private Sub ResizableLabel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Idle labels neither hit-test nor change the cursor.
        If Me.SelectState = 0 Then Exit Sub
        If (Me.SelectState = 1 Or Me.SelectState = 2) And Me.dragging = False Then
            Dim p As New Point(e.X, e.Y)
            ' Hit-testing runs only while not dragging, so the handle found at the last hover move
            ' stays in force for the whole drag.
            FindHandle(p)
            SetHandleCursor(Me.activeHandle)
        End If
        If Me.SelectState = 1 And Me.dragging = True Then
            ' E.g. a press at (40, 10) and a move to (45, 10) give x = 5. For the body, Left grows
            ' by 5, which puts the mouse back at (40, 10) relative to the control, so each step
            ' applies only the new movement.
            DragBy(e.X - Me.pressX, e.Y - Me.pressY)
        End If
    End Sub

    '设置鼠标形状
    Private Sub SetHandleCursor(ByVal s As Int16)
        ' Opposite handles share a cursor; -1 matches no case and leaves the cursor unchanged.
        Select Case s
            Case 0
                Me.Cursor = Cursors.SizeAll
            Case 1, 5
                Me.Cursor = Cursors.SizeNWSE
            Case 2, 6
                Me.Cursor = Cursors.SizeNS
            Case 3, 7
                Me.Cursor = Cursors.SizeNESW
            Case 4, 8
                Me.Cursor = Cursors.SizeWE
        End Select
    End Sub

    '取鼠标位势
    Private Sub FindHandle(ByVal p As Point)
        Dim wd As Single
        Dim hg As Single
        wd = Me.Width - 1
        hg = Me.Height - 1
        Dim rcf As RectangleF
        Dim rgn As Region

        ' Handles are tested before the body because the body rectangle covers them. A point
        ' outside every area keeps the previous activeHandle.
        rcf = New RectangleF(0, 0, handleSize, handleSize)
        rgn = New Region(rcf)
        If rgn.IsVisible(p) = True Then
            Me.activeHandle = 1
            Return
        End If

        rcf = New RectangleF((wd - handleSize) / 2, 0, handleSize, handleSize)
        rgn = New Region(rcf)
        If rgn.IsVisible(p) = True Then
            Me.activeHandle = 2
            Return
        End If

        rcf = New RectangleF(wd - handleSize, 0, handleSize, handleSize)
        rgn = New Region(rcf)
        If rgn.IsVisible(p) = True Then
            Me.activeHandle = 3
            Return
        End If

        rcf = New RectangleF(wd - handleSize, (hg - handleSize) / 2, handleSize, handleSize)
        rgn = New Region(rcf)
        If rgn.IsVisible(p) = True Then
            Me.activeHandle = 4
            Return
        End If

        rcf = New RectangleF(wd - handleSize, hg - handleSize, handleSize, handleSize)
        rgn = New Region(rcf)
        If rgn.IsVisible(p) = True Then
            Me.activeHandle = 5
            Return
        End If

        rcf = New RectangleF((wd - handleSize) / 2, hg - handleSize, handleSize, handleSize)
        rgn = New Region(rcf)
        If rgn.IsVisible(p) = True Then
            Me.activeHandle = 6
            Return
        End If

        rcf = New RectangleF(0, hg - handleSize, handleSize, handleSize)
        rgn = New Region(rcf)
        If rgn.IsVisible(p) = True Then
            Me.activeHandle = 7
            Return
        End If

        rcf = New RectangleF(0, (hg - handleSize) / 2, handleSize, handleSize)
        rgn = New Region(rcf)
        If rgn.IsVisible(p) = True Then
            Me.activeHandle = 8
            Return
        End If

        ' Body area; any point in it that no handle caught yields 0, which DragBy treats as a
        ' move.
        rcf = New RectangleF(0, 0, wd, hg)
        rgn = New Region(rcf)
        If rgn.IsVisible(p) = True Then
            Me.activeHandle = 0
            Return
        End If

    End Sub

    Private Sub DragBy(ByVal x As Single, ByVal y As Single)
        ' With no movement there is no bounds change, no repaint and no BoundsChanged.
        If x = 0 And y = 0 Then Exit Sub
        Select Case Me.activeHandle
            Case 0
                Me.Bounds = New Rectangle(Me.Left + x, Me.Top + y, Me.Width, Me.Height)
            Case 1
                ' Left and top handles move the near edge by the offset and shrink by the same
                ' amount. They use the current size because the control itself moves, so the
                ' offset is measured afresh each step.
                Me.Bounds = New Rectangle(Me.Left + x, Me.Top + y, Me.Width - x, Me.Height - y)
            Case 5
                ' Right and bottom handles keep Left and Top and size from the press size plus the
                ' total offset; e.g. pressWidth 100, pressX 98 and the mouse at x 120 give a width
                ' of 122.
                Me.Bounds = New Rectangle(Me.Left, Me.Top, pressWidth + x, pressHeight + y)
            Case 2
                Me.Bounds = New Rectangle(Me.Left, Me.Top + y, Me.Width, Me.Height - y)
            Case 6
                Me.Bounds = New Rectangle(Me.Left, Me.Top, Me.Width, pressHeight + y)
            Case 3
                ' Combines both rules: the top edge moves with the offset while the width grows
                ' from the press width.
                Me.Bounds = New Rectangle(Me.Left, Me.Top + y, pressWidth + x, Me.Height - y)
            Case 7
                Me.Bounds = New Rectangle(Me.Left + x, Me.Top, Me.Width - x, pressHeight + y)
            Case 4
                Me.Bounds = New Rectangle(Me.Left, Me.Top, pressWidth + x, Me.Height)
            Case 8
                Me.Bounds = New Rectangle(Me.Left + x, Me.Top, Me.Width - x, Me.Height)
        End Select

        ' Sizes below minimumSide are raised to it after the case has applied its bounds.
        If Me.Width < minimumSide Then Me.Width = minimumSide
        If Me.Height < minimumSide Then Me.Height = minimumSide
        Me.Refresh()
        RaiseEvent BoundsChanged(Me.Left, Me.Top, Me.Left + Me.Width - 1, Me.Top + Me.Height - 1)
    End Sub

    Private Sub ResizableLabel_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' Losing focus deselects; states 2 and 3 are not changed here.
        If Me.SelectState = 1 Then
            Me.SelectState = 0
        End If

    End Sub

    Private Sub ResizableLabel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        ' Gaining focus selects the label and reports the current bounds, so a listener can show
        ' them before any drag.
        Me.SelectState = 1
        Me.Refresh()
        RaiseEvent BoundsChanged(Me.Left, Me.Top, Me.Left + Me.Width - 1, Me.Top + Me.Height - 1)

    End Sub

End Class
