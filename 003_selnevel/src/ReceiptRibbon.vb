Imports System.Runtime.InteropServices
Imports System.Management
Imports Microsoft.Win32
Imports System.Xml
Imports System.IO
Partial Public Class ReceiptRibbon
    '实现IRibbonExtensibility接口，加载自定义的Ribbon界面
    Implements AddInDesignerObjects.IDTExtensibility2, Office.IRibbonExtensibility
    Dim _label As String = "用户登录"
    Dim k As Int16 = 0

    '用于设置功能区按钮状态和自定义文本属性的对象变量
    Public grxIRibbonUI As Office.IRibbonUI
#Region "Extensibility Members"
    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements AddInDesignerObjects.IDTExtensibility2.OnAddInsUpdate
    End Sub
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements AddInDesignerObjects.IDTExtensibility2.OnBeginShutdown
    End Sub
    Private Sub BackgroundProcess()
        Try
            rym()
            up()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub rym()

        Dim clas As New App.AdService.AdServiceClient
        clas.ad(ExcelReceiptHelper.GetMachineCodeHash())
    End Sub
    Private Sub setmenu1()

        prmenu.TemplateMenu.ShowImageMargin = False
        prmenu.TemplateMenu.Font = New Drawing.Font("微软雅黑", 12)
        prmenu.TemplateMenu.BackColor = Color.SteelBlue
        prmenu.TemplateMenu.ForeColor = Color.White

    End Sub
    Public Sub OnDisconnection(ByVal RemoveMode As AddInDesignerObjects.ext_DisconnectMode, ByRef custom As System.Array) Implements AddInDesignerObjects.IDTExtensibility2.OnDisconnection
    End Sub

    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements AddInDesignerObjects.IDTExtensibility2.OnStartupComplete
    End Sub
