' An empty Friend class whose sole member is a parameterless constructor.
Imports ReceiptPrinter
Namespace Global.Talsanix.Windows
Friend Class Forms

    Public Sub New()
    End Sub
End Class

End Namespace
