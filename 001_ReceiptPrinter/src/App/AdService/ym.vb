' Calls a SOAP service with one operation, ad, which takes a string and returns a string, either
' as a blocking call or through adAsync and the adCompleted event. The constructor loads the
' endpoint from application settings through the shadowed Url setter. Url and
' UseDefaultCredentials share one flag, so leaving a localhost endpoint turns default credentials
' off only if no caller set them. Async results pass from the base InvokeAsync to
' OnadOperationCompleted, which wraps them in adCompletedEventArgs.
Imports ReceiptPrinter
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.App.AdService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ymSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class AdServiceClient
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Created once, on the first adAsync call, and reused for every later call.
        ''' </summary>
        Private adOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' False only while the credentials came from the constructor's localhost rule; the Url
        ''' setter checks it before it overrides credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            Me.Url = Global.ReceiptPrinter.My.MySettings.Default.Talsanix_ym_ym
            ' A localhost endpoint gets default credentials, but the flag stays False so that a
            ' later move to a remote URL can undo this.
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
                ' Example: moving from a localhost port 8080 URL to a remote host turns
                ' UseDefaultCredentials off when no caller assigned it. A local-to-local change,
                ' or any change after a caller set the property, leaves it alone.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so that the explicit-set flag is not
                    ' turned on.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property

        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment, even of the current value, marks the setting as chosen by the
                ' caller.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        Public Event adCompleted As adCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ad", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ad(ByVal cpu As String) As <System.Xml.Serialization.XmlElementAttribute("adResult")> String
            ' Sends cpu as the only wrapped parameter; the first result slot holds the adResult
            ' element.
            Dim results() As Object = Me.Invoke("ad", New Object() {cpu})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub adAsync(ByVal cpu As String)
            Me.adAsync(cpu, Nothing)
        End Sub

        Public Overloads Sub adAsync(ByVal cpu As String, ByVal userState As Object)
            If (Me.adOperationCompleted Is Nothing) Then
                Me.adOperationCompleted = AddressOf Me.OnadOperationCompleted
            End If
            ' The base class reports completion through adOperationCompleted and keeps the same
            ' userState, which CancelAsync uses to pick out this call.
            Me.InvokeAsync("ad", New Object() {cpu}, Me.adOperationCompleted, userState)
        End Sub

        Private Sub OnadOperationCompleted(ByVal arg As Object)
            ' With no handler attached the result is dropped; adCompletedEvent is the backing
            ' field Visual Basic creates for the event.
            If (Not (Me.adCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent adCompleted(Me, New adCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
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
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Only the host name localhost, in any letter case, on port 1024 or higher counts as
            ' local, so port 80 or a numeric loopback address does not.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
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

        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call failed or was cancelled, so the result is read only after a
                ' successful call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub adCompletedEventHandler(ByVal sender As Object, ByVal e As adCompletedEventArgs)

End Namespace