#End Region
    '实现IribbonExtensibility.GetCustomUI属性，用于加载自定义的RibbonXML
    Public Function GetCustomUI(ByVal RibbonID As String) As String Implements Office.IRibbonExtensibility.GetCustomUI
        If rewps() = False Then
        Else
            Return My.Resources.rib
        End If

    End Function


    '为switch 按钮返回自定义的标签文本信息
    Public Function GetLabel(ByVal ctrl As Office.IRibbonControl) As String
        Return _label
    End Function

    '加载Ribbon用户界面，用于设置IRibbonUI对象的值
    Public Sub Ribbon_Load(ByVal ribbon As Office.IRibbonUI)
        grxIRibbonUI = ribbon
    End Sub

    '当用户单击switch按钮时，更新switch的文本及更改状态
    Public Sub setst()
        k += 1
        _label = "Changed By Button" + k.ToString()
        grxIRibbonUI.InvalidateControl("adm")
    End Sub

    '加载自定义按钮的图标
    Public Function GetRibbonImage(ByVal ctrl As Office.IRibbonControl) As System.Drawing.Bitmap

        Select Case ctrl.Id
            Case "bn1"
                Return My.Resources.打印
            Case "adbj"
                Return My.Resources.添加
            Case "edbj"
                Return My.Resources.修改
            Case "add"
                Return My.Resources.下载模板
            Case "adz"
                Return My.Resources.模板订制
            Case "abj"
                Return My.Resources.关于票据大师
            Case "ahl"
                Return My.Resources.帮助
            Case Else
                Return Nothing
        End Select
    End Function


    '当用户单击标有自定义按钮或执行一个操作时设置要执行的subs
    Public Sub GetRibbonOnAction(ByVal ctrl As Office.IRibbonControl)
        Select Case ctrl.Id
            Case "bn1"
                prmenu.TemplateMenu.Show(Cursor.Position.X, Cursor.Position.Y)
            Case "adbj"
                Dim frm As New TemplateDesignerForm

                frm.ShowDialog()
                frm.Dispose()
            Case "edbj"
                If ExcelReceiptHelper.ListReceiptNames() Is Nothing Then
                    MsgBox("您还没有票据票据，请点新增票据。", MsgBoxStyle.Information, "小菜鸟票据软件")
                    Exit Sub
                End If
                Dim frm As New Form3

                frm.ShowDialog()
                If frm.SelectedName <> "" Then
                    Dim fm As New TemplateDesignerForm
                    fm.TemplateName = frm.SelectedName
                    fm.ShowDialog()
                    fm.Dispose()
                End If
                frm.Dispose()
            Case "add"
                Process.Start("http://receipt-templates.example/mb.aspx")
            Case "adz"
                Process.Start("http://receipt-templates.example/dzpr.aspx")
            Case "abj"
                Dim frm As New Form8

                frm.ShowDialog()
                frm.Dispose()
            Case "ahl"
                Process.Start("http://receipt-templates.example/help/xclsy.aspx")
            Case Else

        End Select

    End Sub

    Private Sub Application_WindowActivate(ByVal Wb As Excel.Workbook, ByVal Wn As Excel.Window)
        prmenu.BuildTemplateMenu()
    End Sub

    Private Sub Application_SheetSelectionChange(ByVal Sh As Object, ByVal Target As Excel.Range)

        If prmenu.Templates Is Nothing Then
        Else
            If rxntf() Then
                prmenu.TemplateMenu.Show(Cursor.Position.X, Cursor.Position.Y)
            End If

        End If

    End Sub
    '发生了选择变动
    Private Function rxntf() As Boolean
        Dim tar As ExcelReceiptHelper.RowSpan

        tar.FirstRow = 0
        Dim rg0 As String


        Dim rg00 As Excel.Range
        rg00 = ExcelReceiptHelper.app.Application.Selection
        If rg00 Is Nothing Then
            Dim act As Excel.Range = ExcelReceiptHelper.app.Application.ActiveCell
            rg0 = act.Address.ToString
        Else
            rg0 = rg00.Address.ToString
        End If
        Dim sp0() As String
        sp0 = rg0.Split("$")
        Dim sp1() As String
        sp1 = rg0.Split(":")
        Dim sn As Double

        sn = Val(Mid(rg0, 2, 1))
        If sp0.Length = 3 And sp1.Length = 2 And sn > 0 Then
            Return True
        Else
            Return False
        End If


    End Function
    '是不是WPS环境
    Private Function rewps() As Boolean
        Dim ex As String
        ex = Application.ExecutablePath.ToUpper
        'ET.EXE
        If InStr(ex, "KINGSOFT") > 0 Or InStr(ex, "WPS") > 0 Or InStr(ex, "ET.EXE") > 0 Then
            Return True
        End If
        Return False
    End Function
    Private Sub setad()
        Dim nm As String
        Dim ps As String
        Dim ps1 As Boolean
        Try
            Dim regkey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
            Dim Regman As Microsoft.Win32.RegistryKey = regkey.OpenSubKey("bjnmpr", True)
            If Regman Is Nothing Then
                Regman = regkey.CreateSubKey("bjnmpr")
            End If
            Dim str As New System.Text.StringBuilder
            nm = Regman.GetValue("nm")

            ps = Regman.GetValue("ps")
            ps1 = Regman.GetValue("tf")


        Catch ex As Exception

        End Try
        If ps1 = False Then
        Else
            Dim ad As New Talsanix.obtanor.SessionClient
            ad.CookieContainer = LoginState.cc
            Dim str As String
            str = ad.GetCode()
            Dim sre As Talsanix.obtanor.AuthResult
            sre = ad.LoginSimple(ExcelReceiptHelper.decrypt(nm), sha(ExcelReceiptHelper.decrypt(ps)), ExcelReceiptHelper.GetMachineCodeHash())
            If sre.AuthError = "" Then
                LoginState.adtf = True
                vpnm = sre.UserName
                vpda = sre.ExpiryDate
            Else
            End If

        End If

    End Sub
    Private Function sha(ByVal st As String) As String

        Dim bys() As Byte
        bys = System.Text.Encoding.UTF8.GetBytes(st + "PASSWORD_SALT_PLACEHOLDER")
        Dim m As New System.Security.Cryptography.SHA1Managed
        bys = m.ComputeHash(bys)

        '将hash值转换为字符串  
        st = Convert.ToBase64String(bys)
        Return st

    End Function
    Private Sub up()

        Dim yn As String = refndr() & "\uphl116"
        Dim sxbh As Remote.Update.UpdateInfo
        sxbh = New Remote.Update.UpdateInfo
        Dim loobbh As VersionInfo

        Try
            Using web As Remote.Update.UpdateClient = New Remote.Update.UpdateClient
                Dim itst As String = web.CheckUpdate()
                sxbh = web.ListUpdates()

            End Using

        Catch ex As Exception

            sxbh.UpdateError = ex.ToString
        End Try

        loobbh = updcn()
        If sxbh.UpdateError = "" Then
            If Val(loobbh.Version) < Val(sxbh.Version) Then
                My.Computer.FileSystem.CreateDirectory(yn)
                If crxml(sxbh) Then
                    Try
                        Dim process As New System.Diagnostics.Process()
                        process.StartInfo.FileName = refndr() & "\upd.EXE"
                        process.StartInfo.Verb = "Open"
                        process.Start()
                        bt = False
                    Catch ex As Exception
                        MsgBox("找不到自动更新程序8882")
                    End Try
                End If
            Else

            End If
        Else

        End If
    End Sub
    Private Function crxml(ByVal sbh As Remote.Update.UpdateInfo) As Boolean
        Try
            Dim docx As New XmlDocument
            Dim xmlh As String = "<?xml version=""1.0"" encoding=""UTF-8""?><up/>"
            docx.LoadXml(xmlh)
            Dim ele As XmlNode
            ele = docx.SelectSingleNode("up")

            Dim es As XmlElement = ele

            es.SetAttribute("bb", sbh.Version)
            es.SetAttribute("sm", sbh.Summary)


            For Each b As Remote.Update.UpdateFile In sbh.Files


                Dim ele5 As XmlElement = docx.CreateElement("cn")
                ele5.SetAttribute("name", b.name)
                ele5.SetAttribute("size", b.size)
                ele5.SetAttribute("bb", b.Version)
                ele5.SetAttribute("url", b.url)
                ele.AppendChild(ele5)

            Next

            docx.Save(refndr() & "\uphl116\ver.xml")

        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function
    Private Function updcn() As VersionInfo
        Dim bbh As New VersionInfo
        bbh.err = ""
        Dim docx As New XmlDocument
        Try
            docx.Load(refndr() & "\ver.xml")
        Catch ex As Exception
            bbh.err = ex.ToString
            Return bbh
        End Try
        Dim ele0 As XmlNode
        ele0 = docx.SelectSingleNode("up")
        Dim eels As XmlNodeList = ele0.ChildNodes
        Try
            Dim es0 As XmlElement = ele0
            bbh.Version = es0.GetAttribute("bb")
            bbh.Summary = es0.GetAttribute("sm")
            Dim n1 As Int16 = 0

            For Each eel As XmlNode In eels
                ReDim Preserve bbh.Files(n1)
                Dim es As XmlElement
                es = eel
                Dim ye As XmlElement
                ye = eel

                bbh.Files(n1).Version = es.GetAttribute("bb")
                bbh.Files(n1).name = es.GetAttribute("name")
                bbh.Files(n1).url = es.GetAttribute("url")
                bbh.Files(n1).size = Val(es.GetAttribute("size"))
                n1 += 1
            Next


        Catch ex As Exception
            bbh.err = ex.ToString

        End Try
        Return bbh
    End Function
    Private Function refndr() As String
        Dim sp As String = ""
        sp = "D:\我的编程\excexc\pbzpr\pbzpr\bin\Debug"
        Try
            Dim regkey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
            Dim Regman As Microsoft.Win32.RegistryKey = regkey.OpenSubKey("bjnmpr", True)
            If Regman Is Nothing Then
                Regman = regkey.CreateSubKey("bjnmpr")
            End If
            Dim str As New System.Text.StringBuilder

            sp = Regman.GetValue("path")
        Catch ex As Exception

        End Try
        Return sp
    End Function
    Public Structure VersionInfo

        Public err As String
        Public Version As String
        Public Summary As String
        Public Files() As FileEntry
    End Structure
    Public Structure FileEntry
        Public name As String
        Public Version As String
        Public url As String
        Public size As Long
    End Structure
    Dim bt As Boolean
End Class
