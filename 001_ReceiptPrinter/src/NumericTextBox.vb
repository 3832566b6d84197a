Public Class NumericTextBox
    Private _numericMode As Short

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Property NumericMode() As Short
        Get
            Return _numericMode
        End Get
        Set(ByVal value As Short)
            _numericMode = value
        End Set
    End Property

    Private Sub NumericTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        If NumericMode = 1 And Not Me.Focused Then
            ' Text set while the user types in the box is left as typed. Setting Text raises
            ' TextChanged again, and rewriting only when the text differs stops the recursion.
            If Me.Text <> FormatRoundedTwoDecimals(Val(Me.Text)) Then
                Me.Text = FormatRoundedTwoDecimals(Val(Me.Text))
            End If
        End If
    End Sub
End Class
