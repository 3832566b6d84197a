' Handles the add-in's ribbon buttons: creating and editing receipt templates in a modal designer,
' printing through a template menu, opening web pages and showing an about dialog. Editing goes
' through a picker form, and the picker's selected name is handed to the designer before the
' designer is shown. Printing pops up a shared menu at the mouse position. Editing and printing
' each first check a shared value and stop with an information message when it is Nothing. Two
' helpers read and write a string custom property on the active workbook, and the writer relies on
' the reader to decide whether to delete first.
Imports System.Drawing.Graphics
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop.Excel

Public Class ReceiptRibbon

    Private Sub NewTemplateButton_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles NewTemplateButton.Click
        Dim designer As New TemplateDesignerForm()
        designer.ShowDialog()

    End Sub

    Private Sub EditTemplateButton_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles EditTemplateButton.Click
        ' A Nothing list is taken to mean no receipt has been saved yet, so the user is told to
        ' create one instead of being shown the picker.
        If ReceiptData.ListReceiptNames() Is Nothing Then
            MsgBox("您还没有票据票据，请点新增票据。", MsgBoxStyle.Information, "小菜鸟票据软件")
            Exit Sub
        End If
        Dim picker As New Form3()

        picker.ShowDialog()

        ' An empty SelectedName means the picker closed without a choice, so the designer opens
        ' only when a name came back.
        If picker.SelectedName <> "" Then
            Dim designer As New TemplateDesignerForm()
            ' The name is assigned before the modal ShowDialog call, which does not return until
            ' the designer closes.
            designer.TemplateName = picker.SelectedName
            designer.ShowDialog()
        End If


    End Sub

    Private Sub PrintButton_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles PrintButton.Click
        If PrintMenu.Templates Is Nothing Then
            MsgBox("提示：您没有票据模板。", MsgBoxStyle.Information, "小菜鸟票据软件")
            Exit Sub
        End If
        ' The menu appears at the current mouse position in screen coordinates, which places it
        ' next to the clicked ribbon button.
        PrintMenu.TemplateMenu.Show(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)


    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs)
        TestProperties()
    End Sub

    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs)
        MsgBox(ReadDocumentProperty("Project Name"))
    End Sub

    Private Sub TestProperties()
        '***********************************************************************
        ' TestProperties Subroutine
        '***********************************************************************
        Const PROPERTY_NAME As String = "Project Name"
        Const PROPERTY_VALUE As String = "White Papers"

        ' References the custom properties of the active workbook
        Dim workBook As Microsoft.Office.Core.DocumentProperties = _
            Globals.ThisAddIn.Application.ActiveWorkbook. _
            CustomDocumentProperties

        ' Check if document property exists. Delete if it does.
        If ReadDocumentProperty(PROPERTY_NAME) IsNot Nothing Then
            ' Deleting first means the Add below creates the property fresh instead of meeting an
            ' existing one with the same name.
            workBook(PROPERTY_NAME).Delete()
        End If

        ' Create new document property
        workBook.Add(PROPERTY_NAME, False, _
            Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, PROPERTY_VALUE)

    End Sub

    Private Function ReadDocumentProperty(ByVal propertyName As String) As String
        '***********************************************************************
        ' ReadDocumentProperty Function
        '***********************************************************************
        Dim workBook As Microsoft.Office.Core.DocumentProperties = _
                    Globals.ThisAddIn.Application.ActiveWorkbook. _
                    CustomDocumentProperties

        ' Scans the custom properties in order and returns the value of the first one whose name
        ' matches, converted to text whatever its stored type.
        For Each customDocumentProperty As Microsoft.Office.Core.DocumentProperty In workBook
            If customDocumentProperty.Name = propertyName Then
                Return customDocumentProperty.Value.ToString()
            End If
        Next
        ' Callers test the result with IsNot Nothing, so an existing property with an empty value
        ' still counts as present.
        Return Nothing
    End Function

    Private Sub DownloadButton_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles DownloadButton.Click
        ' Process.Start given a web address opens it in the system's default browser.
        System.Diagnostics.Process.Start("http://receipt-tool.example/mb.aspx")
    End Sub

    Private Sub AboutButton_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles AboutButton.Click
        Dim about As New Form8
        about.ShowDialog()
        ' The about form is disposed as soon as its modal dialog closes.
        about.Dispose()

    End Sub

    Private Sub CustomizeButton_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles CustomizeButton.Click
        System.Diagnostics.Process.Start("http://receipt-tool.example/dzpr.aspx")
    End Sub

    Private Sub HelpButton_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles HelpButton.Click
        System.Diagnostics.Process.Start("http://receipt-tool.example/help/xclsy.aspx")

    End Sub
End Class
