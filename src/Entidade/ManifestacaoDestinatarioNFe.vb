' Extends the event record with the issuer tax id and the recipient's manifestation choice, and
' turns that choice into a Portuguese label for display. The Imports lets the enum members be
' named without qualification in the label property.
Imports IntegradorA3.Enumeradores.ManifestacaoDestinatarioNFe

Namespace Entidade
''' <summary>
''' Uma manifestação é uma forma do destinatário de uma nota fiscal em XML informá-la a Fazenda sobre uma 
''' determinada situação relacionada a operação.
''' </summary>
Public Class ManifestacaoDestinatarioNFe
    Inherits EventoNFe

    Private _EmitenteNFe As Long

    Private _Manifestacao As Enumeradores.ManifestacaoDestinatarioNFe

    Public Property EmitenteNFe As Long
        Get
            Return _EmitenteNFe
        End Get
        Set(value As Long)
            _EmitenteNFe = value
        End Set
    End Property

    Public Property Manifestacao As Enumeradores.ManifestacaoDestinatarioNFe
        Get
            Return _Manifestacao
        End Get
        Set(value As Enumeradores.ManifestacaoDestinatarioNFe)
            _Manifestacao = value
        End Set
    End Property

    Public ReadOnly Property DescricaoManifestacao As String
        Get
            ' Compares by enum value; anything unmatched, such as Sem_Manifestacao (0) or an
            ' integer cast into the enum outside its members, falls through to "Sem manifestação".
            ' For example, Ciencia (210210) fails the first three tests and returns "Ciência".
            If Manifestacao = Confirmada_Operacao Then
                Return "Confirmada"

            ElseIf Manifestacao = Desconhecida Then
                Return "Desconhecimento"

            ElseIf Manifestacao = Enumeradores.ManifestacaoDestinatarioNFe.Operacao_Nao_Realizada Then
                Return "Não realizada"

            ElseIf Manifestacao = Ciencia Then
                Return "Ciência"
            Else
                Return "Sem manifestação"
            End If


        End Get
    End Property
End Class
End Namespace
