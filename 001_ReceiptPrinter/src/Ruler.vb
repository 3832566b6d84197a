''' <summary>
''' A millimetre ruler beside the designer's page (Module1.ActiveCanvas). The scale starts where the page
''' starts, moved back by the scroll offset, and is drawn at Scale. Marker is the mouse position
''' and MarkerA to MarkerB the selected control's edges, all in page pixels.
''' </summary>
Public MustInherit Class Ruler
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' This zoom factor multiplies the screen's pixels per millimetre when the scale is drawn.
    ''' </summary>
    Private _pi As Single = 1
    ''' <summary>
    ''' Marker positions in page pixels. Each is drawn at zero plus its value, so the markers move
    ''' with the page and its scroll offset.
    ''' </summary>
    Private _mk, _mka, _mkb As Single

    ''' <summary>
    ''' Double buffering keeps the repaint that every marker or offset change triggers from
    ''' flickering.
    ''' </summary>
    Protected Sub New()
        DoubleBuffered = True
    End Sub

    Public Shadows Property Scale() As Single
        Get
            Return _pi
        End Get
        Set(ByVal value As Single)
            _pi = value
            Invalidate()
        End Set
    End Property

    Public Property Marker() As Single
        Get
            Return _mk
        End Get
        Set(ByVal value As Single)
            _mk = value
            Invalidate()
        End Set
    End Property

    Public Property MarkerA() As Single
        Get
            Return _mka
        End Get
        Set(ByVal value As Single)
            _mka = value
            Invalidate()
        End Set
    End Property

    Public Property MarkerB() As Single
        Get
            Return _mkb
        End Get
        Set(ByVal value As Single)
            _mkb = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Vertical picks the axis each derived ruler measures. Offset is that ruler's scroll offset in
    ''' pixels, which is subtracted from the page's origin.
    ''' </summary>
    Protected MustOverride ReadOnly Property Vertical() As Boolean
    Protected MustOverride ReadOnly Property Offset() As Single

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        ' zero is where the page's left or top edge falls in this ruler's pixels: the canvas
        ' origin mapped through screen coordinates, minus the scroll offset. Without a live
        ' canvas, only the offset counts.
        Dim zero As Single = -Offset
        If ActiveCanvas IsNot Nothing AndAlso Not ActiveCanvas.IsDisposed Then
            Dim p As Point = PointToClient(ActiveCanvas.PointToScreen(Point.Empty))
            zero += If(Vertical, p.Y, p.X)
        End If
        Dim perMm As Single = If(Vertical, PixelsPerMmY, PixelsPerMmX) * _pi
        Dim length As Single = If(Vertical, Height, Width)
        Dim depth As Single = If(Vertical, Width, Height)
        ' The first whole millimetre at or after the ruler's start. Example: zero = -23.5 and
        ' perMm = 3.78 give the ceiling of 6.22, which is 7, drawn at -23.5 + 26.46 = 2.96 pixels.
        Dim mm As Integer = CInt(Math.Ceiling(-zero / perMm))
        Using f As New Font("宋体", 7)
            While zero + mm * perMm < length
                Dim at As Single = zero + mm * perMm
                ' Ticks are half the depth every 10 mm, a third every 5 mm, and a fifth otherwise.
                ' Each 10 mm tick is labelled mm \ 10, a count of centimetres that is negative
                ' before the page's edge.
                Dim tick As Single = If(mm Mod 10 = 0, depth / 2, If(mm Mod 5 = 0, depth / 3, depth / 5))
                Line(g, Pens.Black, at, depth - tick, depth)
                If mm Mod 10 = 0 Then
                    If Vertical Then
                        g.DrawString((mm \ 10).ToString, f, Brushes.Black, 1, at + 1)
                    Else
                        g.DrawString((mm \ 10).ToString, f, Brushes.Black, at + 1, 1)
                    End If
                End If
                mm += 1
            End While
        End Using
        ' Markers are drawn after the scale so they sit on top, and the red mouse marker goes
        ' last, over the blue edges.
        Line(g, Pens.Blue, zero + _mka, 0, depth)
        Line(g, Pens.Blue, zero + _mkb, 0, depth)
        Line(g, Pens.Red, zero + _mk, 0, depth)
    End Sub

    '画一条横跨标尺的线 at:位置 a b:深度范围
    Private Sub Line(ByVal g As Graphics, ByVal p As Pen, ByVal at As Single, ByVal a As Single, ByVal b As Single)
        ' at runs along the ruler and a to b across its depth, so one call draws across the ruler
        ' on either axis.
        If Vertical Then
            g.DrawLine(p, a, at, b, at)
        Else
            g.DrawLine(p, at, a, at, b)
        End If
    End Sub
End Class

Public Class HorizontalRuler
    Inherits Ruler

    Private _x As Single

    ''' <summary>
    ''' Setting the offset repaints the ruler, so the scale follows the page while it scrolls.
    ''' </summary>
    Public Property PixelOffsetX() As Single
        Get
            Return _x
        End Get
        Set(ByVal value As Single)
            _x = value
            Invalidate()
        End Set
    End Property

    Protected Overrides ReadOnly Property Vertical() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Overrides ReadOnly Property Offset() As Single
        Get
            Return _x
        End Get
    End Property
End Class

Public Class VerticalRuler
    Inherits Ruler

    Private _y As Single

    Public Property PixelOffsetY() As Single
        Get
            Return _y
        End Get
        Set(ByVal value As Single)
            _y = value
            Invalidate()
        End Set
    End Property

    Protected Overrides ReadOnly Property Vertical() As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property Offset() As Single
        Get
            Return _y
        End Get
    End Property
End Class
