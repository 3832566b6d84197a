Imports System.Runtime.InteropServices
Imports System.Management
Imports Microsoft.Win32
Imports System.Xml
Imports System.IO
Partial Public Class ReceiptRibbon
    '实现IRibbonExtensibility接口，加载自定义的Ribbon界面
    Implements AddInDesignerObjects.IDTExtensibility2, Office.IRibbonExtensibility
    ''' <summary>
    ''' Label text handed to the ribbon by GetLabel. OnSwitchClick rewrites it and then invalidates
    ''' the control so the host reads the new value.
    ''' </summary>
    Dim _label As String = "用户登录"
    ''' <summary>
    ''' Counts switch clicks for the session. Because it is an Int16, incrementing it past 32767
    ''' throws OverflowException.
    ''' </summary>
    Dim switchClicks As Int16 = 0

    '用于设置功能区按钮状态和自定义文本属性的对象变量
    Public RibbonUI As Office.IRibbonUI
#Region "Extensibility Members"
    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements AddInDesignerObjects.IDTExtensibility2.OnAddInsUpdate
    End Sub
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements AddInDesignerObjects.IDTExtensibility2.OnBeginShutdown
    End Sub
    ''' <summary>
    ''' The ping and the update check share one Try, so an exception from the ping also skips the
    ''' update check. Any failure is swallowed without a message.
    ''' </summary>
    Private Sub BackgroundProcess()
        Try
            PingAdService()
            CheckForUpdate()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub PingAdService()

        ' Sends the machine code hash to the remote service; no reply is read.
        Dim adService As New App.AdService.AdServiceClient
        adService.ad(ExcelReceiptHelper.GetMachineCodeHash())
    End Sub
    Private Sub StyleTemplateMenu()

        ' Styles the shared template menu that both GetRibbonOnAction and the selection handler
        ' pop up at the cursor.
        PrintMenu.TemplateMenu.ShowImageMargin = False
        PrintMenu.TemplateMenu.Font = New Drawing.Font("微软雅黑", 12)
        PrintMenu.TemplateMenu.BackColor = Color.SteelBlue
        PrintMenu.TemplateMenu.ForeColor = Color.White

    End Sub
    Public Sub OnDisconnection(ByVal RemoveMode As AddInDesignerObjects.ext_DisconnectMode, ByRef custom As System.Array) Implements AddInDesignerObjects.IDTExtensibility2.OnDisconnection
    End Sub

    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements AddInDesignerObjects.IDTExtensibility2.OnStartupComplete
    End Sub
