Imports System.IO
Imports System.Threading
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' 003, the COM add-in for WPS, connected to a workbook as the host does, with the web-service
''' stand-in running and an install folder of its own in the registry.
''' </summary>
Public Class SelnevelTests
    Inherits AddInTest
    Implements IClassFixture(Of ServiceStandIn)

    ''' <summary>
    ''' Shared by every test in the class; its Log gains a line for each ad ping the add-in sends.
    ''' </summary>
    Private ReadOnly stand As ServiceStandIn
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets a fresh install folder.
    ''' </summary>
    Private ReadOnly install As String = Path.Combine(Path.GetTempPath(), "inst" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Carries only an Id, which is enough to pick a button in GetRibbonImage and
    ''' GetRibbonOnAction.
    ''' </summary>
    Private Class Control
        Implements IRibbonControl
        Public Property Id As String Implements IRibbonControl.Id
    End Class

    ''' <summary>
    ''' Points the registry at the install folder and puts an executable upd.EXE there that leaves a
    ''' started file beside itself, so a launch of the updater can be seen afterwards.
    ''' </summary>
    Public Sub New(ByVal stand As ServiceStandIn)
        Me.stand = stand
        Directory.CreateDirectory(install)
        File.WriteAllText(Path.Combine(install, "upd.EXE"), "#!/bin/sh" & vbLf & "touch ""$(dirname ""$0"")/started""" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(install, "upd.EXE") & """").WaitForExit()
        My.Computer.Registry.CurrentUser.CreateSubKey("bjnmpr").SetValue("path", install)
    End Sub

    ''' <summary>
    ''' Connects a new ReceiptRibbon to a new workbook whose install folder has the version given,
    ''' and waits for its background work (the ad ping and the update check) to be done.
    ''' </summary>
    Private Function Connect(ByVal installed As String) As Excel.Application
        File.WriteAllText(Path.Combine(install, "ver.xml"), "<up bb=""" & installed & """ sm=""installed""><cn name=""ReceiptPrinter.dll"" bb=""" & installed & """ /></up>")
        ' Lines already logged are counted first, so the wait below reacts only to this
        ' connection's ping.
        Dim pings = If(File.Exists(stand.Log), File.ReadAllLines(stand.Log).Length, 0)
        Dim app As New Excel.Application
        For r As Integer = 1 To 6
            app.ActiveSheet.Cells(r, 1) = "item" & r
        Next
        ' OnConnection takes this array by reference, so it must be a variable.
        Dim custom As Array = New Object() {}
        Call New selnevel.ReceiptRibbon().OnConnection(app, AddInDesignerObjects.ext_ConnectMode.ext_cm_Startup, Nothing, custom)
        ' Waits at most 100 × 100 ms = 10 s for a new ping line.
        For i As Integer = 1 To 100
            If File.Exists(stand.Log) AndAlso File.ReadAllLines(stand.Log).Length > pings Then Exit For
            Thread.Sleep(100)
        Next
        ' The update check leaves no mark of its own, so an extra second is allowed for it.
        Thread.Sleep(1000)
        Return app
    End Function

    <Fact>
    Sub OnConnectionTakesTheApplicationAndStartsTheBackgroundWork()
        ' Encrypted credentials and the tf flag are stored before connecting, and tf is set back
        ' to False right after.
        Dim store = My.Computer.Registry.CurrentUser.CreateSubKey("bjnmpr")
        store.SetValue("nm", selnevel.ExcelReceiptHelper.encrypt("用户"))
        store.SetValue("ps", selnevel.ExcelReceiptHelper.encrypt("密码"))
        store.SetValue("tf", True)
        Dim app = Connect("9.0")
        store.SetValue("tf", False)
        Assert.Same(app, selnevel.ExcelReceiptHelper.app)
        Assert.Same(app, ReceiptData.app)
        Assert.False(selnevel.LoginState.adtf)
        Assert.Equal(Color.SteelBlue, PrintMenu.TemplateMenu.BackColor)
        ' The last ping line ends with this machine's code hash, and the hash is the same on each
        ' call.
        Assert.EndsWith("cpu=" & selnevel.ExcelReceiptHelper.GetMachineCodeHash(), File.ReadAllLines(stand.Log).Last())
        Assert.Equal(selnevel.ExcelReceiptHelper.GetMachineCodeHash(), selnevel.ExcelReceiptHelper.GetMachineCodeHash())

        ' The template menu is refilled when a window is activated, not when a template is saved.
        ReceiptData.SaveNewReceiptData("票据1", "<a/>")
        app.OnWindowActivate()
        Assert.Equal({"票据1"}, PrintMenu.TemplateMenu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
        ' With 9.0 installed, no update folder is written.
        Assert.False(Directory.Exists(Path.Combine(install, "uphl116")))
    End Sub

    <Fact>
    Sub SelectingWholeRowsPopsUpThePrintMenu()
        Dim app = Connect("9.0")
        Dim shown As New List(Of Boolean)
        ' Selects a range, records whether the menu showed, then hides it so the next pick starts
        ' hidden.
        Dim pick = Sub(r As Excel.Range)
                       r.Select()
                       shown.Add(PrintMenu.TemplateMenu.Visible)
                       PrintMenu.TemplateMenu.Hide()
                   End Sub
        ' Before any template exists, whole rows show nothing. After that, only the whole-row pick
        ' shows the menu, not a block of cells or a single cell.
        pick(Excel.Range.Of(app.ActiveSheet, 2, 1, 5, 1).EntireRow)
        ReceiptData.SaveNewReceiptData("票据1", "<a/>")
        app.OnWindowActivate()
        pick(Excel.Range.Of(app.ActiveSheet, 2, 1, 5, 1).EntireRow)
        pick(Excel.Range.Of(app.ActiveSheet, 2, 1, 5, 4))
        pick(Excel.Range.Of(app.ActiveSheet, 3, 2, 3, 2))
        Assert.Equal({False, True, False, False}, shown)
    End Sub

    <Fact>
    Sub ANewerVersionIsWrittenForTheUpdaterWhichIsStarted()
        ' With 1.0 installed, the offered ver.xml is copied into uphl116 and upd.EXE is started.
        Connect("1.0")
        Dim offered As New Xml.XmlDocument
        offered.Load(Path.Combine(install, "uphl116", "ver.xml"))
        Assert.Equal({"2.5", "新版本"}, {offered.DocumentElement.GetAttribute("bb"), offered.DocumentElement.GetAttribute("sm")})
        Dim files = offered.DocumentElement.ChildNodes.Cast(Of Xml.XmlElement)().ToList()
        Assert.Equal({"ReceiptPrinter.dll", "帮助.txt"}, files.Select(Function(f) f.GetAttribute("name")))
        Assert.Equal({"2.5", "1.0"}, files.Select(Function(f) f.GetAttribute("bb")))
        ' These are the sizes the update service lists, not byte counts.
        Assert.Equal({"3", "1"}, files.Select(Function(f) f.GetAttribute("size")))
        Assert.StartsWith("http://127.0.0.1:8765/files/", files(0).GetAttribute("url"))
        Assert.True(File.Exists(Path.Combine(install, "started")))
    End Sub

    <Fact>
    Sub TheRibbonIsGivenOnlyInWpsWithAnImageForEachButton()
        Dim ribbon As New selnevel.ReceiptRibbon
        ' The ribbon id passed here gets no custom UI.
        Assert.Null(ribbon.GetCustomUI("Microsoft.Excel.Workbook"))
        For Each id In {"bn1", "adbj", "edbj", "add", "adz", "abj", "ahl"}
            Assert.IsType(Of Bitmap)(ribbon.GetRibbonImage(New Control With {.Id = id}))
        Next
        ' An id outside the seven buttons gets no image.
        Assert.Null(ribbon.GetRibbonImage(New Control With {.Id = "other"}))

        ' The host loads the add-in under mono and prints one line per button. Seven lines are
        ' read from it before it is killed.
        Dim host = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WpsHost.exe") & """ --com """ & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "selnevel.dll") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim buttons As New List(Of String)
        While buttons.Count < 7
            buttons.Add(host.StandardOutput.ReadLine())
        End While
        host.Kill()
        Assert.Equal({"button bn1 打印票据 with image", "button adbj 新增模板 with image", "button edbj 修改模板 with image", "button add 下载模板 with image",
                      "button adz 模板订制 with image", "button abj 关于小菜鸟 with image", "button ahl 软件帮助 with image"}, buttons)
    End Sub

    <Fact>
    Sub TheButtonsOpenTheirForms()
        Connect("9.0")
        Dim ribbon As New selnevel.ReceiptRibbon
        Dim opened As New List(Of String)
        ' Answering runs the actions and hands each opened form to the second delegate. It returns
        ' the text of each message shown.
        Dim said = Answering(Sub()
                                 ribbon.GetRibbonOnAction(New Control With {.Id = "edbj"})
                                 ribbon.GetRibbonOnAction(New Control With {.Id = "adbj"})
                                 ribbon.GetRibbonOnAction(New Control With {.Id = "abj"})
                             End Sub,
                             Sub(f)
                                 opened.Add(f.GetType().Name & " " & f.Text)
                                 f.Close()
                             End Sub)
        ' edbj only reports that no template exists, because Connect saves none.
        Assert.Equal({"您还没有票据票据，请点新增票据。"}, said)
        Assert.Equal({"TemplateDesignerForm 新增票据模板—票据1", "Form8 关于小菜鸟票据软件"}, opened)
    End Sub

    <Fact>
    Sub TheWebPageButtonsHandTheirAddressesToTheBrowser()
        ' The fake browser appends its argument to opened, and BROWSER points to it, so each page
        ' the add-in opens is recorded.
        Dim opened = Path.Combine(install, "opened")
        Dim browser = Path.Combine(install, "browser")
        File.WriteAllText(browser, "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & opened & """" & vbLf)
        Process.Start("chmod", "+x """ & browser & """").WaitForExit()
        Environment.SetEnvironmentVariable("BROWSER", browser)
        ' One page is opened from the VSTO ribbon's 下载模板 button, the other from the COM ribbon's
        ' add action.
        Dim ribbon As Microsoft.Office.Tools.Ribbon.RibbonBase = New ThisAddIn(Fresh()).Startup()
        ribbon.Tabs(0).Groups.SelectMany(Function(g) g.Items).OfType(Of Microsoft.Office.Tools.Ribbon.RibbonButton).First(Function(b) b.Label = "下载模板").PerformClick()
        Call New selnevel.ReceiptRibbon().GetRibbonOnAction(New Control With {.Id = "add"})
        ' Waits up to 5 s for both addresses to be written.
        For i As Integer = 1 To 50
            If File.Exists(opened) AndAlso File.ReadAllLines(opened).Length = 2 Then Exit For
            Thread.Sleep(100)
        Next
        ' The lines are sorted because the two opens may finish in either order.
        Assert.Equal({"http://receipt-templates.example/mb.aspx", "http://receipt-tool.example/mb.aspx"}, File.ReadAllLines(opened).OrderBy(Function(l) l))
    End Sub
End Class
