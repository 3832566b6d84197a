Public Class ResizablePanel
    Dim minsize As Single = 10
    Dim sbsize As Single = 5
    Private PIBK As Single
    Private tms As Short = -1
    Private _dtfn As String = ""
    Private _ms As Short = 0
    Private _bg As Short = 0
    Private _txt As String = "控件"
    Private _pibk As Single = 1
    Private _pi As Single = 1
    Private px As Single
    Private py As Single
    Private w As Single
    Private h As Single
    Private pt As Boolean = False
    Private sx As Short = 6
    Public Event BoundsChanged(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
    Property DataFileName() As String '打印文件名
        Get
            Return _dtfn
        End Get
        Set(ByVal value As String)
            _dtfn = value
        End Set
    End Property
    Property DisplayMode() As Short '   显示模式
        Get
            Return _ms

        End Get
        Set(ByVal value As Short)
            _ms = value
            Me.Refresh()
        End Set
    End Property
    Property BorderWidth() As Short '   显示边框
        Get
            Return _bg

        End Get
        Set(ByVal value As Short)
            _bg = value
            Me.Refresh()
        End Set
    End Property
    Property LabelText() As String '   注释文本
        Get
            Return _txt
        End Get
        Set(ByVal value As String)
            _txt = value
        End Set
    End Property
    ''' <summary>
    ''' Font size and bounds are rescaled from the last applied scale _pibk, and setting the current
    ''' scale again does nothing. A Left of 100 at scale 1 becomes 150 at 1.5 and returns to 100 at
    ''' 1. Results are rounded to whole pixels, so repeated changes can drift.
    ''' </summary>
    Shadows Property Scale() As Single
        Get
            Return _pi
        End Get
        Set(ByVal value As Single)
            _pi = value
            If _pi = _pibk Then Exit Property
            Dim r As New Rectangle
            r = Me.Bounds
            Me.Font = New Font(Me.Font.FontFamily, Me.Font.Size / _pibk * _pi, Me.Font.Style)
            Me.Bounds = New Rectangle(r.Left / _pibk * _pi, r.Top / _pibk * _pi, r.Width / _pibk * _pi, r.Height / _pibk * _pi)
            _pibk = _pi
        End Set
    End Property
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        PIBK = Scale
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        ' Modes 0 and 2 draw alike, and mode 1 adds handles. Mode 3 draws only a solid border when
        ' BorderWidth is nonzero, never the dotted outline.
        Select Case DisplayMode
            Case 0
                mspr0(g)
            Case 1
                mspr1(g)
            Case 2
                mspr0(g)
            Case 3
                mspr3(g)
        End Select
    End Sub
    ''' <summary>
    ''' A zero BorderWidth draws a dotted 1-pixel outline, and any other width fills solid bars. rc
    ''' is one pixel smaller because DrawRectangle covers Width + 1 pixels.
    ''' </summary>
    Private Sub prbx(ByVal g As Graphics)
        Dim rc As New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        Dim p As Pen
        If Me.BorderWidth = 0 Then
            p = New Pen(Color.Black, 1)
            p.DashStyle = Drawing2D.DashStyle.Dot
            g.DrawRectangle(p, rc)
        Else
            p = New Pen(Color.Black, CType(Me.BorderWidth, Single))
            prf(g, rc)
        End If
        p.Dispose()
    End Sub

    ''' <summary>
    ''' Fills four bars BorderWidth thick inside rc. With Width 58 and BorderWidth 3, the right bar
    ''' covers x 54 to 56, one pixel short of the control edge.
    ''' </summary>
    Private Sub prf(ByVal g As Graphics, ByVal rc As Rectangle)
        Dim b As New SolidBrush(Color.Black)
        Dim rcb As Rectangle
        rcb = New Rectangle(0, 0, rc.Width, Me.BorderWidth)
        g.FillRectangle(b, rcb)
        rcb = New Rectangle(0, rc.Height - Me.BorderWidth, rc.Width, Me.BorderWidth)
        g.FillRectangle(b, rcb)
        rcb = New Rectangle(0, 0, Me.BorderWidth, rc.Height)
        g.FillRectangle(b, rcb)
        rcb = New Rectangle(rc.Width - Me.BorderWidth, 0, Me.BorderWidth, rc.Height)
        g.FillRectangle(b, rcb)
        b.Dispose()
    End Sub
    ''' <summary>
    ''' The placeholder text shows only while ShowSampleData is true and no BackgroundImage is set.
    ''' </summary>
    Private Sub dgstr(ByVal g As Graphics)
        If Not ShowSampleData Then Exit Sub
        dgtxt(g)
    End Sub
    Private Sub dgtxt(ByVal g As Graphics)
        If Me.BackgroundImage Is Nothing Then
            Dim rcf As New RectangleF(0, 0, Me.Width, Me.Height)
            Dim sf As New StringFormat()
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            g.DrawString("公司LOGO", Me.Font, New SolidBrush(Me.ForeColor), rcf, sf)
        Else
            Exit Sub
        End If
    End Sub
    Private Sub mspr0(ByVal g As Graphics)
        prbx(g)
        dgstr(g)
    End Sub
    Private Sub mspr3(ByVal g As Graphics)
        If Not Me.BorderWidth = 0 Then
            Dim rc As New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
            prf(g, rc)
        End If
        dgstr(g)
    End Sub
    ''' <summary>
    ''' The border is drawn last, so it paints over the outer edge of the handles.
    ''' </summary>
    Private Sub mspr1(ByVal g As Graphics)
        dgstr(g)
        prsb(g)
        prbx(g)
    End Sub
    ''' <summary>
    ''' Draws eight handles clockwise from the top-left corner. settms hit-tests the same squares,
    ''' so both must change together. With Width 58, the top-middle handle starts at x = (57 - 5) /
    ''' 2 = 26.
    ''' </summary>
    Private Sub prsb(ByVal g As Graphics) 'sb M0
        Dim x As Single = Me.Width - 1
        Dim y As Single = Me.Height - 1
        Dim b As New SolidBrush(Color.Black)
        Dim rc As New RectangleF(0, 0, sbsize, sbsize)
        g.FillRectangle(b, rc)
        rc = New RectangleF((x - sbsize) / 2, 0, sbsize, sbsize)
        g.FillRectangle(b, rc)
        rc = New RectangleF(x - sbsize, 0, sbsize, sbsize)
        g.FillRectangle(b, rc)
        rc = New RectangleF(x - sbsize, (y - sbsize) / 2, sbsize, sbsize)
        g.FillRectangle(b, rc)
        rc = New RectangleF(x - sbsize, y - sbsize, sbsize, sbsize)
        g.FillRectangle(b, rc)
        rc = New RectangleF((x - sbsize) / 2, y - sbsize, sbsize, sbsize)
        g.FillRectangle(b, rc)
        rc = New RectangleF(0, y - sbsize, sbsize, sbsize)
        g.FillRectangle(b, rc)
        rc = New RectangleF(0, (y - sbsize) / 2, sbsize, sbsize)
        g.FillRectangle(b, rc)

    End Sub
    Private Sub ltx_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.BackColor = Color.Transparent
    End Sub

    Private Sub ltx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click
        If DisplayMode = 0 Or DisplayMode = 2 Then DisplayMode = 1 : Me.Refresh()
    End Sub

    Private Sub ltx_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
    End Sub

    Private Sub ltx_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Hover draws the same as idle but lets MouseMove set the resize cursor.
        If DisplayMode = 0 Then DisplayMode = 2
    End Sub

    Private Sub ltx_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left And DisplayMode = 1 Then pt = 0
    End Sub

    Private Sub ltx_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' A press while hovering is promoted to selection first, so the next test starts the drag
        ' on that same press.
        If e.Button = Windows.Forms.MouseButtons.Left And DisplayMode = 2 Then DisplayMode = 1
        If e.Button = Windows.Forms.MouseButtons.Left And DisplayMode = 1 Then
            pt = True
            w = Me.Width
            h = Me.Height
            px = e.X
            py = e.Y

        End If

    End Sub

    Private Sub ltx_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If DisplayMode = 0 Then Exit Sub
        ' The hit area and cursor follow the pointer only when no drag is running, so the handle
        ' picked at the press holds for the whole drag.
        If (DisplayMode = 1 Or DisplayMode = 2) And pt = 0 Then
            Dim p As New Point(e.X, e.Y)
            settms(p)
            settmsb(tms)
        End If

        ' Left and top handles move the control with the pointer, so e.X - px is the step since
        ' the last event and is added to the current Width and Height. Right and bottom handles
        ' leave the origin in place, so the offset is the total since the press and is added to
        ' the saved w and h.
        If DisplayMode = 1 And pt Then rsize(e.X - px, e.Y - py)

        Exit Sub
    End Sub

    Private Sub settmsb(ByVal s As Short)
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

        End Select
    End Sub
    ''' <summary>
    ''' Handles are tested before the body, so a point on a handle resolves to that handle, in the
    ''' same 1 to 8 order that prsb draws them. A point in no area leaves tms at its previous value.
    ''' </summary>
    Private Sub settms(ByVal p As Point)
        Dim r As Region
        Dim rc As RectangleF
        Dim x As Single = Me.Width - 1
        Dim y As Single = Me.Height - 1
        rc = New RectangleF(0, 0, sbsize, sbsize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            tms = 1
            Exit Sub
        End If
        rc = New RectangleF((x - sbsize) / 2, 0, sbsize, sbsize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            tms = 2
            Exit Sub
        End If
        rc = New RectangleF(x - sbsize, 0, sbsize, sbsize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            tms = 3
            Exit Sub
        End If
        rc = New RectangleF(x - sbsize, (y - sbsize) / 2, sbsize, sbsize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            tms = 4
            Exit Sub
        End If
        rc = New RectangleF(x - sbsize, y - sbsize, sbsize, sbsize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            tms = 5
            Exit Sub
        End If
        rc = New RectangleF((x - sbsize) / 2, y - sbsize, sbsize, sbsize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            tms = 6
            Exit Sub
        End If

        rc = New RectangleF(0, y - sbsize, sbsize, sbsize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            tms = 7
            Exit Sub
        End If
        rc = New RectangleF(0, (y - sbsize) / 2, sbsize, sbsize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            tms = 8
            Exit Sub
        End If

        rc = New RectangleF(0, 0, x, y)
        r = New Region(rc)
        If r.IsVisible(p) Then
            tms = 0
            Exit Sub
        End If

    End Sub
    Private Sub rsize(ByVal x As Single, ByVal y As Single)
        If x = 0 And y = 0 Then Exit Sub
        Select Case tms
            Case 0
                Me.Bounds = rxy0(New Rectangle(Me.Left + x, Me.Top + y, Me.Width, Me.Height))

            Case 1
                Me.Bounds = rxy1(New Rectangle(Me.Left + x, Me.Top + y, Me.Width - x, Me.Height - y))
            Case 5
                Me.Bounds = rxy5(New Rectangle(Me.Left, Me.Top, Me.w + x, Me.h + y))
            Case 2
                Me.Bounds = rxy2(New Rectangle(Me.Left, Me.Top + y, Me.Width, Me.Height - y))
            Case 6
                Me.Bounds = rxy6(New Rectangle(Me.Left, Me.Top, Me.Width, Me.h + y))
            Case 3
                Me.Bounds = rxy3(New Rectangle(Me.Left, Me.Top + y, Me.w + x, Me.Height - y))
            Case 7
                Me.Bounds = rxy7(New Rectangle(Me.Left + x, Me.Top, Me.Width - x, Me.h + y))
            Case 4
                Me.Bounds = rxy4(New Rectangle(Me.Left, Me.Top, Me.w + x, Me.Height))
            Case 8
                Me.Bounds = rxy8(New Rectangle(Me.Left + x, Me.Top, Me.Width - x, Me.Height))
        End Select
        ' The 10-pixel minimum is applied after snapping and keeps Left and Top. A left- or
        ' top-handle drag below it therefore pushes the opposite edge outward.
        If Me.Width < 10 Then Me.Width = 10
        If Me.Height < 10 Then Me.Height = 10
        Me.Refresh()
        ' Reports inclusive corners, so Left 20 with Width 58 gives x2 = 77.
        RaiseEvent BoundsChanged(Me.Left, Me.Top, Me.Left + Me.Width - 1, Me.Top + Me.Height - 1)
    End Sub
    ''' <summary>
    ''' Corner snaps chain two edge snaps, left or right first and then top or bottom. rxy3, rxy5
    ''' and rxy7 follow the same pattern.
    ''' </summary>
    Private Function rxy1(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        rxy1 = rf
        rxy1 = rxy8(rxy1)
        rxy1 = rxy2(rxy1)
    End Function
    Private Function rxy3(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        rxy3 = rf
        rxy3 = rxy4(rxy3)
        rxy3 = rxy2(rxy3)
    End Function
    Private Function rxy5(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        rxy5 = rf
        rxy5 = rxy4(rxy5)
        rxy5 = rxy6(rxy5)
    End Function
    Private Function rxy7(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        rxy7 = rf
        rxy7 = rxy8(rxy7)
        rxy7 = rxy6(rxy7)
    End Function

    ''' <summary>
    ''' Snaps the left edge and keeps the right edge fixed. With sx = 6, a left of 103 beside a
    ''' neighbour at X = 100 becomes 100 and the width grows by 3. Near a neighbour's right edge,
    ''' the left goes 0.1 mm left of it. The first neighbour in range wins; with none, rf comes back
    ''' unchanged.
    ''' </summary>
    Private Function rxy8(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        rxy8 = rf
        For Each rt As LabelPosition In LabelPositions
            If rf.Left < rt.X + sx And rf.Left > rt.X - sx Then
                rxy8 = New Rectangle(rt.X, rxy8.Top, rxy8.Width - (rt.X - rf.Left), rxy8.Height)
                Return rxy8
            ElseIf rf.Left < rt.Width + sx And rf.Left > rt.Width - sx Then
                rxy8 = New Rectangle(rt.Width - 0.1 * PixelsPerMmX * Scale, rxy8.Top, rxy8.Width - (rt.Width - 0.1 * PixelsPerMmX * Scale - rf.Left), rxy8.Height)
                Return rxy8
            End If
        Next
    End Function
    ''' <summary>
    ''' Snaps the right edge and keeps Left. The edge ends 0.1 mm short of a neighbour's left edge
    ''' or flush with its right edge, and the first match wins.
    ''' </summary>
    Private Function rxy4(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        rxy4 = rf
        For Each rt As LabelPosition In LabelPositions
            If (rf.Left + rf.Width) < rt.X + sx And (rf.Left + rf.Width) > rt.X - sx Then
                rxy4 = New Rectangle(rf.Left, rxy4.Top, rt.X - rf.Left - 0.1 * PixelsPerMmX * Scale, rxy4.Height)
                Return rxy4
            ElseIf (rf.Left + rf.Width) < rt.Width + sx And (rf.Left + rf.Width) > rt.Width - sx Then
                rxy4 = New Rectangle(rf.Left, rxy4.Top, rt.Width - rf.Left, rxy4.Height)
                Return rxy4
            End If
        Next
    End Function

    ''' <summary>
    ''' Works like rxy8 for the top edge. The bottom stays fixed, and near a neighbour's bottom the
    ''' top goes 0.1 mm above it.
    ''' </summary>
    Private Function rxy2(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        rxy2 = rf
        For Each rt As LabelPosition In LabelPositions
            If rf.Top < rt.Y + sx And rf.Top > rt.Y - sx Then
                rxy2 = New Rectangle(rxy2.Left, rt.Y, rxy2.Width, rxy2.Height - (rt.Y - rf.Top))
                Return rxy2
            ElseIf rf.Top < rt.Height + sx And rf.Top > rt.Height - sx Then
                rxy2 = New Rectangle(rxy2.Left, rt.Height - 0.1 * PixelsPerMmX * Scale, rxy2.Width, rxy2.Height - (rt.Height - 0.1 * PixelsPerMmX * Scale - rf.Top))
                Return rxy2
            End If
        Next
    End Function
    ''' <summary>
    ''' Works like rxy4 for the bottom edge. Top stays fixed, and the bottom ends 0.1 mm above a
    ''' neighbour's top or flush with its bottom.
    ''' </summary>
    Private Function rxy6(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        rxy6 = rf
        For Each rt As LabelPosition In LabelPositions
            If (rf.Top + rf.Height) < rt.Y + sx And (rf.Top + rf.Height) > rt.Y - sx Then
                rxy6 = New Rectangle(rxy6.Left, rxy6.Top, rxy6.Width, rt.Y - 0.1 * PixelsPerMmX * Scale - rf.Top)
                Return rxy6
            ElseIf (rf.Top + rf.Height) < rt.Height + sx And (rf.Top + rf.Height) > rt.Height - sx Then
                rxy6 = New Rectangle(rxy6.Left, rxy6.Top, rxy6.Width, rt.Height - rf.Top)
                Return rxy6
            End If
        Next
    End Function
    ''' <summary>
    ''' Moves the control without resizing it. All eight tests read the unsnapped rf, and each flag
    ''' lets its rule fire only once. Rules on the same axis overwrite each other, so the matching
    ''' rule that runs last decides that axis.
    ''' </summary>
    Private Function rxy0(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        Dim fy1, fy2, fy3, fy4, fy5, fy6, fy7, fy8 As Boolean
        rxy0 = rf
        For Each rt As LabelPosition In LabelPositions
            If rf.Left < rt.X + sx And rf.Left > rt.X - sx And fy1 = 0 Then   '左靠 ->||  1
                rxy0 = New Rectangle(rt.X, rxy0.Top, rxy0.Width, rxy0.Height) : fy1 = 1
            End If
            If rf.Left < rt.Width + sx And rf.Left > rt.Width - sx And fy2 = 0 Then   '左靠->
                rxy0 = New Rectangle(rt.Width - 0.1 * PixelsPerMmX * Scale, rxy0.Top, rxy0.Width, rf.Height) : fy2 = 1
            End If
            If rf.Top < rt.Y + sx And rf.Top > rt.Y - sx And fy3 = 0 Then   '上靠 ^ 3
                rxy0 = New Rectangle(rxy0.Left, rt.Y, rxy0.Width, rxy0.Height) : fy3 = 1
            End If
            If rf.Top < rt.Height + sx And rf.Top > rt.Height - sx And fy4 = 0 Then   '上靠 v   4
                rxy0 = New Rectangle(rxy0.Left, rt.Height - 0.1 * PixelsPerMmX * Scale, rxy0.Width, rxy0.Height) : fy4 = 1
            End If
            If (rf.Left + rf.Width) < rt.X + sx And (rf.Left + rf.Width) > rt.X - sx And fy5 = 0 Then   '右靠 -> | 5
                rxy0 = New Rectangle(rt.X - rxy0.Width + 0.1 * PixelsPerMmX * Scale, rxy0.Top, rxy0.Width, rxy0.Height) : fy5 = 1
            End If
            If (rf.Left + rf.Width) < rt.Width + sx And (rf.Left + rf.Width) > rt.Width - sx And fy6 = 0 Then   '右靠->  6
                rxy0 = New Rectangle(rt.Width - rxy0.Width, rxy0.Top, rxy0.Width, rf.Height) : fy6 = 1
            End If
            If (rf.Top + rf.Height) < rt.Y + sx And (rf.Top + rf.Height) > rt.Y - sx And fy7 = 0 Then   '下靠 ^ 7
                rxy0 = New Rectangle(rxy0.Left, rt.Y - rxy0.Height + 0.1 * PixelsPerMmX * Scale, rxy0.Width, rxy0.Height) : fy7 = 1
            End If
            If (rf.Top + rf.Height) < rt.Height + sx And (rf.Top + rf.Height) > rt.Height - sx And fy8 = 0 Then   '下靠 v 8
                rxy0 = New Rectangle(rxy0.Left, rt.Height - rxy0.Height, rxy0.Width, rxy0.Height) : fy8 = 1
            End If

        Next
    End Function
    ''' <summary>
    ''' Takes a snapshot of the sibling controls to snap against. It is rebuilt only on Enter, so
    ''' neighbours moved after that are matched at their old places. Width and Height of each entry
    ''' hold the right and bottom edges, not sizes. This control's own slot keeps its default
    ''' values.
    ''' </summary>
    Private Sub setxyw()
        ReDim LabelPositions(ActiveCanvas.ImagePanel.Controls.Count - 1)
        For i As Short = 0 To ActiveCanvas.ImagePanel.Controls.Count - 1
            If ActiveCanvas.ImagePanel.Controls(i).Name = Me.Name Then Continue For
            LabelPositions(i).name = ActiveCanvas.ImagePanel.Controls(i).Name
            LabelPositions(i).X = ActiveCanvas.ImagePanel.Controls(i).Left
            LabelPositions(i).Y = ActiveCanvas.ImagePanel.Controls(i).Top
            LabelPositions(i).Width = ActiveCanvas.ImagePanel.Controls(i).Width + ActiveCanvas.ImagePanel.Controls(i).Left
            LabelPositions(i).Height = ActiveCanvas.ImagePanel.Controls(i).Height + ActiveCanvas.ImagePanel.Controls(i).Top
        Next
    End Sub
    Private Sub ltx_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Leave
        If DisplayMode = 1 Then DisplayMode = 0
    End Sub

    Private Sub ltx_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Enter
        setxyw()
        DisplayMode = 1
        Me.Refresh()
        ' Also raised on focus, so listeners get the bounds of the newly selected item before any
        ' drag.
        RaiseEvent BoundsChanged(Me.Left, Me.Top, Me.Left + Me.Width - 1, Me.Top + Me.Height - 1)
    End Sub

End Class
