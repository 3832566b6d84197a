''' <summary>
''' Holds the last error text; assigning ErrorMessage stores it and at once shows it in a modal
''' critical message box.
''' </summary>
Public Class ErrorNotifier
    Private _message As String

    Public Property ErrorMessage() As String
        Get
            Return _message
        End Get
        Set(ByVal value As String)
            _message = value
            MsgBox(_message, MsgBoxStyle.Critical, "小菜鸟票据软件")
        End Set
    End Property
End Class
