' Wraps a remote SOAP update service reached over HTTP. UpdateClient offers two operations:
' CheckUpdate returns a string, and ListUpdates returns an UpdateInfo that carries an error text,
' a version, a summary and an array of UpdateFile entries. Each operation has a blocking form and
' an event-based form. The blocking form calls Invoke and casts the first result. The event-based
' form hands a cached callback to InvokeAsync, and that callback wraps the outcome in a typed
' completed-args object and raises the matching event. The endpoint comes from application
' settings at construction, and a private flag records whether default credentials were chosen by
' a caller or switched on automatically for a localhost endpoint.
Imports ReceiptPrinter
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.Remote.Update

    ''' <summary>
    ''' One instance holds one endpoint URL and one credential setting. The two callback fields
    ''' start as Nothing, are filled on the first asynchronous call of each operation, and are then
    ''' reused so every completion of that operation reaches its own handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="updSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class UpdateClient
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Private CheckUpdateOperationCompleted As System.Threading.SendOrPostCallback

        Private ListUpdatesOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' False only while default credentials were switched on automatically for a localhost
        ''' endpoint. Any assignment through the UseDefaultCredentials property sets it to True, and
        ''' only in the False state may the Url setter switch credentials back off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            Me.Url = Global.ReceiptPrinter.My.MySettings.Default.Talsanix_upc_upd
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' The shadowed setter marks the flag as explicit, so the next statement must reset
                ' it afterwards. Swapping the two would make the automatic credentials look
                ' caller-chosen and keep them after the URL moves to a remote host.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting endpoint counts as explicit, so later Url changes never
                ' alter the credential setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        ''' <summary>
        ''' Declared Shadows, so the credential check runs only when the client is used through an
        ''' UpdateClient-typed reference; a base-typed reference sets the URL directly.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' The old URL is read from MyBase before the new value is stored, so this test
                ' must stay ahead of the assignment. Example: with automatic credentials, moving
                ' from a localhost URL on port 8080 to a URL on another host turns credentials
                ' off, while moving to a localhost URL on port 9000 leaves them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Any caller assignment, even of the value already held, pins the setting so the Url
        ''' setter no longer changes it.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        Public Event CheckUpdateCompleted As upCompletedEventHandler

        Public Event ListUpdatesCompleted As updcnCompletedEventHandler

        ''' <summary>
        ''' Blocking call. Invoke looks up this method by the name passed, builds the wrapped up
        ''' request from this attribute and returns the decoded response parts, of which index 0 is
        ''' the upResult string. Faults and transport errors surface as exceptions from Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/up", RequestElementName:="up", ResponseElementName:="upResponse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckUpdate() As <System.Xml.Serialization.XmlElementAttribute("upResult")> String
            ' The up request has no parameters, hence the empty argument array; the name string
            ' must match this method's name for the lookup to succeed.
            Dim results() As Object = Me.Invoke("CheckUpdate", New Object(-1) {})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub CheckUpdateAsync()
            Me.CheckUpdateAsync(Nothing)
        End Sub

        Public Overloads Sub CheckUpdateAsync(ByVal userState As Object)
            ' The callback is created once and cached. InvokeAsync posts completion through the
            ' synchronization context captured when the call starts, so a call begun on a UI
            ' thread raises its event on that thread.
            If (Me.CheckUpdateOperationCompleted Is Nothing) Then
                Me.CheckUpdateOperationCompleted = AddressOf Me.OnCheckUpdateOperationCompleted
            End If
            Me.InvokeAsync("CheckUpdate", New Object(-1) {}, Me.CheckUpdateOperationCompleted, userState)
        End Sub

        Private Sub OnCheckUpdateOperationCompleted(ByVal arg As Object)
            ' CheckUpdateCompletedEvent is the hidden backing field of the event; with no
            ' subscriber the outcome, including any error, is discarded.
            If (Not (Me.CheckUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed on unread, so a handler has to check them itself
                ' or read Result, which rethrows a stored error.
                RaiseEvent CheckUpdateCompleted(Me, New upCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/updcn", RequestElementName:="updcn", ResponseElementName:="updcnResponse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ListUpdates() As <System.Xml.Serialization.XmlElementAttribute("updcnResult")> UpdateInfo
            Dim results() As Object = Me.Invoke("ListUpdates", New Object(-1) {})
            Return CType(results(0),UpdateInfo)
        End Function

        Public Overloads Sub ListUpdatesAsync()
            Me.ListUpdatesAsync(Nothing)
        End Sub

        Public Overloads Sub ListUpdatesAsync(ByVal userState As Object)
            If (Me.ListUpdatesOperationCompleted Is Nothing) Then
                Me.ListUpdatesOperationCompleted = AddressOf Me.OnListUpdatesOperationCompleted
            End If
            Me.InvokeAsync("ListUpdates", New Object(-1) {}, Me.ListUpdatesOperationCompleted, userState)
        End Sub

        Private Sub OnListUpdatesOperationCompleted(ByVal arg As Object)
            If (Not (Me.ListUpdatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ListUpdatesCompleted(Me, New updcnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes this constructor throw UriFormatException, which
            ' then escapes from the client's constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    ''' <summary>
    ''' Response of ListUpdates, mapped to the XML type bbh. The serializer matches elements by the
    ''' names in the attributes, so properties can be renamed freely but element names must stay as
    ''' the service sends them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="bbh", [Namespace]:="http://tempuri.org/")>  _
    Public Class UpdateInfo

        Private errField As String

        Private bbField As String

        Private smField As String

        Private bbnField() As UpdateFile

        <System.Xml.Serialization.XmlElementAttribute("err")>  _
        Public Property UpdateError() As String
            Get
                Return Me.errField
            End Get
            Set
                Me.errField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("bb")>  _
        Public Property Version() As String
            Get
                Return Me.bbField
            End Get
            Set
                Me.bbField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("sm")>  _
        Public Property Summary() As String
            Get
                Return Me.smField
            End Get
            Set
                Me.smField = value
            End Set
        End Property

        ''' <summary>
        ''' Entries are read from bbnz children inside a bbn wrapper element. IsNullable False means
        ''' a Nothing entry is written as no element rather than as a nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute("bbn"),  _
         System.Xml.Serialization.XmlArrayItemAttribute("bbnz", IsNullable:=false)>  _
        Public Property Files() As UpdateFile()
            Get
                Return Me.bbnField
            End Get
            Set
                Me.bbnField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One entry of UpdateInfo.Files. The name, url and size properties carry no element attribute,
    ''' so they map to elements with exactly those lower-case names, while Version maps to bb.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="bbnz", [Namespace]:="http://tempuri.org/")>  _
    Public Class UpdateFile

        Private nameField As String

        Private bbField As String

        Private urlField As String

        Private sizeField As Long

        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("bb")>  _
        Public Property Version() As String
            Get
                Return Me.bbField
            End Get
            Set
                Me.bbField = value
            End Set
        End Property

        Public Property url() As String
            Get
                Return Me.urlField
            End Get
            Set
                Me.urlField = value
            End Set
        End Property

        Public Property size() As Long
            Get
                Return Me.sizeField
            End Get
            Set
                Me.sizeField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class upCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' RaiseExceptionIfNecessary throws InvalidOperationException if the call was cancelled and
        ''' wraps a stored error in TargetInvocationException, so the cast only runs after success.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class updcnCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As UpdateInfo
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),UpdateInfo)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Handler signature for CheckUpdateCompleted; sender is the UpdateClient that ran the call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub upCompletedEventHandler(ByVal sender As Object, ByVal e As upCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub updcnCompletedEventHandler(ByVal sender As Object, ByVal e As updcnCompletedEventArgs)

End Namespace
