Namespace Enumeradores

    ''' <summary>
    ''' Comparisons use the explicit codes, not declaration order. Ciencia sits last but its value
    ''' falls between the others, so keep every code when adding or moving members.
    ''' </summary>
    Public Enum ManifestacaoDestinatarioNFe

        ''' <summary>
        ''' Nenhuma manifestação registrada.
        ''' </summary>
        Sem_Manifestacao = 0

        ''' <summary>
        ''' Confirma que esta Nota é de sua empresa.
        ''' </summary>
        Confirmada_Operacao = 210200

        ''' <summary>
        ''' Não responsabiliza-se pela protocolo.
        ''' </summary>
        Desconhecida = 210220

        ''' <summary>
        ''' Informe que não realizou a operação desta Nota. Ele será cancelado.
        ''' </summary>
        Operacao_Nao_Realizada = 210240

        ''' <summary>
        ''' Você tem ciência que este nota foi emitida por um determinado CNPJ/CPF, e caso queira realizar esta manifestação futuramente
        ''' terá um período de 10 dias a partir da data de ciência.
        ''' </summary>
        Ciencia = 210210

    End Enum
End Namespace
