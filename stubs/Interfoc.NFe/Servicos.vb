' Substituta da biblioteca NF-e do fornecedor: gera os pedidos em XML, assina o evento e os envia aos
' serviços nacionais da NF-e, cujo endereço vem das configurações do programa (NFe.AN.Producao).

Namespace Servicos

    ''' <summary>
    ''' Comum aos serviços: grava o pedido, envia o arquivo num envelope SOAP 1.2 (nfeDadosMsg) com o
    ''' certificado do contribuinte e o proxy, e grava a resposta (nfeResultMsg) no arquivo de retorno.
    ''' caminhoSchemas e versaoSchemas não são usados: esta substituta não valida pelos schemas.
    ''' </summary>
    Public MustInherit Class ServicoNacional
        Protected ReadOnly _ambiente As Core.TipoAmbiente
        Protected ReadOnly _certificado As X509Certificate2
        Private _proxy As WebProxy

        Protected Sub New(ByVal ambiente As Core.TipoAmbiente, ByVal caminhoSchemas As String, ByVal versaoSchemas As String, ByVal certificado As X509Certificate2)
            _ambiente = ambiente
            _certificado = certificado
        End Sub

        Public Sub SetProxy(ByVal proxy As WebProxy)
            _proxy = proxy
        End Sub

        ''' <summary>
        ''' O documento em XML, sem espaços entre os elementos (o que se assina não pode mudar ao gravar).
        ''' </summary>
        Protected Shared Function Serializar(ByVal documento As Object) As XmlDocument
            Dim doc As New XmlDocument With {.PreserveWhitespace = True}
            Dim semPrefixos As New XmlSerializerNamespaces
            semPrefixos.Add("", Core.NS)
            Using escritor = doc.CreateNavigator.AppendChild
                Dim serializador As New XmlSerializer(documento.GetType)
                serializador.Serialize(escritor, documento, semPrefixos)
            End Using
            Return doc
        End Function

        Protected Shared Function Ler(Of T)(ByVal no As XmlNode) As T
            Return CType(New XmlSerializer(GetType(T)).Deserialize(New XmlNodeReader(no)), T)
        End Function

        ''' <summary>
        ''' Uma falha de transporte, ou uma falha SOAP do serviço, sai como WebException.
        ''' </summary>
        Protected Function Enviar(ByVal uf As Core.SiglaUf, ByVal ambiente As String, ByVal servico As String, ByVal arqEnvio As String, ByVal arqRetorno As String) As XmlDocument
            Dim dados As New XmlDocument With {.PreserveWhitespace = True}
            dados.Load(arqEnvio)
            Dim envelope As String = "<soap12:Envelope xmlns:soap12=""http://www.w3.org/2003/05/soap-envelope""><soap12:Body>" &
                "<nfeDadosMsg xmlns=""http://www.portalfiscal.inf.br/nfe/wsdl/" & servico & """>" & dados.DocumentElement.OuterXml &
                "</nfeDadosMsg></soap12:Body></soap12:Envelope>"
            Dim requisicao As HttpWebRequest = WebRequest.Create(ConfigurationManager.AppSettings("NFe." & uf.ToString & "." & ambiente) & servico)
            requisicao.Method = "POST"
            requisicao.ContentType = "application/soap+xml; charset=utf-8"
            requisicao.ClientCertificates.Add(_certificado)
            If _proxy IsNot Nothing Then requisicao.Proxy = _proxy
            Dim corpo As Byte() = Text.Encoding.UTF8.GetBytes(envelope)
            Using fluxo = requisicao.GetRequestStream
                fluxo.Write(corpo, 0, corpo.Length)
            End Using
            Dim resposta As New XmlDocument
            Using retorno = requisicao.GetResponse, fluxo = retorno.GetResponseStream
                resposta.Load(fluxo)
            End Using
            Dim documento As New XmlDocument
            documento.AppendChild(documento.ImportNode(resposta.GetElementsByTagName("nfeResultMsg", "*")(0).FirstChild, True))
            documento.Save(arqRetorno)
            Return documento
        End Function
    End Class

    Public Class ConsultaNotas
        Inherits ServicoNacional

        Public Sub New(ByVal ambiente As Core.TipoAmbiente, ByVal caminhoSchemas As String, ByVal versaoSchemas As String, ByVal certificado As X509Certificate2)
            MyBase.New(ambiente, caminhoSchemas, versaoSchemas, certificado)
        End Sub

        Public Sub GerarConsultaDistribuicaoDFe(ByVal consulta As DistirbuicaoDFe.distDFeInt, ByVal arquivo As String)
            Serializar(consulta).Save(arquivo)
        End Sub

        ''' <summary>
        ''' A resposta (retDistDFeInt) fica no arquivo de retorno, de onde o chamador a lê.
        ''' </summary>
        Public Sub EnviarConsultaDistribuicaoDfe(ByVal arqEnvio As String, ByVal arqRetorno As String)
            Enviar(Core.SiglaUf.AN, _ambiente.ToString, "NFeDistribuicaoDFe", arqEnvio, arqRetorno)
        End Sub
    End Class

    Public Class Manifestacao
        Inherits ServicoNacional

        Public Sub New(ByVal ambiente As Core.TipoAmbiente, ByVal caminhoSchemas As String, ByVal versaoSchemas As String, ByVal certificado As X509Certificate2)
            MyBase.New(ambiente, caminhoSchemas, versaoSchemas, certificado)
        End Sub

        ''' <summary>
        ''' Grava o lote (envEvento) com o evento assinado (XML-DSig envelopada sobre o Id do infEvento,
        ''' RSA-SHA1, com o X509Data do certificado). Sem chave privada a assinatura falha aqui.
        ''' </summary>
        Public Sub GerarManifestacaoEAssinar(ByVal idLote As Integer, ByVal evento As ManifestacaoDestinatario.TEvento, ByVal arquivo As String)
            Dim doc As XmlDocument = Serializar(evento)
            Dim assinatura As New SignedXml(doc) With {.SigningKey = _certificado.PrivateKey}
            assinatura.SignedInfo.SignatureMethod = SignedXml.XmlDsigRSASHA1Url
            Dim referencia As New Reference("#" & evento.infEvento.Id) With {.DigestMethod = SignedXml.XmlDsigSHA1Url}
            referencia.AddTransform(New XmlDsigEnvelopedSignatureTransform)
            referencia.AddTransform(New XmlDsigC14NTransform)
            assinatura.AddReference(referencia)
            assinatura.KeyInfo.AddClause(New KeyInfoX509Data(_certificado))
            assinatura.ComputeSignature()
            doc.DocumentElement.AppendChild(doc.ImportNode(assinatura.GetXml, True))

            Dim lote As New XmlDocument With {.PreserveWhitespace = True}
            lote.LoadXml("<envEvento versao=""1.00"" xmlns=""" & Core.NS & """><idLote>" & idLote & "</idLote></envEvento>")
            lote.DocumentElement.AppendChild(lote.ImportNode(doc.DocumentElement, True))
            lote.Save(arquivo)
        End Sub

        Public Function EnviarManifestacao(ByVal uf As Core.SiglaUf, ByVal arqEnvio As String, ByVal arqRetorno As String) As ManifestacaoDestinatarioRetorno.TProcEvento
            Dim retorno As XmlNode = Enviar(uf, _ambiente.ToString, "NFeRecepcaoEvento4", arqEnvio, arqRetorno).GetElementsByTagName("retEvento", Core.NS)(0)
            Dim procEvento As New ManifestacaoDestinatarioRetorno.TProcEvento
            If retorno IsNot Nothing Then procEvento.retEvento = Ler(Of ManifestacaoDestinatarioRetorno.TRetEvento)(retorno)
            Return procEvento
        End Function
    End Class

    Public Class DownloadNota
        Inherits ServicoNacional

        Public Sub New(ByVal ambiente As Core.TipoAmbiente, ByVal caminhoSchemas As String, ByVal versaoSchemas As String, ByVal certificado As X509Certificate2)
            MyBase.New(ambiente, caminhoSchemas, versaoSchemas, certificado)
        End Sub

        ''' <summary>
        ''' O pedido de download não tem lote: idLote só segue a assinatura dos outros serviços.
        ''' </summary>
        Public Sub GerarXmlDownload(ByVal idLote As Integer, ByVal pedido As DownloadNotaEletronica.TDownloadNFe, ByVal arquivo As String)
            Serializar(pedido).Save(arquivo)
        End Sub

        Public Function DownloadNotas(ByVal uf As Core.SiglaUf, ByVal ambiente As Core.TipoAmbienteDonwload, ByVal arqEnvio As String, ByVal arqRetorno As String) As DownloadNotaEletronica.TRetDownloadNFe
            Return Ler(Of DownloadNotaEletronica.TRetDownloadNFe)(Enviar(uf, ambiente.ToString, "NfeDownloadNF", arqEnvio, arqRetorno).DocumentElement)
        End Function
    End Class
End Namespace
