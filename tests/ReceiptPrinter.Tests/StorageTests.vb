''' <summary>
''' Checks that templates are kept in a data sheet of the workbook. Names are listed in saving
''' order, Nothing is returned when there are none, and a 70000-character template reads back whole.
''' A rename keeps its place in the list, and deleting one leaves the others intact. The data sheet
''' is hidden and protected, the active sheet stays active, and the stored cell text differs from
''' the template text.
''' </summary>
Public Class StorageTests
    Inherits AddInTest

    <Fact>
    Sub TemplatesAreStoredRenamedAndDeletedInTheDataSheet()
        Fresh()
        Assert.Null(ReceiptData.ListReceiptNames())
        Assert.True(ReceiptData.SaveNewReceiptData("票据1", "<a>甲</a>"))
        Assert.True(ReceiptData.SaveNewReceiptData("票据2", New String("x"c, 70000)))
        Assert.Equal({"票据1", "票据2"}, ReceiptData.ListReceiptNames())
        Assert.Equal(New String("x"c, 70000), ReceiptData.ReadReceiptData("票据2"))

        Assert.True(ReceiptData.SaveReceiptData("收据", "票据1", "<b/>"))
        Assert.Equal({"收据", "票据2"}, ReceiptData.ListReceiptNames())
        Assert.Equal("<b/>", ReceiptData.ReadReceiptData("收据"))

        Assert.True(ReceiptData.DeleteReceiptData("收据"))
        Assert.Equal({"票据2"}, ReceiptData.ListReceiptNames())
        Assert.Equal(New String("x"c, 70000), ReceiptData.ReadReceiptData("票据2"))
    End Sub

    <Fact>
    Sub TheDataSheetIsHiddenProtectedAndLeavesTheActiveSheet()
        Dim app = Fresh()
        Dim first = app.ActiveSheet
        ReceiptData.SaveNewReceiptData("票据1", "<a/>")
        Dim sh = app.Worksheets(ReceiptData.DataSheetName)
        Assert.Equal(Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden, sh.Visible)
        Assert.True(sh.ProtectContents)
        Assert.Same(first, app.ActiveSheet)
        Assert.NotEqual("<a/>", ReceiptData.ReadSheetCell(sh, 3, 2))
    End Sub
End Class
