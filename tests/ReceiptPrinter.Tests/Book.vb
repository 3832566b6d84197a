Imports System.Collections.Generic
Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The base of tests that use the add-in's modules: ReceiptData's initializer reads
''' Globals.ThisAddIn, and Mono may run it as soon as a test method that uses it is compiled.
''' </summary>
Public MustInherit Class AddInTest
    Protected Sub New()
        If Globals.ThisAddIn Is Nothing Then
            Dim addIn As New ThisAddIn(New Excel.Application)
        End If
    End Sub
End Class

''' <summary>
''' Test helpers: the add-in started on a new workbook, and answers to the dialogs it opens.
''' </summary>
Module Book
    ''' <summary>
    ''' Starts the add-in as the host does, on a new workbook whose first sheet holds the rows.
    ''' </summary>
    Function Fresh(ParamArray rows()() As Object) As Excel.Application
        Dim app As New Excel.Application
        For r As Integer = 0 To rows.Length - 1
            For c As Integer = 0 To rows(r).Length - 1
                app.ActiveSheet.Cells(r + 1, c + 1) = rows(r)(c)
            Next
        Next
        Dim addIn As New ThisAddIn(app)
        ReceiptData.app = app
        PrintMenu.BuildTemplateMenu()
        Return app
    End Function

    ''' <summary>
    ''' The add-in on a workbook of 7 rows under a header (name, qty, price, date), with
    ''' rows 2 to 8 selected.
    ''' </summary>
    Function SelectRows() As Excel.Application
        Dim rows As New List(Of Object())
        rows.Add({"name", "qty", "price", "date"})
        For i As Integer = 1 To 7
            rows.Add({"item" & i, CDbl(i), i * 1.5, "2024-01-0" & i})
        Next
        Dim app = Fresh(rows.ToArray())
        Excel.Range.Of(app.ActiveSheet, 2, 1, 8, 4).Select()
        Return app
    End Function

    ''' <summary>
    ''' Runs the action; each dialog it opens is handed to answer (which closes it), and the
    ''' message boxes' texts are returned.
    ''' </summary>
    Function Answering(ByVal action As Action, Optional ByVal answer As Action(Of Form) = Nothing) As List(Of String)
        Dim said As New List(Of String)
        Dim seen As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If Not f.Visible OrElse Not seen.Add(f) Then Continue For
                                   Dim text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   If text IsNot Nothing Then
                                       said.Add(text.GetValue(f))
                                       f.Close()
                                   ElseIf answer Is Nothing Then
                                       f.Close()
                                   Else
                                       f.BeginInvoke(answer, f)
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return said
    End Function

    ''' <summary>
    ''' Clicks a control as the mouse does (the forms' rounded buttons are plain controls).
    ''' </summary>
    Sub Click(ByVal c As Control)
        Raise(c, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Raises one of a control's events as Windows Forms does, through its On... method.
    ''' </summary>
    Sub Raise(ByVal c As Control, ByVal onEvent As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub
End Module
