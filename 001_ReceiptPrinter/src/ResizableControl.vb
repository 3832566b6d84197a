' Draws a value looked up from its link properties as plain text, a rounded number, a formatted or
' cell-split number, a date or a check/cross mark, and lets the user select, move and resize it
' with the mouse. The Mode value drives both painting and input: pointer entry, clicks, left
' presses and focus changes move it between plain, hovered, selected and border-only states, and
' most property setters repaint. A left press in selected mode records the pointer and size. Later
' moves either hit-test the eight handles and the body to choose activeHandle, or pass the pointer
' offset to DragBy. DragBy builds new bounds, snaps them against the other controls' edges
' captured when this control gained focus, and raises BoundsChanged. ScaleFactor rescales font and
' bounds together, relative to the last factor applied.
Imports System.Drawing.Drawing2D
Public Class ResizableControl
    Private minimumSide As Single = 10.0#
    ''' <summary>
    ''' Handle square size in pixels, shared by drawing (DrawHandles) and hit-testing (FindHandle).
    ''' </summary>
    Private handleSize As Single = 5.0#
    Private startScale As Single
    ''' <summary>
    ''' Current handle set by FindHandle: 0 is the body, 1 is top-left, then clockwise to 8 at
    ''' left-middle. It stays -1 until the pointer first hits the control, and DragBy ignores -1.
    ''' </summary>
    Private activeHandle As Short = -1
    ''' <summary>
    ''' Display state read by OnPaint and the mouse handlers: 0 plain, 2 hovered (painted like 0), 1
    ''' selected with handles and dragging, 3 border only. The handlers move it from 0 to 2 on
    ''' pointer entry, from 0 or 2 to 1 on click or left press, to 1 on focus, and from 1 to 0 on
    ''' focus loss; no handler here sets 3.
    ''' </summary>
    Private _mode As Short = 0
    Private _borderWidth As Short = 0
    Private _displayText As String = "控件"
    Private _keyName As String = ""
    Private _columnLink As String
    Private _rowLink As String
    Private _groupHeight As Integer
    ''' <summary>
    ''' Shared layout for whole-field text in DrawValue; ResizableControl_Load centers it and the
    ''' TextFormat property hands out this same instance.
    ''' </summary>
    Private _textFormat As New StringFormat()
    Private _contentKind As Short
    Private _digits As Short
    Private _contentVariant As Short
    ''' <summary>
    ''' _appliedScale is the factor the current font and bounds already reflect, while _scale is the
    ''' requested one; the ScaleFactor setter brings them back into step.
    ''' </summary>
    Private _appliedScale As Single = 1.0
    Private _scale As Single = 1.0

    Public Sub New()
        InitializeComponent()
        ' Field initializers run before this body, so this reads 1.0 unless InitializeComponent
        ' assigned ScaleFactor.
        startScale = ScaleFactor
    End Sub

    Public Property Mode() As Short
        Get
            Return _mode
        End Get
        Set(ByVal value As Short)
            _mode = value
            Me.Refresh()
        End Set
    End Property
    Public Property BorderWidth() As Short
        Get
            Return _borderWidth
        End Get
        Set(ByVal value As Short)
            _borderWidth = value
            Me.Refresh()
        End Set
    End Property
    Public Property DisplayText() As String
        Get
            Return _displayText
        End Get
        Set(ByVal value As String)
            ' No repaint here, unlike the other setters; DrawValue assigns this property itself
            ' while painting when ShowSampleData is true, so a value set from outside is replaced
            ' on the next such paint.
            _displayText = value
        End Set
    End Property
    Public Property KeyName() As String
        Get
            Return _keyName
        End Get
        Set(ByVal value As String)
            _keyName = value
            Me.Refresh()
        End Set
    End Property
    Public Property ColumnLink() As String
        Get
            Return _columnLink
        End Get
        Set(ByVal value As String)
            _columnLink = value
            Me.Refresh()
        End Set
    End Property
    Public Property RowLink() As String
        Get
            Return _rowLink
        End Get
        Set(ByVal value As String)
            _rowLink = value
            Me.Refresh()
        End Set
    End Property
    Public Property GroupHeight() As Integer
        Get
            Return _groupHeight
        End Get
        Set(ByVal value As Integer)
            _groupHeight = value
            Me.Refresh()
        End Set
    End Property
    Public Property TextFormat() As StringFormat
        Get
            Return _textFormat
        End Get
        Set(ByVal value As StringFormat)
            _textFormat = value
            Me.Refresh()
        End Set
    End Property
    Public Property ContentKind() As Short
        Get
            Return _contentKind
        End Get
        Set(ByVal value As Short)
            _contentKind = value
            Me.Refresh()
        End Set
    End Property
    Public Property Digits() As Short
        Get
            Return _digits
        End Get
        Set(ByVal value As Short)
            _digits = value
            Me.Refresh()
        End Set
    End Property
    Public Property ContentVariant() As Short
        Get
            Return _contentVariant
        End Get
        Set(ByVal value As Short)
            _contentVariant = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Rescales font and bounds from the last applied factor (_appliedScale) to the new one, so repeated
    ''' changes do not compound. Example: going from 1.0 to 1.5 turns Left 100 into 150 and a 9 dragging
    ''' font into 13.5 dragging.
    ''' </summary>
    Public Property ScaleFactor() As Single
        Get
            Return _scale
        End Get
        Set(ByVal value As Single)
            _scale = value
            ' Equal factors skip the rescale, so assigning the current value again leaves font and
            ' bounds untouched.
            If _scale <> _appliedScale Then
                Dim rx As New Rectangle()
                rx = Me.Bounds
                Me.Font = New Font(Me.Font.FontFamily, (Me.Font.Size / _appliedScale) * _scale, Me.Font.Style)
                ' Dividing by _appliedScale recovers the unscaled coordinate before the new factor
                ' is applied. Rectangle takes Integer arguments, so each Single result is
                ' converted implicitly and rounded to a whole pixel.
                Me.Bounds = New Rectangle((rx.Left / _appliedScale) * _scale, (rx.Top / _appliedScale) * _scale, (rx.Width / _appliedScale) * _scale, (rx.Height / _appliedScale) * _scale)
                _appliedScale = _scale
            End If
        End Set
    End Property
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        ' Modes 0 and 2 paint alike; a value outside 0 to 3 paints nothing beyond the base
        ' control.
        Select Case Mode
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
        ' One pixel comes off each size because DrawRectangle covers width + 1 pixels, which keeps
        ' the outline inside the control.
        Dim rect As Rectangle = New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        Dim p As Pen
        ' BorderWidth 0 draws only the dotted guide, 1 and 2 fill solid bands of that thickness
        ' through FillBorder, and 3 draws a rule along the last pixel row plus the dotted guide.
        Select Case Me.BorderWidth
            Case 0
                p = New Pen(Color.Black, 1)
                p.DashStyle = Drawing2D.DashStyle.Dot
                g.DrawRectangle(p, rect)
            Case 1
                p = New Pen(Color.Black, 1)
                FillBorder(g, rect)
            Case 2
                p = New Pen(Color.Black, 2)
                FillBorder(g, rect)
            Case 3
                p = New Pen(Color.Black, 1)
                g.DrawLine(p, rect.Left, rect.Height, rect.Width, rect.Height)
                p.DashStyle = Drawing2D.DashStyle.Dot
                g.DrawRectangle(p, rect)
        End Select
    End Sub
    Private Sub FillBorder(ByVal g As Graphics, ByVal rc As Rectangle)
        Dim b As New SolidBrush(Color.Black)
        ' Fills four bands BorderWidth pixels thick along the edges of rc, covering the corners
        ' twice. Example: a 100×50 control gives rc 99×49, so with BorderWidth 2 the bands are
        ' rows 0–1 and 47–48 and columns 0–1 and 97–98.
        Dim rf As New Rectangle(0, 0, rc.Width, Me.BorderWidth)
        g.FillRectangle(b, rf)
        rf = New Rectangle(0, rc.Height - Me.BorderWidth, rc.Width, Me.BorderWidth)
        g.FillRectangle(b, rf)
        rf = New Rectangle(0, 0, Me.BorderWidth, rc.Height)
        g.FillRectangle(b, rf)
        rf = New Rectangle(rc.Width - Me.BorderWidth, 0, Me.BorderWidth, rc.Height)
        g.FillRectangle(b, rf)
    End Sub
    Private Sub DrawContent(ByVal g As Graphics)
        ' Without sample data the control's Name is centered as a placeholder; with it, DrawValue
        ' renders the looked-up value.
        If Not ShowSampleData Then
            Dim rf As New RectangleF(0, 0, Me.Width, Me.Height)
            Dim sf As New StringFormat()
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            g.DrawString(Me.Name, Me.Font, New SolidBrush(Me.ForeColor), rf, sf)
        Else
            DrawValue(g)
        End If
    End Sub
    Private Sub DrawValue(ByVal g As Graphics)
        Dim rf As New RectangleF(0, 0, Me.Width, Me.Height)
        Dim sf As New StringFormat()
        Dim sf1 As New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf1.Alignment = StringAlignment.Near
        sf1.LineAlignment = StringAlignment.Center
        ' DisplayText is looked up again on every paint, with DefaultPageSize passed for both size
        ' arguments, so the drawn value follows ColumnLink, RowLink and KeyName.
        DisplayText = ResolveSummaryText(ColumnLink, RowLink, DefaultPageSize, DefaultPageSize, KeyName)
        ' ContentKind picks the drawing path and ContentVariant the form within kinds 2 to 4. A
        ' kind or variant with no case here draws nothing.
        Select Case ContentKind
            Case 0
                g.DrawString(DisplayText, Me.Font, New SolidBrush(Me.ForeColor), rf, TextFormat)
            Case 1
                ' Val reads the leading number and returns 0 for empty or non-numeric text, so
                ' zero, blank and text values all leave kinds 1 and 2 empty.
                If Val(DisplayText) = 0 Then
                    Return
                End If
                g.DrawString(FormatRoundedDigits(DisplayText, Digits), Me.Font, New SolidBrush(Me.ForeColor), rf, TextFormat)
            Case 2
                If Val(DisplayText) = 0 Then
                    Return
                End If
                Select Case ContentVariant
                    Case 0
                        g.DrawString(FormatAmount(DisplayText), Me.Font, New SolidBrush(Me.ForeColor), rf, TextFormat)
                    Case 1
                        g.DrawString(FormatYenAmount(DisplayText), Me.Font, New SolidBrush(Me.ForeColor), rf, TextFormat)
                    Case 2
                        g.DrawString(ToChineseCapitalAmount(DisplayText), Me.Font, New SolidBrush(Me.ForeColor), rf, TextFormat)
                    Case 3
                        Dim rfm As RectangleF
                        Dim left As Single = 0
                        ' Draws one character per equal cell, with Digits + 6 cells. Width
                        ' 240 with Digits 6 gives twelve 20-pixel cells. Mid returns an
                        ' empty string past the end, so a short string leaves the trailing cells
                        ' blank.
                        Dim wm As Single = rf.Width / (Digits + 6)
                        Dim s1 As String = PadAmountWithYen(DisplayText, Digits)
                        For i1 As Integer = 1 To Digits + 6
                            rfm = New RectangleF(left, rf.Top, wm, rf.Height)
                            g.DrawString(Mid(s1, i1, 1), Me.Font, New SolidBrush(Me.ForeColor), rfm, sf)
                            left += wm
                        Next
                    Case 4
                        Dim rfm As RectangleF
                        Dim left As Single = 0
                        ' Same Digits + 6 cell grid as variant 3, but the string comes from
                        ' ToChineseDigitsPadded and each character is left-aligned in its cell
                        ' through sf1.
                        Dim wm As Single = rf.Width / (Digits + 6)
                        Dim s1 As String = ToChineseDigitsPadded(DisplayText, Digits)
                        For i1 As Integer = 1 To Digits + 6
                            rfm = New RectangleF(left, rf.Top, wm, rf.Height)
                            g.DrawString(Mid(s1, i1, 1), Me.Font, New SolidBrush(Me.ForeColor), rfm, sf1)
                            left += wm
                        Next
                End Select
            Case 3
                If DisplayText = "" Then
                    Return
                End If
                Select Case ContentVariant
                    Case 0
                        g.DrawString(FormatDateChinese(DisplayText), Me.Font, New SolidBrush(Me.ForeColor), rf, TextFormat)
                    Case 1
                        g.DrawString(FormatDateDashed(DisplayText), Me.Font, New SolidBrush(Me.ForeColor), rf, TextFormat)
                    Case 2
                        Dim dv As Date
                        Try
                            ' Full-width dashes in the dashed form are replaced with ASCII ones
                            ' before CDate; text that still cannot be parsed draws nothing.
                            dv = CDate(FormatDateDashed(DisplayText).Replace("－", "-"))
                        Catch ex As Exception
                            Return
                        End Try
                        Dim rfm As RectangleF
                        Dim left As Single = 0
                        ' Eleven equal cells: year in cells 0–3, month in 5–6 and day in 8–9, with
                        ' cells 4, 7 and 10 left blank. Example: width 220 gives 20-pixel cells,
                        ' so the year spans 0–80, the month 100–140 and the day 160–200.
                        Dim wm As Single = rf.Width / 11
                        rfm = New RectangleF(left, rf.Top, wm * 4, rf.Height)
                        g.DrawString(dv.Year.ToString, Me.Font, New SolidBrush(Me.ForeColor), rfm, sf1)
                        left += wm * 5
                        rfm = New RectangleF(left, rf.Top, wm * 2, rf.Height)
                        g.DrawString(dv.Month.ToString, Me.Font, New SolidBrush(Me.ForeColor), rfm, sf1)
                        left += wm * 3
                        rfm = New RectangleF(left, rf.Top, wm * 2, rf.Height)
                        g.DrawString(dv.Day.ToString, Me.Font, New SolidBrush(Me.ForeColor), rfm, sf1)
                    Case 3
                        g.DrawString(ToChineseDate(DisplayText), Me.Font, New SolidBrush(Me.ForeColor), rf, TextFormat)
                    Case 4
                        Dim dateParts As ChineseDate = SplitChineseDate(DisplayText)
                        Dim rfm As RectangleF
                        Dim left As Single = 0
                        ' Twelve equal cells: year in cells 0–3, month in 5–7 and day in 9–11,
                        ' with cells 4 and 8 blank; the three parts come already split from
                        ' SplitChineseDate.
                        Dim wm As Single = rf.Width / 12
                        rfm = New RectangleF(left, rf.Top, wm * 4, rf.Height)
                        g.DrawString(dateParts.Year, Me.Font, New SolidBrush(Me.ForeColor), rfm, sf1)
                        left += wm * 5
                        rfm = New RectangleF(left, rf.Top, wm * 3, rf.Height)
                        g.DrawString(dateParts.Month, Me.Font, New SolidBrush(Me.ForeColor), rfm, sf1)
                        left += wm * 4
                        rfm = New RectangleF(left, rf.Top, wm * 3, rf.Height)
                        g.DrawString(dateParts.Day, Me.Font, New SolidBrush(Me.ForeColor), rfm, sf1)
                    Case 5
                        Dim dv As Date
                        Try
                            dv = CDate(FormatDateDashed(DisplayText).Replace("－", "-"))
                        Catch ex As Exception
                            Return
                        End Try
                        Dim rfm As RectangleF
                        Dim left As Single = 0
                        ' Nine equal cells with each part centered: the year's last two digits in
                        ' cells 0–1, month in 3–4 and day in 6–7, with cells 2, 5 and 8 blank.
                        ' Example: width 180 gives 20-pixel cells, so the parts sit at 0–40,
                        ' 60–100 and 120–160.
                        Dim wm As Single = rf.Width / 9
                        rfm = New RectangleF(left, rf.Top, wm * 2, rf.Height)
                        ' Mid from position 3 takes the last two digits of a four-digit year.
                        g.DrawString(Mid(dv.Year.ToString, 3, 2), Me.Font, New SolidBrush(Me.ForeColor), rfm, sf)
                        left += wm * 3
                        rfm = New RectangleF(left, rf.Top, wm * 2, rf.Height)
                        g.DrawString(dv.Month.ToString, Me.Font, New SolidBrush(Me.ForeColor), rfm, sf)
                        left += wm * 3
                        rfm = New RectangleF(left, rf.Top, wm * 2, rf.Height)
                        g.DrawString(dv.Day.ToString, Me.Font, New SolidBrush(Me.ForeColor), rfm, sf)
                End Select
            Case 4
                Select Case ContentVariant
                    Case 0
                        g.DrawString(ToYesNo(DisplayText), Me.Font, New SolidBrush(Me.ForeColor), rf, TextFormat)
                    Case 1
                        ' Fits the largest square into the control and centers it along the longer
                        ' side. Example: a 60×20 control gives w 20 and offset 20, so the square
                        ' spans x 20–40.
                        Dim offset As Single = (Me.Width - Me.Height) / 2
                        Dim offsety As Single = 0
                        Dim w As Single = Me.Height
                        If Me.Width < Me.Height Then
                            offset = 0
                            w = Me.Width
                            offsety = (Me.Height - Me.Width) / 2
                        End If
                        Dim markPen As New Pen(Me.ForeColor, 2)
                        Dim x1, x2, y1, y2 As Single
                        ' When ToYesNo returns the string compared here, two strokes meeting at a
                        ' low point form a check mark; any other result draws both diagonals as a
                        ' cross. In the 60×20 example the check runs from (22.5, 10) down to
                        ' (27.5, 15), then up to (37.5, 5).
                        If ToYesNo(DisplayText) = "是" Then
                            x1 = offset + w / 8
                            y1 = offsety + w / 2
                            x2 = offset + w / 2 - w / 8
                            y2 = offsety + w - w / 4
                            g.DrawLine(markPen, x1, y1, x2, y2)
                            x1 = offset + w - w / 8
                            y1 = offsety + w / 4
                            g.DrawLine(markPen, x1, y1, x2, y2)
                        Else
                            x1 = offset + w / 8
                            y1 = offsety + w / 8
                            x2 = offset + w - w / 8
                            y2 = offsety + w - w / 8
                            g.DrawLine(markPen, x1, y1, x2, y2)
                            x1 = offset + w / 8
                            y1 = offsety + w - w / 8
                            x2 = offset + w - w / 8
                            y2 = offsety + w / 8
                            g.DrawLine(markPen, x1, y1, x2, y2)
                        End If
                End Select
        End Select
    End Sub
    Private Sub PaintNormal(ByVal g As Graphics)
        ' The border is drawn first and the content after it, so text lies over the border bands.
        DrawBorder(g)
        DrawContent(g)
    End Sub
    Private Sub PaintBorderOnly(ByVal g As Graphics)
        ' Border-only mode draws the solid border without the dotted guide or handles; 3 is the
        ' bottom rule alone.
        If Me.BorderWidth <> 0 Then
            Dim rc As Rectangle = New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
            If Me.BorderWidth = 3 Then g.DrawLine(Pens.Black, rc.Left, rc.Height, rc.Width, rc.Height) Else FillBorder(g, rc)
        End If
        DrawContent(g)
    End Sub
    ''' <summary>
    ''' Content first and the border last, so the outline and handles stay visible over the text.
    ''' </summary>
    Private Sub PaintSelected(ByVal g As Graphics)
        DrawContent(g)
        DrawHandles(g)
        DrawBorder(g)
    End Sub
    ''' <summary>
    ''' Draws eight handles at the corners and edge midpoints, matching the areas tested in FindHandle.
    ''' </summary>
    Private Sub DrawHandles(ByVal g As Graphics)
        ' Using Width − 1 and Height − 1 puts the far handles flush with the outline drawn by
        ' DrawBorder.
        Dim w As Single = Me.Width - 1
        Dim h As Single = Me.Height - 1
        Dim b As New SolidBrush(Color.Black)
        Dim rf As RectangleF
        rf = New RectangleF(0.0, 0.0, handleSize, handleSize)
        g.FillRectangle(b, rf)
        rf = New RectangleF((w - handleSize) / 2, 0.0, handleSize, handleSize)
        g.FillRectangle(b, rf)
        rf = New RectangleF(w - handleSize, 0.0, handleSize, handleSize)
        g.FillRectangle(b, rf)
        rf = New RectangleF(w - handleSize, (h - handleSize) / 2, handleSize, handleSize)
        g.FillRectangle(b, rf)
        rf = New RectangleF(w - handleSize, h - handleSize, handleSize, handleSize)
        g.FillRectangle(b, rf)
        rf = New RectangleF((w - handleSize) / 2, h - handleSize, handleSize, handleSize)
        g.FillRectangle(b, rf)
        rf = New RectangleF(0.0, h - handleSize, handleSize, handleSize)
        g.FillRectangle(b, rf)
        rf = New RectangleF(0.0, (h - handleSize) / 2, handleSize, handleSize)
        g.FillRectangle(b, rf)
    End Sub


    ''' <summary>
    ''' A transparent background lets the canvas show through wherever no border, text or mark is
    ''' painted.
    ''' </summary>
    Private Sub ResizableControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = Color.Transparent
        TextFormat.Alignment = StringAlignment.Center
        TextFormat.LineAlignment = StringAlignment.Center
        TextFormat.FormatFlags = StringFormatFlags.FitBlackBox
        TextFormat.FormatFlags = StringFormatFlags.LineLimit
        TextFormat.FormatFlags = StringFormatFlags.NoWrap
    End Sub

    Private Sub ResizableControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' A click promotes a plain or hovered control to selected; selected and border-only
        ' controls keep their mode.
        If Mode = 0 Or Mode = 2 Then
            Mode = 1
            Me.Refresh()
        End If
    End Sub
    Private Sub ResizableControl_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
    End Sub
    Private Sub ResizableControl_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' Only a plain control becomes hovered; selected and border-only modes are kept.
        If Mode = 0 Then
            Mode = 2
        End If
    End Sub

    Private Sub ResizableControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        ' Ends the drag on left release, so the next move hit-tests the handles again.
        If e.Button = Windows.Forms.MouseButtons.Left And Mode = 1 Then
            dragging = False
        End If
    End Sub
    ''' <summary>
    ''' Pointer position and size captured at the left press. The saved size is the base for the
    ''' handles that grow right or down, and the saved position is the origin of each move's offset.
    ''' </summary>
    Private pressX As Single
    Private pressY As Single
    Private pressWidth As Single
    Private pressHeight As Single
    Private dragging As Boolean = False
    Private Sub ResizableControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' A hovered control is selected by the press itself, and the next check then sees Mode 1
        ' in the same call, so dragging starts without a prior click.
        If e.Button = Windows.Forms.MouseButtons.Left And Mode = 2 Then
            Mode = 1
        End If
        If e.Button = Windows.Forms.MouseButtons.Left And Mode = 1 Then
            dragging = True
            pressWidth = Me.Width
            pressHeight = Me.Height
            pressX = e.X
            pressY = e.Y
        End If
    End Sub
    Private Sub ResizableControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        If Mode = 0 Then
            Return
        End If
        ' Without a drag, the handle under the pointer and the cursor are recomputed on every
        ' move. During a drag activeHandle stays fixed, so the pointer can leave the handle
        ' without changing the resize direction.
        If (Mode = 1 Or Mode = 2) And dragging = False Then
            Dim p As New Point(e.X, e.Y)
            FindHandle(p)
            SetHandleCursor(activeHandle)
        End If
        If Mode = 1 And dragging Then
            ' The offset is measured from the press point in control coordinates; DragBy decides
            ' for each handle how to apply it.
            DragBy(e.X - pressX, e.Y - pressY)
        End If
    End Sub
    Private Sub SetHandleCursor(ByVal s As Short)
        ' Opposite handles share a cursor: 1 and 5 use the falling diagonal, 3 and 7 the rising
        ' one, 2 and 6 vertical and 4 and 8 horizontal. A value of -1 matches no case and leaves
        ' the cursor as it was.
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
    ''' Handles are tested before the body, so a point on a handle never counts as a move. A point
    ''' outside every area leaves activeHandle unchanged.
    ''' </summary>
    Private Sub FindHandle(ByVal p As Point)
        Dim reg As Region
        Dim rf As RectangleF
        ' Uses the same Width − 1 and Height − 1 basis as DrawHandles, so the hit areas line up
        ' with the drawn squares.
        Dim w As Single = Me.Width - 1
        Dim h As Single = Me.Height - 1
        rf = New RectangleF(0.0, 0.0, handleSize, handleSize)
        reg = New Region(rf)
        If reg.IsVisible(p) Then
            activeHandle = 1
            Exit Sub
        End If
        rf = New RectangleF((w - handleSize) / 2, 0.0, handleSize, handleSize)
        reg = New Region(rf)
        If reg.IsVisible(p) Then
            activeHandle = 2
            Exit Sub
        End If
        rf = New RectangleF(w - handleSize, 0.0, handleSize, handleSize)
        reg = New Region(rf)
        If reg.IsVisible(p) Then
            activeHandle = 3
            Exit Sub
        End If
        rf = New RectangleF(w - handleSize, (h - handleSize) / 2, handleSize, handleSize)
        reg = New Region(rf)
        If reg.IsVisible(p) Then
            activeHandle = 4
            Exit Sub
        End If
        rf = New RectangleF(w - handleSize, h - handleSize, handleSize, handleSize)
        reg = New Region(rf)
        If reg.IsVisible(p) Then
            activeHandle = 5
            Exit Sub
        End If
        rf = New RectangleF((w - handleSize) / 2, h - handleSize, handleSize, handleSize)
        reg = New Region(rf)
        If reg.IsVisible(p) Then
            activeHandle = 6
            Exit Sub
        End If
        rf = New RectangleF(0.0, h - handleSize, handleSize, handleSize)
        reg = New Region(rf)
        If reg.IsVisible(p) Then
            activeHandle = 7
            Exit Sub
        End If
        rf = New RectangleF(0.0, (h - handleSize) / 2, handleSize, handleSize)
        reg = New Region(rf)
        If reg.IsVisible(p) Then
            activeHandle = 8
            Exit Sub
        End If
        ' The body area covers the whole control, so any remaining point inside it selects 0 for
        ' moving.
        rf = New RectangleF(0.0, 0.0, w, h)
        reg = New Region(rf)
        If reg.IsVisible(p) Then
            activeHandle = 0
            Exit Sub
        End If
    End Sub
    Private Sub DragBy(ByVal x As Single, ByVal y As Single)
        ' With no movement there is no bounds change, no repaint and no BoundsChanged event.
        If x = 0 And y = 0 Then
            Exit Sub
        End If
        Select Case activeHandle
            ' When the left or top edge moves, the control itself shifts, and because e.X and e.Y
            ' are relative to the control, the pointer ends up back near the press point. The
            ' offset is therefore the step since the last move and is applied to the current Left,
            ' Top and size. Example: pressed at X 30 with the pointer moved to X 34, Left grows by
            ' 4 and the pointer is again at X 30.
            Case 0
                Me.Bounds = SnapMove(New Rectangle(Me.Left + x, Me.Top + y, Me.Width, Me.Height))
            Case 1
                ' The origin moves by the step and the size shrinks by the same amount, keeping
                ' the right and bottom edges in place.
                Me.Bounds = SnapTopLeft(New Rectangle(Me.Left + x, Me.Top + y, Me.Width - x, Me.Height - y))
            Case 5
                ' Right and bottom edges leave the origin in place, so the offset is the total
                ' since the press and is added to the size saved at MouseDown. Example: pressWidth 122,
                ' pressed at X 118, pointer at X 130 gives width 134.
                Me.Bounds = SnapBottomRight(New Rectangle(Me.Left, Me.Top, pressWidth + x, pressHeight + y))
            Case 2
                ' Top-middle works like the top-left handle, but only vertically.
                Me.Bounds = SnapTop(New Rectangle(Me.Left, Me.Top + y, Me.Width, Me.Height - y))
            Case 6
                ' Bottom-middle uses the saved pressHeight, like the bottom-right handle.
                Me.Bounds = SnapBottom(New Rectangle(Me.Left, Me.Top, Me.Width, pressHeight + y))
            Case 3
                ' The top-right handle mixes both rules: the top edge moves incrementally, and the
                ' width comes from the saved pressWidth.
                Me.Bounds = SnapTopRight(New Rectangle(Me.Left, Me.Top + y, pressWidth + x, Me.Height - y))
            Case 7
                ' The bottom-left handle works the same way: the left edge moves incrementally,
                ' and the height comes from the saved pressHeight.
                Me.Bounds = SnapBottomLeft(New Rectangle(Me.Left + x, Me.Top, Me.Width - x, pressHeight + y))
            Case 4
                ' Right-middle uses the saved pressWidth, like the bottom-right handle.
                Me.Bounds = SnapRight(New Rectangle(Me.Left, Me.Top, pressWidth + x, Me.Height))
            Case 8
                ' Left-middle works like the top-left handle, but only horizontally.
                Me.Bounds = SnapLeft(New Rectangle(Me.Left + x, Me.Top, Me.Width - x, Me.Height))
        End Select
        ' This floor is applied after snapping, so a size under 10 pixels is raised to 10 either
        ' way. Left and Top are kept, so shrinking from the left or top past the minimum pushes
        ' the far edge outward.
        If Me.Width < 10 Then Me.Width = 10
        If Me.Height < 10 Then Me.Height = 10
        Me.Refresh()
        ' The corners passed are inclusive: a control at Left 10 with Width 100 reports x2 as 109.
        RaiseEvent BoundsChanged(Me.Left, Me.Top, Me.Left + Me.Width - 1, Me.Top + Me.Height - 1)
    End Sub
    ''' <summary>
    ''' An edge snaps when it is less than 6 pixels from a target edge; both comparisons are strict.
    ''' </summary>
    Private snapDistance As Short = 6
    Private Function SnapTopLeft(ByVal rf As Rectangle) As Rectangle
        ' The corner functions combine two single-edge snaps, and each of these changes only its
        ' own edge and size, so the order of the two calls does not change the result.
        If IsAutoLayout = False Then
            Return rf
        End If
        rf = SnapLeft(rf)
        rf = SnapTop(rf)
        Return rf
    End Function
    Private Function SnapTopRight(ByVal rf As Rectangle) As Rectangle
        If IsAutoLayout = False Then
            Return rf
        End If
        rf = SnapRight(rf)
        rf = SnapTop(rf)
        Return rf
    End Function
    Private Function SnapBottomRight(ByVal rf As Rectangle) As Rectangle
        If IsAutoLayout = False Then
            Return rf
        End If
        rf = SnapRight(rf)
        rf = SnapBottom(rf)
        Return rf
    End Function
    Private Function SnapBottomLeft(ByVal rf As Rectangle) As Rectangle
        If IsAutoLayout = False Then
            Return rf
        End If
        rf = SnapLeft(rf)
        rf = SnapBottom(rf)
        Return rf
    End Function

    ''' <summary>
    ''' Targets hold their left and top edges in X and Y and their right and bottom edge coordinates
    ''' in Width and Height. The first target whose left or right edge lies within the window wins,
    ''' with its left edge tested first, and the width is adjusted so the control's right edge stays
    ''' put.
    ''' </summary>
    Private Function SnapLeft(ByVal rf As Rectangle) As Rectangle
        If IsAutoLayout = False Then
            Return rf
        End If
        Dim snapped As Rectangle = rf
        For Each target As LabelPosition In LabelPositions
            If rf.Left < target.X + snapDistance And rf.Left > target.X - snapDistance Then
                ' Example: a left edge at 103 near target X 100 becomes 100, and the width grows
                ' by 3.
                snapped = New Rectangle(target.X, snapped.Top, snapped.Width - (target.X - rf.Left), snapped.Height)
                Exit For
            ElseIf rf.Left < target.Width + snapDistance And rf.Left > target.Width - snapDistance Then
                ' Against a target's right edge, the left edge is placed 0.1 * PixelsPerMmX *
                ' ScaleFactor pixels inside it. If that product were 1, a left edge at 102 near
                ' right edge 100 would become 99, and the width would grow by 3.
                snapped = New Rectangle(target.Width - 0.1 * PixelsPerMmX * ScaleFactor, snapped.Top, snapped.Width - (target.Width - 0.1 * PixelsPerMmX * ScaleFactor - rf.Left), snapped.Height)
                Exit For
            End If
        Next
        Return snapped
    End Function
    ''' <summary>
    ''' The left edge stays and Left + Width is compared. Near a target's left edge the width stops
    ''' 0.1 * PixelsPerMmX * ScaleFactor short of it; near a target's right edge the two right edges
    ''' line up exactly.
    ''' </summary>
    Private Function SnapRight(ByVal rf As Rectangle) As Rectangle
        If IsAutoLayout = False Then
            Return rf
        End If
        Dim snapped As Rectangle = rf
        For Each target As LabelPosition In LabelPositions
            If rf.Left + rf.Width < target.X + snapDistance And rf.Left + rf.Width > target.X - snapDistance Then
                snapped = New Rectangle(rf.Left, snapped.Top, target.X - rf.Left - 0.1 * PixelsPerMmX * ScaleFactor, snapped.Height)
                Exit For
            ElseIf rf.Left + rf.Width < target.Width + snapDistance And rf.Left + rf.Width > target.Width - snapDistance Then
                snapped = New Rectangle(rf.Left, snapped.Top, target.Width - rf.Left, snapped.Height)
                Exit For
            End If
        Next
        Return snapped
    End Function
    ''' <summary>
    ''' Top-edge counterpart of SnapLeft; the bottom edge stays fixed.
    ''' </summary>
    Private Function SnapTop(ByVal rf As Rectangle) As Rectangle
        If IsAutoLayout = False Then
            Return rf
        End If
        Dim snapped As Rectangle = rf
        For Each target As LabelPosition In LabelPositions
            If rf.Top < target.Y + snapDistance And rf.Top > target.Y - snapDistance Then
                snapped = New Rectangle(snapped.Left, target.Y, snapped.Width, snapped.Height - (target.Y - rf.Top))
                Exit For
            ElseIf rf.Top < target.Height + snapDistance And rf.Top > target.Height - snapDistance Then
                snapped = New Rectangle(snapped.Left, target.Height - 0.1 * PixelsPerMmX * ScaleFactor, snapped.Width, snapped.Height - (target.Height - 0.1 * PixelsPerMmX * ScaleFactor - rf.Top))
                Exit For
            End If
        Next
        Return snapped
    End Function
    ''' <summary>
    ''' Bottom-edge counterpart of SnapRight; the top edge stays fixed.
    ''' </summary>
    Private Function SnapBottom(ByVal rf As Rectangle) As Rectangle
        If IsAutoLayout = False Then
            Return rf
        End If
        Dim snapped As Rectangle = rf
        For Each target As LabelPosition In LabelPositions
            If rf.Top + rf.Height < target.Y + snapDistance And rf.Top + rf.Height > target.Y - snapDistance Then
                snapped = New Rectangle(snapped.Left, snapped.Top, snapped.Width, target.Y - 0.1 * PixelsPerMmX * ScaleFactor - rf.Top)
                Exit For
            ElseIf rf.Top + rf.Height < target.Height + snapDistance And rf.Top + rf.Height > target.Height - snapDistance Then
                snapped = New Rectangle(snapped.Left, snapped.Top, snapped.Width, target.Height - rf.Top)
                Exit For
            End If
        Next
        Return snapped
    End Function
    ''' <summary>
    ''' Moves the control without resizing it. Each of the eight pairings of a control edge with a
    ''' target edge fires at most once over all targets, tracked by its flag. There is no Exit For,
    ''' so different targets can supply the horizontal and vertical snaps. All tests read the
    ''' unsnapped rf, and when two pairings fire on the same axis, the one tested later in the loop
    ''' sets the final coordinate.
    ''' </summary>
    Private Function SnapMove(ByVal rf As Rectangle) As Rectangle
        If IsAutoLayout = False Then
            Return rf
        End If
        Dim snapped As Rectangle = rf
        Dim leftOnLeft, leftOnRight, topOnTop, topOnBottom, rightOnLeft, rightOnRight, bottomOnTop, bottomOnBottom As Boolean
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
                ' A right edge near a target's left edge sets Left so that Left + Width lands 0.1
                ' * PixelsPerMmX * ScaleFactor past target.X.
                snapped = New Rectangle(target.X - snapped.Width + 0.1 * PixelsPerMmX * ScaleFactor, snapped.Top, snapped.Width, snapped.Height)
                rightOnLeft = True
            End If
            If rf.Left + rf.Width < target.Width + snapDistance And rf.Left + rf.Width > target.Width - snapDistance And rightOnRight = False Then
                snapped = New Rectangle(target.Width - snapped.Width, snapped.Top, snapped.Width, rf.Height)
                rightOnRight = True
            End If
            If rf.Top + rf.Height < target.Y + snapDistance And rf.Top + rf.Height > target.Y - snapDistance And bottomOnTop = False Then
                snapped = New Rectangle(snapped.Left, target.Y - snapped.Height + 0.1 * PixelsPerMmX * ScaleFactor, snapped.Width, snapped.Height)
                bottomOnTop = True
            End If
            If rf.Top + rf.Height < target.Height + snapDistance And rf.Top + rf.Height > target.Height - snapDistance And bottomOnBottom = False Then
                snapped = New Rectangle(snapped.Left, target.Height - snapped.Height, snapped.Width, snapped.Height)
                bottomOnBottom = True
            End If
        Next
        Return snapped
    End Function
    Private Sub TakeSnapTargets()
        ' The array is sized to every control on the panel, this one included, so the indices
        ' match Controls. The entry at any index whose control shares this control's Name is
        ' skipped and keeps its default values.
        ReDim LabelPositions(ActiveCanvas.ImagePanel.Controls.Count - 1)
        For i As Short = 0 To ActiveCanvas.ImagePanel.Controls.Count - 1
            If ActiveCanvas.ImagePanel.Controls(i).Name <> Me.Name Then
                LabelPositions(i).name = ActiveCanvas.ImagePanel.Controls(i).Name
                LabelPositions(i).X = ActiveCanvas.ImagePanel.Controls(i).Left
                LabelPositions(i).Y = ActiveCanvas.ImagePanel.Controls(i).Top
                ' Width and Height receive right and bottom edge coordinates, not sizes, and the
                ' snap functions compare against them as edges.
                LabelPositions(i).Width = ActiveCanvas.ImagePanel.Controls(i).Width + ActiveCanvas.ImagePanel.Controls(i).Left
                LabelPositions(i).Height = ActiveCanvas.ImagePanel.Controls(i).Height + ActiveCanvas.ImagePanel.Controls(i).Top
            End If
        Next
    End Sub
    Private Sub ResizableControl_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        ' Losing focus deselects a selected control; hovered and border-only modes stay as they
        ' are.
        If Mode = 1 Then
            Mode = 0
        End If
    End Sub

    Private Sub ResizableControl_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        ' Snap targets are captured here, once per focus, so moves of other controls made
        ' afterward are not seen until this control is entered again. Entering also selects the
        ' control from any mode, border-only included, and reports its current bounds.
        TakeSnapTargets()
        Mode = 1
        Me.Refresh()
        RaiseEvent BoundsChanged(Me.Left, Me.Top, Me.Left + Me.Width - 1, Me.Top + Me.Height - 1)
    End Sub

    ''' <summary>
    ''' Reports the bounds as inclusive left-top and right-bottom corners; it is raised after each
    ''' drag step and when the control gains focus.
    ''' </summary>
    Public Event BoundsChanged(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
End Class
