' Holds the stored data that every NF-e event record shares; CancelamentoNFe, CartaDeCorrecaoNFe
' and ManifestacaoDestinatarioNFe inherit it and add their own fields. Each property is a plain
' get/set over a private backing field, with no validation or conversion, so the object carries
' exactly what the caller assigns.
Namespace Entidade
''' <summary>
''' É a Entidade que representa a estrutura armazenada em banco de dados para eventos relacionados
''' a NFe. Possui herança para determinar seu tipo e possuir as devidas informações.
''' </summary>
Public Class EventoNFe
    Private _idNFVinculada As Integer

    Private _chaveNFe As String

    ''' <summary>
    ''' Kept as a Long, so leading zeros of the tax id are lost: "01234567000189" stored here reads
    ''' back as 1234567000189, unlike the String DestinatarioNFe in the subclasses.
    ''' </summary>
    Private _CnpjAutor As Long

    ''' <summary>
    ''' An unset Date field holds Date.MinValue, the VB default, not a null.
    ''' </summary>
    Private _dhEvento As Date

    Private _TpEvento As Integer

    Private _nSeqEvento As Integer

    Private _xmlEmString As String

    Private _dhCadastro As Date

    ''' <summary>
    ''' An Int32 rather than a Boolean, so any integer is accepted; nothing here limits it to 0 or
    ''' 1.
    ''' </summary>
    Private _isProtocolo As Int32

    Public Property idNFVinculada As Integer
        Get
            Return _idNFVinculada
        End Get
        Set(value As Integer)
            _idNFVinculada = value
        End Set
    End Property

    Public Property chaveNFe As String
        Get
            Return _chaveNFe
        End Get
        Set(value As String)
            _chaveNFe = value
        End Set
    End Property

    Public Property CnpjAutor As Long
        Get
            Return _CnpjAutor
        End Get
        Set(value As Long)
            _CnpjAutor = value
        End Set
    End Property


    Public Property dhEvento As Date
        Get
            Return _dhEvento
        End Get
        Set(value As Date)
            _dhEvento = value
        End Set
    End Property

    Public Property TpEvento As Integer
        Get
            Return _TpEvento
        End Get
        Set(value As Integer)
            _TpEvento = value
        End Set
    End Property

    Public Property nSeqEvento As Integer
        Get
            Return _nSeqEvento
        End Get
        Set(value As Integer)
            _nSeqEvento = value
        End Set
    End Property


    Public Property xmlEmString As String
        Get
            Return _xmlEmString
        End Get
        Set(value As String)
            _xmlEmString = value
        End Set
    End Property


    Public Property dhCadastro As Date
        Get
            Return _dhCadastro
        End Get
        Set(value As Date)
            _dhCadastro = value
        End Set
    End Property

    ''' <summary>
    ''' Defina se é um protocolo ou não.
    ''' </summary>
    Public Property isProtocolo As Int32
        Get
            Return _isProtocolo
        End Get
        Set(value As Int32)
            _isProtocolo = value
        End Set
    End Property
End Class
End Namespace
