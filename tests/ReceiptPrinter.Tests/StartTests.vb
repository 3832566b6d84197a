Imports Microsoft.Office.Tools.Ribbon

Public Class StartTests
    Inherits AddInTest

    <Fact>
    Sub StartupBuildsTheRibbonAndTheTemplateMenu()
        ' A template is saved before Startup, so the menu built then already lists it.
        Dim app = Fresh()
        ReceiptData.SaveNewReceiptData("票据1", "<pbzpr/>")
        Dim ribbon As RibbonBase = New ThisAddIn(app).Startup()

        Assert.Equal("小菜鸟票据", ribbon.Tabs(0).Label)
        Dim labels = ribbon.Tabs(0).Groups.SelectMany(Function(g) g.Items).Select(Function(b) b.Label)
        ' The seven buttons appear in this order across all groups.
        Assert.Equal({"打印票据", "新增模板", "修改模板", "下载模板", "模板订制", "关于小菜鸟", "软件帮助"}, labels)
        Assert.Equal({"票据1"}, PrintMenu.TemplateMenu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
    End Sub

    <Fact>
    Sub PrintWithoutTemplatesSaysSo()
        Dim app = Fresh()
        Dim ribbon As RibbonBase = New ThisAddIn(app).Startup()
        ' The first button of the first group is the print button; with no templates, clicking it
        ' only shows a message.
        Dim print = ribbon.Tabs(0).Groups(0).Items.OfType(Of RibbonButton).First()
        Assert.Equal({"提示：您没有票据模板。"}, Answering(AddressOf print.PerformClick))
    End Sub
End Class
