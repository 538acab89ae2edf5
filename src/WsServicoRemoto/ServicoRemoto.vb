Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WsServicoRemoto
    
    ''' <summary>
    ''' Every remote operation below has the same shape. A blocking method calls Invoke, two Async
    ''' overloads call InvokeAsync, and a cached completion delegate field points to a private
    ''' callback that raises a public Completed event. The binding attribute names the SOAP binding
    ''' these methods map to. DebuggerStepThrough makes the debugger step over these members, and
    ''' the designer category keeps the class from opening in a designer surface.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServicoRemotoSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class ServicoRemoto
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each of these fields holds the completion delegate for one operation. It starts as
        ''' Nothing and is filled by the first call to that operation's Async overload, then reused.
        ''' Two threads making that first call at once may both assign it, but each delegate targets
        ''' the same method, so the outcome is the same.
        ''' </summary>
        Private VerificarCNPJOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AtualizarVersaoIntegradorA3OperationCompleted As System.Threading.SendOrPostCallback
        
        Private AtualizarDatasCertificadoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AtualizarSituacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AtualizarStatusDescricaoAndamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PararConsultaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificarAcaoPendenteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SalvarRetornoConsultaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificarExistenciaNotaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AtualizarAndamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FinalizarSolicitacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerificarOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AtualizarOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ProcessarConsultaNFeDistribuicaoDFeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a caller has decided the credential setting, or the constructor has for a
        ''' non-local endpoint. While False, the Url setter may clear default credentials it turned
        ''' on by itself.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The endpoint comes from the application settings and is read once per instance. A later
        ''' change to the setting does not move instances already built; only new instances pick it
        ''' up.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Assigning through Me.Url runs the shadowed setter. The base address is still unset
            ' at this point, so the credential reset there cannot fire. The local check below
            ' reads the new value and must stay after this line.
            Me.Url = My.MySettings.Default.IntegradorA3_WsServicoRemoto_ServicoRemoto
            ' Example: an address with host localhost and port 8080 tests True and takes the first
            ' branch. The same host on the default HTTP port 80 tests False and takes the second
            ' branch.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' A local endpoint gets the Windows credentials of the current user. The flag
                ' stays False so this choice is undone if Url later moves to a non-local address.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the credential setting is treated as final, so later
                ' Url changes never touch it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base property instead of overriding it. Code that holds this object as
        ''' SoapHttpClientProtocol or WebClientProtocol sets the base Url directly and skips the
        ''' credential reset.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' The getter adds nothing, so reading through this property or through the base
                ' returns the same address. Only the setter carries extra logic.
                Return MyBase.Url
            End Get
            Set
                ' The old address must be read from MyBase.Url before the assignment below;
                ' otherwise the check would compare the new address with itself. Default
                ' credentials are dropped only when three things hold. The current address is
                ' local, the constructor turned the credentials on rather than a caller, and the
                ' new address is not local. Example: moving from a localhost address on port 8080
                ' to a remote host clears them, but a caller who set UseDefaultCredentials keeps
                ' them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property, not Me.UseDefaultCredentials. Going through
                    ' the shadowed setter would also set the flag to True, so the proxy would
                    ' treat the setting as chosen by a caller and stop adjusting it on later
                    ' moves.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The address is stored whether or not the credential branch ran. Because AndAlso
                ' short-circuits, value is parsed as a Uri only when the old address is local and
                ' the flag is False. In every other case a relative or malformed value reaches the
                ' base property without this class raising UriFormatException.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed for the same reason as Url: the setter must record that the choice came from a
        ''' caller. Code holding the base type writes the base property without updating the flag,
        ''' so a later Url change may still clear credentials set that way.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reads straight from the base, so a value written through the base type or
                ' cleared by the Url setter shows up here as well.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Any assignment, False included, marks the setting as explicit, so later Url
                ' changes leave it alone.
                MyBase.UseDefaultCredentials = value
                ' Nothing in this class sets the flag back to False afterwards. Once a caller has
                ' assigned this property, the Url setter never touches credentials again for this
                ' instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each Completed event is raised only by its matching private callback. The subscriber
        ''' check runs when a call finishes, not when it starts. A handler attached after a call
        ''' begins but before it completes still receives that call's outcome.
        ''' </summary>
        Public Event VerificarCNPJCompleted As VerificarCNPJCompletedEventHandler
        
        Public Event AtualizarVersaoIntegradorA3Completed As AtualizarVersaoIntegradorA3CompletedEventHandler
        
        Public Event AtualizarDatasCertificadoCompleted As AtualizarDatasCertificadoCompletedEventHandler
        
        Public Event AtualizarSituacaoCompleted As AtualizarSituacaoCompletedEventHandler
        
        Public Event AtualizarStatusDescricaoAndamentoCompleted As AtualizarStatusDescricaoAndamentoCompletedEventHandler
        
        Public Event PararConsultaCompleted As PararConsultaCompletedEventHandler
        
        Public Event VerificarAcaoPendenteCompleted As VerificarAcaoPendenteCompletedEventHandler
        
        Public Event SalvarRetornoConsultaCompleted As SalvarRetornoConsultaCompletedEventHandler
        
        Public Event VerificarExistenciaNotaCompleted As VerificarExistenciaNotaCompletedEventHandler
        
        Public Event AtualizarAndamentoCompleted As AtualizarAndamentoCompletedEventHandler
        
        Public Event FinalizarSolicitacaoCompleted As FinalizarSolicitacaoCompletedEventHandler
        
        Public Event VerificarCompleted As VerificarCompletedEventHandler
        
        Public Event AtualizarCompleted As AtualizarCompletedEventHandler
        
        Public Event ProcessarConsultaNFeDistribuicaoDFeCompleted As ProcessarConsultaNFeDistribuicaoDFeCompletedEventHandler
        
        ''' <summary>
        ''' With wrapped literal style, each parameter name becomes an XML element name in the
        ''' request, and those names are case-sensitive. So cnpj, Cnpj, token and Token elsewhere in
        ''' this class must keep their exact spelling. The action and the namespaces must match what
        ''' the service declares.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificarCNPJ", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificarCNPJ(ByVal cnpj As String, ByVal token As String) As Boolean
            ' Invoke finds this method through the name string and serializes the array by
            ' position against its parameters. The string must therefore match the method name,
            ' and the array order must match the parameter list. A SOAP fault surfaces as
            ' SoapException and a transport failure as WebException.
            Dim results() As Object = Me.Invoke("VerificarCNPJ", New Object() {cnpj, token})
            ' The single return value sits at index 0 of the results.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' This overload passes Nothing as userState. A handler then receives Nothing in UserState
        ''' and cannot tell apart two overlapping VerificarCNPJ calls started this way.
        ''' </summary>
        Public Overloads Sub VerificarCNPJAsync(ByVal cnpj As String, ByVal token As String)
            Me.VerificarCNPJAsync(cnpj, token, Nothing)
        End Sub
        
        Public Overloads Sub VerificarCNPJAsync(ByVal cnpj As String, ByVal token As String, ByVal userState As Object)
            ' The completion delegate is created on first use and reused for every later call of
            ' this operation.
            If (Me.VerificarCNPJOperationCompleted Is Nothing) Then
                ' AddressOf binds the delegate to this instance. When several proxies exist,
                ' completion still lands in this proxy's callback and raises this proxy's event.
                Me.VerificarCNPJOperationCompleted = AddressOf Me.OnVerificarCNPJOperationCompleted
            End If
            ' The completion callback runs through the synchronization context current at this
            ' call. A call started on the Windows Forms UI thread therefore raises its event on
            ' that thread. A userState other than Nothing must differ from that of every other
            ' pending call on this instance, because CancelAsync finds calls by it.
            Me.InvokeAsync("VerificarCNPJ", New Object() {cnpj, token}, Me.VerificarCNPJOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Called once for every started call, whether it succeeded, failed or was cancelled. The
        ''' argument carries the outcome of exactly one call.
        ''' </summary>
        Private Sub OnVerificarCNPJOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the outcome is dropped, including any error. A failed call
            ' started without a subscriber goes unnoticed.
            If (Not (Me.VerificarCNPJCompletedEvent) Is Nothing) Then
                ' The cast holds because InvokeAsync passes InvokeCompletedEventArgs to this
                ' callback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are handed over unread. A failed call
                ' therefore does not throw here; the error travels to the handler inside the event
                ' arguments, and the handler decides what to do with it.
                RaiseEvent VerificarCNPJCompleted(Me, New VerificarCNPJCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AtualizarVersaoIntegradorA3", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub AtualizarVersaoIntegradorA3(ByVal Cnpj As String, ByVal versao As String, ByVal token As String)
            ' The operation has no return value, so the results array is dropped. The call still
            ' blocks until the service replies, and a SOAP fault or transport failure still throws
            ' to the caller.
            Me.Invoke("AtualizarVersaoIntegradorA3", New Object() {Cnpj, versao, token})
        End Sub
        
        Public Overloads Sub AtualizarVersaoIntegradorA3Async(ByVal Cnpj As String, ByVal versao As String, ByVal token As String)
            ' Starts the call with no userState, so AtualizarVersaoIntegradorA3Completed later
            ' reports UserState as Nothing.
            Me.AtualizarVersaoIntegradorA3Async(Cnpj, versao, token, Nothing)
        End Sub
        
        Public Overloads Sub AtualizarVersaoIntegradorA3Async(ByVal Cnpj As String, ByVal versao As String, ByVal token As String, ByVal userState As Object)
            If (Me.AtualizarVersaoIntegradorA3OperationCompleted Is Nothing) Then
                ' Cached after the first call. A second pending call of this operation reuses the
                ' same delegate, and only userState tells the two completions apart.
                Me.AtualizarVersaoIntegradorA3OperationCompleted = AddressOf Me.OnAtualizarVersaoIntegradorA3OperationCompleted
            End If
            ' Element names come from the parameters of the blocking method of the same name, not
            ' from this overload. Renaming the parameters here changes nothing that is sent, while
            ' renaming them on the blocking method would.
            Me.InvokeAsync("AtualizarVersaoIntegradorA3", New Object() {Cnpj, versao, token}, Me.AtualizarVersaoIntegradorA3OperationCompleted, userState)
        End Sub
        
        Private Sub OnAtualizarVersaoIntegradorA3OperationCompleted(ByVal arg As Object)
            If (Not (Me.AtualizarVersaoIntegradorA3CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' This operation returns nothing, so the plain AsyncCompletedEventArgs carries
                ' only the error, the cancellation flag and userState.
                RaiseEvent AtualizarVersaoIntegradorA3Completed(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' dataEmissao and dataValidade go out as xsd:dateTime. Whether an offset or a UTC marker
        ''' is written depends on each Date's Kind, so the Kind callers pass affects what the
        ''' service receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AtualizarDatasCertificado", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AtualizarDatasCertificado(ByVal cnpj As String, ByVal token As String, ByVal dataEmissao As Date, ByVal dataValidade As Date) As Boolean
            ' Date is a value type, so both dates are boxed into the array and always sent.
            ' Neither can be left out of the request, even when the caller has no real value for
            ' it.
            Dim results() As Object = Me.Invoke("AtualizarDatasCertificado", New Object() {cnpj, token, dataEmissao, dataValidade})
            ' Should results(0) be Nothing, CType to Boolean yields False in Visual Basic. A False
            ' here therefore does not by itself prove that the service answered False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub AtualizarDatasCertificadoAsync(ByVal cnpj As String, ByVal token As String, ByVal dataEmissao As Date, ByVal dataValidade As Date)
            ' Passes Nothing as userState to the five-argument overload below.
            Me.AtualizarDatasCertificadoAsync(cnpj, token, dataEmissao, dataValidade, Nothing)
        End Sub
        
        Public Overloads Sub AtualizarDatasCertificadoAsync(ByVal cnpj As String, ByVal token As String, ByVal dataEmissao As Date, ByVal dataValidade As Date, ByVal userState As Object)
            If (Me.AtualizarDatasCertificadoOperationCompleted Is Nothing) Then
                Me.AtualizarDatasCertificadoOperationCompleted = AddressOf Me.OnAtualizarDatasCertificadoOperationCompleted
            End If
            ' The dates are boxed when the array is built, so changing the caller's variables
            ' after this returns does not alter what is sent.
            Me.InvokeAsync("AtualizarDatasCertificado", New Object() {cnpj, token, dataEmissao, dataValidade}, Me.AtualizarDatasCertificadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnAtualizarDatasCertificadoOperationCompleted(ByVal arg As Object)
            If (Not (Me.AtualizarDatasCertificadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole results array is passed on unconverted; this callback reads no value
                ' from it, and the returned Boolean reaches the handler only through the event
                ' arguments.
                RaiseEvent AtualizarDatasCertificadoCompleted(Me, New AtualizarDatasCertificadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' finalizar travels as a plain integer; this client applies no range check to it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AtualizarSituacao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub AtualizarSituacao(ByVal cpfCnpj As String, ByVal finalizar As Integer, ByVal descricao As String, ByVal token As String)
            ' finalizar is boxed as Integer and written as xsd:int. Any value in the Integer range
            ' reaches the service as it is, negative values included.
            Me.Invoke("AtualizarSituacao", New Object() {cpfCnpj, finalizar, descricao, token})
        End Sub
        
        Public Overloads Sub AtualizarSituacaoAsync(ByVal cpfCnpj As String, ByVal finalizar As Integer, ByVal descricao As String, ByVal token As String)
            ' Delegates to the five-argument overload with Nothing as userState.
            Me.AtualizarSituacaoAsync(cpfCnpj, finalizar, descricao, token, Nothing)
        End Sub
        
        Public Overloads Sub AtualizarSituacaoAsync(ByVal cpfCnpj As String, ByVal finalizar As Integer, ByVal descricao As String, ByVal token As String, ByVal userState As Object)
            If (Me.AtualizarSituacaoOperationCompleted Is Nothing) Then
                Me.AtualizarSituacaoOperationCompleted = AddressOf Me.OnAtualizarSituacaoOperationCompleted
            End If
            ' The order here is cpfCnpj, finalizar, descricao, token. Swapping the two string
            ' values would still compile, since both are String, but each value would be sent
            ' under the other's element.
            Me.InvokeAsync("AtualizarSituacao", New Object() {cpfCnpj, finalizar, descricao, token}, Me.AtualizarSituacaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnAtualizarSituacaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.AtualizarSituacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' With no Result to read, a handler learns that the update went through only from
                ' Error being Nothing and Cancelled being False.
                RaiseEvent AtualizarSituacaoCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' status is sent as its XML enumeration text, not its numeric value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AtualizarStatusDescricaoAndamento", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub AtualizarStatusDescricaoAndamento(ByVal cpfCnpj As String, ByVal descricao As String, ByVal status As StatusServicoRemoto, ByVal token As String)
            ' The enum travels boxed with its declared type. The serializer uses that type to
            ' choose the text it writes.
            Me.Invoke("AtualizarStatusDescricaoAndamento", New Object() {cpfCnpj, descricao, status, token})
        End Sub
        
        Public Overloads Sub AtualizarStatusDescricaoAndamentoAsync(ByVal cpfCnpj As String, ByVal descricao As String, ByVal status As StatusServicoRemoto, ByVal token As String)
            ' Passes Nothing as userState; the order cpfCnpj, descricao, status, token is kept
            ' unchanged.
            Me.AtualizarStatusDescricaoAndamentoAsync(cpfCnpj, descricao, status, token, Nothing)
        End Sub
        
        Public Overloads Sub AtualizarStatusDescricaoAndamentoAsync(ByVal cpfCnpj As String, ByVal descricao As String, ByVal status As StatusServicoRemoto, ByVal token As String, ByVal userState As Object)
            If (Me.AtualizarStatusDescricaoAndamentoOperationCompleted Is Nothing) Then
                Me.AtualizarStatusDescricaoAndamentoOperationCompleted = AddressOf Me.OnAtualizarStatusDescricaoAndamentoOperationCompleted
            End If
            ' Uses the same argument order as the blocking method: cpfCnpj, descricao, status,
            ' token.
            Me.InvokeAsync("AtualizarStatusDescricaoAndamento", New Object() {cpfCnpj, descricao, status, token}, Me.AtualizarStatusDescricaoAndamentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnAtualizarStatusDescricaoAndamentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.AtualizarStatusDescricaoAndamentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As with the other operations that return nothing, the handler sees only the
                ' error, the cancellation flag and userState.
                RaiseEvent AtualizarStatusDescricaoAndamentoCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PararConsulta", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub PararConsulta(ByVal cpfCnpj As String, ByVal token As String)
            ' Sends only the identifier and the token and returns nothing. Success shows only as
            ' the absence of an exception.
            Me.Invoke("PararConsulta", New Object() {cpfCnpj, token})
        End Sub
        
        Public Overloads Sub PararConsultaAsync(ByVal cpfCnpj As String, ByVal token As String)
            ' Starts the stop request with no userState attached.
            Me.PararConsultaAsync(cpfCnpj, token, Nothing)
        End Sub
        
        Public Overloads Sub PararConsultaAsync(ByVal cpfCnpj As String, ByVal token As String, ByVal userState As Object)
            If (Me.PararConsultaOperationCompleted Is Nothing) Then
                Me.PararConsultaOperationCompleted = AddressOf Me.OnPararConsultaOperationCompleted
            End If
            ' The stop request is itself asynchronous here. Its completion event says only that
            ' the request finished, not that any other pending call on this proxy was cancelled.
            Me.InvokeAsync("PararConsulta", New Object() {cpfCnpj, token}, Me.PararConsultaOperationCompleted, userState)
        End Sub
        
        Private Sub OnPararConsultaOperationCompleted(ByVal arg As Object)
            If (Not (Me.PararConsultaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised with the same three values as the other operations that return nothing.
                RaiseEvent PararConsultaCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificarAcaoPendente", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificarAcaoPendente(ByVal cnpj As String, ByVal Token As String) As ConsultaServicoRemoto
            ' The reply is deserialized into a new ConsultaServicoRemoto on every call; no earlier
            ' result is cached or reused by this class.
            Dim results() As Object = Me.Invoke("VerificarAcaoPendente", New Object() {cnpj, Token})
            Return CType(results(0),ConsultaServicoRemoto)
        End Function
        
        Public Overloads Sub VerificarAcaoPendenteAsync(ByVal cnpj As String, ByVal Token As String)
            ' Passes Nothing as userState, so concurrent checks started this way look alike in the
            ' Completed event.
            Me.VerificarAcaoPendenteAsync(cnpj, Token, Nothing)
        End Sub
        
        Public Overloads Sub VerificarAcaoPendenteAsync(ByVal cnpj As String, ByVal Token As String, ByVal userState As Object)
            If (Me.VerificarAcaoPendenteOperationCompleted Is Nothing) Then
                Me.VerificarAcaoPendenteOperationCompleted = AddressOf Me.OnVerificarAcaoPendenteOperationCompleted
            End If
            ' cnpj and Token are sent in that order, matching the blocking method's parameter
            ' list.
            Me.InvokeAsync("VerificarAcaoPendente", New Object() {cnpj, Token}, Me.VerificarAcaoPendenteOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificarAcaoPendenteOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificarAcaoPendenteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The reply reaches the handler inside VerificarAcaoPendenteCompletedEventArgs,
                ' built from the unread results array.
                RaiseEvent VerificarAcaoPendenteCompleted(Me, New VerificarAcaoPendenteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The public members of consulta are serialized into the request body.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvarRetornoConsulta", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SalvarRetornoConsulta(ByVal consulta As NotaFaltanteDestinatario, ByVal Token As String) As Boolean
            ' consulta is serialized during this call through its public members, so its state at
            ' the moment of calling is what the service receives.
            Dim results() As Object = Me.Invoke("SalvarRetornoConsulta", New Object() {consulta, Token})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SalvarRetornoConsultaAsync(ByVal consulta As NotaFaltanteDestinatario, ByVal Token As String)
            ' Passes Nothing as userState to the three-argument overload.
            Me.SalvarRetornoConsultaAsync(consulta, Token, Nothing)
        End Sub
        
        Public Overloads Sub SalvarRetornoConsultaAsync(ByVal consulta As NotaFaltanteDestinatario, ByVal Token As String, ByVal userState As Object)
            If (Me.SalvarRetornoConsultaOperationCompleted Is Nothing) Then
                Me.SalvarRetornoConsultaOperationCompleted = AddressOf Me.OnSalvarRetornoConsultaOperationCompleted
            End If
            ' userState here, as in the other operations, is handed back unchanged in the event
            ' arguments and is what CancelAsync matches against.
            Me.InvokeAsync("SalvarRetornoConsulta", New Object() {consulta, Token}, Me.SalvarRetornoConsultaOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvarRetornoConsultaOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvarRetornoConsultaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean answer is not read here; it stays in the results array passed to
                ' SalvarRetornoConsultaCompletedEventArgs.
                RaiseEvent SalvarRetornoConsultaCompleted(Me, New SalvarRetornoConsultaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerificarExistenciaNota", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerificarExistenciaNota(ByVal chave As String, ByVal Token As String) As ExistenciaDocumento
            ' chave is sent as a plain string. This client does not check its length or content
            ' before sending.
            Dim results() As Object = Me.Invoke("VerificarExistenciaNota", New Object() {chave, Token})
            Return CType(results(0),ExistenciaDocumento)
        End Function
        
        Public Overloads Sub VerificarExistenciaNotaAsync(ByVal chave As String, ByVal Token As String)
            ' Starts the lookup with no userState.
            Me.VerificarExistenciaNotaAsync(chave, Token, Nothing)
        End Sub
        
        Public Overloads Sub VerificarExistenciaNotaAsync(ByVal chave As String, ByVal Token As String, ByVal userState As Object)
            If (Me.VerificarExistenciaNotaOperationCompleted Is Nothing) Then
                Me.VerificarExistenciaNotaOperationCompleted = AddressOf Me.OnVerificarExistenciaNotaOperationCompleted
            End If
            ' chave precedes Token in the array, the same order as in the blocking method.
            Me.InvokeAsync("VerificarExistenciaNota", New Object() {chave, Token}, Me.VerificarExistenciaNotaOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificarExistenciaNotaOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificarExistenciaNotaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The lookup result travels to the handler inside
                ' VerificarExistenciaNotaCompletedEventArgs, unread by this callback.
                RaiseEvent VerificarExistenciaNotaCompleted(Me, New VerificarExistenciaNotaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' situacao is sent as its XML enumeration text, not its numeric value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AtualizarAndamento", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AtualizarAndamento(ByVal cnpj As String, ByVal Token As String, ByVal situacao As SituacaoServicoRemoto) As Boolean
            ' situacao comes last, after cnpj and Token. FinalizarSolicitacao sends the same enum
            ' type after nsu and chave.
            Dim results() As Object = Me.Invoke("AtualizarAndamento", New Object() {cnpj, Token, situacao})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub AtualizarAndamentoAsync(ByVal cnpj As String, ByVal Token As String, ByVal situacao As SituacaoServicoRemoto)
            ' Passes Nothing as userState to the four-argument overload.
            Me.AtualizarAndamentoAsync(cnpj, Token, situacao, Nothing)
        End Sub
        
        Public Overloads Sub AtualizarAndamentoAsync(ByVal cnpj As String, ByVal Token As String, ByVal situacao As SituacaoServicoRemoto, ByVal userState As Object)
            If (Me.AtualizarAndamentoOperationCompleted Is Nothing) Then
                Me.AtualizarAndamentoOperationCompleted = AddressOf Me.OnAtualizarAndamentoOperationCompleted
            End If
            ' The array order cnpj, Token, situacao must stay aligned with the blocking method, or
            ' values would go out under the wrong elements.
            Me.InvokeAsync("AtualizarAndamento", New Object() {cnpj, Token, situacao}, Me.AtualizarAndamentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnAtualizarAndamentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.AtualizarAndamentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The returned Boolean reaches the handler only through
                ' AtualizarAndamentoCompletedEventArgs.
                RaiseEvent AtualizarAndamentoCompleted(Me, New AtualizarAndamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' nsu is a 64-bit value and travels as xsd:long.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FinalizarSolicitacao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FinalizarSolicitacao(ByVal cnpj As String, ByVal Token As String, ByVal nsu As Long, ByVal chave As String, ByVal situacao As SituacaoServicoRemoto) As Boolean
            ' Five values go out in the order cnpj, Token, nsu, chave, situacao. nsu is boxed as
            ' Long, so values beyond the Integer range are kept intact.
            Dim results() As Object = Me.Invoke("FinalizarSolicitacao", New Object() {cnpj, Token, nsu, chave, situacao})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub FinalizarSolicitacaoAsync(ByVal cnpj As String, ByVal Token As String, ByVal nsu As Long, ByVal chave As String, ByVal situacao As SituacaoServicoRemoto)
            ' Passes Nothing as userState to the six-argument overload.
            Me.FinalizarSolicitacaoAsync(cnpj, Token, nsu, chave, situacao, Nothing)
        End Sub
        
        Public Overloads Sub FinalizarSolicitacaoAsync(ByVal cnpj As String, ByVal Token As String, ByVal nsu As Long, ByVal chave As String, ByVal situacao As SituacaoServicoRemoto, ByVal userState As Object)
            If (Me.FinalizarSolicitacaoOperationCompleted Is Nothing) Then
                Me.FinalizarSolicitacaoOperationCompleted = AddressOf Me.OnFinalizarSolicitacaoOperationCompleted
            End If
            ' Same five values in the same order as the blocking call. nsu stays a Long in the
            ' array, so no narrowing happens on the way.
            Me.InvokeAsync("FinalizarSolicitacao", New Object() {cnpj, Token, nsu, chave, situacao}, Me.FinalizarSolicitacaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnFinalizarSolicitacaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.FinalizarSolicitacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As elsewhere, an error or a cancellation arrives in the event arguments rather
                ' than as an exception.
                RaiseEvent FinalizarSolicitacaoCompleted(Me, New FinalizarSolicitacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Verificar", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Verificar(ByVal cpfCnpj As String, ByVal Token As String) As SolicitacaoServicoRemoto
            ' Verificar and VerificarCNPJ are separate operations. The name string passed to
            ' Invoke selects which method's attribute supplies the SOAP action and element names.
            Dim results() As Object = Me.Invoke("Verificar", New Object() {cpfCnpj, Token})
            Return CType(results(0),SolicitacaoServicoRemoto)
        End Function
        
        Public Overloads Sub VerificarAsync(ByVal cpfCnpj As String, ByVal Token As String)
            ' Starts the check with Nothing as userState.
            Me.VerificarAsync(cpfCnpj, Token, Nothing)
        End Sub
        
        Public Overloads Sub VerificarAsync(ByVal cpfCnpj As String, ByVal Token As String, ByVal userState As Object)
            If (Me.VerificarOperationCompleted Is Nothing) Then
                Me.VerificarOperationCompleted = AddressOf Me.OnVerificarOperationCompleted
            End If
            ' cpfCnpj and Token are sent in that order.
            Me.InvokeAsync("Verificar", New Object() {cpfCnpj, Token}, Me.VerificarOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerificarOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerificarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The object the service returns reaches the handler only through
                ' VerificarCompletedEventArgs.
                RaiseEvent VerificarCompleted(Me, New VerificarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Atualizar", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub Atualizar(ByVal idSolicitacao As Integer, ByVal cpfCnpj As String, ByVal descricao As String, ByVal status As StatusServicoRemoto, ByVal token As String)
            ' The Integer idSolicitacao goes first, ahead of the identifier. This array order
            ' therefore differs from AtualizarStatusDescricaoAndamento, even though both send
            ' descricao and status.
            Me.Invoke("Atualizar", New Object() {idSolicitacao, cpfCnpj, descricao, status, token})
        End Sub
        
        Public Overloads Sub AtualizarAsync(ByVal idSolicitacao As Integer, ByVal cpfCnpj As String, ByVal descricao As String, ByVal status As StatusServicoRemoto, ByVal token As String)
            ' Passes Nothing as userState to the six-argument overload.
            Me.AtualizarAsync(idSolicitacao, cpfCnpj, descricao, status, token, Nothing)
        End Sub
        
        Public Overloads Sub AtualizarAsync(ByVal idSolicitacao As Integer, ByVal cpfCnpj As String, ByVal descricao As String, ByVal status As StatusServicoRemoto, ByVal token As String, ByVal userState As Object)
            If (Me.AtualizarOperationCompleted Is Nothing) Then
                Me.AtualizarOperationCompleted = AddressOf Me.OnAtualizarOperationCompleted
            End If
            ' The array must follow the blocking method exactly: idSolicitacao, cpfCnpj,
            ' descricao, status, token.
            Me.InvokeAsync("Atualizar", New Object() {idSolicitacao, cpfCnpj, descricao, status, token}, Me.AtualizarOperationCompleted, userState)
        End Sub
        
        Private Sub OnAtualizarOperationCompleted(ByVal arg As Object)
            If (Not (Me.AtualizarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only the outcome is reported, since the operation returns nothing.
                RaiseEvent AtualizarCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' xmlDados is sent as string content, so its markup is escaped inside the request element
        ''' instead of being embedded as XML.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ProcessarConsultaNFeDistribuicaoDFe", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProcessarConsultaNFeDistribuicaoDFe(ByVal idSolicitacao As Integer, ByVal cpfCnpj As String, ByVal xmlDados As String, ByVal token As String) As RetornoWs
            ' idSolicitacao leads the array, as in Atualizar. Because xmlDados is escaped, each
            ' angle bracket in it is written as an entity, so the request grows beyond the length
            ' of the original text.
            Dim results() As Object = Me.Invoke("ProcessarConsultaNFeDistribuicaoDFe", New Object() {idSolicitacao, cpfCnpj, xmlDados, token})
            Return CType(results(0),RetornoWs)
        End Function
        
        Public Overloads Sub ProcessarConsultaNFeDistribuicaoDFeAsync(ByVal idSolicitacao As Integer, ByVal cpfCnpj As String, ByVal xmlDados As String, ByVal token As String)
            ' Passes Nothing as userState to the five-argument overload.
            Me.ProcessarConsultaNFeDistribuicaoDFeAsync(idSolicitacao, cpfCnpj, xmlDados, token, Nothing)
        End Sub
        
        Public Overloads Sub ProcessarConsultaNFeDistribuicaoDFeAsync(ByVal idSolicitacao As Integer, ByVal cpfCnpj As String, ByVal xmlDados As String, ByVal token As String, ByVal userState As Object)
            If (Me.ProcessarConsultaNFeDistribuicaoDFeOperationCompleted Is Nothing) Then
                Me.ProcessarConsultaNFeDistribuicaoDFeOperationCompleted = AddressOf Me.OnProcessarConsultaNFeDistribuicaoDFeOperationCompleted
            End If
            ' Same four values in the same order as the blocking method.
            Me.InvokeAsync("ProcessarConsultaNFeDistribuicaoDFe", New Object() {idSolicitacao, cpfCnpj, xmlDados, token}, Me.ProcessarConsultaNFeDistribuicaoDFeOperationCompleted, userState)
        End Sub
        
        Private Sub OnProcessarConsultaNFeDistribuicaoDFeOperationCompleted(ByVal arg As Object)
            If (Not (Me.ProcessarConsultaNFeDistribuicaoDFeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The RetornoWs reply stays inside the results array passed to
                ' ProcessarConsultaNFeDistribuicaoDFeCompletedEventArgs.
                RaiseEvent ProcessarConsultaNFeDistribuicaoDFeCompleted(Me, New ProcessarConsultaNFeDistribuicaoDFeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending call that was started with this same userState, and its Completed
        ''' event then reports Cancelled. Because of Shadows, a caller holding the base type reaches
        ''' the base method directly, which does the same thing here.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Only the base call runs. The cached delegates and the credential flag in this class
            ' keep their values after a cancel.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides between local and remote for both the constructor and the Url setter. It looks
        ''' only at host text and port: the host must be localhost in any letter case and the port
        ''' must be 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and the empty-string instance return False instead of reaching the Uri
            ' constructor.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' A string holding only spaces is not caught here and goes on to the Uri
                ' constructor.
                Return false
            End If
            ' A relative or malformed address throws UriFormatException here, and that exception
            ' surfaces from the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Any other host, or a port below 1024, ends here. The Url setter and the constructor
            ' then treat the address as remote.
            Return false
        End Function
    End Class
    
End Namespace
