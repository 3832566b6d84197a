Partial Public Class ReceiptRibbon
    ''' <summary>
    ''' The host calls this first. The add-in takes the host's spreadsheet application as its own
    ''' and as 001's (ThisAddIn fills Globals.ThisAddIn, which ReceiptData.app reads), without
    ''' starting 001's ribbon.
    ''' </summary>
    Public Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As AddInDesignerObjects.ext_ConnectMode, ByVal AddInInst As Object, ByRef custom As System.Array) Implements AddInDesignerObjects.IDTExtensibility2.OnConnection
        Dim addIn As New ThisAddIn(Application)
        Connect(Application)
    End Sub

    ' A method of its own: Mono may run ReceiptData's initializer as soon as a method using it is compiled.
    Private Sub Connect(ByVal app As Excel.Application)
        ExcelReceiptHelper.app = app
        ReceiptData.app = app
        AddHandler app.WindowActivate, AddressOf Application_WindowActivate
        AddHandler app.SheetSelectionChange, AddressOf Application_SheetSelectionChange
        StyleTemplateMenu()
        PrintMenu.BuildTemplateMenu()
        setad()
        Dim background As New Threading.Thread(AddressOf BackgroundProcess)
        background.IsBackground = True
        background.Start()
    End Sub
End Class
