' A SOAP client for a web service with three operations, each sending XML (as a string or as an
' XmlNode) together with a token. Each operation can be called synchronously, or asynchronously
' with a matching Completed event. Url and UseDefaultCredentials hide the base properties so the
' class can track whether credentials were chosen by the caller or switched on automatically for a
' local endpoint. Each asynchronous call registers its completion callback on first use, and that
' callback raises the event with an args object. That args object rethrows any failure when Result
' is read.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WsArmazenamento
    
    ''' <summary>
    ''' The binding attribute names the SOAP binding that the SoapDocumentMethod attributes on each
    ''' operation belong to, and Invoke/InvokeAsync look up those attributes by method name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ArmazenamentoSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Armazenamento
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The completion delegates start as Nothing and are created on the first asynchronous call
        ''' of each operation, then reused for later calls.
        ''' </summary>
        Private ReceberXmlOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReceberXml2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReceberXml3OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor turned default credentials on by itself for a local
        ''' endpoint; true once the caller sets UseDefaultCredentials or when the starting endpoint
        ''' is not local.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The endpoint comes from the application settings, so changing the setting changes
            ' the target without touching this class.
            Me.Url = Global.IntegradorA3.My.MySettings.Default.IntegradorA3_WsArmazenamento_Armazenamento
            ' For example, with host localhost and port 8080 the check is true, default
            ' credentials are enabled and the flag stays false, so a later non-local Url can
            ' switch them back off.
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
                ' Default credentials are removed only when all three conditions hold. For
                ' example, moving from localhost on port 8080 to a remote host clears them if they
                ' were set automatically, but not if the caller set them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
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
                ' Marking the choice as explicit stops the Url setter from overriding it later.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event ReceberXmlCompleted As ReceberXmlCompletedEventHandler
        
        Public Event ReceberXml2Completed As ReceberXml2CompletedEventHandler
        
        Public Event ReceberXml3Completed As ReceberXml3CompletedEventHandler
        
        ''' <summary>
        ''' The attribute sets the SOAP action and wraps the parameters in an element named after
        ''' the operation, in literal document style.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ReceberXml", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReceberXml(ByVal xmlEmString As String, ByVal Token As String) As String
            ' Invoke blocks until the response arrives and returns the response values in order,
            ' so index 0 is the operation's return value.
            Dim results() As Object = Me.Invoke("ReceberXml", New Object() {xmlEmString, Token})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ReceberXmlAsync(ByVal xmlEmString As String, ByVal Token As String)
            Me.ReceberXmlAsync(xmlEmString, Token, Nothing)
        End Sub
        
        Public Overloads Sub ReceberXmlAsync(ByVal xmlEmString As String, ByVal Token As String, ByVal userState As Object)
            If (Me.ReceberXmlOperationCompleted Is Nothing) Then
                Me.ReceberXmlOperationCompleted = AddressOf Me.OnReceberXmlOperationCompleted
            End If
            ' InvokeAsync returns at once. The callback runs when the call finishes, and userState
            ' is handed back in the event args and is also the key CancelAsync uses.
            Me.InvokeAsync("ReceberXml", New Object() {xmlEmString, Token}, Me.ReceberXmlOperationCompleted, userState)
        End Sub
        
        Private Sub OnReceberXmlOperationCompleted(ByVal arg As Object)
            ' ReceberXmlCompletedEvent is the backing delegate of the event, so the event is
            ' raised only when at least one handler is attached. Without a handler the result,
            ' including any error, is dropped.
            If (Not (Me.ReceberXmlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ReceberXmlCompleted(Me, New ReceberXmlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike ReceberXml, this operation takes an XmlNode that is serialized as XML inside the
        ''' request body, and it returns an Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ReceberXml2", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReceberXml2(ByVal xmlDocument As System.Xml.XmlNode, ByVal Token As String, ByVal cadastrar As Boolean) As Integer
            Dim results() As Object = Me.Invoke("ReceberXml2", New Object() {xmlDocument, Token, cadastrar})
            ' Under Option Strict Off, CType converts the returned object to Integer and throws if
            ' the value cannot be converted.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub ReceberXml2Async(ByVal xmlDocument As System.Xml.XmlNode, ByVal Token As String, ByVal cadastrar As Boolean)
            Me.ReceberXml2Async(xmlDocument, Token, cadastrar, Nothing)
        End Sub
        
        Public Overloads Sub ReceberXml2Async(ByVal xmlDocument As System.Xml.XmlNode, ByVal Token As String, ByVal cadastrar As Boolean, ByVal userState As Object)
            If (Me.ReceberXml2OperationCompleted Is Nothing) Then
                Me.ReceberXml2OperationCompleted = AddressOf Me.OnReceberXml2OperationCompleted
            End If
            Me.InvokeAsync("ReceberXml2", New Object() {xmlDocument, Token, cadastrar}, Me.ReceberXml2OperationCompleted, userState)
        End Sub
        
        Private Sub OnReceberXml2OperationCompleted(ByVal arg As Object)
            If (Not (Me.ReceberXml2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ReceberXml2Completed(Me, New ReceberXml2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same inputs and Integer result as ReceberXml2, but the XML travels as a string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ReceberXml3", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReceberXml3(ByVal xml As String, ByVal Token As String, ByVal cadastrar As Boolean) As Integer
            Dim results() As Object = Me.Invoke("ReceberXml3", New Object() {xml, Token, cadastrar})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub ReceberXml3Async(ByVal xml As String, ByVal Token As String, ByVal cadastrar As Boolean)
            Me.ReceberXml3Async(xml, Token, cadastrar, Nothing)
        End Sub
        
        Public Overloads Sub ReceberXml3Async(ByVal xml As String, ByVal Token As String, ByVal cadastrar As Boolean, ByVal userState As Object)
            If (Me.ReceberXml3OperationCompleted Is Nothing) Then
                Me.ReceberXml3OperationCompleted = AddressOf Me.OnReceberXml3OperationCompleted
            End If
            Me.InvokeAsync("ReceberXml3", New Object() {xml, Token, cadastrar}, Me.ReceberXml3OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Mirrors the other completion handlers: the generic InvokeCompletedEventArgs are
        ''' repackaged into the typed args for this operation.
        ''' </summary>
        Private Sub OnReceberXml3OperationCompleted(ByVal arg As Object)
            If (Not (Me.ReceberXml3CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ReceberXml3Completed(Me, New ReceberXml3CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which cancels only the pending call started with the same
        ''' userState object.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether the endpoint counts as local: the host must be localhost, compared
        ''' without case, and the port must be 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' New Uri throws on a relative or malformed string, so an invalid URL fails here
            ' rather than returning false.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' An http URL with no port gives Port 80, which is below 1024, so plain localhost is
            ' not treated as local.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ReceberXmlCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the response values from the completed call; only index 0 is read.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call failed or was cancelled, so Result returns a value only after
                ' a successful call. Check Error or Cancelled first to avoid the exception.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ReceberXml2CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Unboxes the Integer returned by ReceberXml2; reading it after a failure never
                ' reaches this line because of the check above.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ReceberXml3CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Same pattern for ReceberXml3: the check runs first, then the first response
                ' value is converted to Integer.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
End Namespace
