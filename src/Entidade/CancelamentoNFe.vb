Namespace Entidade
''' <summary>
''' É a estrutura relacionada ao evento de Cancelamento de Nota.
''' </summary>
Public Class CancelamentoNFe
    Inherits EventoNFe

    Private _justificativa As String

    Public Property justificativa As String
        Get
            Return _justificativa
        End Get
        Set(value As String)
            _justificativa = value
        End Set
    End Property

    Private _DestinatarioNFe As String

    ''' <summary>
    ''' The tax id is kept as text, so leading zeros stay.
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
