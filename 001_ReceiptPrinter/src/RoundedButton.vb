''' <summary>
''' Owner-drawn button with rounded corners. Paint clears to the parent's color, fills and outlines
''' the rounded path from GetPath, and centers Caption, or stacks Caption over SubCaption. When the
''' control is disabled it uses gray text on light blue. Press and hover overlays are drawn straight
''' onto the control; MouseUp and MouseLeave call Refresh so Paint redraws from scratch. The
''' hovering flag keeps the blue tint across repaints.
''' </summary>
Public Class RoundedButton

    Private _caption As String = ""
    Private _subCaption As String = ""
    Private hovering As Boolean

    ''' <summary>
    ''' Corner arc diameter in pixels. GetPath fits each arc in a box of cornerSize - 1.
    ''' </summary>
    Private cornerSize As Int16 = 16

    Public Sub New()
        InitializeComponent()

    End Sub

    Public Property Caption() As String
        Get
            Return _caption
        End Get
        Set(ByVal value As String)
            _caption = value
            Me.Refresh()
        End Set
    End Property

    Public Property SubCaption() As String
        Get
            Return _subCaption
        End Get
        Set(ByVal value As String)
            _subCaption = value
            Me.Refresh()
        End Set
    End Property

    Private Sub RoundedButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        ' Drawn outside Paint, so this dark overlay lasts only until the next repaint, which
        ' MouseUp forces.
        Using g As Graphics = Me.CreateGraphics

            Dim sb As New SolidBrush(Color.FromArgb(38, 0, 0, 0))
            g.FillPath(sb, Me.GetPath)
        End Using
    End Sub

    Private Sub RoundedButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        Me.Refresh()
    End Sub

    Private Sub RoundedButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        hovering = True

        Using g As Graphics = Me.CreateGraphics

            ' Same alpha-68 blue as Paint's hover tint, so the look does not change when a repaint
            ' happens.
            Dim sb As New SolidBrush(Color.FromArgb(68, 0, 0, 255))
            g.FillPath(sb, Me.GetPath)
        End Using
    End Sub

    Private Sub RoundedButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        hovering = False
        Me.Refresh()
    End Sub

    Private Sub RoundedButton_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        ' Clearing to the parent's color makes the corners outside the path match the
        ' surroundings, so Paint requires the control to have a Parent.
        g.Clear(Me.Parent.BackColor)
        ' Half of the space left around the caption goes on each side; e.g. Width 100 and a
        ' 40-pixel caption start it at x 30. Both lines are placed using Caption's size.
        Dim freeWidth As Single = Me.Width - g.MeasureString(Caption, Me.Font).Width
        Dim freeHeight As Single = Me.Height - g.MeasureString(Caption, Me.Font).Height
        Dim path As Drawing2D.GraphicsPath = Me.GetPath
        Dim borderPen As New Pen(Color.FromArgb(255, &H72, &H6E, &H62))
        Dim backBrush As New SolidBrush(Me.BackColor)
        Dim foreBrush As New SolidBrush(Me.ForeColor)
        If Not Me.Enabled Then
            foreBrush = New SolidBrush(Color.Gray)
            backBrush = New SolidBrush(Color.FromArgb(255, 203, 226, 255))
        End If
        g.FillPath(backBrush, path)
        g.DrawPath(borderPen, path)
        If SubCaption = "" Then
            g.DrawString(Caption, Me.Font, foreBrush, freeWidth / 2, freeHeight / 2)
        Else
            ' Caption moves up and SubCaption moves down by half a font height plus one pixel from
            ' the centered spot.
            g.DrawString(Caption, Me.Font, foreBrush, freeWidth / 2, freeHeight / 2 - Me.Font.Height / 2 - 1)
            g.DrawString(SubCaption, Me.Font, foreBrush, freeWidth / 2, freeHeight / 2 + Me.Font.Height / 2 + 1)
        End If

        If hovering Then
            Dim sb As New SolidBrush(Color.FromArgb(68, 0, 0, 255))
            g.FillPath(sb, path)
        End If

    End Sub
    Private Function GetPath() As Drawing2D.GraphicsPath
        ' Arcs run from top-left (180) through top-right and bottom-right to bottom-left, and
        ' CloseFigure joins the last arc to the first; e.g. Width 80 gives rc.Right 79, which puts
        ' the right-hand arcs at x 63.
        Dim rc As New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        Dim arcRect As New Rectangle(rc.Location, New Size(cornerSize - 1, cornerSize - 1))
        Dim path As New Drawing2D.GraphicsPath
        arcRect.Y = rc.Top
        arcRect.X = rc.Left
        path.AddArc(arcRect, 180, 90)
        arcRect.X = rc.Right - cornerSize
        path.AddArc(arcRect, 270, 90)
        arcRect.Y = rc.Bottom - cornerSize
        path.AddArc(arcRect, 0, 90)
        arcRect.X = rc.Top
        path.AddArc(arcRect, 90, 90)
        path.CloseFigure()
        Return path
    End Function

    Private Sub RoundedButton_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
