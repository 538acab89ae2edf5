' Substituta da biblioteca NF-e do fornecedor: enumerações comuns aos serviços.
Namespace Core

    ''' <summary>
    ''' O nome escolhe o endereço do serviço nas configurações (NFe.&lt;UF&gt;.&lt;ambiente&gt;).
    ''' </summary>
    Public Enum TipoAmbiente
        Producao = 1
    End Enum

    Public Enum TipoAmbienteDonwload
        Producao = 1
    End Enum

    Public Enum SiglaUf
        AN = 91
    End Enum

    ''' <summary>
    ''' Namespace dos leiautes da NF-e.
    ''' </summary>
    Friend Module Leiaute
        Public Const NS As String = "http://www.portalfiscal.inf.br/nfe"
    End Module
End Namespace
