Imports System.Xml

Module prmenu
    Public Templates() As BillTemplate
    Public Structure BillTemplate
        Public Fields() As FieldDefinition
        Public TemplateName As String
        Public PageWidth As Single
        Public PageHeight As Single
        Public TicketsPerSet As Short
        Public HorizontalStack As Boolean
        Public PrintHeader As Boolean
        Public BackgroundImageName As String
        Public HasBackground As Boolean
        Public BackgroundImage As Bitmap '打印说明图片
        Public LeftMargin As Single
        Public TopMargin As Single  '页面顶部位置/每页之间的空白
        Public ShowLogo As Boolean
        Public LogoTop As Single
        Public LogoLeft As Single
        Public LogoWidth As Single
        Public LogoHeight As Single
        Public LogoFileName As String
        Public LogoImage As Bitmap
        Public Table As GridLayout
        Public TitleCells() As GridControl.GridCell
        Public ContentCells() As GridControl.GridCell
        Public SubRow1Cells() As GridControl.GridCell
        Public SubRow2Cells() As GridControl.GridCell

    End Structure
    Public Structure FieldDefinition
        Public name As String
        Public txt As String
        Public ColumnLink As String
        Public RowLink As String
        Public GroupHeight As Integer
        Public ContentKind As Short
        Public Digits As Short
        Public ContentVariant As Short
        Public font As Font
        Public TextFormat As StringFormat
        Public ForeColor As System.Drawing.Color
        Public top As Single
        Public left As Single
        Public width As Single
        Public height As Single
        Public BorderWidth As Single
        Public Mode As Short
        Public KeyName As String
    End Structure
    Public Structure GridLayout
        Public IsVisible As Boolean
        Public BorderWidth As Short
        Public InnerBorderWidth As Short
        Public RowCount As Short
        Public ColumnCount As Short
        Public HasTitleRow As Boolean
        Public TitleRowHeight As Single

        '第一段说明
        Public HasSubRow1 As Boolean
        Public SubRow1Height As Single
        Public SubRow1Columns As Short

        '第二段说明
        Public HasSubRow2 As Boolean
        Public SubRow2Height As Single
        Public SubRow2Columns As Short

        '表格位置信息
        Public Top As Single
        Public Left As Single
        Public Width As Single
        Public height As Single
    End Structure
    Public rtmenu As New ContextMenuStrip
    Public Sub setbjmenu()
        Dim bjntemp() As String
        If DataSheetExists() = False Then
            Erase Templates
            rtmenu.Items.Clear()
            Exit Sub
        End If

        bjntemp = ListReceiptNames() '获取标签名称
        rtmenu.Items.Clear()
        Templates = bjxml()

        If Templates Is Nothing Then Exit Sub

        For Each tmep In bjntemp
            rtmenu.Items.Add(tmep)
            AddHandler rtmenu.Items(rtmenu.Items.Count - 1).Click, AddressOf ComMouseClickedk '增加事件
        Next
    End Sub
    Private Sub ComMouseClickedk(sender As Object, e As EventArgs)
        Dim s As PrintForm = New PrintForm
        s.BillName = CType(sender, System.Windows.Forms.ToolStripMenuItem).Text
        s.ShowDialog()
        s.Dispose()
    End Sub
    Private Function bjxml() As BillTemplate()
        ReDim Templates(0)
        Try
            Dim wstemp As Microsoft.Office.Interop.Excel.Worksheet = app.Worksheets("#$小菜鸟票据打印数据<请不要修改和删除它>#$")
            Dim i As Integer
            Dim tj As Integer = Val(ReadSheetCell(wstemp, 2, 2).ToString) - 1

            If tj < 0 Then Return Nothing

            ReDim Templates(tj)

            Dim bjtemp As String
            For i = 1 To tj + 1
                bjtemp = ""
                For j = 2 To 10000
                    If ReadSheetCell(wstemp, i + 2, j).ToString = "" Then Exit For
                    bjtemp &= ReadSheetCell(wstemp, i + 2, j).ToString
                Next
                Templates(i - 1) = rexmlbh(decrypt(bjtemp))
            Next

        Catch ex As Exception
            MsgBox("错误：读取票据模板时出现错误。" & vbCrLf & "详情：" & ex.ToString & vbCrLf & "错误号：0X10001", MsgBoxStyle.Critical, "小菜鸟票据软件")
            Erase Templates
        End Try
        Return Templates
    End Function

    Private Function rebha(ByVal xml As String) As String
        Try
            Dim xml1 As XmlDocument = New XmlDocument
            xml1.Load(New System.IO.StringReader(xml))

            Dim xnode As XmlNode = xml1.SelectSingleNode("pbzpr")
            Dim xnode1 As XmlNode = xnode.SelectSingleNode("bj")
            Dim xeleme As XmlElement = xnode1
            Return xeleme.GetAttribute("bnm")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function rexmlbh(ByVal xml As String) As BillTemplate
        Dim pabh As BillTemplate = New BillTemplate
        Try
            Dim bjbh As String
            Dim xml1 As XmlDocument = New XmlDocument
            xml1.Load(New System.IO.StringReader(xml))
            Dim xnode As XmlNode = xml1.SelectSingleNode("pbzpr")
            Dim xchild As XmlNode
            Dim xeleme As XmlElement

            Dim xnode1 As XmlNode = xnode.SelectSingleNode("bh")
            xeleme = xnode1
            bjbh = xeleme.GetAttribute("var")
            bjbh = xeleme.GetAttribute("dh")

            xnode1 = xnode.SelectSingleNode("bj")

            xeleme = xnode1
            pabh.TemplateName = xeleme.GetAttribute("bnm")
            pabh.PageWidth = Val(xeleme.GetAttribute("ww"))
            pabh.PageHeight = Val(xeleme.GetAttribute("hh"))
            pabh.TicketsPerSet = FlagToBool(xeleme.GetAttribute("fs"))
            pabh.HorizontalStack = FlagToBool(xeleme.GetAttribute("ft"))
            pabh.HasBackground = FlagToBool(xeleme.GetAttribute("bmtf"))
            pabh.LeftMargin = Val(xeleme.GetAttribute("zbj"))
            pabh.TopMargin = Val(xeleme.GetAttribute("sbj"))


            '获取页面打印说明相关信息
            If pabh.HasBackground Then
                pabh.BackgroundImage = LoadBackgroundImage(xeleme.GetAttribute("bm"))
                pabh.BackgroundImageName = xeleme.GetAttribute("bm")
                pabh.PrintHeader = FlagToBool(xeleme.GetAttribute("dt"))
            End If

            '读取LOGO信息
            pabh.ShowLogo = FlagToBool(xeleme.GetAttribute("lodt"))
            pabh.LogoTop = Val(xeleme.GetAttribute("lotop"))
            pabh.LogoLeft = Val(xeleme.GetAttribute("loleft"))
            pabh.LogoWidth = Val(xeleme.GetAttribute("lowidth"))
            pabh.LogoHeight = Val(xeleme.GetAttribute("loheight"))
            pabh.LogoFileName = xeleme.GetAttribute("lobm")
            If Not pabh.LogoFileName = "" And pabh.ShowLogo = True Then
                pabh.LogoImage = LoadBackgroundImage(pabh.LogoFileName)
            End If


            xnode1 = xnode.SelectSingleNode("kjs")
            Dim xint As Short = -1

            For Each xchild In xnode1.ChildNodes
                xint += 1
                xeleme = xchild
                Dim phm As FieldDefinition = New FieldDefinition
                phm.name = xeleme.GetAttribute("name")
                Dim a As Font = New FontConverter().ConvertFromString(xeleme.GetAttribute("font"))
                phm.font = a
                phm.ForeColor = Color.FromArgb(Val(xeleme.GetAttribute("color")))
                phm.BorderWidth = Val(xeleme.GetAttribute("bg"))
                phm.txt = xeleme.GetAttribute("txt")
                phm.Mode = Val(xeleme.GetAttribute("ms"))
                phm.KeyName = xeleme.GetAttribute("nm")
                phm.ColumnLink = xeleme.GetAttribute("gnm")
                phm.RowLink = xeleme.GetAttribute("ghs")
                phm.GroupHeight = Val(xeleme.GetAttribute("gh"))
                phm.ContentKind = Val(xeleme.GetAttribute("ls"))
                phm.Digits = Val(xeleme.GetAttribute("xs"))
                phm.ContentVariant = Val(xeleme.GetAttribute("lsa"))
                phm.top = Val(xeleme.GetAttribute("top"))
                phm.left = Val(xeleme.GetAttribute("left"))
                phm.width = Val(xeleme.GetAttribute("width"))
                phm.height = Val(xeleme.GetAttribute("height"))
                phm.TextFormat = ToStringFormat(xeleme.GetAttribute("df"))
                ReDim Preserve pabh.Fields(xint)
                pabh.Fields(xint) = phm
            Next

            '读取表格相关属性
            xnode1 = xnode.SelectSingleNode("tab")
            xeleme = xnode1
            Dim tf As Boolean = FlagToBool(xeleme.GetAttribute("tf"))

            pabh.Table.BorderWidth = Val(xeleme.GetAttribute("bg"))
            pabh.Table.InnerBorderWidth = Val(xeleme.GetAttribute("bgi"))
            pabh.Table.RowCount = Val(xeleme.GetAttribute("zh"))
            pabh.Table.ColumnCount = Val(xeleme.GetAttribute("zl"))
            pabh.Table.HasTitleRow = FlagToBool(xeleme.GetAttribute("tsl"))
            pabh.Table.TitleRowHeight = Val(xeleme.GetAttribute("slh"))
            '第一段说明参数
            pabh.Table.HasSubRow1 = FlagToBool(xeleme.GetAttribute("tsj1"))
            pabh.Table.SubRow1Height = Val(xeleme.GetAttribute("sth1"))
            pabh.Table.SubRow1Columns = Val(xeleme.GetAttribute("sths1"))


            '第二段说明参数
            pabh.Table.HasSubRow2 = FlagToBool(xeleme.GetAttribute("tsj2"))
            pabh.Table.SubRow2Height = Val(xeleme.GetAttribute("sth2"))
            pabh.Table.SubRow2Columns = Val(xeleme.GetAttribute("sths2"))

            '表格位置信息
            pabh.Table.Top = Val(xeleme.GetAttribute("top"))
            pabh.Table.Left = Val(xeleme.GetAttribute("left"))
            pabh.Table.Width = Val(xeleme.GetAttribute("width"))
            pabh.Table.height = Val(xeleme.GetAttribute("height"))

            pabh.Table.IsVisible = tf

            Dim btte(pabh.Table.ColumnCount - 1) As GridControl.GridCell
            Dim ctte(pabh.Table.ColumnCount - 1) As GridControl.GridCell
            Dim s1tte(pabh.Table.SubRow1Columns - 1) As GridControl.GridCell
            Dim s2tte(pabh.Table.SubRow2Columns - 1) As GridControl.GridCell


            '获取标题的先关描述信息
            xnode1 = xnode.SelectSingleNode("bq")

            Dim bgint As Short = 0
            For Each xchild In xnode1.ChildNodes
                xeleme = xchild
                btte(bgint).name = xeleme.GetAttribute("name")
                btte(bgint).txt = xeleme.GetAttribute("txt")

                btte(bgint).KeyName = xeleme.GetAttribute("nm")
                btte(bgint).ColumnLink = xeleme.GetAttribute("gnm")
                btte(bgint).BoundIndex = xeleme.GetAttribute("gh")
                btte(bgint).RowLink = xeleme.GetAttribute("ghs")
                btte(bgint).TextFormat = ToStringFormat(xeleme.GetAttribute("df"))
                btte(bgint).ContentKind = Val(xeleme.GetAttribute("ls"))
                btte(bgint).Digits = Val(xeleme.GetAttribute("xs"))
                btte(bgint).ContentVariant = Val(xeleme.GetAttribute("lsa"))
                btte(bgint).Width = Val(xeleme.GetAttribute("ww"))

                Dim a As Font = New FontConverter().ConvertFromString(xeleme.GetAttribute("font"))
                btte(bgint).font = a
                btte(bgint).forecolor = Color.FromArgb(Val(xeleme.GetAttribute("color")))
                bgint = bgint + 1

            Next


            xnode1 = xnode.SelectSingleNode("cl")

            bgint = 0
            For Each xchild In xnode1.ChildNodes
                xeleme = xchild
                ctte(bgint).name = xeleme.GetAttribute("name")
                ctte(bgint).txt = xeleme.GetAttribute("txt")
                ctte(bgint).KeyName = xeleme.GetAttribute("nm")
                ctte(bgint).ColumnLink = xeleme.GetAttribute("gnm")
                ctte(bgint).BoundIndex = xeleme.GetAttribute("gh")
                ctte(bgint).RowLink = xeleme.GetAttribute("ghs")
                ctte(bgint).TextFormat = ToStringFormat(xeleme.GetAttribute("df"))
                ctte(bgint).ContentKind = Val(xeleme.GetAttribute("ls"))
                ctte(bgint).Digits = Val(xeleme.GetAttribute("xs"))
                ctte(bgint).ContentVariant = Val(xeleme.GetAttribute("lsa"))
                ctte(bgint).Width = Val(xeleme.GetAttribute("ww"))

                Dim a As Font = New FontConverter().ConvertFromString(xeleme.GetAttribute("font"))
                ctte(bgint).font = a
                ctte(bgint).forecolor = Color.FromArgb(Val(xeleme.GetAttribute("color")))
                bgint = bgint + 1
            Next

            xnode1 = xnode.SelectSingleNode("sj1")

            bgint = 0
            For Each xchild In xnode1.ChildNodes
                xeleme = xchild
                s1tte(bgint).name = xeleme.GetAttribute("name")
                s1tte(bgint).txt = xeleme.GetAttribute("txt")
                s1tte(bgint).KeyName = xeleme.GetAttribute("nm")
                s1tte(bgint).ColumnLink = xeleme.GetAttribute("gnm")
                s1tte(bgint).BoundIndex = xeleme.GetAttribute("gh")
                s1tte(bgint).RowLink = xeleme.GetAttribute("ghs")
                s1tte(bgint).TextFormat = ToStringFormat(xeleme.GetAttribute("df"))
                s1tte(bgint).ContentKind = Val(xeleme.GetAttribute("ls"))
                s1tte(bgint).Digits = Val(xeleme.GetAttribute("xs"))
                s1tte(bgint).ContentVariant = Val(xeleme.GetAttribute("lsa"))
                s1tte(bgint).Width = Val(xeleme.GetAttribute("ww"))

                Dim a As Font = New FontConverter().ConvertFromString(xeleme.GetAttribute("font"))
                s1tte(bgint).font = a
                s1tte(bgint).forecolor = Color.FromArgb(Val(xeleme.GetAttribute("color")))
                bgint = bgint + 1
            Next

            xnode1 = xnode.SelectSingleNode("sj2")

            bgint = 0
            For Each xchild In xnode1.ChildNodes
                xeleme = xchild
                s2tte(bgint).name = xeleme.GetAttribute("name")
                s2tte(bgint).txt = xeleme.GetAttribute("txt")
                s2tte(bgint).KeyName = xeleme.GetAttribute("nm")
                s2tte(bgint).ColumnLink = xeleme.GetAttribute("gnm")
                s2tte(bgint).BoundIndex = xeleme.GetAttribute("gh")
                s2tte(bgint).RowLink = xeleme.GetAttribute("ghs")
                s2tte(bgint).TextFormat = ToStringFormat(xeleme.GetAttribute("df"))
                s2tte(bgint).ContentKind = Val(xeleme.GetAttribute("ls"))
                s2tte(bgint).Digits = Val(xeleme.GetAttribute("xs"))
                s2tte(bgint).ContentVariant = Val(xeleme.GetAttribute("lsa"))
                s2tte(bgint).Width = Val(xeleme.GetAttribute("ww"))

                Dim a As Font = New FontConverter().ConvertFromString(xeleme.GetAttribute("font"))
                s2tte(bgint).font = a
                s2tte(bgint).forecolor = Color.FromArgb(Val(xeleme.GetAttribute("color")))
                bgint = bgint + 1
            Next

            pabh.TitleCells = btte
            pabh.ContentCells = ctte
            pabh.SubRow1Cells = s1tte
            pabh.SubRow2Cells = s2tte

            xnode1 = xnode.SelectSingleNode("bgs")
            For Each xchild In xnode.ChildNodes
                xeleme = xchild
            Next

            Return pabh
        Catch ex As Exception
            Return pabh
        End Try

    End Function
End Module
