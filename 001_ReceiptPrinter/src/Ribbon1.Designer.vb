Partial Class ReceiptRibbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReceiptRibbon))
        Me.ReceiptTab = Me.Factory.CreateRibbonTab
        Me.Group1 = Me.Factory.CreateRibbonGroup
        Me.PrintButton = Me.Factory.CreateRibbonButton
        Me.Group2 = Me.Factory.CreateRibbonGroup
        Me.NewTemplateButton = Me.Factory.CreateRibbonButton
        Me.EditTemplateButton = Me.Factory.CreateRibbonButton
        Me.Group3 = Me.Factory.CreateRibbonGroup
        Me.DownloadButton = Me.Factory.CreateRibbonButton
        Me.CustomizeButton = Me.Factory.CreateRibbonButton
        Me.Group5 = Me.Factory.CreateRibbonGroup
        Me.AboutButton = Me.Factory.CreateRibbonButton
        Me.HelpButton = Me.Factory.CreateRibbonButton
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ReceiptTab.SuspendLayout()
        Me.Group1.SuspendLayout()
        Me.Group2.SuspendLayout()
        Me.Group3.SuspendLayout()
        Me.Group5.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReceiptTab
        '
        Me.ReceiptTab.Groups.Add(Me.Group1)
        Me.ReceiptTab.Groups.Add(Me.Group2)
        Me.ReceiptTab.Groups.Add(Me.Group3)
        Me.ReceiptTab.Groups.Add(Me.Group5)
        Me.ReceiptTab.Label = "小菜鸟票据"
        Me.ReceiptTab.Name = "obtanor8"
        '
        'Group1
        '
        Me.Group1.Items.Add(Me.PrintButton)
        Me.Group1.Label = "票据打印"
        Me.Group1.Name = "Group1"
        '
        'PrintButton
        '
        Me.PrintButton.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.PrintButton.Image = CType(resources.GetObject("bn1.Image"), System.Drawing.Image)
        Me.PrintButton.Label = "打印票据"
        Me.PrintButton.Name = "bn1"
        Me.PrintButton.ShowImage = True
        '
        'Group2
        '
        Me.Group2.Items.Add(Me.NewTemplateButton)
        Me.Group2.Items.Add(Me.EditTemplateButton)
        Me.Group2.Label = "设计票据模板"
        Me.Group2.Name = "Group2"
        '
        'NewTemplateButton
        '
        Me.NewTemplateButton.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.NewTemplateButton.Image = CType(resources.GetObject("adbj.Image"), System.Drawing.Image)
        Me.NewTemplateButton.Label = "新增模板"
        Me.NewTemplateButton.Name = "adbj"
        Me.NewTemplateButton.ShowImage = True
        '
        'EditTemplateButton
        '
        Me.EditTemplateButton.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.EditTemplateButton.Image = CType(resources.GetObject("edbj.Image"), System.Drawing.Image)
        Me.EditTemplateButton.Label = "修改模板"
        Me.EditTemplateButton.Name = "edbj"
        Me.EditTemplateButton.ShowImage = True
        '
        'Group3
        '
        Me.Group3.Items.Add(Me.DownloadButton)
        Me.Group3.Items.Add(Me.CustomizeButton)
        Me.Group3.Label = "模板下载与订制"
        Me.Group3.Name = "Group3"
        '
        'DownloadButton
        '
        Me.DownloadButton.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.DownloadButton.Image = CType(resources.GetObject("xz.Image"), System.Drawing.Image)
        Me.DownloadButton.Label = "下载模板"
        Me.DownloadButton.Name = "xz"
        Me.DownloadButton.ShowImage = True
        '
        'CustomizeButton
        '
        Me.CustomizeButton.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.CustomizeButton.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.CustomizeButton.Label = "模板订制"
        Me.CustomizeButton.Name = "Button2"
        Me.CustomizeButton.ShowImage = True
        '
        'Group5
        '
        Me.Group5.Items.Add(Me.AboutButton)
        Me.Group5.Items.Add(Me.HelpButton)
        Me.Group5.Label = "帮助"
        Me.Group5.Name = "Group5"
        '
        'AboutButton
        '
        Me.AboutButton.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.AboutButton.Image = CType(resources.GetObject("hlp.Image"), System.Drawing.Image)
        Me.AboutButton.Label = "关于小菜鸟"
        Me.AboutButton.Name = "hlp"
        Me.AboutButton.ShowImage = True
        '
        'HelpButton
        '
        Me.HelpButton.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.HelpButton.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.HelpButton.Label = "软件帮助"
        Me.HelpButton.Name = "Button3"
        Me.HelpButton.ShowImage = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'ReceiptRibbon
        '
        Me.Name = "pr1"
        Me.RibbonType = "Microsoft.Excel.Workbook"
        Me.Tabs.Add(Me.ReceiptTab)
        Me.ReceiptTab.ResumeLayout(False)
        Me.ReceiptTab.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()
        Me.Group2.ResumeLayout(False)
        Me.Group2.PerformLayout()
        Me.Group3.ResumeLayout(False)
        Me.Group3.PerformLayout()
        Me.Group5.ResumeLayout(False)
        Me.Group5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Group2 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents NewTemplateButton As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents EditTemplateButton As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group3 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents PrintButton As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents DownloadButton As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents AboutButton As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Protected WithEvents ReceiptTab As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents CustomizeButton As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group5 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents HelpButton As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class

<System.Diagnostics.DebuggerNonUserCode()> _
<System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0")> _
Friend NotInheritable Class ThisRibbonCollection
    Inherits Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend ReadOnly Property ReceiptRibbon() As Global.ReceiptPrinter.ReceiptRibbon
        Get
            Return Me.GetRibbon(Of Global.ReceiptPrinter.ReceiptRibbon)()
        End Get
    End Property

    Friend Sub New(ByVal factory As Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub
End Class
