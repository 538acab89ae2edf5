Namespace Enumeradores

    ''' <summary>
    ''' Members start at 1, so an unassigned field of this type holds 0, which matches no named
    ''' status.
    ''' </summary>
    Public Enum StatusServicoRemoto
        INDISPONIVEL = 1
        SOLICITACAO = 2
        FINALIZADO = 3
        FALHA = 4
    End Enum

    Public Enum TipoServicoRemoto
        ''' <summary>
        ''' Being 0, NENHUM is the value that any unassigned field of this type holds.
        ''' </summary>
        NENHUM = 0
        VERIFICACAO = 1
        CONSULTA_NF_FALTANTE = 2
        MANIFESTACAO_DESTINATARIO = 3
    End Enum

    Public Enum SiglaUf
        ''' <summary>
        ''' Values are fixed and not in sequence, so conversions to or from Integer depend on these
        ''' numbers and not on member order.
        ''' </summary>
        NENHUM = 0
        AC = 12
        AL = 27
        AM = 13
        AP = 16
        BA = 29
        CE = 23
        DF = 53
        ES = 32
        GO = 52
        MA = 21
        MG = 31
        MS = 50
        MT = 51
        PA = 15
        PB = 25
        PE = 26
        PI = 22
        PR = 41
        RJ = 33
        RN = 24
        RO = 11
        RR = 14
        RS = 43
        SC = 42
        SE = 28
        SP = 35
        AN = 91
        ''' <summary>
        ''' Bracketed because To is a Visual Basic keyword.
        ''' </summary>
        [TO] = 17
        EX = 99
    End Enum
End Namespace
