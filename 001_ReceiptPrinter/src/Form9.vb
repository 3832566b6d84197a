''' <summary>
''' Lets the user pick a content kind (list index 0 to 4) and a format for it, then writes the
''' choice back to the public fields. Load lays the kind-specific controls over each other, selects
''' the saved kind so the list's change handler shows the matching controls, and then
''' ShowSavedFormat restores the saved format into them. ContentVariant is always a combo index,
''' while Digits means a decimal-place count for kind 1 and a unit index for kind 2. Save rereads
''' every value from the controls; Cancel changes none of the fields.
''' </summary>
Public Class Form9
    Public ContentKind As Short
    Public ContentVariant As Short
    Public Digits As Short
    Public DataTypeLocked As Boolean
    Private Sub Form9_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Index 0 gives each combo a selection even when ShowSavedFormat restores nothing into it.
        TextFormatCombo.SelectedIndex = 0
        NumberFormatCombo.SelectedIndex = 0
        CurrencyFormatCombo.SelectedIndex = 0
        DateFormatCombo.SelectedIndex = 0
        BooleanFormatCombo.SelectedIndex = 0
        Call HideFormatBoxes()
        ' All format combos share one slot, and the digit controls share another, so only the
        ' visible set shows in each place.
        NumberFormatCombo.Top = TextFormatCombo.Top
        CurrencyFormatCombo.Top = TextFormatCombo.Top
        DateFormatCombo.Top = TextFormatCombo.Top
        BooleanFormatCombo.Top = TextFormatCombo.Top
        HighestDigitLabel.Location = DecimalPlacesLabel.Location
        DigitUnitCombo.Location = DecimalPlacesUpDown.Location
        ' Unit index 1 stays unless a saved currency format overrides it below.
        DigitUnitCombo.SelectedIndex = 1
        ' Moving off the initial -1 fires ListBox1_SelectedIndexChanged, which reveals this kind's
        ' controls before the saved values are put in.
        ListBox1.SelectedIndex = ContentKind
        If DataTypeLocked Then
            ListBox1.Enabled = False
        End If ' 如果该项目以存在 只可修改 

        Call ShowSavedFormat(ContentKind, ContentVariant, Digits)

    End Sub
    Private Sub HideFormatBoxes()
        TextFormatCombo.Visible = False
        NumberFormatCombo.Visible = False
        CurrencyFormatCombo.Visible = False
        DateFormatCombo.Visible = False
        BooleanFormatCombo.Visible = False
        DecimalPlacesLabel.Visible = False
        DecimalPlacesUpDown.Visible = False
        HighestDigitLabel.Visible = False
        DigitUnitCombo.Visible = False
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

        ' Hiding first leaves only the new kind's controls, since all sets overlap.
        Call HideFormatBoxes()
        Select Case ListBox1.SelectedIndex
            Case 0
                TextFormatCombo.Visible = True
            Case 1
                NumberFormatCombo.Visible = True
                DecimalPlacesLabel.Visible = True
                DecimalPlacesUpDown.Visible = True
            Case 2
                CurrencyFormatCombo.Visible = True
                HighestDigitLabel.Visible = True
                DigitUnitCombo.Visible = True
            Case 3
                DateFormatCombo.Visible = True
            Case 4
                BooleanFormatCombo.Visible = True
        End Select

    End Sub

    ''' <summary>
    ''' For example, kind 2, formatIndex 1, digits 3 selects currency item 1 and unit item 3.
    ''' </summary>
    Private Sub ShowSavedFormat(ByVal kind As Short, ByVal formatIndex As Short, ByVal digits As Short)
        Select Case kind
            Case 0
                TextFormatCombo.SelectedIndex = formatIndex
            Case 1
                NumberFormatCombo.SelectedIndex = formatIndex
                DecimalPlacesUpDown.Value = digits
            Case 2
                CurrencyFormatCombo.SelectedIndex = formatIndex
                DigitUnitCombo.SelectedIndex = digits
            Case 3
                DateFormatCombo.SelectedIndex = formatIndex
            Case 4
                BooleanFormatCombo.SelectedIndex = formatIndex
        End Select
    End Sub

    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        ' The title becomes "ok" only on this path; Cancel closes without it.
        Me.Text = "ok"
        ContentKind = Me.ListBox1.SelectedIndex
        ' Reset so text, date and boolean kinds store 0 rather than an earlier value.
        Digits = 0
        Select Case ContentKind
            Case 0
                ContentVariant = TextFormatCombo.SelectedIndex
            Case 1
                ContentVariant = NumberFormatCombo.SelectedIndex
                ' The up-down's Decimal value is narrowed to Short.
                Digits = DecimalPlacesUpDown.Value

            Case 2
                ContentVariant = CurrencyFormatCombo.SelectedIndex
                ' A list index is stored here, matching how ShowSavedFormat reads it back.
                Digits = DigitUnitCombo.SelectedIndex

            Case 3
                ContentVariant = DateFormatCombo.SelectedIndex

            Case 4
                ContentVariant = BooleanFormatCombo.SelectedIndex

        End Select
        Me.Text = "ok"
        Me.Close()
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click

        Me.Close()

    End Sub
End Class
