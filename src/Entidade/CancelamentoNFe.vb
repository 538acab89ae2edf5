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

    Private _DestinatarioNFe As Long

    ''' <summary>
    ''' Text is converted to Long when set. Non-numeric input throws, and leading zeros are not kept
    ''' on read.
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