#End Region
    '实现IribbonExtensibility.GetCustomUI属性，用于加载自定义的RibbonXML
    Public Function GetCustomUI(ByVal RibbonID As String) As String Implements Office.IRibbonExtensibility.GetCustomUI
        ' Custom ribbon XML is returned only when IsWpsHost is True. Otherwise the function ends
        ' without a Return and yields Nothing, so no custom ribbon is supplied.
        If IsWpsHost() = False Then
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
        ' Kept so that later callbacks such as OnSwitchClick can call InvalidateControl.
        RibbonUI = ribbon
    End Sub

    '当用户单击switch按钮时，更新switch的文本及更改状态
    Public Sub OnSwitchClick()
        switchClicks += 1
        ' After the third click the label reads "Changed By Button3".
        _label = "Changed By Button" + switchClicks.ToString()
        ' Invalidating "adm" makes the host call the label callback again, which returns the
        ' updated _label.
        RibbonUI.InvalidateControl("adm")
    End Sub

    '加载自定义按钮的图标
    Public Function GetRibbonImage(ByVal ctrl As Office.IRibbonControl) As System.Drawing.Bitmap

        ' Each control id maps to an embedded image resource. Unknown ids get Nothing, which
        ' leaves the control without a picture.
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
        ' The ids match those in GetRibbonImage; unknown ids do nothing.
        Select Case ctrl.Id
            Case "bn1"
                ' Pops the template menu at the current mouse position rather than anchoring it to
                ' the ribbon.
                PrintMenu.TemplateMenu.Show(Cursor.Position.X, Cursor.Position.Y)
            Case "adbj"
                ' Opens the designer with no template name, for creating a new template; the
                ' dialog is disposed once it closes.
                Dim frm As New TemplateDesignerForm

                frm.ShowDialog()
                frm.Dispose()
            Case "edbj"
                ' A Nothing list means there are no saved templates, so the user is told to add
                ' one and no picker opens.
                If ExcelReceiptHelper.ListReceiptNames() Is Nothing Then
                    MsgBox("您还没有票据票据，请点新增票据。", MsgBoxStyle.Information, "小菜鸟票据软件")
                    Exit Sub
                End If
                Dim frm As New Form3

                frm.ShowDialog()
                ' An empty SelectedName means the picker closed without a choice; otherwise the
                ' designer opens on the chosen template.
                If frm.SelectedName <> "" Then
                    Dim fm As New TemplateDesignerForm
                    fm.TemplateName = frm.SelectedName
                    fm.ShowDialog()
                    fm.Dispose()
                End If
                frm.Dispose()
            Case "add"
                ' Starting an address opens it with the shell's default handler.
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
        ' Rebuilds the template menu each time a workbook window is activated.
        PrintMenu.BuildTemplateMenu()
    End Sub

    Private Sub Application_SheetSelectionChange(ByVal Sh As Object, ByVal Target As Excel.Range)

        ' The menu pops up only when PrintMenu.Templates is set and whole rows are selected.
        If PrintMenu.Templates Is Nothing Then
        Else
            If IsRowRangeSelected() Then
                PrintMenu.TemplateMenu.Show(Cursor.Position.X, Cursor.Position.Y)
            End If

        End If

    End Sub
    '发生了选择变动
    Private Function IsRowRangeSelected() As Boolean

        Dim address As String


        Dim selected As Excel.Range
        ' Falls back to the active cell's address when Selection returns Nothing.
        selected = ExcelReceiptHelper.app.Application.Selection
        If selected Is Nothing Then
            Dim active As Excel.Range = ExcelReceiptHelper.app.Application.ActiveCell
            address = active.Address.ToString
        Else
            address = selected.Address.ToString
        End If
        Dim dollarParts() As String
        ' For a whole-row selection such as "$3:$5", splitting on "$" gives three parts ("", "3:",
        ' "5") and splitting on ":" gives two, and the second character "3" is above zero, so the
        ' result is True. "$A$1:$B$2" splits into five "$" parts, so it gives False.
        dollarParts = address.Split("$")
        Dim colonParts() As String
        colonParts = address.Split(":")
        Dim firstDigit As Double

        ' Val of a letter is 0, which is what rejects whole-column addresses such as "$A:$C" even
        ' though their split counts match.
        firstDigit = Val(Mid(address, 2, 1))
        If dollarParts.Length = 3 And colonParts.Length = 2 And firstDigit > 0 Then
            Return True
        Else
            Return False
        End If


    End Function
    '是不是WPS环境
    Private Function IsWpsHost() As Boolean
        Dim path As String
        ' Upper-casing makes the marker checks below case-insensitive.
        path = Application.ExecutablePath.ToUpper
        'ET.EXE
        If InStr(path, "KINGSOFT") > 0 Or InStr(path, "WPS") > 0 Or InStr(path, "ET.EXE") > 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Restores a remembered login. It reads the encrypted name "nm", the password "ps" and the
    ''' flag "tf" from HKCU\bjnmpr, creating the key if it is missing, and signs in only when the
    ''' flag is True.
    ''' </summary>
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
        ' If the registry read throws, ps1 keeps its default False, so no login is attempted.
        If ps1 = False Then
        Else
            Dim ad As New Talsanix.obtanor.SessionClient
            ad.CookieContainer = LoginState.cc
            Dim str As String
            ' GetCode runs on the same cookie container before LoginSimple, so both requests share
            ' the session cookies held in LoginState.cc.
            str = ad.GetCode()
            Dim sre As Talsanix.obtanor.AuthResult
            ' The stored password is decrypted, then hashed with sha, and sent together with the
            ' decrypted name and the machine code hash.
            sre = ad.LoginSimple(ExcelReceiptHelper.decrypt(nm), sha(ExcelReceiptHelper.decrypt(ps)), ExcelReceiptHelper.GetMachineCodeHash())
            ' An empty AuthError means success: the login flag, user name and expiry date are
            ' stored. Any other value leaves them untouched.
            If sre.AuthError = "" Then
                LoginState.adtf = True
                vpnm = sre.UserName
                vpda = sre.ExpiryDate
            Else
            End If

        End If

    End Sub
    ''' <summary>
    ''' Returns the Base64 text of the SHA-1 hash of the UTF-8 bytes of the input followed by a
    ''' fixed suffix. SHA-1 yields 20 bytes, so the result is always 28 characters.
    ''' </summary>
    Private Function sha(ByVal st As String) As String

        Dim bys() As Byte
        bys = System.Text.Encoding.UTF8.GetBytes(st + "PASSWORD_SALT_PLACEHOLDER")
        Dim m As New System.Security.Cryptography.SHA1Managed
        bys = m.ComputeHash(bys)

        '将hash值转换为字符串  
        st = Convert.ToBase64String(bys)
        Return st

    End Function
    Private Sub CheckForUpdate()

        ' The offered version list is written to the uphl116 subfolder, separate from the
        ' installed ver.xml that ReadInstalledVersion reads from the install folder itself.
        Dim offerFolder As String = InstallFolder() & "\uphl116"
        Dim offered As Remote.Update.UpdateInfo
        ' Created before the Try so that the Catch can record the exception text in UpdateError.
        offered = New Remote.Update.UpdateInfo
        Dim installed As VersionInfo

        Try
            Using client As Remote.Update.UpdateClient = New Remote.Update.UpdateClient
                client.CheckUpdate()
                offered = client.ListUpdates()

            End Using

        Catch ex As Exception

            offered.UpdateError = ex.ToString
        End Try

        installed = ReadInstalledVersion()
        ' The updater runs only when the check raised nothing (UpdateError empty) and the offered
        ' version is numerically higher.
        If offered.UpdateError = "" Then
            ' Val reads the leading number. An installed "1.15" against an offered "1.16" compares
            ' 1.15 < 1.16 and starts an update; an equal or lower offer does nothing.
            If Val(installed.Version) < Val(offered.Version) Then
                ' CreateDirectory does nothing if the folder already exists, so the save below
                ' always has a target folder.
                My.Computer.FileSystem.CreateDirectory(offerFolder)
                ' The updater is launched only after the offered list is saved; a failed save
                ' returns False and nothing starts.
                If WriteOfferedVersion(offered) Then
                    Try
                        Dim process As New System.Diagnostics.Process()
                        process.StartInfo.FileName = InstallFolder() & "\upd.EXE"
                        process.StartInfo.Verb = "Open"
                        process.Start()
                    Catch ex As Exception
                        MsgBox("找不到自动更新程序8882")
                    End Try
                End If
            Else

            End If
        Else

        End If
    End Sub
    ''' <summary>
    ''' Writes the offered version as XML: a root "up" with bb (version) and sm (summary)
    ''' attributes, plus one "cn" child per file carrying name, size, bb and url. This is the same
    ''' layout ReadInstalledVersion parses. Any exception, including a Nothing Files array, makes it
    ''' return False.
    ''' </summary>
    Private Function WriteOfferedVersion(ByVal offered As Remote.Update.UpdateInfo) As Boolean
        Try
            Dim document As New XmlDocument
            Dim xml As String = "<?xml version=""1.0"" encoding=""UTF-8""?><up/>"
            document.LoadXml(xml)
            Dim root As XmlNode
            root = document.SelectSingleNode("up")

            Dim rootElement As XmlElement = root

            rootElement.SetAttribute("bb", offered.Version)
            rootElement.SetAttribute("sm", offered.Summary)


            For Each file As Remote.Update.UpdateFile In offered.Files


                Dim fileElement As XmlElement = document.CreateElement("cn")
                fileElement.SetAttribute("name", file.name)
                fileElement.SetAttribute("size", file.size)
                fileElement.SetAttribute("bb", file.Version)
                fileElement.SetAttribute("url", file.url)
                root.AppendChild(fileElement)

            Next

            ' Overwrites uphl116\ver.xml under the install folder on every call.
            document.Save(InstallFolder() & "\uphl116\ver.xml")

        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function
    ''' <summary>
    ''' Parses ver.xml in the install folder into a VersionInfo. A load failure returns at once with
    ''' ReadError set and Version and Files left Nothing. A failure while reading attributes keeps
    ''' the entries filled so far and records the error.
    ''' </summary>
    Private Function ReadInstalledVersion() As VersionInfo
        Dim info As New VersionInfo
        info.ReadError = ""
        Dim document As New XmlDocument
        Try
            document.Load(InstallFolder() & "\ver.xml")
        Catch ex As Exception
            info.ReadError = ex.ToString
            Return info
        End Try
        Dim root As XmlNode
        root = document.SelectSingleNode("up")
        Dim children As XmlNodeList = root.ChildNodes
        Try
            Dim rootElement As XmlElement = root
            info.Version = rootElement.GetAttribute("bb")
            info.Summary = rootElement.GetAttribute("sm")
            Dim index As Int16 = 0

            For Each child As XmlNode In children
                ' The array grows by one slot per child, so three "cn" nodes yield Files(0) to
                ' Files(2). With no children, Files stays Nothing.
                ReDim Preserve info.Files(index)
                Dim element As XmlElement
                ' A child node that is not an element fails this conversion, which ends the loop
                ' through the Catch.
                element = child

                info.Files(index).Version = element.GetAttribute("bb")
                info.Files(index).name = element.GetAttribute("name")
                info.Files(index).url = element.GetAttribute("url")
                ' Val turns a missing or non-numeric size into 0.
                info.Files(index).size = Val(element.GetAttribute("size"))
                index += 1
            Next


        Catch ex As Exception
            info.ReadError = ex.ToString

        End Try
        Return info
    End Function
    ''' <summary>
    ''' Returns the "path" value under HKCU\bjnmpr, creating the key if it does not exist. The
    ''' hard-coded folder survives only if opening or reading the key throws; otherwise whatever
    ''' GetValue returns replaces it.
    ''' </summary>
    Private Function InstallFolder() As String
        Dim folder As String = ""
        folder = "D:\我的编程\excexc\pbzpr\pbzpr\bin\Debug"
        Try
            Dim currentUser As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
            Dim key As Microsoft.Win32.RegistryKey = currentUser.OpenSubKey("bjnmpr", True)
            If key Is Nothing Then
                key = currentUser.CreateSubKey("bjnmpr")
            End If

            folder = key.GetValue("path")
        Catch ex As Exception

        End Try
        Return folder
    End Function
    ''' <summary>
    ''' Result of ReadInstalledVersion. ReadError is empty on success and holds the exception text
    ''' otherwise.
    ''' </summary>
    Public Structure VersionInfo

        Public ReadError As String
        Public Version As String
        Public Summary As String
        Public Files() As FileEntry
    End Structure
    ''' <summary>
    ''' One file entry, taken from a "cn" node of the version XML.
    ''' </summary>
    Public Structure FileEntry
        Public name As String
        Public Version As String
        Public url As String
        Public size As Long
    End Structure
End Class
