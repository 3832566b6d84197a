''' <summary>
''' The user's sign-in, which setad makes from the name and password remembered in the registry.
''' </summary>
Module LoginState
    Public cc As New Net.CookieContainer
    Public adtf As Boolean
    Public vpnm As String
    Public vpda As Date
End Module
