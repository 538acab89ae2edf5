''' <summary>
''' Plain data holders for the manifestation workflow. ConsultaServicoRemoto describes a request to
''' a remote service: the target tax id, the service type, an NSU position and a key to manifest.
''' NotaFaltanteDestinatario and NotaManifestacaoPendente carry a note's key, number, issuer, date,
''' value and status for listing. The classes hold no logic and share no state, and their
''' constructors only copy arguments into properties.
''' </summary>
Public Class ConsultaServicoRemoto

    Public Property cnpj As Long

    Public Property tipoServico As Enumeradores.TipoServicoRemoto

    Public Property cnpjMesmaBase As Boolean

    Public Property nsu As Long

    Public Property chaveManifestar As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Sets only the service type; every other property keeps its default (0, False or Nothing).
    ''' </summary>
    Public Sub New(servico As Enumeradores.TipoServicoRemoto)
        Me.tipoServico = servico
    End Sub

    Public Property iniciado As Integer

    Public Property idnota As Integer

    Public Property manifestacao As Integer
End Class

''' <summary>
''' Estrutura para notas pendentes de manifestação.
''' </summary>
Public Class NotaFaltanteDestinatario


    Public Property idNotaFaltanteDest As Integer

    Public Property chaveNota As String

    Public Property NumeroNota As Integer

    Public Property cnpjDestinatario As String

    Public Property cnpjCpfEmissor As String

    Public Property idEntidadeDestinatario As Integer
    Public Property fornecedor As String

    Public Property dataEmissao As Date

    Public Property valorNota As String

    Public Property situacaoNota As Integer

    Public Property foiVista As Boolean

    Public Property Destinatario As Long

    Public Property situacaoManifestacao As Integer
    Public Sub New(identidadedestinatario As Integer, chave As String, _
                   numeroNota As Integer, cnpj_destinatario As String, _
                   cnpj_emitente As String, iddoemissor As Integer, _
                   dataemissao As Date, valor As Decimal, situacao As Short)
        Me.idEntidadeDestinatario = identidadedestinatario
        Me.chaveNota = chave
        Me.NumeroNota = numeroNota
        Me.cnpjDestinatario = cnpj_destinatario
        Me.cnpjCpfEmissor = cnpj_emitente

        Me.dataEmissao = dataemissao
        ' The Decimal argument goes into a String property through an implicit conversion that
        ' uses the current culture, so 1234.5D becomes "1234,5" under a pt-BR culture.
        Me.valorNota = valor
        Me.situacaoNota = situacao
    End Sub

    Public Sub New()

    End Sub

End Class


Public Class NotaManifestacaoPendente

    Public Property idNotaManifestacaoPendente As Integer


    Public Property chaveNota As String

    Public Property NumeroNota As Integer

    Public Property cnpjCpfEmissor As String

    Public Property idEntidadeDestinatario As Integer
    Public Property fornecedor As String

    Public Property dataEmissao As Date

    Public Property valorNota As String

    Public Property situacaoNota As Integer

    Public Property isObrigatoria As Boolean
    Public Property destinatario As Long

    Public Property existeNotaPortal As Integer

    Public Sub New(identidadedestinatario As Integer, chave As String, _
                   numeroNota As Integer, cnpj_destinatario As String, _
                   cnpj_emitente As String, iddoemissor As Integer, _
                   dataemissao As Date, valor As Decimal, situacao As Short)
        Me.idEntidadeDestinatario = identidadedestinatario
        Me.chaveNota = chave
        Me.NumeroNota = numeroNota

        Me.cnpjCpfEmissor = cnpj_emitente

        Me.dataEmissao = dataemissao
        Me.valorNota = valor
        Me.fornecedor = fornecedor
        Me.situacaoNota = situacao
    End Sub

    ''' <summary>
    ''' Here the value already arrives as a String and is stored as given, so its format is whatever
    ''' the caller produced, unlike the Decimal-taking constructor, which formats it itself.
    ''' </summary>
    Public Sub New(chave As String, cnpj As String, numero As Integer,
                   iddestinatario As Integer, fornecedor As String,
                   data As Date, valor As String, situacao As Integer)

        Me.chaveNota = chave
        Me.cnpjCpfEmissor = cnpj
        Me.NumeroNota = numero
        Me.idEntidadeDestinatario = iddestinatario
        Me.fornecedor = fornecedor
        Me.dataEmissao = data
        Me.valorNota = valor
        Me.situacaoNota = situacao

    End Sub

    Public Sub New()

    End Sub
End Class
