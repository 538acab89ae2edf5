' Substituta do sistema web de onde o IntegradorA3 recebe os pedidos, que não se tem aqui:
' ServicoRemoto.asmx (Verificar, Atualizar, VerificarExistenciaNota, ProcessarConsultaNFeDistribuicaoDFe)
' e Armazenamento.asmx (ReceberXml2), em SOAP 1.1 como os clientes de src/WsServicoRemoto e
' src/WsArmazenamento os serializam. Uma pessoa inclui pedidos e os acompanha por HTTP (curl ou navegador):
'   /incluir?cpfCnpj=...&tipoPedido=ManifestacaoDestinatario&dados=chave1,chave2&manifestacao=210210&descricao=...
'   /incluir?cpfCnpj=...&tipoPedido=NFeConsultaDistribuicaoDFe&dados=0
'   /solicitacoes
' Os documentos recebidos ficam na pasta dada, um arquivo por chave e tipo (chave-nfeProc.xml, chave-resNFe.xml...).
' Uso: mono ServicoRemoto.exe [porta=8701] [pasta=armazenados]
Public Class Solicitacao
    Public Property idSolicitacao As Integer
    Public Property cpfCnpj As String
    Public Property tipoPedido As String
    Public Property dados As String
    Public Property manifestacao As String
    Public Property descricao As String
    Public Property dataPedido As Date = Now
    Public Property status As String = "Solicitado"

    ''' <summary>
    ''' As descrições recebidas (Atualizar e consultas processadas), na ordem.
    ''' </summary>
    Public ReadOnly Property Andamento As New List(Of String)
End Class

Public Class SubstitutaServicoRemoto
    Inherits ServidorHttp

    Private Shared ReadOnly Soap11 As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly _pasta As String

    Public ReadOnly Property Solicitacoes As New List(Of Solicitacao)

    Public Sub New(ByVal pasta As String)
        _pasta = pasta
        Directory.CreateDirectory(pasta)
    End Sub

    Public Function Incluir(ByVal cpfCnpj As String, ByVal tipoPedido As String, ByVal dados As String, ByVal manifestacao As String, ByVal descricao As String) As Solicitacao
        SyncLock Solicitacoes
            Dim nova As New Solicitacao With {.idSolicitacao = Solicitacoes.Count + 1, .cpfCnpj = cpfCnpj, .tipoPedido = tipoPedido, .dados = dados, .manifestacao = If(manifestacao, "0"), .descricao = descricao}
            Solicitacoes.Add(nova)
            Return nova
        End SyncLock
    End Function

    Public Function Arquivo(ByVal chave As String, ByVal tipo As String) As String
        Return Path.Combine(_pasta, chave & "-" & tipo & ".xml")
    End Function

    Protected Overrides Function Responder(ByVal pedido As HttpListenerRequest, ByRef tipo As String) As String
        Dim consulta As Specialized.NameValueCollection = pedido.QueryString
        Select Case pedido.Url.AbsolutePath
            Case "/incluir"
                tipo = "text/plain; charset=utf-8"
                Return "Solicitação " & Incluir(consulta("cpfCnpj"), consulta("tipoPedido"), consulta("dados"), consulta("manifestacao"), consulta("descricao")).idSolicitacao & " incluída" & vbLf
            Case "/solicitacoes"
                tipo = "text/plain; charset=utf-8"
                Return Listar()
        End Select
        Dim corpo As XElement = LerCorpoSoap(pedido)
        Dim resultado As Object
        SyncLock Solicitacoes
            Select Case corpo.Name.LocalName
                Case "Verificar"
                    resultado = Verificar(corpo.<cpfCnpj>.Value)
                Case "Atualizar"
                    Dim solicitacao As Solicitacao = Solicitacoes.First(Function(s) s.idSolicitacao = CInt(corpo.<idSolicitacao>.Value))
                    solicitacao.status = corpo.<status>.Value
                    solicitacao.Andamento.Add(corpo.<descricao>.Value)
                    resultado = Nothing
                Case "VerificarExistenciaNota"
                    resultado = Existencia(corpo.<chave>.Value)
                Case "ProcessarConsultaNFeDistribuicaoDFe"
                    resultado = ProcessarConsulta(CInt(corpo.<idSolicitacao>.Value), XElement.Parse(corpo.<xmlDados>.Value))
                Case "ReceberXml2"
                    ' 1: documento salvo; 4: documento sem chave de acesso, não salvo.
                    resultado = If(Guardar(corpo.<xmlDocument>.Elements.First), 1, 4)
                Case Else
                    Throw New ArgumentException("Operação desconhecida: " & corpo.Name.LocalName)
            End Select
        End SyncLock
        Dim nome As String = corpo.Name.LocalName
        Return EnvelopeSoap(Soap11, New XElement(XName.Get(nome & "Response", "http://tempuri.org/"), If(resultado Is Nothing, Nothing, New XElement(XName.Get(nome & "Result", "http://tempuri.org/"), resultado))))
    End Function

    ''' <summary>
    ''' O pedido mais antigo ainda não entregue desse contribuinte, que passa a Andamento; senão, Nenhum.
    ''' </summary>
    Private Function Verificar(ByVal cpfCnpj As String) As Object
        Dim s As Solicitacao = Solicitacoes.FirstOrDefault(Function(x) x.cpfCnpj = cpfCnpj AndAlso x.status = "Solicitado")
        If s Is Nothing Then Return <tipoPedido>Nenhum</tipoPedido>
        s.status = "Andamento"
        Return {<idSolicitacao><%= s.idSolicitacao %></idSolicitacao>,
                <cpfCnpj><%= s.cpfCnpj %></cpfCnpj>,
                <tipoPedido><%= s.tipoPedido %></tipoPedido>,
                <dataPedido><%= XmlConvert.ToString(s.dataPedido, XmlDateTimeSerializationMode.Local) %></dataPedido>,
                <dados><%= s.dados %></dados>,
                <manifestacao><%= s.manifestacao %></manifestacao>,
                <descricao><%= s.descricao %></descricao>,
                <status><%= s.status %></status>}
    End Function

    Private Function Existencia(ByVal chave As String) As String
        If File.Exists(Arquivo(chave, "nfeProc")) Then Return "ExisteComProtocolo"
        If File.Exists(Arquivo(chave, "resNFe")) OrElse File.Exists(Arquivo(chave, "NFe")) Then Return "ExisteSemProtocolo"
        Return "NaoExiste"
    End Function

    ''' <summary>
    ''' Guarda o documento sob sua chave de acesso e seu tipo (o elemento raiz, mais o tipo do evento se houver).
    ''' </summary>
    Private Function Guardar(ByVal documento As XElement) As Boolean
        Dim chave As String = If(documento...<nfe:chNFe>.FirstOrDefault?.Value, documento...<nfe:infNFe>.@Id?.Substring(3))
        If chave Is Nothing Then Return False
        documento.Save(Arquivo(chave, documento.Name.LocalName & documento...<nfe:tpEvento>.FirstOrDefault?.Value))
        Return True
    End Function

    ''' <summary>
    ''' Guarda cada documento da página e diz se a paginação continua (ultNSU abaixo do maxNSU).
    ''' </summary>
    Private Function ProcessarConsulta(ByVal idSolicitacao As Integer, ByVal retorno As XElement) As Object
        Dim linhas As New List(Of String)
        For Each docZip As XElement In retorno...<nfe:docZip>
            Using compactado As New GZipStream(New MemoryStream(Convert.FromBase64String(docZip.Value)), CompressionMode.Decompress)
                Dim documento As XElement = XElement.Load(compactado)
                Guardar(documento)
                linhas.Add("NSU " & docZip.@NSU & ": " & documento.Name.LocalName & " " & documento...<nfe:chNFe>.Value)
            End Using
        Next
        Dim cStat As String = retorno.<nfe:cStat>.Value
        Dim sucesso As Boolean = cStat = "137" OrElse cStat = "138"
        Dim continuar As Boolean = cStat = "138" AndAlso CLng(retorno.<nfe:ultNSU>.Value) < CLng(retorno.<nfe:maxNSU>.Value)
        Dim descricao As String = "Consulta distribuição DFe: " & cStat & " - " & retorno.<nfe:xMotivo>.Value
        Dim solicitacao As Solicitacao = Solicitacoes.First(Function(s) s.idSolicitacao = idSolicitacao)
        solicitacao.Andamento.Add(descricao & If(linhas.Count > 0, " (" & String.Join("; ", linhas) & ")", ""))
        If Not continuar Then solicitacao.status = If(sucesso, "Concluido", "Falha")
        Return {<descricao><%= descricao %></descricao>,
                <informacoes><%= String.Join("<br/>", linhas) %></informacoes>,
                <sucesso><%= If(sucesso, 1, 0) %></sucesso>,
                <continuar><%= If(continuar, 1, 0) %></continuar>}
    End Function

    Private Function Listar() As String
        Dim texto As New Text.StringBuilder
        SyncLock Solicitacoes
            For Each s As Solicitacao In Solicitacoes
                texto.AppendLine("#" & s.idSolicitacao & " " & s.cpfCnpj & " " & s.tipoPedido & " [" & s.dados & "] manifestacao=" & s.manifestacao & " status=" & s.status)
                For Each linha As String In s.Andamento
                    texto.AppendLine("    " & linha.Replace("<br/>", vbLf & "    "))
                Next
            Next
        End SyncLock
        Return texto.ToString
    End Function
End Class

Module Programa
    Sub Main(ByVal args As String())
        Dim porta As Integer = If(args.Length > 0, CInt(args(0)), 8701)
        Dim servico As New SubstitutaServicoRemoto(If(args.Length > 1, args(1), "armazenados"))
        servico.Iniciar(porta)
        Console.WriteLine("Substituta do serviço remoto em http://localhost:" & porta & "/ (pedidos: /incluir, /solicitacoes)")
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
