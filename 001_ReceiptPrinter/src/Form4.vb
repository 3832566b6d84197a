''' <summary>
''' Declares a form class; its body adds no members or handlers.
''' </summary>
Public Class Form4

End Class
