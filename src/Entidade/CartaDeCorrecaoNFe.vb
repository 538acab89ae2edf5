Namespace Entidade
''' <summary>
''' É o texto de correção logo após a manifestação Confirmada ou Ciente começar a tramitação.
''' </summary>
Public Class CartaDeCorrecaoNFe
    Inherits EventoNFe

    Private _textoCorrecao As String

    Public Property textoCorrecao As String
        Get
            Return _textoCorrecao
        End Get
        Set(value As String)
            _textoCorrecao = value
        End Set
    End Property

    Private _DestinatarioNFe As String
    ''' <summary>
    ''' The tax id is kept as text, so "01234567000189" reads back as it was set.
    ''' </summary>
    Public Property DestinatarioNFe As String
        Get
            Return _DestinatarioNFe
        End Get
        Set(value As String)
            _DestinatarioNFe = value
        End Set
    End Property
End Class
End Namespace
