Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' The Excel add-in's start. The host creates it with its spreadsheet application, as VSTO does,
''' then calls Startup and shows the ribbon it returns.
''' </summary>
Public Class ThisAddIn
    Public ReadOnly Application As Excel.Application

    Public Sub New(ByVal application As Excel.Application)
        Me.Application = application
        Globals.ThisAddIn = Me
    End Sub

    Public Function Startup() As RibbonBase
        Globals.Factory = New Microsoft.Office.Tools.Excel.ApplicationFactory
        PrintMenu.BuildTemplateMenu()
        Return New ThisRibbonCollection(Globals.Factory.GetRibbonFactory()).ReceiptRibbon
    End Function
End Class

Friend NotInheritable Class Globals
    Friend Shared ThisAddIn As ThisAddIn
    Friend Shared Factory As Microsoft.Office.Tools.Excel.ApplicationFactory
End Class
