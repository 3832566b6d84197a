Public Class ErrorNotifier
    Private _err As String

    ''' <summary>
    ''' Every assignment shows a modal message box, even when the text repeats.
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            Return _err
        End Get
        Set(ByVal value As String)
            _err = value
            MsgBox(_err, MsgBoxStyle.Critical, "小菜鸟票据软件")
        End Set
    End Property
End Class
