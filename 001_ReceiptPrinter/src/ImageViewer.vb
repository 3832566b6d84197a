''' <summary>
''' The designer's page view. It scrolls; its ImagePanel is the bill page that the designer puts
''' its controls on, sized from PageWidth and PageHeight (cm) at Scale, with Picture painted on it
''' when ShowBitmap is set. The other properties hold the template's page settings.
''' </summary>
Public Class ImageViewer
    Inherits System.Windows.Forms.UserControl

    Private ReadOnly _page As New Panel
    Private _ww As Single = 8
    Private _hh As Single = 8
    Private _pi As Single = 1
    Private _bm As Image
    Private _bmtf As Boolean

    ''' <summary>
    ''' The mouse position over the page, in page pixels.
    ''' </summary>
    Public Event PositionChanged(ByVal x As Single, ByVal y As Single)

    Public Sub New()
        _page.BackColor = Color.White
        _page.Location = New Point(0, 0)
        AddHandler _page.Paint, AddressOf ImagePanel_Paint
        AddHandler _page.MouseMove, AddressOf ImagePanel_MouseMove
        Controls.Add(_page)
        SetPageSize()
    End Sub

    Public ReadOnly Property ImagePanel() As Panel
        Get
            Return _page
        End Get
    End Property

    '票据宽 厘米
    Public Property PageWidth() As Single
        Get
            Return _ww
        End Get
        Set(ByVal value As Single)
            _ww = value
            SetPageSize()
        End Set
    End Property

    '票据高 厘米
    Public Property PageHeight() As Single
        Get
            Return _hh
        End Get
        Set(ByVal value As Single)
            _hh = value
            SetPageSize()
        End Set
    End Property

    '缩放比例
    Public Shadows Property Scale() As Single
        Get
            Return _pi
        End Get
        Set(ByVal value As Single)
            _pi = value
            SetPageSize()
        End Set
    End Property

    '背景图片
    Public Property Picture() As Image
        Get
            Return _bm
        End Get
        Set(ByVal value As Image)
            _bm = value
            _page.Invalidate()
        End Set
    End Property

    '是否显示背景图片
    Public Property ShowBitmap() As Boolean
        Get
            Return _bmtf
        End Get
        Set(ByVal value As Boolean)
            _bmtf = value
            _page.Invalidate()
        End Set
    End Property

    Public Property TemplateName() As String
    Public Property NewTemplateName() As String
    Public Property BitmapChanged() As Boolean
    Public Property PrintHeader() As Boolean
    Public Property DataFileName() As String
    Public Property TextFont() As Font = New Font("宋体", 9)
    Public Property TextColor() As Color = Color.Black
    Public Property TicketsPerSet() As Short
    Public Property HorizontalStack() As Boolean
    Public Property LeftMargin() As Single
    Public Property TopMargin() As Single

    Private Sub SetPageSize()
        _page.Size = New Size(CInt(_ww * 10 * PixelsPerMmX * _pi), CInt(_hh * 10 * PixelsPerMmY * _pi))
    End Sub

    Private Sub ImagePanel_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        If _bmtf AndAlso _bm IsNot Nothing Then
            e.Graphics.DrawImage(_bm, New Rectangle(0, 0, _page.Width, _page.Height))
        End If
    End Sub

    Private Sub ImagePanel_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        RaiseEvent PositionChanged(e.X, e.Y)
    End Sub
End Class
