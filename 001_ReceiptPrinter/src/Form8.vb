' Shows a version string taken from the "bb" attribute of the "up" root element in ver.xml, and
' opens a web page when the link is clicked. ver.xml is looked for in a folder read from the
' registry value "path" under the current user's key bjnmpr. If ver.xml cannot be loaded, the
' version shown is empty.
Imports System.Xml
Public Class Form8

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Process.Start("http://receipt-studio.example")
    End Sub


    Private Sub Form8_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label2.Text = "版本号：" & ReadVersion()

    End Sub

    Private Function ReadVersion() As String
        Dim doc As New XmlDocument
        Dim root As XmlNode
        Dim c As XmlNodeList
        Try
            ' The install folder is joined to the file name with a backslash, so the folder must
            ' not already end in one.
            doc.Load(InstallFolder() & "\ver.xml")
        Catch ex As Exception
            Return ""
        End Try

        root = doc.SelectSingleNode("up")
        c = root.ChildNodes
        Try
            Dim up As XmlElement = root
            Return up.GetAttribute("bb")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function InstallFolder() As String
        Dim dir As String = ""
        ' This default stays in effect if anything in the registry block below throws.
        dir = "D:\我的编程\excexc\pbzpr\pbzpr\bin\Debug"
        Try
            Dim currentUser As Microsoft.Win32.RegistryKey
            currentUser = My.Computer.Registry.CurrentUser
            Dim key As Microsoft.Win32.RegistryKey = currentUser.OpenSubKey("bjnmpr", True)
            ' The key is created when it is missing, so the read below runs on an empty key
            ' instead of a null one.
            If key Is Nothing Then key = currentUser.CreateSubKey("bjnmpr")
            dir = key.GetValue("path")
            key.Close()
        Catch ex As Exception

        End Try
        Return dir
    End Function

End Class
