''' <summary>
''' Lets the user pick one of nine text alignments from a 3×3 grid of buttons and writes the choice
''' into the StringFormat held in TextFormat. On load, the current alignment of TextFormat selects
''' and highlights the matching button. Each button click records its cell number in selectedCell
''' and moves the red highlight. OK translates the cell into LineAlignment and Alignment and sets a
''' wrapping flag from CheckBox1. Cancel closes the form without touching TextFormat, so changes
''' reach the caller only through OK.
''' </summary>
Public Class AlignmentForm
    ''' <summary>
    ''' Grid cell 1 to 9 currently chosen, read left to right and top to bottom; it stays 0 only
    ''' until Load runs.
    ''' </summary>
    Dim selectedCell As Short = 0
    ''' <summary>
    ''' Public so a caller can hand in its own StringFormat before showing the form; OK changes
    ''' whichever object is referenced here in place rather than creating a new one.
    ''' </summary>
    Public TextFormat As New System.Drawing.StringFormat

    ''' <summary>
    ''' Each of the nine click handlers follows the same order: record the cell, clear every
    ''' highlight, then mark its own button, so exactly one button is red afterwards.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        selectedCell = 1
        ClearHighlights()
        Button1.BackColor = Color.Red
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        selectedCell = 2
        ClearHighlights()
        Button2.BackColor = Color.Red
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        selectedCell = 3
        ClearHighlights()
        Button3.BackColor = Color.Red
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        selectedCell = 4
        ClearHighlights()
        Button4.BackColor = Color.Red
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        selectedCell = 5
        ClearHighlights()
        Button5.BackColor = Color.Red
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        selectedCell = 6
        ClearHighlights()
        Button6.BackColor = Color.Red
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        selectedCell = 7
        ClearHighlights()
        Button7.BackColor = Color.Red
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        selectedCell = 8
        ClearHighlights()
        Button8.BackColor = Color.Red
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        selectedCell = 9
        ClearHighlights()
        Button9.BackColor = Color.Red
    End Sub
    ''' <summary>
    ''' Resets all nine buttons to the form's own background colour, removing the red marker left by
    ''' the previous choice.
    ''' </summary>
    Private Sub ClearHighlights()
        Button1.BackColor = Me.BackColor
        Button2.BackColor = Me.BackColor
        Button3.BackColor = Me.BackColor
        Button4.BackColor = Me.BackColor
        Button5.BackColor = Me.BackColor


        Button6.BackColor = Me.BackColor
        Button7.BackColor = Me.BackColor
        Button8.BackColor = Me.BackColor
        Button9.BackColor = Me.BackColor
    End Sub

    ''' <summary>
    ''' Closes without writing TextFormat, leaving the caller's format exactly as it was.
    ''' </summary>
    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub
    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        ' Only this path sets the caption to "ok", so after the form closes, Text tells an OK
        ' close apart from a Cancel.
        Me.Text = "ok"
        ' The cell number encodes row and column. Row (n-1)\3 picks LineAlignment (vertical) and
        ' column (n-1) Mod 3 picks Alignment (horizontal), each in the order Near, Center, Far.
        ' For example, cell 6 gives row 1 and column 2, so the text is centred vertically and set
        ' Far horizontally.
        Select Case selectedCell
            Case 1
                TextFormat.LineAlignment = Drawing.StringAlignment.Near
                TextFormat.Alignment = Drawing.StringAlignment.Near
            Case 2
                TextFormat.LineAlignment = Drawing.StringAlignment.Near
                TextFormat.Alignment = Drawing.StringAlignment.Center
            Case 3
                TextFormat.LineAlignment = Drawing.StringAlignment.Near
                TextFormat.Alignment = Drawing.StringAlignment.Far
            Case 4
                TextFormat.LineAlignment = Drawing.StringAlignment.Center
                TextFormat.Alignment = Drawing.StringAlignment.Near
            Case 5
                TextFormat.LineAlignment = Drawing.StringAlignment.Center
                TextFormat.Alignment = Drawing.StringAlignment.Center
            Case 6
                TextFormat.LineAlignment = Drawing.StringAlignment.Center
                TextFormat.Alignment = Drawing.StringAlignment.Far
            Case 7
                TextFormat.LineAlignment = Drawing.StringAlignment.Far
                TextFormat.Alignment = Drawing.StringAlignment.Near
            Case 8
                TextFormat.LineAlignment = Drawing.StringAlignment.Far
                TextFormat.Alignment = Drawing.StringAlignment.Center
            Case 9
                TextFormat.LineAlignment = Drawing.StringAlignment.Far
                TextFormat.Alignment = Drawing.StringAlignment.Far
        End Select
        ' Assignment replaces all existing flags rather than adding one. When checked, output is
        ' limited to whole lines; when unchecked, wrapping is turned off.
        If Me.CheckBox1.Checked Then
            TextFormat.FormatFlags = Drawing.StringFormatFlags.LineLimit
        Else
            TextFormat.FormatFlags = Drawing.StringFormatFlags.NoWrap
        End If

        Me.Close()
    End Sub

    Private Sub AlignmentForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The field initializer already creates a StringFormat, so this centred default applies
        ' only when a caller has set TextFormat to Nothing.
        If TextFormat Is Nothing Then
            TextFormat = New Drawing.StringFormat
            TextFormat.LineAlignment = Drawing.StringAlignment.Center
            TextFormat.Alignment = Drawing.StringAlignment.Center
        End If
        ' StringAlignment has just three values, so one branch always matches and selectedCell ends between 1
        ' and 9.
        If TextFormat.LineAlignment = Drawing.StringAlignment.Near And TextFormat.Alignment = Drawing.StringAlignment.Near Then
            selectedCell = 1
            Button1.BackColor = Color.Red
        ElseIf TextFormat.LineAlignment = Drawing.StringAlignment.Near And TextFormat.Alignment = Drawing.StringAlignment.Center Then
            selectedCell = 2
            Button2.BackColor = Color.Red
        ElseIf TextFormat.LineAlignment = Drawing.StringAlignment.Near And TextFormat.Alignment = Drawing.StringAlignment.Far Then
            selectedCell = 3
            Button3.BackColor = Color.Red
        ElseIf TextFormat.LineAlignment = Drawing.StringAlignment.Center And TextFormat.Alignment = Drawing.StringAlignment.Near Then
            selectedCell = 4
            Button4.BackColor = Color.Red
        ElseIf TextFormat.LineAlignment = Drawing.StringAlignment.Center And TextFormat.Alignment = Drawing.StringAlignment.Center Then
            selectedCell = 5
            Button5.BackColor = Color.Red
        ElseIf TextFormat.LineAlignment = Drawing.StringAlignment.Center And TextFormat.Alignment = Drawing.StringAlignment.Far Then
            selectedCell = 6
            Button6.BackColor = Color.Red
        ElseIf TextFormat.LineAlignment = Drawing.StringAlignment.Far And TextFormat.Alignment = Drawing.StringAlignment.Near Then
            selectedCell = 7
            Button7.BackColor = Color.Red
        ElseIf TextFormat.LineAlignment = Drawing.StringAlignment.Far And TextFormat.Alignment = Drawing.StringAlignment.Center Then
            selectedCell = 8
            Button8.BackColor = Color.Red
        ElseIf TextFormat.LineAlignment = Drawing.StringAlignment.Far And TextFormat.Alignment = Drawing.StringAlignment.Far Then
            selectedCell = 9
            Button9.BackColor = Color.Red
        End If
        ' This is an exact equality test, so a format carrying LineLimit together with other flags
        ' leaves the box unchanged, and nothing here clears it.
        If TextFormat.FormatFlags = Drawing.StringFormatFlags.LineLimit Then
            Me.CheckBox1.Checked = True
        End If
    End Sub
End Class
