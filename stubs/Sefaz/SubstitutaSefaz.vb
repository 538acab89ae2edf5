' Substituta dos serviços nacionais da NF-e (SEFAZ, ambiente AN), que não se alcançam daqui: distribuição
' de DF-e por NSU com paginação, recepção de eventos de manifestação do destinatário (assinatura
' conferida) e download de NF-e manifestada, tudo calculado sobre as NF-e fictícias da pasta notas/.
' Uso: mono Sefaz.exe [porta=8702] [documentos por página=50]
Public Class SubstitutaSefaz
    Inherits ServidorHttp

    Private Shared ReadOnly Soap12 As XNamespace = "http://www.w3.org/2003/05/soap-envelope"
    Private ReadOnly _notas As New List(Of XElement)
    Private ReadOnly _tamanhoPagina As Integer
    Private _ultimoProtocolo As Long = 891260000000000

    ''' <summary>
    ''' Esta substituta é o ambiente de produção (tpAmb 1): evento ou download de outro ambiente é rejeitado (252).
    ''' </summary>
    Private Const AmbienteDiverge As String = "Rejeição: Ambiente informado diverge do Ambiente de recebimento"

    ''' <summary>
    ''' O infEvento de cada evento registrado (135), na ordem em que chegou.
    ''' </summary>
    Public ReadOnly Property Eventos As New List(Of XElement)

    Public Sub New(ByVal pastaNotas As String, ByVal tamanhoPagina As Integer)
        For Each arquivo As String In Directory.GetFiles(pastaNotas, "*.xml").OrderBy(Function(a) a)
            _notas.Add(XElement.Load(arquivo))
        Next
        _tamanhoPagina = tamanhoPagina
    End Sub

    Protected Overrides Function Responder(ByVal pedido As HttpListenerRequest, ByRef tipo As String) As String
        Dim servico As String = pedido.Url.AbsolutePath.Trim("/"c)
        Dim dados As XElement = LerCorpoSoap(pedido).Elements.First
        Dim retorno As XElement
        Select Case servico
            Case "NFeDistribuicaoDFe"
                retorno = Distribuir(dados)
            Case "NFeRecepcaoEvento4"
                retorno = ReceberEventos(dados)
            Case "NfeDownloadNF"
                retorno = Baixar(dados)
            Case Else
                Throw New ArgumentException("Serviço desconhecido: " & servico)
        End Select
        tipo = "application/soap+xml; charset=utf-8"
        Return EnvelopeSoap(Soap12, New XElement(XName.Get("nfeResultMsg", "http://www.portalfiscal.inf.br/nfe/wsdl/" & servico), retorno))
    End Function

    Private Shared Function Agora() As String
        Return Now.ToString("yyyy-MM-ddTHH:mm:sszzz")
    End Function

    Private Shared Function Nsu(ByVal numero As Integer) As String
        Return numero.ToString.PadLeft(15, "0"c)
    End Function

    Private Shared Function Documento(ByVal pai As XElement) As String
        Return If(pai.<CNPJ>.Value, pai.<CPF>.Value)
    End Function

    Private Function Nota(ByVal chave As String) As XElement
        Return _notas.FirstOrDefault(Function(n) n...<chNFe>.Value = chave)
    End Function

    ''' <summary>
    ''' Os documentos de que o interessado é destinatário, numerados por NSU a partir de 1, como resumos
    ''' (resNFe) compactados; uma página por pedido, a partir do ultNSU pedido.
    ''' </summary>
    Private Function Distribuir(ByVal consulta As XElement) As XElement
        Dim interessado As String = Documento(consulta)
        Dim documentos As List(Of XElement) = _notas.Where(Function(n) Documento(n...<dest>.First) = interessado).ToList
        Dim ultNSU As Integer = CInt(consulta...<ultNSU>.Value)
        Dim pagina As List(Of XElement) = documentos.Skip(ultNSU).Take(_tamanhoPagina).ToList
        Dim retorno As XElement =
            <retDistDFeInt versao="1.01">
                <tpAmb>1</tpAmb>
                <verAplic>SUBSTITUTA</verAplic>
                <cStat><%= If(pagina.Count = 0, "137", "138") %></cStat>
                <xMotivo><%= If(pagina.Count = 0, "Nenhum documento localizado", "Documento(s) localizado(s)") %></xMotivo>
                <dhResp><%= Agora() %></dhResp>
                <ultNSU><%= Nsu(ultNSU + pagina.Count) %></ultNSU>
                <maxNSU><%= Nsu(documentos.Count) %></maxNSU>
            </retDistDFeInt>
        If pagina.Count > 0 Then
            ' Only resNFe summaries are sent here. The national service also distributes event
            ' summaries (resEvento) and, once the recipient has manifested, the full procNFe.
            retorno.Add(<loteDistDFeInt><%= pagina.Select(Function(n, i) <docZip NSU=<%= Nsu(ultNSU + i + 1) %> schema="resNFe_v1.01.xsd"><%= Compactar(Resumo(n)) %></docZip>) %></loteDistDFeInt>)
        End If
        Return retorno
    End Function

    ''' <summary>
    ''' In this stub cSitNFe is always 1. The national service reports the note's actual situation,
    ''' with 2 for a denied NF-e and 3 for a cancelled one.
    ''' </summary>
    Private Shared Function Resumo(ByVal n As XElement) As XElement
        Return <resNFe versao="1.01">
                   <chNFe><%= n...<chNFe>.Value %></chNFe>
                   <CNPJ><%= n...<emit>.<CNPJ>.Value %></CNPJ>
                   <xNome><%= n...<emit>.<xNome>.Value %></xNome>
                   <IE><%= n...<emit>.<IE>.Value %></IE>
                   <dhEmi><%= n...<dhEmi>.Value %></dhEmi>
                   <tpNF><%= n...<tpNF>.Value %></tpNF>
                   <vNF><%= n...<vNF>.Value %></vNF>
                   <digVal><%= n...<digVal>.Value %></digVal>
                   <dhRecbto><%= n...<dhRecbto>.Value %></dhRecbto>
                   <nProt><%= n...<nProt>.Value %></nProt>
                   <cSitNFe>1</cSitNFe>
               </resNFe>
    End Function

    Private Shared Function Compactar(ByVal documento As XElement) As String
        Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(documento.ToString(SaveOptions.DisableFormatting))
        Using memoria As New MemoryStream
            Using gzip As New GZipStream(memoria, CompressionMode.Compress)
                gzip.Write(bytes, 0, bytes.Length)
            End Using
            Return Convert.ToBase64String(memoria.ToArray)
        End Using
    End Function

    ''' <summary>
    ''' Uma assinatura que não confere rejeita o lote inteiro, sem retEvento.
    ''' </summary>
    Private Function ReceberEventos(ByVal lote As XElement) As XElement
        Dim eventos As List(Of XElement) = lote.<evento>.ToList
        Dim valido As Boolean = eventos.All(AddressOf AssinaturaConfere)
        Dim retorno As XElement =
            <retEnvEvento versao="1.00">
                <idLote><%= lote.<idLote>.Value %></idLote>
                <tpAmb>1</tpAmb>
                <verAplic>SUBSTITUTA</verAplic>
                <cOrgao>91</cOrgao>
                <cStat><%= If(valido, "128", "297") %></cStat>
                <xMotivo><%= If(valido, "Lote de evento processado", "Rejeição: Assinatura difere do calculado") %></xMotivo>
            </retEnvEvento>
        If valido Then retorno.Add(eventos.Select(Function(e) Registrar(e.<infEvento>.First)))
        Return retorno
    End Function

    ''' <summary>
    ''' A assinatura tem de cobrir o infEvento (Id) e conferir com o certificado do seu X509Data.
    ''' </summary>
    Private Shared Function AssinaturaConfere(ByVal evento As XElement) As Boolean
        ' This stub only checks the signature against the certificate carried in its own X509Data.
        ' The national service also rejects a certificate that is expired, outside the ICP-Brasil
        ' chain or not issued to the event's author.
        Dim doc As New XmlDocument With {.PreserveWhitespace = True}
        doc.LoadXml(evento.ToString(SaveOptions.DisableFormatting))
        Dim assinaturas As XmlNodeList = doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)
        If assinaturas.Count <> 1 Then Return False
        Dim verificador As New SignedXml(doc)
        verificador.LoadXml(assinaturas(0))
        Return CType(verificador.SignedInfo.References(0), Reference).Uri = "#" & evento.<infEvento>.@Id AndAlso verificador.CheckSignature
    End Function

    Private Function Registrar(ByVal evento As XElement) As XElement
        Dim chave As String = evento.<chNFe>.Value
        Dim cStat As String, xMotivo As String, protocolo As XElement = Nothing
        If evento.<tpAmb>.Value <> "1" Then
            cStat = "252" : xMotivo = AmbienteDiverge
        ElseIf Nota(chave) Is Nothing Then
            cStat = "217" : xMotivo = "Rejeição: NF-e não consta na base de dados da SEFAZ"
        ElseIf Eventos.Any(Function(e) e.<chNFe>.Value = chave AndAlso e.<tpEvento>.Value = evento.<tpEvento>.Value AndAlso e.<nSeqEvento>.Value = evento.<nSeqEvento>.Value) Then
            cStat = "573" : xMotivo = "Rejeição: Duplicidade de evento"
        Else
            cStat = "135" : xMotivo = "Evento registrado e vinculado a NF-e"
            _ultimoProtocolo += 1
            protocolo = <nProt><%= _ultimoProtocolo %></nProt>
            Eventos.Add(evento)
        End If
        Return <retEvento versao="1.00">
                   <infEvento>
                       <tpAmb>1</tpAmb>
                       <verAplic>SUBSTITUTA</verAplic>
                       <cOrgao>91</cOrgao>
                       <cStat><%= cStat %></cStat>
                       <xMotivo><%= xMotivo %></xMotivo>
                       <chNFe><%= chave %></chNFe>
                       <tpEvento><%= evento.<tpEvento>.Value %></tpEvento>
                       <nSeqEvento><%= evento.<nSeqEvento>.Value %></nSeqEvento>
                       <dhRegEvento><%= Agora() %></dhRegEvento>
                       <%= protocolo %>
                   </infEvento>
               </retEvento>
    End Function

    ''' <summary>
    ''' Cada chave pedida vem com sua NF-e (140) só quando o solicitante é o destinatário e já a manifestou.
    ''' </summary>
    Private Function Baixar(ByVal pedido As XElement) As XElement
        Dim solicitante As String = pedido.<CNPJ>.Value
        Dim producao As Boolean = pedido.<tpAmb>.Value = "1"
        Return <retDownloadNFe versao="1.00">
                   <tpAmb>1</tpAmb>
                   <verAplic>SUBSTITUTA</verAplic>
                   <cStat><%= If(producao, "139", "252") %></cStat>
                   <xMotivo><%= If(producao, "Pedido de Download processado", AmbienteDiverge) %></xMotivo>
                   <dhResp><%= Agora() %></dhResp>
                   <%= If(producao, pedido.<chNFe>.Select(Function(c) RetornoNota(c.Value, solicitante)), Nothing) %>
               </retDownloadNFe>
    End Function

    Private Function RetornoNota(ByVal chave As String, ByVal solicitante As String) As XElement
        Dim n As XElement = Nota(chave)
        If n Is Nothing Then
            Return <retNFe><chNFe><%= chave %></chNFe><cStat>217</cStat><xMotivo>Rejeição: NF-e não consta na base de dados da SEFAZ</xMotivo></retNFe>
        ElseIf Documento(n...<dest>.First) <> solicitante OrElse Not Eventos.Any(Function(e) e.<chNFe>.Value = chave AndAlso Documento(e) = solicitante) Then
            Return <retNFe><chNFe><%= chave %></chNFe><cStat>641</cStat><xMotivo>Rejeição: NF-e sem manifestação do destinatário solicitante</xMotivo></retNFe>
        End If
        Return <retNFe><chNFe><%= chave %></chNFe><cStat>140</cStat><xMotivo>Download disponibilizado</xMotivo><procNFe schema="procNFe_v4.00.xsd"><%= n %></procNFe></retNFe>
    End Function
End Class

Module Programa
    Sub Main(ByVal args As String())
        Dim porta As Integer = If(args.Length > 0, CInt(args(0)), 8702)
        Dim tamanhoPagina As Integer = If(args.Length > 1, CInt(args(1)), 50)
        Dim sefaz As New SubstitutaSefaz(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "notas"), tamanhoPagina)
        sefaz.Iniciar(porta)
        Console.WriteLine("Substituta da SEFAZ (ambiente nacional) em http://localhost:" & porta & "/, " & tamanhoPagina & " documento(s) por página")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
