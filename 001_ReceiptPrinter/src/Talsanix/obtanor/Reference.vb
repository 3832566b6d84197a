' Wraps a remote SOAP session service reached over HTTP, with five operations. GetCode and
' ReadAccount return strings, CheckStatus returns a Boolean, and Login and LoginSimple send string
' arguments and return an AuthResult holding an error text, a user name and a date. Every
' operation has a blocking form built on Invoke and an event-based pair built on InvokeAsync. The
' cached callback of the event-based pair converts the outcome into an operation-specific
' completed-args type and raises the matching event. The constructor reads the endpoint from
' application settings, and a private flag decides whether a later URL change may switch off
' automatic localhost credentials.
Imports ReceiptPrinter
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.Talsanix.obtanor

    ''' <summary>
    ''' One instance holds one endpoint and one credential setting. The five callback fields below
    ''' start as Nothing; each is filled on the first asynchronous call of its operation and then
    ''' reused.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="prsvSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class SessionClient
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Passed to InvokeAsync for every GetCode call, so all completions of that operation route
        ''' to OnGetCodeOperationCompleted.
        ''' </summary>
        Private GetCodeOperationCompleted As System.Threading.SendOrPostCallback

        Private LoginOperationCompleted As System.Threading.SendOrPostCallback

        Private LoginSimpleOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckStatusOperationCompleted As System.Threading.SendOrPostCallback

        Private ReadAccountOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' False only after the constructor enabled default credentials on its own for a localhost
        ''' endpoint. It is True after any assignment through the UseDefaultCredentials property, or
        ''' when the endpoint was remote from the start.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            Me.Url = Global.ReceiptPrinter.My.MySettings.Default.Talsanix_obtanor_prsv
            ' The two statements inside must stay in this order. The shadowed
            ' UseDefaultCredentials setter sets the flag to True, and only the reset that follows
            ' lets the Url setter later drop these automatic credentials.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Checks the current base URL before storing the new one. Credentials are turned
                ' off only when all three conditions hold: the old URL is a localhost one on a
                ' port from 1024, the flag is False, and the new URL is not such a localhost URL.
                ' Writing MyBase keeps the flag unchanged.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Shadows the base property, so only assignments made through a SessionClient-typed
        ''' reference mark the choice as explicit.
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

        ''' <summary>
        ''' Each event fires only if its asynchronous call was made and a handler is attached at the
        ''' moment the call completes.
        ''' </summary>
        Public Event GetCodeCompleted As codeCompletedEventHandler

        Public Event LoginCompleted As adCompletedEventHandler

        Public Event LoginSimpleCompleted As adnCompletedEventHandler

        Public Event CheckStatusCompleted As rtfCompletedEventHandler

        Public Event ReadAccountCompleted As rdaCompletedEventHandler

        ''' <summary>
        ''' Blocking call with no arguments. Index 0 of the decoded response is the codeResult
        ''' string, and a SOAP fault or transport failure is thrown from Invoke rather than
        ''' returned.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/code", RequestElementName:="code", ResponseElementName:="codeResponse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCode() As <System.Xml.Serialization.XmlElementAttribute("codeResult")> String
            Dim results() As Object = Me.Invoke("GetCode", New Object(-1) {})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub GetCodeAsync()
            Me.GetCodeAsync(Nothing)
        End Sub

        Public Overloads Sub GetCodeAsync(ByVal userState As Object)
            If (Me.GetCodeOperationCompleted Is Nothing) Then
                Me.GetCodeOperationCompleted = AddressOf Me.OnGetCodeOperationCompleted
            End If
            Me.InvokeAsync("GetCode", New Object(-1) {}, Me.GetCodeOperationCompleted, userState)
        End Sub

        Private Sub OnGetCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCodeCompleted(Me, New codeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Sends nm, pws, the code1 value and yz as children of the ad request element. The
        ''' attribute on code1 makes it travel as an element named code, while the others keep their
        ''' parameter names.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ad", RequestElementName:="ad", ResponseElementName:="adResponse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Login(ByVal nm As String, ByVal pws As String, <System.Xml.Serialization.XmlElementAttribute("code")> ByVal code1 As String, ByVal yz As String) As <System.Xml.Serialization.XmlElementAttribute("adResult")> AuthResult
            ' The argument array is matched to the parameters of Login by position, so its order
            ' has to follow the declaration. The adResult element of the reply is deserialized
            ' into an AuthResult.
            Dim results() As Object = Me.Invoke("Login", New Object() {nm, pws, code1, yz})
            Return CType(results(0),AuthResult)
        End Function

        Public Overloads Sub LoginAsync(ByVal nm As String, ByVal pws As String, ByVal code1 As String, ByVal yz As String)
            Me.LoginAsync(nm, pws, code1, yz, Nothing)
        End Sub

        Public Overloads Sub LoginAsync(ByVal nm As String, ByVal pws As String, ByVal code1 As String, ByVal yz As String, ByVal userState As Object)
            ' The callback is created once and cached. Completion is posted through the
            ' synchronization context captured when InvokeAsync starts, so a call begun on a UI
            ' thread raises LoginCompleted on that thread.
            If (Me.LoginOperationCompleted Is Nothing) Then
                Me.LoginOperationCompleted = AddressOf Me.OnLoginOperationCompleted
            End If
            Me.InvokeAsync("Login", New Object() {nm, pws, code1, yz}, Me.LoginOperationCompleted, userState)
        End Sub

        Private Sub OnLoginOperationCompleted(ByVal arg As Object)
            ' LoginCompletedEvent is the hidden backing field of the event; with no handler
            ' attached, the result and any error are dropped.
            If (Not (Me.LoginCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The error and cancel state are passed through without inspection. A handler
                ' learns of a failure from Error or Cancelled, or by an exception when it reads
                ' Result.
                RaiseEvent LoginCompleted(Me, New adCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Like Login without the code element: nm, pws and yz form the adn request, and the reply
        ''' is read into the same AuthResult type.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/adn", RequestElementName:="adn", ResponseElementName:="adnResponse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LoginSimple(ByVal nm As String, ByVal pws As String, ByVal yz As String) As <System.Xml.Serialization.XmlElementAttribute("adnResult")> AuthResult
            Dim results() As Object = Me.Invoke("LoginSimple", New Object() {nm, pws, yz})
            Return CType(results(0),AuthResult)
        End Function

        Public Overloads Sub LoginSimpleAsync(ByVal nm As String, ByVal pws As String, ByVal yz As String)
            Me.LoginSimpleAsync(nm, pws, yz, Nothing)
        End Sub

        Public Overloads Sub LoginSimpleAsync(ByVal nm As String, ByVal pws As String, ByVal yz As String, ByVal userState As Object)
            If (Me.LoginSimpleOperationCompleted Is Nothing) Then
                Me.LoginSimpleOperationCompleted = AddressOf Me.OnLoginSimpleOperationCompleted
            End If
            Me.InvokeAsync("LoginSimple", New Object() {nm, pws, yz}, Me.LoginSimpleOperationCompleted, userState)
        End Sub

        Private Sub OnLoginSimpleOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoginSimpleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoginSimpleCompleted(Me, New adnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Returns the rtfResult element as a Boolean; the call takes no arguments.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/rtf", RequestElementName:="rtf", ResponseElementName:="rtfResponse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckStatus() As <System.Xml.Serialization.XmlElementAttribute("rtfResult")> Boolean
            Dim results() As Object = Me.Invoke("CheckStatus", New Object(-1) {})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub CheckStatusAsync()
            Me.CheckStatusAsync(Nothing)
        End Sub

        Public Overloads Sub CheckStatusAsync(ByVal userState As Object)
            ' Cached in its own field, separate from the other operations, so CheckStatus
            ' completions always raise CheckStatusCompleted.
            If (Me.CheckStatusOperationCompleted Is Nothing) Then
                Me.CheckStatusOperationCompleted = AddressOf Me.OnCheckStatusOperationCompleted
            End If
            Me.InvokeAsync("CheckStatus", New Object(-1) {}, Me.CheckStatusOperationCompleted, userState)
        End Sub

        Private Sub OnCheckStatusOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckStatusCompleted(Me, New rtfCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Sends cpu and yz, in that order, inside the rda request and returns the rdaResult
        ''' string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/rda", RequestElementName:="rda", ResponseElementName:="rdaResponse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReadAccount(ByVal cpu As String, ByVal yz As String) As <System.Xml.Serialization.XmlElementAttribute("rdaResult")> String
            Dim results() As Object = Me.Invoke("ReadAccount", New Object() {cpu, yz})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub ReadAccountAsync(ByVal cpu As String, ByVal yz As String)
            Me.ReadAccountAsync(cpu, yz, Nothing)
        End Sub

        Public Overloads Sub ReadAccountAsync(ByVal cpu As String, ByVal yz As String, ByVal userState As Object)
            If (Me.ReadAccountOperationCompleted Is Nothing) Then
                Me.ReadAccountOperationCompleted = AddressOf Me.OnReadAccountOperationCompleted
            End If
            Me.InvokeAsync("ReadAccount", New Object() {cpu, yz}, Me.ReadAccountOperationCompleted, userState)
        End Sub

        Private Sub OnReadAccountOperationCompleted(ByVal arg As Object)
            If (Not (Me.ReadAccountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ReadAccountCompleted(Me, New rdaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Cancels the pending asynchronous call started with this same userState object, whichever
        ''' operation it belongs to.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL throws UriFormatException here, which escapes from the
            ' constructor or from the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    ''' <summary>
    ''' Reply of Login and LoginSimple, mapped to the XML type adz. The err, nm and vip element
    ''' names come from the attributes, so they must match the service, while the property names may
    ''' change.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="adz", [Namespace]:="http://tempuri.org/")>  _
    Public Class AuthResult

        Private errField As String

        Private nmField As String

        ''' <summary>
        ''' Date is a value type, so when the vip element is missing the field keeps Date's default
        ''' value, never Nothing.
        ''' </summary>
        Private vipField As Date

        <System.Xml.Serialization.XmlElementAttribute("err")>  _
        Public Property AuthError() As String
            Get
                Return Me.errField
            End Get
            Set
                Me.errField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("nm")>  _
        Public Property UserName() As String
            Get
                Return Me.nmField
            End Get
            Set
                Me.nmField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("vip")>  _
        Public Property ExpiryDate() As Date
            Get
                Return Me.vipField
            End Get
            Set
                Me.vipField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Completion data for GetCodeAsync; keeps the raw results array and exposes only its first
    ''' part.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class codeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' RaiseExceptionIfNecessary throws InvalidOperationException for a cancelled call and a
        ''' TargetInvocationException wrapping the stored error for a failed one, so the cast is
        ''' reached only after success.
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
    Public Class adCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Same guard as above before the first result part is cast to AuthResult.
        ''' </summary>
        Public ReadOnly Property Result() As AuthResult
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),AuthResult)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same shape as adCompletedEventArgs, created for LoginSimple completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class adnCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As AuthResult
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),AuthResult)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class rtfCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' After the guard, results(0) holds the Boolean decoded from the rtfResult element.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion data for ReadAccountAsync, exposing the rdaResult string through the same guarded
    ''' Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class rdaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Handler signature for GetCodeCompleted; sender is the SessionClient that ran the call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub codeCompletedEventHandler(ByVal sender As Object, ByVal e As codeCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub adCompletedEventHandler(ByVal sender As Object, ByVal e As adCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub adnCompletedEventHandler(ByVal sender As Object, ByVal e As adnCompletedEventArgs)

    ''' <summary>
    ''' Handler signature for CheckStatusCompleted, whose args expose the Boolean result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub rtfCompletedEventHandler(ByVal sender As Object, ByVal e As rtfCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub rdaCompletedEventHandler(ByVal sender As Object, ByVal e As rdaCompletedEventArgs)

End Namespace
