''' <summary>
''' Draws a rectangular layout element with a dotted or solid border and a centred placeholder
''' caption, and lets the user select, move and resize it with the mouse. DisplayMode drives
''' painting, and the mouse and focus handlers move it between normal, hovered and selected; mode 3
''' draws only a solid border. While selected, MouseMove hit-tests the eight handles and the body
''' through FindHandle and sets a matching cursor. During a left-button drag, MouseMove passes the
''' pointer offset to DragBy. DragBy builds the new bounds for the grabbed handle, runs them through
''' the snap functions against the sibling edges that TakeSnapTargets copies into LabelPositions on
''' Enter, clamps the size, repaints and raises BoundsChanged. Scale rescales font and bounds
''' relative to the last applied scale.
''' </summary>
Public Class ResizablePanel
    Dim minimumSide As Single = 10
    Dim handleSize As Single = 5
    Private startScale As Single
    ''' <summary>
    ''' Area under the pointer as set by FindHandle: 0 for the body, 1 to 8 for the handles. The
    ''' starting -1 matches no case in SetHandleCursor or DragBy, so neither changes anything until
    ''' FindHandle has found an area.
    ''' </summary>
    Private activeHandle As Short = -1
    Private _dataFileName As String = ""
    ''' <summary>
    ''' Modes: 0 is normal; 1 is selected, with handles and dragging; 2 is hovered and painted like
    ''' 0; 3 draws a solid border only. Any other value paints nothing beyond the base control.
    ''' </summary>
    Private _mode As Short = 0
    ''' <summary>
    ''' A value of 0 draws a one-pixel dotted outline in modes 0 to 2 and no border in mode 3; a
    ''' positive value fills black bands that many pixels thick.
    ''' </summary>
    Private _borderWidth As Short = 0
    Private _labelText As String = "控件"
    Private _appliedScale As Single = 1
    Private _scale As Single = 1
    ''' <summary>
    ''' pressX and pressY hold the pointer position inside the control at the left-button press, and
    ''' pressWidth and pressHeight hold the size at that moment; DragBy measures right and bottom
    ''' resizes from these saved sizes.
    ''' </summary>
    Private pressX As Single
    Private pressY As Single
    Private pressWidth As Single
    Private pressHeight As Single
    Private dragging As Boolean = False
    ''' <summary>
    ''' Edges snap only when strictly closer than this many pixels, so a gap of 5 snaps and a gap of
    ''' 6 does not.
    ''' </summary>
    Private snapDistance As Short = 6
    ''' <summary>
    ''' Reports the bounds as inclusive corners in the parent's coordinates, so x2 and y2 are the
    ''' last covered pixel column and row.
    ''' </summary>
    Public Event BoundsChanged(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
    Property DataFileName() As String '打印文件名
        Get
            Return _dataFileName
        End Get
        Set(ByVal value As String)
            _dataFileName = value
        End Set
    End Property
    Property DisplayMode() As Short '   显示模式
        Get
            Return _mode

        End Get
        Set(ByVal value As Short)
            _mode = value
            Me.Refresh()
        End Set
    End Property
    Property BorderWidth() As Short '   显示边框
        Get
            Return _borderWidth

        End Get
        Set(ByVal value As Short)
            _borderWidth = value
            Me.Refresh()
        End Set
    End Property
    Property LabelText() As String '   注释文本
        Get
            Return _labelText
        End Get
        Set(ByVal value As String)
            _labelText = value
        End Set
    End Property
    ''' <summary>
    ''' Font size and bounds are rescaled from the last applied scale _appliedScale, and setting the current
    ''' scale again does nothing. A Left of 100 at scale 1 becomes 150 at 1.5 and returns to 100 at
    ''' 1. Results are rounded to whole pixels, so repeated changes can drift.
    ''' </summary>
    Shadows Property Scale() As Single
        Get
            Return _scale
        End Get
        Set(ByVal value As Single)
            _scale = value
            If _scale = _appliedScale Then Exit Property
            Dim r As New Rectangle
            r = Me.Bounds
            ' Dividing by the last applied scale recovers the size at scale 1: a 13.5 point font
            ' applied at 1.5 becomes 9 at scale 1 and 18 at scale 2.
            Me.Font = New Font(Me.Font.FontFamily, Me.Font.Size / _appliedScale * _scale, Me.Font.Style)
            Me.Bounds = New Rectangle(r.Left / _appliedScale * _scale, r.Top / _appliedScale * _scale, r.Width / _appliedScale * _scale, r.Height / _appliedScale * _scale)
            ' Recorded only after font and bounds are rewritten, so the next change divides by the
            ' scale actually in effect.
            _appliedScale = _scale
        End Set
    End Property
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        startScale = Scale
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        ' Mode 2 shares mode 0's painting, so hovering changes nothing visible.
        Select Case DisplayMode
            Case 0
                PaintNormal(g)
            Case 1
                PaintSelected(g)
            Case 2
                PaintNormal(g)
            Case 3
                PaintBorderOnly(g)
        End Select
    End Sub
    Private Sub DrawBorder(ByVal g As Graphics)
        ' The rectangle is one pixel short of Width and Height so that a one-pixel DrawRectangle
        ' outline stays inside the client area.
        Dim rc As New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        Dim p As Pen
        ' With no border width set, a dotted outline marks the box; otherwise FillBorder paints
        ' the solid bands.
        If Me.BorderWidth = 0 Then
            p = New Pen(Color.Black, 1)
            p.DashStyle = Drawing2D.DashStyle.Dot
            g.DrawRectangle(p, rc)
        Else
            p = New Pen(Color.Black, Me.BorderWidth)
            FillBorder(g, rc)
        End If
        p.Dispose()
    End Sub

    Private Sub FillBorder(ByVal g As Graphics, ByVal rc As Rectangle)
        Dim b As New SolidBrush(Color.Black)
        Dim rcb As Rectangle
        ' Four bands are filled inward from the rectangle edges. With Width 58 and BorderWidth 3,
        ' rc.Width is 57, so the top band spans x 0 to 56 and the right band starts at x = 54.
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
    Private Sub DrawContent(ByVal g As Graphics)
        If Not ShowSampleData Then Exit Sub
        DrawValue(g)
    End Sub
    Private Sub DrawValue(ByVal g As Graphics)
        ' Draws the fixed placeholder string centred in the client area in the control's Font and
        ' ForeColor; any BackgroundImage suppresses it.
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
    Private Sub PaintNormal(ByVal g As Graphics)
        DrawBorder(g)
        DrawContent(g)
    End Sub
    Private Sub PaintBorderOnly(ByVal g As Graphics)
        ' Unlike DrawBorder, a zero border width draws nothing here, so mode 3 then shows no
        ' outline at all.
        If Not Me.BorderWidth = 0 Then
            Dim rc As New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
            FillBorder(g, rc)
        End If
        DrawContent(g)
    End Sub
    Private Sub PaintSelected(ByVal g As Graphics)
        ' Content is drawn first, then handles, then the border, so the handles and border lie on
        ' top of the caption.
        DrawContent(g)
        DrawHandles(g)
        DrawBorder(g)
    End Sub
    ''' <summary>
    ''' Draws eight handles clockwise from the top-left corner. FindHandle hit-tests the same squares,
    ''' so both must change together. With Width 58, the top-middle handle starts at x = (57 - 5) /
    ''' 2 = 26.
    ''' </summary>
    Private Sub DrawHandles(ByVal g As Graphics) 'sb M0
        ' x and y are the last pixel column and row; the right and bottom handles are placed
        ' relative to them, and the middle handles are centred on them.
        Dim x As Single = Me.Width - 1
        Dim y As Single = Me.Height - 1
        Dim b As New SolidBrush(Color.Black)
        Dim rc As New RectangleF(0, 0, handleSize, handleSize)
        g.FillRectangle(b, rc)
        rc = New RectangleF((x - handleSize) / 2, 0, handleSize, handleSize)
        g.FillRectangle(b, rc)
        rc = New RectangleF(x - handleSize, 0, handleSize, handleSize)
        g.FillRectangle(b, rc)
        rc = New RectangleF(x - handleSize, (y - handleSize) / 2, handleSize, handleSize)
        g.FillRectangle(b, rc)
        rc = New RectangleF(x - handleSize, y - handleSize, handleSize, handleSize)
        g.FillRectangle(b, rc)
        rc = New RectangleF((x - handleSize) / 2, y - handleSize, handleSize, handleSize)
        g.FillRectangle(b, rc)
        rc = New RectangleF(0, y - handleSize, handleSize, handleSize)
        g.FillRectangle(b, rc)
        rc = New RectangleF(0, (y - handleSize) / 2, handleSize, handleSize)
        g.FillRectangle(b, rc)

    End Sub
    Private Sub ResizablePanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A transparent back colour lets the parent show through around the drawn border and
        ' caption.
        Me.BackColor = Color.Transparent
    End Sub

    Private Sub ResizablePanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click
        ' A click selects a normal or hovered box; a box already in mode 1 or 3 is left as is.
        If DisplayMode = 0 Or DisplayMode = 2 Then DisplayMode = 1 : Me.Refresh()
    End Sub

    Private Sub ResizablePanel_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
    End Sub

    Private Sub ResizablePanel_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Only a normal box becomes hovered; selected and border-only boxes keep their mode.
        If DisplayMode = 0 Then DisplayMode = 2
    End Sub

    Private Sub ResizablePanel_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Assigning 0 sets dragging to False, which ends the drag; a release in any other mode
        ' leaves the flag alone.
        If e.Button = Windows.Forms.MouseButtons.Left And DisplayMode = 1 Then dragging = 0
    End Sub

    Private Sub ResizablePanel_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' A press on a hovered box selects it first, so the same press can start a drag in the
        ' next check.
        If e.Button = Windows.Forms.MouseButtons.Left And DisplayMode = 2 Then DisplayMode = 1
        If e.Button = Windows.Forms.MouseButtons.Left And DisplayMode = 1 Then
            dragging = True
            ' Saved at the press because DragBy adds the total pointer offset to these sizes for
            ' right and bottom handles, while the live Width and Height change during the drag.
            pressWidth = Me.Width
            pressHeight = Me.Height
            pressX = e.X
            pressY = e.Y

        End If

    End Sub

    Private Sub ResizablePanel_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If DisplayMode = 0 Then Exit Sub
        ' Hit-testing runs only between drags, so the handle grabbed at the press stays active
        ' even when the pointer leaves its square mid-drag.
        If (DisplayMode = 1 Or DisplayMode = 2) And dragging = 0 Then
            Dim p As New Point(e.X, e.Y)
            FindHandle(p)
            SetHandleCursor(activeHandle)
        End If

        ' Left and top handles move the control with the pointer, so e.X - pressX is the step since
        ' the last event and is added to the current Width and Height. Right and bottom handles
        ' leave the origin in place, so the offset is the total since the press and is added to
        ' the saved w and h.
        If DisplayMode = 1 And dragging Then DragBy(e.X - pressX, e.Y - pressY)

        Exit Sub
    End Sub

    Private Sub SetHandleCursor(ByVal s As Short)
        ' Opposite handles share a cursor: 1 and 5 use the down diagonal, 3 and 7 the up diagonal,
        ' 2 and 6 vertical, 4 and 8 horizontal, and 0 the move cursor. Any other value leaves the
        ' cursor unchanged.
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
    ''' same 1 to 8 order that DrawHandles draws them. A point in no area leaves activeHandle at its previous value.
    ''' </summary>
    Private Sub FindHandle(ByVal p As Point)
        Dim r As Region
        Dim rc As RectangleF
        Dim x As Single = Me.Width - 1
        Dim y As Single = Me.Height - 1
        rc = New RectangleF(0, 0, handleSize, handleSize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            activeHandle = 1
            Exit Sub
        End If
        rc = New RectangleF((x - handleSize) / 2, 0, handleSize, handleSize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            activeHandle = 2
            Exit Sub
        End If
        rc = New RectangleF(x - handleSize, 0, handleSize, handleSize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            activeHandle = 3
            Exit Sub
        End If
        rc = New RectangleF(x - handleSize, (y - handleSize) / 2, handleSize, handleSize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            activeHandle = 4
            Exit Sub
        End If
        rc = New RectangleF(x - handleSize, y - handleSize, handleSize, handleSize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            activeHandle = 5
            Exit Sub
        End If
        rc = New RectangleF((x - handleSize) / 2, y - handleSize, handleSize, handleSize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            activeHandle = 6
            Exit Sub
        End If

        rc = New RectangleF(0, y - handleSize, handleSize, handleSize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            activeHandle = 7
            Exit Sub
        End If
        rc = New RectangleF(0, (y - handleSize) / 2, handleSize, handleSize)
        r = New Region(rc)
        If r.IsVisible(p) Then
            activeHandle = 8
            Exit Sub
        End If

        ' The value 0 marks the body, which DragBy treats as a move of the whole box; this
        ' rectangle stops short of the last pixel column and row.
        rc = New RectangleF(0, 0, x, y)
        r = New Region(rc)
        If r.IsVisible(p) Then
            activeHandle = 0
            Exit Sub
        End If

    End Sub
    Private Sub DragBy(ByVal x As Single, ByVal y As Single)
        ' Once the box has moved so that the press point is back under the pointer, the offset is
        ' zero, and returning here skips the Refresh and BoundsChanged below.
        If x = 0 And y = 0 Then Exit Sub
        Select Case activeHandle
            Case 0
                ' A body drag shifts Left and Top by the step and keeps the size; SnapMove may
                ' then align the moved box to sibling edges.
                Me.Bounds = SnapMove(New Rectangle(Me.Left + x, Me.Top + y, Me.Width, Me.Height))

            Case 1
                ' The left and top edges follow the step while the right and bottom edges stay
                ' put: a step of -4, -2 moves Left and Top back by 4 and 2 and grows Width and
                ' Height by 4 and 2.
                Me.Bounds = SnapTopLeft(New Rectangle(Me.Left + x, Me.Top + y, Me.Width - x, Me.Height - y))
            Case 5
                ' The bottom-right handle keeps the origin: with pressWidth 80 and the pointer 12
                ' pixels right of pressX, the new Width is 92 whatever the current Width is.
                Me.Bounds = SnapBottomRight(New Rectangle(Me.Left, Me.Top, Me.pressWidth + x, Me.pressHeight + y))
            Case 2
                Me.Bounds = SnapTop(New Rectangle(Me.Left, Me.Top + y, Me.Width, Me.Height - y))
            Case 6
                Me.Bounds = SnapBottom(New Rectangle(Me.Left, Me.Top, Me.Width, Me.pressHeight + y))
            Case 3
                ' Mixed corners combine both schemes: the top edge follows the step y, while the
                ' width is pressWidth plus the total x.
                Me.Bounds = SnapTopRight(New Rectangle(Me.Left, Me.Top + y, Me.pressWidth + x, Me.Height - y))
            Case 7
                Me.Bounds = SnapBottomLeft(New Rectangle(Me.Left + x, Me.Top, Me.Width - x, Me.pressHeight + y))
            Case 4
                Me.Bounds = SnapRight(New Rectangle(Me.Left, Me.Top, Me.pressWidth + x, Me.Height))
            Case 8
                Me.Bounds = SnapLeft(New Rectangle(Me.Left + x, Me.Top, Me.Width - x, Me.Height))
        End Select
        ' The 10-pixel minimum is applied after snapping by setting Width and Height only, so Left
        ' and Top stay where the drag put them.
        If Me.Width < 10 Then Me.Width = 10
        If Me.Height < 10 Then Me.Height = 10
        Me.Refresh()
        ' Corners are inclusive: Left 20 and Width 50 give x1 = 20 and x2 = 69.
        RaiseEvent BoundsChanged(Me.Left, Me.Top, Me.Left + Me.Width - 1, Me.Top + Me.Height - 1)
    End Sub
    ''' <summary>
    ''' Corner snaps chain two edge snaps, left or right first and then top or bottom. SnapTopRight, SnapBottomRight
    ''' and SnapBottomLeft follow the same pattern.
    ''' </summary>
    Private Function SnapTopLeft(ByVal rf As Rectangle) As Rectangle
        ' Every snap function returns its input unchanged when IsAutoLayout is false, and
        ' otherwise reads the sibling edges captured in LabelPositions at the last Enter.
        If Not IsAutoLayout Then Return rf
        SnapTopLeft = rf
        SnapTopLeft = SnapLeft(SnapTopLeft)
        SnapTopLeft = SnapTop(SnapTopLeft)
    End Function
    Private Function SnapTopRight(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        SnapTopRight = rf
        SnapTopRight = SnapRight(SnapTopRight)
        SnapTopRight = SnapTop(SnapTopRight)
    End Function
    Private Function SnapBottomRight(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        SnapBottomRight = rf
        SnapBottomRight = SnapRight(SnapBottomRight)
        SnapBottomRight = SnapBottom(SnapBottomRight)
    End Function
    Private Function SnapBottomLeft(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        SnapBottomLeft = rf
        SnapBottomLeft = SnapLeft(SnapBottomLeft)
        SnapBottomLeft = SnapBottom(SnapBottomLeft)
    End Function

    ''' <summary>
    ''' Snaps the left edge and keeps the right edge fixed. With snapDistance = 6, a left of 103 beside a
    ''' neighbour at X = 100 becomes 100 and the width grows by 3. Near a neighbour's right edge,
    ''' the left goes 0.1 mm left of it. The first neighbour in range wins; with none, rf comes back
    ''' unchanged.
    ''' </summary>
    Private Function SnapLeft(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        SnapLeft = rf
        For Each target As LabelPosition In LabelPositions
            If rf.Left < target.X + snapDistance And rf.Left > target.X - snapDistance Then
                SnapLeft = New Rectangle(target.X, SnapLeft.Top, SnapLeft.Width - (target.X - rf.Left), SnapLeft.Height)
                Return SnapLeft
            ElseIf rf.Left < target.Width + snapDistance And rf.Left > target.Width - snapDistance Then
                SnapLeft = New Rectangle(target.Width - 0.1 * PixelsPerMmX * Scale, SnapLeft.Top, SnapLeft.Width - (target.Width - 0.1 * PixelsPerMmX * Scale - rf.Left), SnapLeft.Height)
                Return SnapLeft
            End If
        Next
    End Function
    ''' <summary>
    ''' Snaps the right edge, keeping Left fixed and changing only Width. With Left 40 and Width 57,
    ''' the right edge at 97 is in range of a sibling at X = 100, so Width becomes 60 less the 0.1
    ''' mm gap and the box ends just short of the sibling. Near a sibling's right edge, the box ends
    ''' flush with that edge.
    ''' </summary>
    Private Function SnapRight(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        SnapRight = rf
        For Each target As LabelPosition In LabelPositions
            If (rf.Left + rf.Width) < target.X + snapDistance And (rf.Left + rf.Width) > target.X - snapDistance Then
                SnapRight = New Rectangle(rf.Left, SnapRight.Top, target.X - rf.Left - 0.1 * PixelsPerMmX * Scale, SnapRight.Height)
                Return SnapRight
            ElseIf (rf.Left + rf.Width) < target.Width + snapDistance And (rf.Left + rf.Width) > target.Width - snapDistance Then
                SnapRight = New Rectangle(rf.Left, SnapRight.Top, target.Width - rf.Left, SnapRight.Height)
                Return SnapRight
            End If
        Next
    End Function

    ''' <summary>
    ''' Works like SnapLeft for the top edge. The bottom stays fixed, and near a neighbour's bottom the
    ''' top goes 0.1 mm above it.
    ''' </summary>
    Private Function SnapTop(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        SnapTop = rf
        For Each target As LabelPosition In LabelPositions
            If rf.Top < target.Y + snapDistance And rf.Top > target.Y - snapDistance Then
                SnapTop = New Rectangle(SnapTop.Left, target.Y, SnapTop.Width, SnapTop.Height - (target.Y - rf.Top))
                Return SnapTop
            ElseIf rf.Top < target.Height + snapDistance And rf.Top > target.Height - snapDistance Then
                SnapTop = New Rectangle(SnapTop.Left, target.Height - 0.1 * PixelsPerMmX * Scale, SnapTop.Width, SnapTop.Height - (target.Height - 0.1 * PixelsPerMmX * Scale - rf.Top))
                Return SnapTop
            End If
        Next
    End Function
    ''' <summary>
    ''' Works like SnapRight for the bottom edge. Top stays fixed, and the bottom ends 0.1 mm above a
    ''' neighbour's top or flush with its bottom.
    ''' </summary>
    Private Function SnapBottom(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        SnapBottom = rf
        For Each target As LabelPosition In LabelPositions
            If (rf.Top + rf.Height) < target.Y + snapDistance And (rf.Top + rf.Height) > target.Y - snapDistance Then
                ' The new height is target.Y minus the gap minus Top: with Top 20 and a sibling
                ' top at Y = 120, a bottom of 117 is in range and Height becomes 100 less the gap.
                SnapBottom = New Rectangle(SnapBottom.Left, SnapBottom.Top, SnapBottom.Width, target.Y - 0.1 * PixelsPerMmX * Scale - rf.Top)
                Return SnapBottom
            ElseIf (rf.Top + rf.Height) < target.Height + snapDistance And (rf.Top + rf.Height) > target.Height - snapDistance Then
                SnapBottom = New Rectangle(SnapBottom.Left, SnapBottom.Top, SnapBottom.Width, target.Height - rf.Top)
                Return SnapBottom
            End If
        Next
    End Function
    ''' <summary>
    ''' Snaps a moved box without changing its size. Each of the eight tests compares the unsnapped
    ''' rf and can fire once per call. Within one sibling they run in the order left edge, top edge,
    ''' right edge, bottom edge, and each rewrites SnapMove, so when several tests on one axis fire,
    ''' the last to run decides that coordinate. With no match, rf comes back unchanged.
    ''' </summary>
    Private Function SnapMove(ByVal rf As Rectangle) As Rectangle
        If Not IsAutoLayout Then Return rf
        Dim leftOnLeft, leftOnRight, topOnTop, topOnBottom, rightOnLeft, rightOnRight, bottomOnTop, bottomOnBottom As Boolean
        SnapMove = rf
        For Each target As LabelPosition In LabelPositions
            ' The Boolean flags start False and are compared with 0, so each rule takes the first
            ' sibling in range and ignores the rest.
            If rf.Left < target.X + snapDistance And rf.Left > target.X - snapDistance And leftOnLeft = 0 Then   '左靠 ->||  1
                SnapMove = New Rectangle(target.X, SnapMove.Top, SnapMove.Width, SnapMove.Height) : leftOnLeft = 1
            End If
            If rf.Left < target.Width + snapDistance And rf.Left > target.Width - snapDistance And leftOnRight = 0 Then   '左靠->
                SnapMove = New Rectangle(target.Width - 0.1 * PixelsPerMmX * Scale, SnapMove.Top, SnapMove.Width, rf.Height) : leftOnRight = 1
            End If
            If rf.Top < target.Y + snapDistance And rf.Top > target.Y - snapDistance And topOnTop = 0 Then   '上靠 ^ 3
                SnapMove = New Rectangle(SnapMove.Left, target.Y, SnapMove.Width, SnapMove.Height) : topOnTop = 1
            End If
            If rf.Top < target.Height + snapDistance And rf.Top > target.Height - snapDistance And topOnBottom = 0 Then   '上靠 v   4
                SnapMove = New Rectangle(SnapMove.Left, target.Height - 0.1 * PixelsPerMmX * Scale, SnapMove.Width, SnapMove.Height) : topOnBottom = 1
            End If
            If (rf.Left + rf.Width) < target.X + snapDistance And (rf.Left + rf.Width) > target.X - snapDistance And rightOnLeft = 0 Then   '右靠 -> | 5
                ' With Width 50 and a sibling at X = 200, a right edge at 197 puts Left at 150
                ' plus 0.1 mm, so the box's right edge ends that gap past the sibling's left edge.
                SnapMove = New Rectangle(target.X - SnapMove.Width + 0.1 * PixelsPerMmX * Scale, SnapMove.Top, SnapMove.Width, SnapMove.Height) : rightOnLeft = 1
            End If
            If (rf.Left + rf.Width) < target.Width + snapDistance And (rf.Left + rf.Width) > target.Width - snapDistance And rightOnRight = 0 Then   '右靠->  6
                SnapMove = New Rectangle(target.Width - SnapMove.Width, SnapMove.Top, SnapMove.Width, rf.Height) : rightOnRight = 1
            End If
            If (rf.Top + rf.Height) < target.Y + snapDistance And (rf.Top + rf.Height) > target.Y - snapDistance And bottomOnTop = 0 Then   '下靠 ^ 7
                SnapMove = New Rectangle(SnapMove.Left, target.Y - SnapMove.Height + 0.1 * PixelsPerMmX * Scale, SnapMove.Width, SnapMove.Height) : bottomOnTop = 1
            End If
            If (rf.Top + rf.Height) < target.Height + snapDistance And (rf.Top + rf.Height) > target.Height - snapDistance And bottomOnBottom = 0 Then   '下靠 v 8
                SnapMove = New Rectangle(SnapMove.Left, target.Height - SnapMove.Height, SnapMove.Width, SnapMove.Height) : bottomOnBottom = 1
            End If

        Next
    End Function
    ''' <summary>
    ''' Copies each sibling's name and edges into LabelPositions, indexed like the parent's Controls
    ''' collection. It runs on Enter, so the snap functions see positions as they were at that
    ''' moment.
    ''' </summary>
    Private Sub TakeSnapTargets()
        ReDim LabelPositions(ActiveCanvas.ImagePanel.Controls.Count - 1)
        For i As Short = 0 To ActiveCanvas.ImagePanel.Controls.Count - 1
            ' The slot at this control's own index is skipped and keeps the default values that
            ' ReDim gave it.
            If ActiveCanvas.ImagePanel.Controls(i).Name = Me.Name Then Continue For
            LabelPositions(i).name = ActiveCanvas.ImagePanel.Controls(i).Name
            LabelPositions(i).X = ActiveCanvas.ImagePanel.Controls(i).Left
            LabelPositions(i).Y = ActiveCanvas.ImagePanel.Controls(i).Top
            ' The Width and Height fields receive right and bottom edges: a sibling at Left 30
            ' with Width 40 stores 70, the value the snap tests compare against.
            LabelPositions(i).Width = ActiveCanvas.ImagePanel.Controls(i).Width + ActiveCanvas.ImagePanel.Controls(i).Left
            LabelPositions(i).Height = ActiveCanvas.ImagePanel.Controls(i).Height + ActiveCanvas.ImagePanel.Controls(i).Top
        Next
    End Sub
    Private Sub ResizablePanel_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' Losing focus deselects a selected box; the DisplayMode setter repaints it without
        ' handles.
        If DisplayMode = 1 Then DisplayMode = 0
    End Sub

    Private Sub ResizablePanel_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Enter
        ' Snap targets are refreshed before selecting, so drags during this selection measure
        ' against the siblings' positions at entry, and BoundsChanged then reports this box's
        ' bounds.
        TakeSnapTargets()
        DisplayMode = 1
        Me.Refresh()
        RaiseEvent BoundsChanged(Me.Left, Me.Top, Me.Left + Me.Width - 1, Me.Top + Me.Height - 1)
    End Sub

End Class
