Imports excel = Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.IO
Public Class TemplateDesignerForm
    Dim lt As New ResizableControl
    Dim adt As String
    Dim bmst As String
    Dim bgk As New GridControl ''表格控件
    Dim Lgk As New ResizablePanel ''LOGO控件
    Dim tms As Short = -1 ''-1标识没有选择控件
    '' 0为普通控件，1只标样表格，2为LOGO控件
    Dim tg As Boolean = False
    Dim mdf As StringFormat
    Dim mfont As Font
    Dim mforecolor As Color

    Public _templateName As String = ""
    Private bjnew As Boolean
    Private Sub adpr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mdf = New StringFormat
        mdf.Alignment = StringAlignment.Center
        mdf.LineAlignment = StringAlignment.Center
        mdf.FormatFlags = StringFormatFlags.LineLimit
        mfont = New Font("宋体", 9)
        mforecolor = Color.Black


        bgk.Visible = False
        bgk.Top = 60
        bgk.Left = 60
        Canvas.ImagePanel.Controls.Add(bgk)
        AddHandler bgk.CellSelected, AddressOf bgreck
        bgk.Visible = True

        Lgk.Visible = False
        Lgk.Top = 20
        Lgk.Left = 20
        Canvas.ImagePanel.Controls.Add(Lgk)
        Lgk.Visible = True

        ScaleY = 1
        If IsAutoLayout = False Then
            ToolStripDropDownButton1.Text = " 禁用智能对齐"
        Else
            ToolStripDropDownButton1.Text = " 启用智能对齐"
        End If


        Dim g As Graphics = CreateGraphics()
        MmPerPixelX = 1.0 / g.DpiX * 25.4#
        MmPerPixelY = 1.0 / g.DpiY * 25.4#
        PixelsPerMmX = g.DpiX / 25.4#
        PixelsPerMmY = g.DpiY / 25.4#
        g.Dispose()

        ShowSampleData = True
        Me.KeyPreview = True

        bmst = ""
        If _templateName = "" Then ''不是修改的时候
            ''插入时才有效 
            Canvas.PageWidth = 18
            Canvas.PageHeight = 8
            bjnew = True
            _templateName = nm()
            Canvas.TemplateName = _templateName
            Canvas.NewTemplateName = _templateName
            adt = "新增票据模板—"
            Me.Text = adt + Canvas.NewTemplateName
        Else

            Canvas.TemplateName = _templateName
            Canvas.NewTemplateName = _templateName
            adt = "修改票据模板—"
            Me.Text = adt + Canvas.NewTemplateName
            LoadTemplateXml(ReceiptData.ReadReceiptData(_templateName)) ''重新恢复票据
            Canvas.Refresh()
        End If

        ActiveCanvas = Canvas
    End Sub
    Private Function nm() As String
        Dim st() As String = ReceiptData.ListReceiptNames()
        If st Is Nothing Then
            Return "票据1"
        Else
            Dim sd As String = "票据"
            Dim kz1 As Short = 0
            Dim sf As Boolean = True
            Dim bt As Boolean

            bt = True
            While sf
                bt = False
                kz1 += 1
                For Each s0 As String In st
                    If s0 = sd + kz1.ToString Then
                        bt = True
                        Exit For
                    End If
                Next
                sf = bt
            End While

            Return sd + kz1.ToString
        End If
    End Function
    '专门控制窗体滚动 后边的线滚动
    Private Sub P1_mv(ByVal x As Single, ByVal y As Single) Handles Canvas.PositionChanged
        HorizontalRuler.Marker = x
        VerticalRuler.Marker = y
    End Sub
    Private Sub p_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Canvas.Scroll

        If e.ScrollOrientation = ScrollOrientation.HorizontalScroll Then
            HorizontalRuler.PixelOffsetX = e.NewValue
        End If
        If e.ScrollOrientation = ScrollOrientation.VerticalScroll Then
            VerticalRuler.PixelOffsetY = e.NewValue

        End If
        Canvas.ImagePanel.Refresh()
    End Sub

    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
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
        Dim ltx1 As New ResizableControl
        ltx1.Name = relnm()
        ltx1.DisplayText = ltx1.Name
        ltx1.Font = Canvas.TextFont
        ltx1.ForeColor = Canvas.TextColor
        ltx1.KeyName = ltx1.Name
        Canvas.ImagePanel.Controls.Add(ltx1)
        ltx1.TextFormat.LineAlignment = StringAlignment.Center
        ltx1.TextFormat.Alignment = StringAlignment.Near
        ltx1.Bounds = New Rectangle(100, 100, 120, 25)
        ltx1.ScaleFactor = ScaleY
        AddHandler ltx1.BoundsChanged, AddressOf Ltx_rebr
        AddHandler ltx1.Click, AddressOf Ltx1_Load
        AddHandler ltx1.Enter, AddressOf Lan1_Enter
        AddHandler ltx1.Leave, AddressOf Lan1_Leave
        ltx1.BringToFront()
        ltx1.Focus()
        lt = ltx1
        setlt()
    End Sub

    Private Sub ToolStripButton8_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        '复制打印
        copylt()
    End Sub
    Private Sub copylt()
        tg = True

        IsModified = True ''设置文档已修改
        Dim ltx1 As New ResizableControl
        ltx1.Name = relnm()
        ltx1.ScaleFactor = ScaleY
        ltx1.BorderWidth = lt.BorderWidth
        ltx1.DisplayText = lt.DisplayText
        ltx1.Mode = lt.Mode
        ltx1.ColumnLink = lt.ColumnLink

        ltx1.KeyName = ltx1.Name
        Dim stf As New StringFormat
        stf.Alignment = lt.TextFormat.Alignment
        stf.LineAlignment = lt.TextFormat.LineAlignment
        stf.FormatFlags = lt.TextFormat.FormatFlags
        ltx1.ContentKind = lt.ContentKind
        ltx1.Digits = lt.Digits
        ltx1.ContentVariant = lt.ContentVariant
        ltx1.RowLink = lt.RowLink
        Try
            ltx1.RowLink = RowLinkBox.Items(RowLinkBox.SelectedIndex + 1)
        Catch ex As Exception

        End Try

        ltx1.Font = lt.Font
        ltx1.ForeColor = lt.ForeColor

        Canvas.ImagePanel.Controls.Add(ltx1)

        ltx1.Top = lt.Top + lt.Height - 0.1 * PixelsPerMmX
        ltx1.Size = lt.Size

        ltx1.Left = lt.Left
        AddHandler ltx1.BoundsChanged, AddressOf Ltx_rebr
        AddHandler ltx1.Click, AddressOf Ltx1_Load
        AddHandler ltx1.Enter, AddressOf Lan1_Enter
        AddHandler ltx1.Leave, AddressOf Lan1_Leave
        ltx1.Focus()
        ltx1.BringToFront()
        lt = ltx1
        lt.TextFormat = stf

        setlt()

        tg = False
    End Sub
    Private Function relnm() As String
        Dim kz As Integer
        For kz = 1 To 50000
            If tln(Canvas, kz) Then
                Exit For
            End If
        Next
        Return "打印" + kz.ToString
    End Function

    Private Function tln(ByVal pp As ImageViewer, ByVal kz As Integer) As Boolean
        For kz1 As Integer = 0 To pp.ImagePanel.Controls.Count - 1
            If pp.ImagePanel.Controls(kz1).Name = "打印" + kz.ToString Then
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub Ltx_rebr(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        HorizontalRuler.MarkerA = x1
        HorizontalRuler.MarkerB = x2
        VerticalRuler.MarkerA = y1
        VerticalRuler.MarkerB = y2
    End Sub
    Private Sub Lan1_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Lan1_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Ltx1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) ''装载文本
        tg = True
        lt = sender
        lt.BringToFront()
        setkj()
        setlt()

        tg = False
    End Sub
    '设置文本控件的数据
    Private Sub setlt()
        tms = 0
        setgnm()
        NameBox.Text = lt.KeyName
        ColumnLinkBox.SelectedIndex = rgnmi(lt.ColumnLink)
        Dim n As Single = PixelsPerMmX * 10
        LeftBox.Text = lt.Left * MmPerPixelX / 10 / ScaleY
        TopBox.Text = lt.Top * MmPerPixelY / 10 / ScaleY
        WidthBox.Text = lt.Width * MmPerPixelX / 10 / ScaleY
        HeightBox.Text = lt.Height * MmPerPixelY / 10 / ScaleY

        BorderTypeBox.SelectedIndex = lt.BorderWidth
        RowLinkBox.SelectedIndex = rghsi(lt.RowLink)
    End Sub

    Private Function rghsi(ByVal st As String) As Short

        For kz As Short = 0 To RowLinkBox.Items.Count - 1
            If RowLinkBox.Items(kz) = st Then
                Return kz
            End If
        Next
        Return 0
    End Function

    Private Function rgnmi(ByVal st As String) As Short
        For kz As Short = 0 To ColumnLinkBox.Items.Count - 1
            If ColumnLinkBox.Items(kz) = st Then
                Return kz
            End If
        Next
        Return 0 ''找不到相应的关联目录
    End Function

    ''确定能操作的单元
    Private Sub setkj()
        Select Case tms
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
                setgnm()
                Select Case bgk.SelectedGroup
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
    Private Sub bgreck(ByVal dz As GridControl.GridCell)
        tms = 1
        tg = True
        setkj()
        setgnm()
        Select Case bgk.SelectedGroup
            Case 0 ''不管
                NameBox.Text = dz.name
            Case 1
                NameBox.Text = ""
                ColumnLinkBox.SelectedIndex = rgnmi(dz.ColumnLink)
                RowLinkBox.SelectedIndex = rghsi(dz.RowLink)
            Case 2
                NameBox.Text = dz.name
                ColumnLinkBox.SelectedIndex = rgnmi(dz.ColumnLink)
                RowLinkBox.SelectedIndex = rghsi(dz.RowLink)
            Case 3
                NameBox.Text = dz.name
                ColumnLinkBox.SelectedIndex = rgnmi(dz.ColumnLink)
                RowLinkBox.SelectedIndex = rghsi(dz.RowLink)
        End Select
        tg = False

    End Sub

    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If TypeOf Me.ActiveControl Is TextBoxBase Then Exit Sub ''keys typed in a text box edit its text
        If e.KeyValue = 46 Then ''delete
            IsModified = True
            Canvas.ImagePanel.Controls.Remove(Me.lt)
            Me.lt.Dispose()
        End If
        If e.KeyValue = 45 Then ''insert
            copylt()
        End If
    End Sub
    Private Sub Lan5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        ''删除此控件
        IsModified = True
        Canvas.ImagePanel.Controls.Remove(Me.lt)
    End Sub
    Private Sub bg_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorderTypeBox.SelectedIndexChanged

        If tg Then
            Exit Sub
        End If
        IsModified = True ''设置文档已修改
        If lt.BorderWidth = BorderTypeBox.SelectedIndex Then
            Exit Sub
        End If
        Me.lt.BorderWidth = BorderTypeBox.SelectedIndex
        Me.lt.Refresh()

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameBox.Leave
        If tg Then
            Exit Sub
        End If
        IsModified = True ''设置文档已修改
        Select Case tms
            Case 0
                Try
                    lt.KeyName = NameBox.Text
                Catch ex As Exception
                    MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "错误")
                End Try
            Case 1 ''表格
                Try
                    Dim a As GridControl.GridCell = bgk.SelectedCell
                    a.name = NameBox.Text
                    bgk.SelectedCell = a
                Catch ex As Exception
                End Try
        End Select
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColumnLinkBox.SelectedIndexChanged
        If tg Then
            Exit Sub
        End If
        IsModified = True ''设置文档已修改
        Select Case tms
            Case 0
                Try
                    If ColumnLinkBox.SelectedIndex > -1 Then
                        lt.ColumnLink = ColumnLinkBox.Items(ColumnLinkBox.SelectedIndex)
                        lt.Refresh()
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "错误")
                End Try
            Case 1 ''表格
                Try
                    Dim a As GridControl.GridCell = bgk.SelectedCell
                    a.ColumnLink = ColumnLinkBox.Items(ColumnLinkBox.SelectedIndex)
                    If bgk.SelectedGroup = 1 Then
                        a.RowLink = "表格行填充 在表格内容中行数递增填充"
                    End If
                    bgk.SelectedCell = a
                Catch ex As Exception
                End Try
        End Select
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowLinkBox.SelectedIndexChanged
        If tg Then Exit Sub
        Select Case tms
            Case 0
                If RowLinkBox.Enabled Then
                    lt.RowLink = RowLinkBox.Items(RowLinkBox.SelectedIndex)
                Else
                    lt.RowLink = ""
                End If
            Case 1
                If RowLinkBox.Enabled Then
                    Dim a As GridControl.GridCell = bgk.SelectedCell
                    a.RowLink = RowLinkBox.Items(RowLinkBox.SelectedIndex)
                    bgk.SelectedCell = a
                Else
                    Dim a As GridControl.GridCell = bgk.SelectedCell
                    a.RowLink = ""
                    bgk.SelectedCell = a
                End If
        End Select
    End Sub

    ''修改左边界
    Private Sub Lt2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftBox.TextChanged
        IsModified = True ''设置文档已修改

        Try

            lt.Left = Val(LeftBox.Text) * PixelsPerMmX * 10 * ScaleY
            lt.Refresh()

        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "错误")
        End Try
    End Sub

    ''修改上边界
    Private Sub Lt5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopBox.TextChanged
        IsModified = True ''设置文档已修改

        Try

            lt.Top = Val(TopBox.Text) * PixelsPerMmY * 10 * ScaleY
            lt.Refresh()

        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "错误")
        End Try
    End Sub
    ''修改宽度
    Private Sub Lt3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WidthBox.TextChanged
        IsModified = True ''设置文档已修改

        Try

            lt.Width = Val(WidthBox.Text) * PixelsPerMmX * 10 * ScaleY
            lt.Refresh()

        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "错误")
        End Try
    End Sub
    ''修改高度
    Private Sub Lt4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeightBox.TextChanged
        IsModified = True ''设置文档已修改

        Try

            lt.Height = Val(HeightBox.Text) * PixelsPerMmY * 10 * ScaleY
            lt.Refresh()

        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "错误")
        End Try
    End Sub

    Private Sub Lan1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlignButton.Click
        Select Case tms
            Case 0
                Dim nf As New AlignmentForm
                Dim d1 As StringFormat = lt.TextFormat
                nf.TextFormat = d1
                nf.ShowDialog()
                If nf.Text = "ok" Then
                    IsModified = True ''设置文档已修改
                    d1 = nf.TextFormat
                    lt.TextFormat = d1
                End If
            Case 1
                Dim nf As New AlignmentForm
                Dim d1 As StringFormat = bgk.SelectedCell.TextFormat
                nf.TextFormat = d1
                nf.ShowDialog()
                If nf.Text = "ok" Then
                    d1 = nf.TextFormat
                    Dim a As GridControl.GridCell = bgk.SelectedCell
                    a.TextFormat = d1
                    bgk.SelectedCell = a
                End If
        End Select

    End Sub

    Private Sub Lan4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontColorButton.Click
        Select Case tms
            Case 0
                Dim nf As New FontDialog
                nf.ShowColor = True
                Dim r1 As Rectangle = lt.Bounds

                nf.Font = New Font(lt.Font.FontFamily, lt.Font.Size / ScaleY, lt.Font.Style)
                nf.Color = lt.ForeColor
                Dim p1 As Point = lt.Location
                Dim s1 As Size = lt.Size
                If nf.ShowDialog() = DialogResult.OK Then
                    IsModified = True ''设置文档已修改

                    lt.Font = New Font(nf.Font.FontFamily, nf.Font.Size * ScaleY, nf.Font.Style)
                    lt.ForeColor = nf.Color
                    lt.Location = p1
                    lt.Size = s1
                    lt.Bounds = r1

                End If
            Case 1
                Dim nf As New FontDialog
                nf.ShowColor = True
                nf.Font = New Font(bgk.SelectedCell.font.FontFamily, bgk.SelectedCell.font.Size / ScaleY, bgk.SelectedCell.font.Style)
                nf.Color = bgk.SelectedCell.forecolor
                Dim p1 As Point = lt.Location
                Dim s1 As Size = lt.Size
                If nf.ShowDialog() = DialogResult.OK Then
                    Dim a As GridControl.GridCell = bgk.SelectedCell
                    a.font = New Font(nf.Font.FontFamily, nf.Font.Size * ScaleY, nf.Font.Style)
                    a.forecolor = nf.Color
                    bgk.SelectedCell = a

                End If
        End Select

    End Sub

    Private Sub Lan2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormatButton.Click
        Select Case tms
            Case 0

                Dim nf As New Form9
                nf.ContentKind = lt.ContentKind
                nf.ContentVariant = lt.ContentVariant
                nf.Digits = lt.Digits
                nf.ShowDialog()
                If nf.Text = "ok" Then
                    IsModified = True ''设置文档已修改

                    lt.ContentKind = nf.ContentKind
                    lt.ContentVariant = nf.ContentVariant
                    lt.Digits = nf.Digits
                End If
            Case 1
                Dim nf As New Form9
                nf.ContentKind = bgk.SelectedCell.ContentKind
                nf.ContentVariant = bgk.SelectedCell.ContentVariant
                nf.Digits = bgk.SelectedCell.Digits
                nf.ShowDialog()
                If nf.Text = "ok" Then
                    Dim a As GridControl.GridCell = bgk.SelectedCell
                    a.ContentKind = nf.ContentKind
                    a.ContentVariant = nf.ContentVariant
                    a.Digits = nf.Digits
                    bgk.SelectedCell = a
                End If
        End Select

    End Sub

    ''票据设置
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Dim nf As New Form1

        nf.SavedWidth = Canvas.PageWidth
        nf.SavedHeight = Canvas.PageHeight
        nf.SavedTicketsPerSet = Canvas.TicketsPerSet
        nf.SavedPrintHeader = Canvas.PrintHeader
        nf.SavedHorizontalStack = Canvas.HorizontalStack
        nf.BackgroundFileName = Canvas.DataFileName
        nf.DefaultFontLabel.Font = Canvas.TextFont
        nf.DefaultFontLabel.ForeColor = Canvas.TextColor
        nf.SavedTemplateName = Canvas.NewTemplateName
        nf.ShowDialog()
        If nf.Text = "ok" Then


            If nf.HasBackgroundFile Then
                Canvas.ShowBitmap = nf.HasBackgroundFile
                Canvas.Picture = nf.BackgroundImage

            End If
            Canvas.PageWidth = nf.SavedWidth
            Canvas.PageHeight = nf.SavedHeight
            Canvas.TicketsPerSet = nf.SavedTicketsPerSet
            Canvas.PrintHeader = nf.SavedPrintHeader
            Canvas.HorizontalStack = nf.SavedHorizontalStack
            If nf.BackgroundFileName <> "" Then
                Canvas.BitmapChanged = True
            End If
            Canvas.TextFont = nf.DefaultFontLabel.Font
            Canvas.TextColor = nf.DefaultFontLabel.ForeColor
            Canvas.NewTemplateName = nf.SavedTemplateName
            Canvas.Refresh()
            Canvas.ImagePanel.Refresh()
            Me.Text = adt + Canvas.NewTemplateName
        End If

    End Sub
    ''保存
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        sa()
    End Sub
    Private Sub sa()
        Try
            ReceiptData.CreateDataSheetIfMissing() ''如果文档不存在创建文档
            setbmsa()
            setbmsb()
            If bjnew Then ''不是修改
                ReceiptData.SaveNewReceiptData(Canvas.NewTemplateName, saxml())
                bjnew = False
            Else
                ReceiptData.SaveReceiptData(Canvas.NewTemplateName, Canvas.TemplateName, saxml())
            End If
            Canvas.TemplateName = Canvas.NewTemplateName ''以前时的名称
        Catch ex As Exception
            MsgBox("错误：保存票据模板时出现错误。" + vbCrLf + "详情：" + ex.ToString + vbCrLf + "错误号：0X80001", MsgBoxStyle.Critical, "小菜鸟票据软件")
            Exit Sub
        End Try

        prmenu.BuildTemplateMenu()
    End Sub
    Private Sub setbmsa()
        Try
            If Canvas.BitmapChanged Then
                ''保存图片 保存到指定的单元中
                Dim sht1 As excel.Worksheet = ReceiptData.app.Worksheets("#$小菜鸟票据打印数据<请不要修改和删除它>#$")
                sht1.Unprotect("SHEET_PASSWORD_PLACEHOLDER")
                If Canvas.DataFileName <> "" Then ''存在原图片
                    For Each s As excel.Shape In sht1.Shapes
                        If s.Name = Canvas.DataFileName Then
                            s.Delete()
                            Exit For
                        End If
                    Next
                End If

                Dim bj As String = rfn()
                Canvas.DataFileName = bj
                Canvas.Picture.Save(bj)
                Dim wi As Single = Canvas.Picture.Width
                Dim hi As Single = Canvas.Picture.Height
                Dim shp1 As excel.Shape = sht1.Shapes.AddPicture(bj, Microsoft.Office.Core.MsoTriState.msoTrue, Microsoft.Office.Core.MsoTriState.msoTrue, 100, 5800, wi, hi)
                shp1.Name = bj
                sht1.Protect("SHEET_PASSWORD_PLACEHOLDER")
                IO.File.Delete(bj)
                Canvas.BitmapChanged = False ''是新图片
            End If
        Catch ex As Exception
            MsgBox("错误：保存票据底图时出现错误。" + vbCrLf + "详情：" + ex.ToString + vbCrLf + "错误号：0X80002", MsgBoxStyle.Critical, "小菜鸟票据软件")
        End Try
    End Sub
    Private Sub setbmsb()
        Try
            Dim sht1 As excel.Worksheet = ReceiptData.app.Worksheets("#$小菜鸟票据打印数据<请不要修改和删除它>#$")
            sht1.Unprotect("SHEET_PASSWORD_PLACEHOLDER")
            If Lgk.DataFileName <> "" Then ''存在原图片
                For Each s As excel.Shape In sht1.Shapes
                    If s.Name = Lgk.DataFileName Then
                        s.Delete()
                        Exit For
                    End If
                Next
            End If
            If Not Lgk.BackgroundImage Is Nothing Then
                Dim bj As String = rfn()
                Lgk.DataFileName = bj
                Lgk.BackgroundImage.Save(bj)
                Dim wi As Single = Lgk.Width
                Dim hi As Single = Lgk.Height
                Dim shp1 As excel.Shape = sht1.Shapes.AddPicture(bj, Microsoft.Office.Core.MsoTriState.msoTrue, Microsoft.Office.Core.MsoTriState.msoTrue, 100, 6800, wi, hi)
                shp1.Name = bj
                IO.File.Delete(bj)
            End If
            sht1.Protect("SHEET_PASSWORD_PLACEHOLDER")

        Catch ex As Exception
            MsgBox("错误：保存票据LOGO时出现错误。" + vbCrLf + "详情：" + ex.ToString + vbCrLf + "错误号：0X80003", MsgBoxStyle.Critical, "小菜鸟票据软件")
        End Try
    End Sub
    Private Function rfn() As String
        Dim bj As String = IO.Path.GetTempFileName()
        IO.File.Delete(bj)

        bj = Mid(bj, 1, bj.Length - 4)
        bj = bj + DateTime.Now.ToBinary.ToString + Rnd(1000).ToString + ".jpg"
        Return bj
    End Function
    ''保存模板的XML格式
    Private Function saxml() As String
        Dim sh As String
        Try
            sh = "<pbzpr></pbzpr>"
            Dim xmlDoc As New XmlDocument
            Dim xmlnode As XmlNode
            Dim elem As XmlElement
            xmlDoc.Load(New StringReader(sh))
            xmlnode = xmlDoc.SelectSingleNode("pbzpr") ' 定位票据根目录 pbzpr

            elem = xmlDoc.CreateElement("bh") ''保存版本号等
            elem.SetAttribute("var", "2.0版") ''版本
            elem.SetAttribute("dh", "http://www.template-site.example") ''网址
            xmlnode.AppendChild(elem)

            elem = xmlDoc.CreateElement("bj") ''保存背景信息
            elem.SetAttribute("bnm", Canvas.NewTemplateName) '背景名 
            elem.SetAttribute("ww", Canvas.PageWidth.ToString) '背景宽
            elem.SetAttribute("hh", Canvas.PageHeight.ToString) '背景高
            elem.SetAttribute("fs", BoolToFlag(Canvas.TicketsPerSet)) '是否分栏
            Dim node0 As XmlElement
            Dim ncvt As New FontConverter
            Dim snctr As String = ncvt.ConvertToString(Canvas.TextFont) '字体
            elem.SetAttribute("fnt", snctr)


            elem.SetAttribute("fntc", Canvas.TextColor.ToArgb.ToString)
            elem.SetAttribute("ft", BoolToFlag(Canvas.HorizontalStack)) ''是否在打印前显示打印属性
            elem.SetAttribute("bmtf", BoolToFlag(Canvas.ShowBitmap)) ''是否有背景图片
            elem.SetAttribute("zbj", Canvas.LeftMargin.ToString) ''整体左边界
            elem.SetAttribute("sbj", Canvas.TopMargin.ToString) ''整体上边界

            If Canvas.ShowBitmap Then
                elem.SetAttribute("bm", Canvas.DataFileName) ''背景工作表中的图片名称
                elem.SetAttribute("dt", BoolToFlag(Canvas.PrintHeader)) '是否打印背景图片
            Else
                elem.SetAttribute("bm", "") ''背景工作表中的图片名称
            End If
            'Lgk 保存LOGO信息
            elem.SetAttribute("lodt", BoolToFlag(Lgk.Visible)) '是否显示LOGO
            elem.SetAttribute("lotop", Lgk.Top * MmPerPixelX / Module1.ScaleY.ToString) ''logo的顶部
            elem.SetAttribute("loleft", Lgk.Left * MmPerPixelX / Module1.ScaleY.ToString)
            elem.SetAttribute("lowidth", Lgk.Width * MmPerPixelX / Module1.ScaleY.ToString)
            elem.SetAttribute("loheight", Lgk.Height * MmPerPixelX / Module1.ScaleY.ToString)
            elem.SetAttribute("lobm", Lgk.DataFileName) ''logo在工作表中的图片名称
            xmlnode.AppendChild(elem)


            elem = xmlDoc.CreateElement("kjs") ''保存所有控件信息

            For kz As Short = 0 To Canvas.ImagePanel.Controls.Count - 1
                Try
                    Dim lt0 As ResizableControl = Canvas.ImagePanel.Controls(kz)
                    If lt0.Name <> "" Then
                        node0 = xmlDoc.CreateElement("kj")
                        node0.SetAttribute("name", lt0.Name)
                        node0.SetAttribute("bg", lt0.BorderWidth.ToString)
                        node0.SetAttribute("txt", lt0.DisplayText)
                        node0.SetAttribute("ms", lt0.Mode.ToString)
                        node0.SetAttribute("nm", lt0.KeyName)
                        node0.SetAttribute("gnm", lt0.ColumnLink)
                        node0.SetAttribute("ghs", lt0.RowLink.ToString)
                        node0.SetAttribute("df", StringFormatToCode(lt0.TextFormat))
                        node0.SetAttribute("ls", lt0.ContentKind.ToString)
                        node0.SetAttribute("xs", lt0.Digits.ToString)
                        node0.SetAttribute("lsa", lt0.ContentVariant.ToString)
                        node0.SetAttribute("top", lt0.Top * MmPerPixelX / Module1.ScaleY.ToString) ''顶部
                        node0.SetAttribute("left", lt0.Left * MmPerPixelX / Module1.ScaleY.ToString) ''左部
                        node0.SetAttribute("width", lt0.Width * MmPerPixelX / Module1.ScaleY.ToString) ''宽度
                        node0.SetAttribute("height", lt0.Height * MmPerPixelX / Module1.ScaleY.ToString) '高度
                        ncvt = New FontConverter
                        Dim nf As New Font(lt0.Font.FontFamily, lt0.Font.Size / Module1.ScaleY, lt0.Font.Style)
                        snctr = ncvt.ConvertToString(nf) '字体

                        node0.SetAttribute("font", snctr)
                        node0.SetAttribute("color", lt0.ForeColor.ToArgb.ToString)
                        elem.AppendChild(node0)

                    End If
                Catch ex As Exception

                End Try

            Next

            xmlnode.AppendChild(elem) ''将子部分与实体合到一块
            elem = xmlDoc.CreateElement("tab") '保存表格信息
            elem.SetAttribute("tf", BoolToFlag(bgk.Visible))
            elem.SetAttribute("bg", bgk.BorderKind.ToString)
            elem.SetAttribute("bgi", bgk.LineStyle.ToString)
            elem.SetAttribute("zl", bgk.ColumnCount.ToString) ''总列数
            elem.SetAttribute("zh", bgk.RowCount.ToString) ''总行数
            elem.SetAttribute("tsl", BoolToFlag(bgk.HasTitleRow)) '选择列
            elem.SetAttribute("slh", bgk.TitleRowHeight * MmPerPixelX / Module1.ScaleY.ToString) ''选择列的宽 
            elem.SetAttribute("tsj1", BoolToFlag(bgk.HasSubRow1)) '是否分页拆分

            elem.SetAttribute("sth1", bgk.SubRow1Height * MmPerPixelX / Module1.ScaleY.ToString) ''单页的顶部高度
            elem.SetAttribute("sths1", bgk.SubRow1Columns.ToString) ''单页的顶部行数
            elem.SetAttribute("tsj2", BoolToFlag(bgk.HasSubRow2)) ''是否第二页继续
            elem.SetAttribute("sth2", bgk.SubRow2Height * MmPerPixelX / Module1.ScaleY.ToString) ''单页的顶部高度
            elem.SetAttribute("sths2", bgk.SubRow2Columns.ToString) ''单页的顶部行数
            '保存表格的位置等信息
            elem.SetAttribute("top", bgk.Top * MmPerPixelX / Module1.ScaleY.ToString) ''顶部
            elem.SetAttribute("left", bgk.Left * MmPerPixelX / Module1.ScaleY.ToString) ''左部
            elem.SetAttribute("width", bgk.Width * MmPerPixelX / Module1.ScaleY.ToString) ''宽度
            elem.SetAttribute("height", bgk.Height * MmPerPixelX / Module1.ScaleY.ToString) '高度


            xmlnode.AppendChild(elem)

            elem = xmlDoc.CreateElement("bq") ''标签部分
            For Each dz1 As GridControl.GridCell In bgk.TitleCells
                node0 = xmlDoc.CreateElement("dz")
                node0.SetAttribute("name", rst(dz1.name))
                node0.SetAttribute("txt", rst(dz1.txt))
                node0.SetAttribute("nm", rst(dz1.KeyName))
                node0.SetAttribute("gnm", rst(dz1.ColumnLink))
                node0.SetAttribute("gh", rst(dz1.BoundIndex))
                node0.SetAttribute("ghs", rst(dz1.RowLink))
                If dz1.TextFormat Is Nothing Then
                    dz1.TextFormat = mdf
                End If
                node0.SetAttribute("df", StringFormatToCode(dz1.TextFormat))
                node0.SetAttribute("ls", dz1.ContentKind.ToString)
                node0.SetAttribute("xs", dz1.Digits.ToString)
                node0.SetAttribute("lsa", dz1.ContentVariant.ToString)
                node0.SetAttribute("ww", dz1.Width * MmPerPixelX / Module1.ScaleY.ToString)
                If Not dz1.font Is Nothing Then
                    ncvt = New FontConverter
                    Dim nf As New Font(dz1.font.FontFamily, dz1.font.Size / Module1.ScaleY, dz1.font.Style)
                    snctr = ncvt.ConvertToString(nf) '字体
                    node0.SetAttribute("font", snctr)
                End If

                node0.SetAttribute("color", dz1.forecolor.ToArgb.ToString)
                elem.AppendChild(node0)
            Next
            xmlnode.AppendChild(elem)
            elem = xmlDoc.CreateElement("cl") ''表头部分
            For Each dz1 As GridControl.GridCell In bgk.ContentCells
                node0 = xmlDoc.CreateElement("dz")
                node0.SetAttribute("name", rst(dz1.name))
                node0.SetAttribute("txt", rst(dz1.txt))
                node0.SetAttribute("nm", rst(dz1.KeyName))
                node0.SetAttribute("gnm", rst(dz1.ColumnLink))
                node0.SetAttribute("gh", rst(dz1.BoundIndex))
                node0.SetAttribute("ghs", rst(dz1.RowLink))
                If dz1.TextFormat Is Nothing Then
                    dz1.TextFormat = mdf
                End If
                node0.SetAttribute("df", StringFormatToCode(dz1.TextFormat))
                node0.SetAttribute("ls", dz1.ContentKind.ToString)
                node0.SetAttribute("xs", dz1.Digits.ToString)
                node0.SetAttribute("lsa", dz1.ContentVariant.ToString)
                node0.SetAttribute("ww", dz1.Width * MmPerPixelX / Module1.ScaleY.ToString)
                If dz1.font Is Nothing Then
                    dz1.font = mfont
                End If
                ncvt = New FontConverter
                Dim nf As New Font(dz1.font.FontFamily, dz1.font.Size / Module1.ScaleY, dz1.font.Style)
                snctr = ncvt.ConvertToString(nf) '字体
                node0.SetAttribute("font", snctr)
                node0.SetAttribute("color", dz1.forecolor.ToArgb.ToString)
                elem.AppendChild(node0)
            Next
            xmlnode.AppendChild(elem)

            elem = xmlDoc.CreateElement("sj1") ''数据部分
            For Each dz1 As GridControl.GridCell In bgk.SubRow1Cells
                node0 = xmlDoc.CreateElement("dz")
                node0.SetAttribute("name", rst(dz1.name))
                node0.SetAttribute("txt", rst(dz1.txt))
                node0.SetAttribute("nm", rst(dz1.KeyName))
                node0.SetAttribute("gnm", rst(dz1.ColumnLink))
                node0.SetAttribute("gh", rst(dz1.BoundIndex))
                node0.SetAttribute("ghs", rst(dz1.RowLink))
                If dz1.TextFormat Is Nothing Then
                    dz1.TextFormat = mdf
                End If
                node0.SetAttribute("df", StringFormatToCode(dz1.TextFormat))
                node0.SetAttribute("ls", dz1.ContentKind.ToString)
                node0.SetAttribute("xs", dz1.Digits.ToString)
                node0.SetAttribute("lsa", dz1.ContentVariant.ToString)
                node0.SetAttribute("ww", dz1.Width * MmPerPixelX / Module1.ScaleY.ToString)
                If dz1.font Is Nothing Then
                    dz1.font = mfont
                End If
                ncvt = New FontConverter
                Dim nf As New Font(dz1.font.FontFamily, dz1.font.Size / Module1.ScaleY, dz1.font.Style)
                snctr = ncvt.ConvertToString(nf) '字体
                node0.SetAttribute("font", snctr)
                node0.SetAttribute("color", dz1.forecolor.ToArgb.ToString)
                elem.AppendChild(node0)
            Next
            xmlnode.AppendChild(elem)

            elem = xmlDoc.CreateElement("sj2") ''数据部分
            For Each dz1 As GridControl.GridCell In bgk.SubRow2Cells
                node0 = xmlDoc.CreateElement("dz")
                node0.SetAttribute("name", rst(dz1.name))
                node0.SetAttribute("txt", rst(dz1.txt))
                node0.SetAttribute("nm", rst(dz1.KeyName))
                node0.SetAttribute("gnm", rst(dz1.ColumnLink))
                node0.SetAttribute("gh", rst(dz1.BoundIndex))
                node0.SetAttribute("ghs", rst(dz1.RowLink))
                If dz1.TextFormat Is Nothing Then
                    dz1.TextFormat = mdf
                End If
                node0.SetAttribute("df", StringFormatToCode(dz1.TextFormat))
                node0.SetAttribute("ls", dz1.ContentKind.ToString)
                node0.SetAttribute("xs", dz1.Digits.ToString)
                node0.SetAttribute("lsa", dz1.ContentVariant.ToString)
                node0.SetAttribute("ww", dz1.Width * MmPerPixelX / Module1.ScaleY.ToString)
                If dz1.font Is Nothing Then
                    dz1.font = mfont
                End If
                ncvt = New FontConverter
                Dim nf As New Font(dz1.font.FontFamily, dz1.font.Size / Module1.ScaleY, dz1.font.Style)
                snctr = ncvt.ConvertToString(nf) '字体
                node0.SetAttribute("font", snctr)
                node0.SetAttribute("color", dz1.forecolor.ToArgb.ToString)
                elem.AppendChild(node0)
            Next
            xmlnode.AppendChild(elem)

            ''保存各打印属性
            elem = xmlDoc.CreateElement("bgs") '保存所有属性菜单
            node0 = xmlDoc.CreateElement("bg") ''控件
            node0.SetAttribute("name", "设置票据各属性")
            elem.AppendChild(node0)
            xmlnode.AppendChild(elem)

            saxml = xmlDoc.OuterXml
        Catch ex As Exception
            MsgBox("错误：保存票据模板时出现错误。" + vbCrLf + "详情：" + ex.ToString + vbCrLf + "错误号：0X80003", MsgBoxStyle.Critical, "小菜鸟票据软件")
            Throw
        End Try
    End Function
    Private Function rst(ByVal ST As String) As String
        If ST Is Nothing Then
            Return ""
        Else
            Return ST
        End If
    End Function
    ''恢复票据模板的XML格式
    ''会有很多值，从模板中自动获取，并不是在模板中能设定的，如页数等
    Public Function LoadTemplateXml(ByVal xml As String) As String
        Dim sh As String
        Try
            Dim xmlnode, nodec, node1 As XmlNode
            Dim elem As XmlElement
            Dim xmlDoc As New XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(New StringReader(xml))
            xmlnode = xmlDoc.SelectSingleNode("pbzpr") ' 定位票据根目录 pbzpr
            nodec = xmlnode.SelectSingleNode("bh") ''版本号

            elem = nodec
            sh = elem.GetAttribute("var")
            sh = elem.GetAttribute("dh")
            nodec = xmlnode.SelectSingleNode("bj") ''背景信息
            elem = nodec
            Canvas.TemplateName = elem.GetAttribute("bnm")
            Canvas.NewTemplateName = elem.GetAttribute("bnm")
            Canvas.PageWidth = Val(elem.GetAttribute("ww")) ''背景宽
            Canvas.PageHeight = Val(elem.GetAttribute("hh")) ''背景高
            Canvas.TicketsPerSet = FlagToBool(elem.GetAttribute("fs")) ''是否分栏
            Dim tmp As Single = 0
            Dim ncvt As New FontConverter
            Dim nf As Font = ncvt.ConvertFromString(elem.GetAttribute("fnt")) '字体
            Canvas.TextFont = nf
            Canvas.TextColor = Color.FromArgb(Val(elem.GetAttribute("fntc")))

            Canvas.HorizontalStack = FlagToBool(elem.GetAttribute("ft")) ''是否在打印前显示打印属性
            Canvas.ShowBitmap = FlagToBool(elem.GetAttribute("bmtf"))

            Canvas.LeftMargin = Val(elem.GetAttribute("zbj")) ''整体左边界
            Canvas.TopMargin = Val(elem.GetAttribute("sbj")) ''整体上边界

            If Canvas.ShowBitmap Then '与纸张模式和背景图片有关。
                bmst = elem.GetAttribute("bm") ''背景工作表中的图片名称
                Canvas.Picture = ReceiptData.LoadBackgroundImage(bmst)
                Canvas.DataFileName = bmst
                Canvas.PrintHeader = FlagToBool(elem.GetAttribute("dt")) '是否打印背景图片
            Else
            End If

            'Lgk 保存LOGO信息
            Lgk.Visible = FlagToBool(elem.GetAttribute("lodt")) '是否显示LOGO
            tmp = Val(elem.GetAttribute("lotop")) / MmPerPixelX * ScaleY
            If tmp <> 0 Then Lgk.Top = tmp ''logo的顶部
            tmp = Val(elem.GetAttribute("loleft")) / MmPerPixelX * ScaleY
            If tmp <> 0 Then Lgk.Left = tmp
            tmp = Val(elem.GetAttribute("lowidth")) / MmPerPixelX * ScaleY
            If tmp <> 0 Then Lgk.Width = tmp
            tmp = Val(elem.GetAttribute("loheight")) / MmPerPixelX * ScaleY
            If tmp <> 0 Then Lgk.Height = tmp

            Lgk.DataFileName = elem.GetAttribute("lobm") ''logo在工作表中的图片名称
            If Lgk.DataFileName <> "" Then
                Lgk.BackgroundImage = ReceiptData.LoadBackgroundImage(Lgk.DataFileName)
            End If

            nodec = xmlnode.SelectSingleNode("kjs") ''控件信息
            For Each node1 In nodec.ChildNodes
                Dim lt2 As New ResizableControl
                elem = CType(node1, XmlElement)
                lt2.Name = elem.GetAttribute("name")

                Dim ncvt1 As New FontConverter
                Dim nf1 As Font = ncvt1.ConvertFromString(elem.GetAttribute("font")) '字体
                lt2.Font = nf1
                lt2.ForeColor = Color.FromArgb(Val(elem.GetAttribute("color")))
                lt2.BorderWidth = Val(elem.GetAttribute("bg"))
                lt2.DisplayText = elem.GetAttribute("txt")
                lt2.Mode = Val(elem.GetAttribute("ms"))
                lt2.KeyName = elem.GetAttribute("nm")
                lt2.ColumnLink = elem.GetAttribute("gnm")
                lt2.GroupHeight = Val(elem.GetAttribute("gh"))
                lt2.RowLink = elem.GetAttribute("ghs")
                lt2.ContentKind = Val(elem.GetAttribute("ls"))
                lt2.Digits = Val(elem.GetAttribute("xs"))
                lt2.ContentVariant = Val(elem.GetAttribute("lsa"))
                lt2.Top = Val(elem.GetAttribute("top")) / MmPerPixelX * ScaleY
                lt2.Left = Val(elem.GetAttribute("left")) / MmPerPixelX * ScaleY

                lt2.Width = Val(elem.GetAttribute("width")) / MmPerPixelX * ScaleY
                lt2.Height = Val(elem.GetAttribute("height")) / MmPerPixelX * ScaleY
                Canvas.ImagePanel.Controls.Add(lt2)

                lt2.TextFormat = ToStringFormat(elem.GetAttribute("df"))
                lt2.Mode = 0
                AddHandler lt2.BoundsChanged, AddressOf Ltx_rebr
                AddHandler lt2.Click, AddressOf Ltx1_Load
                AddHandler lt2.Enter, AddressOf Lan1_Enter
                AddHandler lt2.Leave, AddressOf Lan1_Leave
                lt2.BringToFront()
                lt = lt2
            Next
            bgk.Visible = False
            nodec = xmlnode.SelectSingleNode("tab") ''表格的信息
            elem = nodec
            Dim tf As Boolean = FlagToBool(elem.GetAttribute("tf"))
            bgk.BorderKind = Val(elem.GetAttribute("bg"))
            bgk.LineStyle = Val(elem.GetAttribute("bgi"))
            bgk.ColumnCount = Val(elem.GetAttribute("zl")) ''总列数
            bgk.RowCount = Val(elem.GetAttribute("zh")) ''总行数
            bgk.HasTitleRow = FlagToBool(elem.GetAttribute("tsl"))
            bgk.TitleRowHeight = Val(elem.GetAttribute("slh")) / MmPerPixelX * ScaleY
            bgk.HasSubRow1 = FlagToBool(elem.GetAttribute("tsj1")) '是否分页拆分
            bgk.SubRow1Height = Val(elem.GetAttribute("sth1")) / MmPerPixelX * ScaleY
            bgk.SubRow1Columns = Val(elem.GetAttribute("sths1"))
            bgk.HasSubRow2 = FlagToBool(elem.GetAttribute("tsj2"))
            bgk.SubRow2Height = Val(elem.GetAttribute("sth2")) / MmPerPixelX * ScaleY
            bgk.SubRow2Columns = Val(elem.GetAttribute("sths2"))

            bgk.Top = Val(elem.GetAttribute("top")) / MmPerPixelX * ScaleY
            bgk.Left = Val(elem.GetAttribute("left")) / MmPerPixelX * ScaleY
            bgk.Width = Val(elem.GetAttribute("width")) / MmPerPixelX * ScaleY
            bgk.Height = Val(elem.GetAttribute("height")) / MmPerPixelX * ScaleY

            Dim btt(bgk.ColumnCount - 1) As GridControl.GridCell
            Dim clt(bgk.ColumnCount - 1) As GridControl.GridCell
            Dim sj1t(bgk.SubRow1Columns - 1) As GridControl.GridCell
            Dim sj2t(bgk.SubRow2Columns - 1) As GridControl.GridCell
            '标签
            nodec = xmlnode.SelectSingleNode("bq") ''标签部分
            Dim kz As Short = 0
            For Each node1 In nodec.ChildNodes
                elem = CType(node1, XmlElement)
                btt(kz).name = elem.GetAttribute("name")
                btt(kz).txt = elem.GetAttribute("txt")
                btt(kz).KeyName = elem.GetAttribute("nm")
                btt(kz).ColumnLink = elem.GetAttribute("gnm")
                btt(kz).BoundIndex = elem.GetAttribute("gh")
                btt(kz).RowLink = elem.GetAttribute("ghs")
                btt(kz).TextFormat = ToStringFormat(elem.GetAttribute("df"))
                btt(kz).ContentKind = Val(elem.GetAttribute("ls"))
                btt(kz).Digits = Val(elem.GetAttribute("xs"))
                btt(kz).ContentVariant = Val(elem.GetAttribute("lsa"))
                btt(kz).Width = Val(elem.GetAttribute("ww")) / MmPerPixelX * ScaleY
                ncvt = New FontConverter
                Dim cellFont As Font = ncvt.ConvertFromString(elem.GetAttribute("font")) '字体
                btt(kz).font = cellFont
                btt(kz).forecolor = Color.FromArgb(Val(elem.GetAttribute("color")))
                kz += 1
            Next

            nodec = xmlnode.SelectSingleNode("cl") ''表头部分
            ''使用自定义表头
            kz = 0
            For Each node1 In nodec.ChildNodes
                elem = CType(node1, XmlElement)
                clt(kz).name = elem.GetAttribute("name")
                clt(kz).txt = elem.GetAttribute("txt")
                clt(kz).KeyName = elem.GetAttribute("nm")
                clt(kz).ColumnLink = elem.GetAttribute("gnm")
                clt(kz).BoundIndex = elem.GetAttribute("gh")
                clt(kz).RowLink = elem.GetAttribute("ghs")
                clt(kz).TextFormat = ToStringFormat(elem.GetAttribute("df"))
                clt(kz).ContentKind = Val(elem.GetAttribute("ls"))
                clt(kz).Digits = Val(elem.GetAttribute("xs"))
                clt(kz).ContentVariant = Val(elem.GetAttribute("lsa"))
                clt(kz).Width = Val(elem.GetAttribute("ww")) / MmPerPixelX * ScaleY
                ncvt = New FontConverter
                Dim cellFont As Font = ncvt.ConvertFromString(elem.GetAttribute("font")) '字体
                clt(kz).font = cellFont
                clt(kz).forecolor = Color.FromArgb(Val(elem.GetAttribute("color")))
                kz += 1
            Next
            nodec = xmlnode.SelectSingleNode("sj1") ''表内容部分
            kz = 0
            For Each node1 In nodec.ChildNodes
                elem = CType(node1, XmlElement)
                sj1t(kz).name = elem.GetAttribute("name")
                sj1t(kz).txt = elem.GetAttribute("txt")
                sj1t(kz).KeyName = elem.GetAttribute("nm")
                sj1t(kz).ColumnLink = elem.GetAttribute("gnm")
                sj1t(kz).BoundIndex = elem.GetAttribute("gh")
                sj1t(kz).RowLink = elem.GetAttribute("ghs")
                sj1t(kz).TextFormat = ToStringFormat(elem.GetAttribute("df"))
                sj1t(kz).ContentKind = Val(elem.GetAttribute("ls"))
                sj1t(kz).Digits = Val(elem.GetAttribute("xs"))
                sj1t(kz).ContentVariant = Val(elem.GetAttribute("lsa"))
                sj1t(kz).Width = Val(elem.GetAttribute("ww")) / MmPerPixelX * ScaleY
                ncvt = New FontConverter
                Dim cellFont As Font = ncvt.ConvertFromString(elem.GetAttribute("font")) '字体
                sj1t(kz).font = cellFont
                sj1t(kz).forecolor = Color.FromArgb(Val(elem.GetAttribute("color")))
                kz += 1
            Next

            nodec = xmlnode.SelectSingleNode("sj2") ''表内容部分
            kz = 0
            For Each node1 In nodec.ChildNodes
                elem = CType(node1, XmlElement)
                sj2t(kz).name = elem.GetAttribute("name")
                sj2t(kz).txt = elem.GetAttribute("txt")
                sj2t(kz).KeyName = elem.GetAttribute("nm")
                sj2t(kz).ColumnLink = elem.GetAttribute("gnm")
                sj2t(kz).BoundIndex = elem.GetAttribute("gh")
                sj2t(kz).RowLink = elem.GetAttribute("ghs")
                sj2t(kz).TextFormat = ToStringFormat(elem.GetAttribute("df"))
                sj2t(kz).ContentKind = Val(elem.GetAttribute("ls"))
                sj2t(kz).Digits = Val(elem.GetAttribute("xs"))
                sj2t(kz).ContentVariant = Val(elem.GetAttribute("lsa"))
                sj2t(kz).Width = Val(elem.GetAttribute("ww")) / MmPerPixelX * ScaleY
                ncvt = New FontConverter
                Dim cellFont As Font = ncvt.ConvertFromString(elem.GetAttribute("font")) '字体
                sj2t(kz).font = cellFont
                sj2t(kz).forecolor = Color.FromArgb(Val(elem.GetAttribute("color")))
                kz += 1
            Next
            '各项生成后将其置入
            bgk.TitleCells = btt
            bgk.ContentCells = clt
            bgk.SubRow1Cells = sj1t
            bgk.SubRow2Cells = sj2t
            bgk.Visible = tf

            nodec = xmlnode.SelectSingleNode("bgs") ''属生信息
            For Each node1 In xmlnode.ChildNodes
                elem = CType(node1, XmlElement)

            Next


            sh = ""
        Catch ex As Exception
            MsgBox("错误：读取票据模板时出现错误。" + vbCrLf + "详情：" + ex.ToString + vbCrLf + "错误号：0X80005", MsgBoxStyle.Critical, "小菜鸟票据软件")
            sh = ""
        End Try
        Return sh
    End Function
    Public Function repic(ByVal st As String) As Bitmap
        '恢复图片用

        Dim bt() As Byte = Convert.FromBase64String(st)

        Dim ms1 As New MemoryStream(bt)
        Dim bm As New Bitmap(ms1)

        Return bm
    End Function

    Private Sub 按控件名称显示ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 按控件名称显示ToolStripMenuItem.Click
        If Module1.ShowSampleData = False Then Exit Sub
        DisplayModeButton.Text = "按打印名称显示"
        Module1.ShowSampleData = False
        Canvas.Refresh()
    End Sub

    Private Sub 按例子数据显示ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 按例子数据显示ToolStripMenuItem.Click
        If Module1.ShowSampleData Then Exit Sub
        DisplayModeButton.Text = "按实际打印显示"
        Module1.ShowSampleData = True
        Canvas.Refresh()
    End Sub

    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        Me.Close()
    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        sa() ''保存
        Dim nf As New PrintForm
        nf.BillName = Canvas.TemplateName
        nf.ShowDialog()

        ''启用打印测试
        PrintTestEnabled = True
        If nf.BillPrinted Then
            Canvas.LeftMargin = nf.LeftMarginBox.Value
            Canvas.TopMargin = nf.TopMarginBox.Value
        End If

    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        System.Diagnostics.Process.Start("http://www.receipt-help.example/help/xclsy.aspx")
    End Sub
    '属性测试
    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim st As String = saxml()
        TestProperties(st)
        MsgBox(st.Length.ToString)
    End Sub
    Private Sub TestProperties(ByVal xm As String)
        Dim app As Microsoft.Office.Interop.Excel.Application = ReceiptData.app
        Dim docprops As Microsoft.Office.Core.DocumentProperties
        docprops = app.ActiveWorkbook.CustomDocumentProperties

        If ReadDocumentProperty("Project Name") Is Nothing Then
        Else
            docprops("Project Name").Delete()
        End If

        docprops.Add("Project Name", False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, xm)
    End Sub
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
        ScaleY = 0.5
        ToolStripSplitButton1.Text = "缩放比例0.5"
        SETPI()
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        ScaleY = 0.75
        ToolStripSplitButton1.Text = "缩放比例0.75"
        SETPI()
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        ScaleY = 1
        ToolStripSplitButton1.Text = "缩放比例1.0"
        SETPI()
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        ScaleY = 1.5
        ToolStripSplitButton1.Text = "缩放比例1.5"
        SETPI()
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        ScaleY = 2
        ToolStripSplitButton1.Text = "缩放比例2.0"
        SETPI()
    End Sub

    Private Sub 绽放比例20ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 绽放比例20ToolStripMenuItem.Click
        ScaleY = 3
        ToolStripSplitButton1.Text = "缩放比例3.0"
        SETPI()
    End Sub
    Private Sub SETPI()
        HorizontalRuler.Scale = ScaleY
        VerticalRuler.Scale = ScaleY
        Canvas.Scale = ScaleY
        Dim lt As ResizableControl
        For kz As Short = 0 To Canvas.ImagePanel.Controls.Count
            Try
                lt = Canvas.ImagePanel.Controls(kz)
                lt.ScaleFactor = ScaleY
            Catch ex As Exception

            End Try
        Next
        bgk.ScaleFactor = ScaleY
        Lgk.Scale = ScaleY
    End Sub
    ''启用智能对齐
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        ToolStripDropDownButton1.Text = "启用智能对齐"
        Module1.IsAutoLayout = True
    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        ToolStripDropDownButton1.Text = " 禁用智能对齐"
        Module1.IsAutoLayout = False
    End Sub

    Private Sub adpr_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        sa()
    End Sub

    Private Sub ToolStripButton9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click
        Dim f As New Form12
        f.EnableLogoCheck.Checked = Lgk.Visible
        f.LogoBitmap = Lgk.BackgroundImage
        f.ShowDialog()
        If f.Text = "" Then
            Lgk.Visible = f.EnableLogoCheck.Checked
            Lgk.BackgroundImage = f.LogoBitmap
        End If

    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        ' 表格设置
        Dim f As New Form10
        f.EnableTableCheckBox.Checked = bgk.Visible
        f.TotalColumnCount.Value = bgk.ColumnCount
        f.TotalRowCount.Value = bgk.RowCount
        f.OuterBorderStyle.SelectedIndex = bgk.BorderKind
        f.InnerBorderStyle.SelectedIndex = bgk.LineStyle

        f.HasHeaderCheckBox.Checked = bgk.HasTitleRow
        f.HasTotalRow1CheckBox.Checked = bgk.HasSubRow1 ''表格分页拆分

        f.HasTotalRow2CheckBox.Checked = bgk.HasSubRow2 ''表格分页拆分

        f.TotalRow1Columns.Value = bgk.SubRow1Columns
        f.TotalRow2Columns.Value = bgk.SubRow2Columns
        f.HasTotalRow2CheckBox.Enabled = f.HasTotalRow1CheckBox.Checked
        f.ShowDialog()
        If f.Text = "ok" Then
            bgk.Visible = f.EnableTableCheckBox.Checked
            bgk.ColumnCount = f.TotalColumnCount.Value
            bgk.RowCount = f.TotalRowCount.Value
            bgk.BorderKind = f.OuterBorderStyle.SelectedIndex
            bgk.LineStyle = f.InnerBorderStyle.SelectedIndex
            bgk.HasTitleRow = f.HasHeaderCheckBox.Checked
            bgk.HasSubRow1 = f.HasTotalRow1CheckBox.Checked ''表格分页拆分
            If bgk.HasSubRow1 Then ''表格分页拆分
                bgk.HasSubRow2 = f.HasTotalRow2CheckBox.Checked ''表格分页拆分
            Else
                bgk.HasSubRow2 = False
            End If

            bgk.SubRow1Columns = f.TotalRow1Columns.Value
            bgk.SubRow2Columns = f.TotalRow2Columns.Value
        End If
        f.Dispose()
    End Sub

    Private Sub P1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Canvas.Load

    End Sub


    Private Sub setgh()

    End Sub
    Private Sub setgnm()
        Select Case tms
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
                Select Case bgk.SelectedGroup
                    Case 0 ''不管
                        ColumnLinkBox.Items.Clear()
                        ColumnLinkBox.Items.Add("无关联列   直接打印名称")
                        ColumnLinkBox.SelectedIndex = 0
                        ColumnLinkBox.Enabled = False
                        RowLinkBox.Items.Clear()
                        RowLinkBox.Enabled = False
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

    Private Sub nma_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameBox.TextChanged
    End Sub
End Class
