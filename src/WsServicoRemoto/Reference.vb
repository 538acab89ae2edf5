' Defines the client-side contract for a remote SOAP web service. Four data classes are mapped by
' XmlSerializer to and from the service's XML types, and six enums are used by those classes and
' by the call results. Event-argument and delegate pairs serve the event-based asynchronous call
' pattern. When a call ends, a CompletedEventArgs is built from the returned values, the exception
' and the cancel flag, and handlers of the delegate with the same operation name receive it.
' Reading Result rethrows any failure before it casts the first returned value. No state is shared
' between types, and each object holds only its own fields.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace WsServicoRemoto
    
    ''' <summary>
    ''' Request record that VerificarAcaoPendente completes with. XmlSerializer builds it through
    ''' the implicit parameterless constructor and fills each public read/write property from the
    ''' element of the same name, qualified by the namespace in XmlTypeAttribute.
    ''' DebuggerStepThrough makes the debugger step over its accessors.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class ConsultaServicoRemoto
        
        ''' <summary>
        ''' Fields start at their type defaults (0, Nothing, or an enum's first member) and keep
        ''' them when the incoming XML omits the element.
        ''' </summary>
        Private idSolicitacaoField As Integer
        
        Private identidadeField As Integer
        
        Private cnpjField As String
        
        Private tipoServicoField As TipoServicoRemoto
        
        ''' <summary>
        ''' Held as Integer rather than Boolean, so the class imposes no range and any integer the
        ''' service sends round-trips unchanged. The same holds for iniciado, manifestacao and
        ''' CienciaAutomatica.
        ''' </summary>
        Private excluirCnpjMesmaBaseField As Integer
        
        ''' <summary>
        ''' Numeric here while NotaFaltanteDestinatario.nsu is text, so copying a value between the
        ''' two needs an explicit conversion, which fails on non-digit text.
        ''' </summary>
        Private nsuField As Long
        
        Private chaveManifestarField As String
        
        Private iniciadoField As Integer
        
        Private idnotaField As Integer
        
        Private manifestacaoField As Integer
        
        ''' <summary>
        ''' Defaults to Parado, the member with value 0. The status field below defaults to
        ''' Andamento for the same reason.
        ''' </summary>
        Private situacaoField As SituacaoServicoRemoto
        
        Private statusField As StatusProcessamento
        
        Private justificativaField As String
        
        Private cienciaAutomaticaField As Integer
        
        Private descricaoField As String
        
        ''' <summary>
        ''' Accessors only store and return the field with no check, so the setter accepts Nothing
        ''' strings and enum values outside the declared members as given.
        ''' </summary>
        Public Property idSolicitacao() As Integer
            Get
                Return Me.idSolicitacaoField
            End Get
            Set
                Me.idSolicitacaoField = value
            End Set
        End Property
        
        Public Property identidade() As Integer
            Get
                Return Me.identidadeField
            End Get
            Set
                Me.identidadeField = value
            End Set
        End Property
        
        Public Property cnpj() As String
            Get
                Return Me.cnpjField
            End Get
            Set
                Me.cnpjField = value
            End Set
        End Property
        
        Public Property tipoServico() As TipoServicoRemoto
            Get
                Return Me.tipoServicoField
            End Get
            Set
                Me.tipoServicoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The XML element name follows the property name, capitalization included, so this element
        ''' is ExcluirCnpjMesmaBase while its field is lowercase. Renaming the property changes what
        ''' is read and written.
        ''' </summary>
        Public Property ExcluirCnpjMesmaBase() As Integer
            Get
                Return Me.excluirCnpjMesmaBaseField
            End Get
            Set
                Me.excluirCnpjMesmaBaseField = value
            End Set
        End Property
        
        Public Property nsu() As Long
            Get
                Return Me.nsuField
            End Get
            Set
                Me.nsuField = value
            End Set
        End Property
        
        Public Property chaveManifestar() As String
            Get
                Return Me.chaveManifestarField
            End Get
            Set
                Me.chaveManifestarField = value
            End Set
        End Property
        
        Public Property iniciado() As Integer
            Get
                Return Me.iniciadoField
            End Get
            Set
                Me.iniciadoField = value
            End Set
        End Property
        
        Public Property idnota() As Integer
            Get
                Return Me.idnotaField
            End Get
            Set
                Me.idnotaField = value
            End Set
        End Property
        
        Public Property manifestacao() As Integer
            Get
                Return Me.manifestacaoField
            End Get
            Set
                Me.manifestacaoField = value
            End Set
        End Property
        
        Public Property situacao() As SituacaoServicoRemoto
            Get
                Return Me.situacaoField
            End Get
            Set
                Me.situacaoField = value
            End Set
        End Property
        
        Public Property status() As StatusProcessamento
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        Public Property justificativa() As String
            Get
                Return Me.justificativaField
            End Get
            Set
                Me.justificativaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Follows the same capitalization rule as ExcluirCnpjMesmaBase. This Integer property
        ''' shares its name with the TipoServicoRemoto member CienciaAutomatica, but no code links
        ''' the two.
        ''' </summary>
        Public Property CienciaAutomatica() As Integer
            Get
                Return Me.cienciaAutomaticaField
            End Get
            Set
                Me.cienciaAutomaticaField = value
            End Set
        End Property
        
        Public Property descricao() As String
            Get
                Return Me.descricaoField
            End Get
            Set
                Me.descricaoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Outcome record that ProcessarConsultaNFeDistribuicaoDFe completes with: two text fields and
    ''' two Integer fields, mapped by XmlSerializer like the other data classes.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class RetornoWs
        
        Private descricaoField As String
        
        Private informacoesField As String
        
        ''' <summary>
        ''' sucesso and continuar are Integer, not Boolean, so a test such as sucesso = 1 depends on
        ''' values the service chooses. Nothing here maps them to True or False.
        ''' </summary>
        Private sucessoField As Integer
        
        Private continuarField As Integer
        
        ''' <summary>
        ''' Both strings default to Nothing, and a missing element leaves them Nothing, so members
        ''' such as Length must not be called on them without a check.
        ''' </summary>
        Public Property descricao() As String
            Get
                Return Me.descricaoField
            End Get
            Set
                Me.descricaoField = value
            End Set
        End Property
        
        Public Property informacoes() As String
            Get
                Return Me.informacoesField
            End Get
            Set
                Me.informacoesField = value
            End Set
        End Property
        
        Public Property sucesso() As Integer
            Get
                Return Me.sucessoField
            End Get
            Set
                Me.sucessoField = value
            End Set
        End Property
        
        Public Property continuar() As Integer
            Get
                Return Me.continuarField
            End Get
            Set
                Me.continuarField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Request record that Verificar completes with. The date and the time travel as separate
    ''' members: dataPedido as a Date and hora as free text.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class SolicitacaoServicoRemoto
        
        Private idSolicitacaoField As Integer
        
        ''' <summary>
        ''' Held as Long, so leading zeros do not survive. A number sent as 0123 comes back as 123,
        ''' and fixed-width formatting must be applied when turning it into text.
        ''' </summary>
        Private cpfCnpjField As Long
        
        Private idEntidadeField As Integer
        
        Private tipoPedidoField As TipoServicoRemoto
        
        ''' <summary>
        ''' When unset or absent, this holds Date.MinValue. XmlSerializer writes and reads it in the
        ''' xs:dateTime text form.
        ''' </summary>
        Private dataPedidoField As Date
        
        Private horaField As String
        
        Private dadosField As String
        
        ''' <summary>
        ''' Defaults to Item0, which serializes as the text 0.
        ''' </summary>
        Private manifestacaoField As ManifestacaoDestinatarioNFe
        
        Private descricaoField As String
        
        ''' <summary>
        ''' status and situacao share the StatusServicoRemoto type, so both default to Parado and
        ''' accept the same six members.
        ''' </summary>
        Private statusField As StatusServicoRemoto
        
        Private situacaoField As StatusServicoRemoto
        
        Public Property idSolicitacao() As Integer
            Get
                Return Me.idSolicitacaoField
            End Get
            Set
                Me.idSolicitacaoField = value
            End Set
        End Property
        
        Public Property cpfCnpj() As Long
            Get
                Return Me.cpfCnpjField
            End Get
            Set
                Me.cpfCnpjField = value
            End Set
        End Property
        
        Public Property idEntidade() As Integer
            Get
                Return Me.idEntidadeField
            End Get
            Set
                Me.idEntidadeField = value
            End Set
        End Property
        
        Public Property tipoPedido() As TipoServicoRemoto
            Get
                Return Me.tipoPedidoField
            End Get
            Set
                Me.tipoPedidoField = value
            End Set
        End Property
        
        Public Property dataPedido() As Date
            Get
                Return Me.dataPedidoField
            End Get
            Set
                Me.dataPedidoField = value
            End Set
        End Property
        
        Public Property hora() As String
            Get
                Return Me.horaField
            End Get
            Set
                Me.horaField = value
            End Set
        End Property
        
        Public Property dados() As String
            Get
                Return Me.dadosField
            End Get
            Set
                Me.dadosField = value
            End Set
        End Property
        
        Public Property manifestacao() As ManifestacaoDestinatarioNFe
            Get
                Return Me.manifestacaoField
            End Get
            Set
                Me.manifestacaoField = value
            End Set
        End Property
        
        Public Property descricao() As String
            Get
                Return Me.descricaoField
            End Get
            Set
                Me.descricaoField = value
            End Set
        End Property
        
        Public Property status() As StatusServicoRemoto
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        Public Property situacao() As StatusServicoRemoto
            Get
                Return Me.situacaoField
            End Get
            Set
                Me.situacaoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Record of one document with its key, number, parties, issue date, value and state flags. Its
    ''' string, numeric and enum fields are mapped by XmlSerializer by property name, like the
    ''' classes above.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class NotaFaltanteDestinatario
        
        Private idNotaFaltanteDestField As Integer
        
        Private chaveNotaField As String
        
        Private numeroNotaField As Integer
        
        ''' <summary>
        ''' The destination appears twice, as text here and as a Long in destinatarioField, so the
        ''' two need not share the same formatting.
        ''' </summary>
        Private cnpjDestinatarioField As String
        
        Private cnpjCpfEmissorField As String
        
        Private fornecedorField As String
        
        ''' <summary>
        ''' When absent from the XML, this keeps Date.MinValue, which can be told apart from a real
        ''' issue date only by comparing with that value.
        ''' </summary>
        Private dataEmissaoField As Date
        
        ''' <summary>
        ''' Kept as text and never parsed here, so the number format is whatever the sender wrote,
        ''' and converting it needs a culture-aware parse.
        ''' </summary>
        Private valorNotaField As String
        
        ''' <summary>
        ''' Stored as an Integer state, unlike isArmazenada and origemDado. Those use enums, so
        ''' unknown text in them makes deserialization throw.
        ''' </summary>
        Private situacaoNotaField As Integer
        
        ''' <summary>
        ''' Defaults to False when the element is absent.
        ''' </summary>
        Private foiVistaField As Boolean
        
        Private destinatarioField As Long
        
        Private situacaoManifestacaoField As Integer
        
        ''' <summary>
        ''' Defaults to NaoExiste, and origemDado defaults to ConsultaSefaz; each is the enum member
        ''' with value 0.
        ''' </summary>
        Private isArmazenadaField As ExistenciaDocumento
        
        Private origemDadoField As OrigemResumoDocumento
        
        Private nsuField As String
        
        Public Property idNotaFaltanteDest() As Integer
            Get
                Return Me.idNotaFaltanteDestField
            End Get
            Set
                Me.idNotaFaltanteDestField = value
            End Set
        End Property
        
        Public Property chaveNota() As String
            Get
                Return Me.chaveNotaField
            End Get
            Set
                Me.chaveNotaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The element name is NumeroNota with a capital N. Destinatario below likewise differs in
        ''' case from its field.
        ''' </summary>
        Public Property NumeroNota() As Integer
            Get
                Return Me.numeroNotaField
            End Get
            Set
                Me.numeroNotaField = value
            End Set
        End Property
        
        Public Property cnpjDestinatario() As String
            Get
                Return Me.cnpjDestinatarioField
            End Get
            Set
                Me.cnpjDestinatarioField = value
            End Set
        End Property
        
        Public Property cnpjCpfEmissor() As String
            Get
                Return Me.cnpjCpfEmissorField
            End Get
            Set
                Me.cnpjCpfEmissorField = value
            End Set
        End Property
        
        Public Property fornecedor() As String
            Get
                Return Me.fornecedorField
            End Get
            Set
                Me.fornecedorField = value
            End Set
        End Property
        
        Public Property dataEmissao() As Date
            Get
                Return Me.dataEmissaoField
            End Get
            Set
                Me.dataEmissaoField = value
            End Set
        End Property
        
        Public Property valorNota() As String
            Get
                Return Me.valorNotaField
            End Get
            Set
                Me.valorNotaField = value
            End Set
        End Property
        
        Public Property situacaoNota() As Integer
            Get
                Return Me.situacaoNotaField
            End Get
            Set
                Me.situacaoNotaField = value
            End Set
        End Property
        
        Public Property foiVista() As Boolean
            Get
                Return Me.foiVistaField
            End Get
            Set
                Me.foiVistaField = value
            End Set
        End Property
        
        Public Property Destinatario() As Long
            Get
                Return Me.destinatarioField
            End Get
            Set
                Me.destinatarioField = value
            End Set
        End Property
        
        Public Property situacaoManifestacao() As Integer
            Get
                Return Me.situacaoManifestacaoField
            End Get
            Set
                Me.situacaoManifestacaoField = value
            End Set
        End Property
        
        Public Property isArmazenada() As ExistenciaDocumento
            Get
                Return Me.isArmazenadaField
            End Get
            Set
                Me.isArmazenadaField = value
            End Set
        End Property
        
        Public Property origemDado() As OrigemResumoDocumento
            Get
                Return Me.origemDadoField
            End Get
            Set
                Me.origemDadoField = value
            End Set
        End Property
        
        Public Property nsu() As String
            Get
                Return Me.nsuField
            End Get
            Set
                Me.nsuField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for VerificarCNPJ. The base class carries Error, Cancelled and
    ''' UserState, and this class adds the Boolean answer kept in results.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VerificarCNPJCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Values returned by the call, in order; Result reads only element 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Declared Friend, so only code in this assembly can create it. results may be Nothing on
        ''' failure, because Result checks for errors before touching it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps exception as Error and cancelled as Cancelled, which
            ' RaiseExceptionIfNecessary later inspects.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<summary>
        '''Recupera a resposta do WS.
        '''</summary>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws TargetInvocationException wrapping Error if the call failed, or
                ' InvalidOperationException if it was cancelled, so a failed check never reads as
                ' False.
                Me.RaiseExceptionIfNecessary
                ' Under the language conversion rules, a Nothing element becomes False, and an
                ' empty results array throws IndexOutOfRangeException.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for AtualizarDatasCertificado, holding a Boolean answer in element 0 of
    ''' results.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AtualizarDatasCertificadoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Can only be built inside this assembly, and the arguments are passed straight through
        ''' without validation.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<summary>
        '''Recupera a resposta do WS.
        '''</summary>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Must run before the cast: on a cancelled call it throws
                ' InvalidOperationException instead of returning a default.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for VerificarAcaoPendente, whose answer is a ConsultaServicoRemoto
    ''' object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VerificarAcaoPendenteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<summary>
        '''Recupera a resposta do WS.
        '''</summary>
        Public ReadOnly Property Result() As ConsultaServicoRemoto
            Get
                ' Errors and cancellations surface here as exceptions, before any cast.
                Me.RaiseExceptionIfNecessary
                ' Casting to a class yields Nothing when element 0 is Nothing, so handlers must
                ' test the object before reading its properties. An element of another type throws
                ' InvalidCastException.
                Return CType(Me.results(0),ConsultaServicoRemoto)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for SalvarRetornoConsulta, with a Boolean result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SalvarRetornoConsultaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<summary>
        '''Recupera a resposta do WS.
        '''</summary>
        Public ReadOnly Property Result() As Boolean
            Get
                ' A handler that reads Result without first testing e.Error receives the wrapped
                ' failure here as an exception.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for VerificarExistenciaNota, whose answer is one of the three
    ''' ExistenciaDocumento members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VerificarExistenciaNotaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<summary>
        '''Recupera a resposta do WS.
        '''</summary>
        Public ReadOnly Property Result() As ExistenciaDocumento
            Get
                Me.RaiseExceptionIfNecessary
                ' The boxed enum converts back unchanged; for example, ExisteSemProtocolo (value
                ' 1) stays ExisteSemProtocolo.
                Return CType(Me.results(0),ExistenciaDocumento)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for AtualizarAndamento, with a Boolean result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AtualizarAndamentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stored as given; Result indexes it only after the error check passes.
            Me.results = results
        End Sub
        
        '''<summary>
        '''Recupera a resposta do WS.
        '''</summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for FinalizarSolicitacao, with a Boolean result read from element 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FinalizarSolicitacaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<summary>
        '''Recupera a resposta do WS.
        '''</summary>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Same guard as the other Result getters: failure or cancellation is thrown rather
                ' than returned.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for Verificar, whose answer is a SolicitacaoServicoRemoto object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VerificarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<summary>
        '''Recupera a resposta do WS.
        '''</summary>
        Public ReadOnly Property Result() As SolicitacaoServicoRemoto
            Get
                Me.RaiseExceptionIfNecessary
                ' Yields Nothing when element 0 is Nothing, so the request object needs a null
                ' test before use.
                Return CType(Me.results(0),SolicitacaoServicoRemoto)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for ProcessarConsultaNFeDistribuicaoDFe, carrying a RetornoWs outcome.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ProcessarConsultaNFeDistribuicaoDFeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<summary>
        '''Recupera a resposta do WS.
        '''</summary>
        Public ReadOnly Property Result() As RetornoWs
            Get
                Me.RaiseExceptionIfNecessary
                ' Reads element 0 as RetornoWs; an element of another type throws
                ' InvalidCastException after the error check.
                Return CType(Me.results(0),RetornoWs)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler type for the AtualizarAndamento completion event. The second parameter is the typed
    ''' arguments, so e.Result is a Boolean.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub AtualizarAndamentoCompletedEventHandler(ByVal sender As Object, ByVal e As AtualizarAndamentoCompletedEventArgs)
    
    ''' <summary>
    ''' Uses the base AsyncCompletedEventArgs, so a handler has no Result and learns only Error,
    ''' Cancelled and UserState. AtualizarSituacao, AtualizarStatusDescricaoAndamento,
    ''' AtualizarVersaoIntegradorA3 and PararConsulta below have the same shape.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub AtualizarCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for AtualizarDatasCertificado completion, typed so that e.Result is a Boolean.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub AtualizarDatasCertificadoCompletedEventHandler(ByVal sender As Object, ByVal e As AtualizarDatasCertificadoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub AtualizarSituacaoCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub AtualizarStatusDescricaoAndamentoCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    ''' <summary>
    ''' Like the other untyped handlers, its only sign of failure is that e.Error is set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub AtualizarVersaoIntegradorA3CompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    ''' <summary>
    ''' Three-way existence answer with implicit member values 0, 1 and 2. XmlSerializer writes the
    ''' member name, so renaming a member changes the XML, while reordering changes only the
    ''' numbers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum ExistenciaDocumento
        
        ''' <summary>
        ''' Value 0, and hence the default for fields of this type such as
        ''' NotaFaltanteDestinatario.isArmazenada.
        ''' </summary>
        NaoExiste
        
        ExisteSemProtocolo
        
        ExisteComProtocolo
    End Enum
    
    ''' <summary>
    ''' Handler for FinalizarSolicitacao completion; e.Result throws if the call failed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub FinalizarSolicitacaoCompletedEventHandler(ByVal sender As Object, ByVal e As FinalizarSolicitacaoCompletedEventArgs)
    
    ''' <summary>
    ''' XmlEnumAttribute makes each member serialize as the given text instead of its name. The
    ''' underlying values stay 0 to 4 in declaration order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum ManifestacaoDestinatarioNFe
        
        ''' <summary>
        ''' Value 0 and the default, written as the text 0.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("0")>  _
        Item0
        
        ''' <summary>
        ''' The underlying value is 1, not 210200: CInt(Item210200) gives 1. Code that needs the
        ''' number appearing in the XML must map the member to its text rather than cast it.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("210200")>  _
        Item210200
        
        <System.Xml.Serialization.XmlEnumAttribute("210210")>  _
        Item210210
        
        <System.Xml.Serialization.XmlEnumAttribute("210220")>  _
        Item210220
        
        ''' <summary>
        ''' Value 4, written as 210240. An XML text not in this list makes deserialization throw.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("210240")>  _
        Item210240
    End Enum
    
    ''' <summary>
    ''' Source of a summary record. The members are 0, 1 and 2, and ConsultaSefaz is the default.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum OrigemResumoDocumento
        
        ConsultaSefaz
        
        ImportacaoPlanilha
        
        Manual
    End Enum
    
    ''' <summary>
    ''' Untyped like AtualizarCompletedEventHandler: it gets no result, only the completion status.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub PararConsultaCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    ''' <summary>
    ''' Handler whose e.Result is a RetornoWs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub ProcessarConsultaNFeDistribuicaoDFeCompletedEventHandler(ByVal sender As Object, ByVal e As ProcessarConsultaNFeDistribuicaoDFeCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub SalvarRetornoConsultaCompletedEventHandler(ByVal sender As Object, ByVal e As SalvarRetornoConsultaCompletedEventArgs)
    
    ''' <summary>
    ''' Fifteen states with implicit values 0 to 14; for example, SemDocumentosAposMaximoTentativas
    ''' is 14. Persisted or compared numbers shift if a member is inserted in the middle.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum SituacaoServicoRemoto
        
        ''' <summary>
        ''' Value 0, the default of ConsultaServicoRemoto.situacao.
        ''' </summary>
        Parado
        
        Solicitacao
        
        Iniciado
        
        BuscaConcluida
        
        MdeRealizadaNfeExistente
        
        MdeRealizadaComDownloadNfe
        
        MdeRealizadaSemDownloadNfe
        
        MdeNaoRealizada
        
        ''' <summary>
        ''' Falha is 8 here but 4 in StatusServicoRemoto, so the two enums cannot be cast into each
        ''' other by number.
        ''' </summary>
        Falha
        
        CertificadoNaoContemCpfCnpj
        
        FalhaGenericaFazenda
        
        BuscaNaoEfetuada
        
        NovaNotaEncontrada
        
        ExecutandoBusca
        
        SemDocumentosAposMaximoTentativas
    End Enum
    
    ''' <summary>
    ''' Five processing states valued 0 to 4. An unset status holds Andamento, not Pendente (4).
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum StatusProcessamento
        
        Andamento
        
        Concluido
        
        Erro
        
        Finalizado
        
        Pendente
    End Enum
    
    ''' <summary>
    ''' Six states valued 0 to 5, used for both status and situacao of SolicitacaoServicoRemoto.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum StatusServicoRemoto
        
        Parado
        
        Solicitado
        
        Andamento
        
        Concluido
        
        Falha
        
        ''' <summary>
        ''' Value 5, the last member; adding members after it keeps the existing numbers stable.
        ''' </summary>
        NecessarioAtualizarIntegrador
    End Enum
    
    ''' <summary>
    ''' Kind of remote service, shared by ConsultaServicoRemoto.tipoServico and
    ''' SolicitacaoServicoRemoto.tipoPedido. Both hold Nenhum (value 0) when unset.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum TipoServicoRemoto
        
        Nenhum
        
        ConsultaNotaFaltante
        
        ManifestacaoDestinatario
        
        NFeConsultaDistribuicaoDFe
        
        CienciaAutomatica
    End Enum
    
    ''' <summary>
    ''' Handler whose e.Result is a ConsultaServicoRemoto, possibly Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub VerificarAcaoPendenteCompletedEventHandler(ByVal sender As Object, ByVal e As VerificarAcaoPendenteCompletedEventArgs)
    
    ''' <summary>
    ''' Handler whose e.Result is the VerificarCNPJ Boolean.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub VerificarCNPJCompletedEventHandler(ByVal sender As Object, ByVal e As VerificarCNPJCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for Verificar, whose e.Result is a SolicitacaoServicoRemoto.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub VerificarCompletedEventHandler(ByVal sender As Object, ByVal e As VerificarCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for VerificarExistenciaNota, whose e.Result is an ExistenciaDocumento member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub VerificarExistenciaNotaCompletedEventHandler(ByVal sender As Object, ByVal e As VerificarExistenciaNotaCompletedEventArgs)
    
End Namespace
