' Substituta da biblioteca NF-e do fornecedor: evento de manifestação do destinatário (leiaute 1.00)
' e o retorno que a SEFAZ devolve para ele.
Namespace ManifestacaoDestinatario

    Public Enum TCOrgaoIBGE
        <XmlEnum("91")> Item91
    End Enum

    Public Enum TAmb
        <XmlEnum("1")> Item1
        <XmlEnum("2")> Item2
    End Enum

    Public Enum ItemChoiceType
        CNPJ
        CPF
    End Enum

    ''' <summary>
    ''' Os valores são os próprios códigos do evento: CInt(Item210200) é 210200.
    ''' </summary>
    Public Enum TEventoInfEventoTpEvento
        <XmlEnum("210200")> Item210200 = 210200
        <XmlEnum("210210")> Item210210 = 210210
        <XmlEnum("210220")> Item210220 = 210220
        <XmlEnum("210240")> Item210240 = 210240
    End Enum

    Public Enum TEventoInfEventoDetEventoVersao
        <XmlEnum("1.00")> Item100
    End Enum

    Public Enum TEventoInfEventoDetEventoDescEvento
        <XmlEnum("Confirmacao da Operacao")> Confirmacaodaoperação
        <XmlEnum("Ciencia da Operacao")> Ciênciadaoperação
        <XmlEnum("Desconhecimento da Operacao")> Desconhecimentodaoperação
        <XmlEnum("Operacao nao Realizada")> Operaçãonãorealizada
    End Enum

    <XmlRoot("evento", [Namespace]:=Core.NS), XmlType([Namespace]:=Core.NS)>
    Public Class TEvento
        Public Property infEvento As TEventoInfEvento
        <XmlAttribute> Public Property versao As String
    End Class

    <XmlType([Namespace]:=Core.NS)>
    Public Class TEventoInfEvento
        Public Property cOrgao As TCOrgaoIBGE
        Public Property tpAmb As TAmb

        <XmlElement("CNPJ", GetType(String)), XmlElement("CPF", GetType(String)), XmlChoiceIdentifier("ItemElementName")>
        Public Property Item As String
        <XmlIgnore> Public Property ItemElementName As ItemChoiceType

        Public Property chNFe As String
        Public Property dhEvento As String
        Public Property tpEvento As TEventoInfEventoTpEvento
        Public Property nSeqEvento As String
        Public Property verEvento As String
        Public Property detEvento As TEventoInfEventoDetEvento
        <XmlAttribute(DataType:="ID")> Public Property Id As String
    End Class

    <XmlType([Namespace]:=Core.NS)>
    Public Class TEventoInfEventoDetEvento
        Public Property descEvento As TEventoInfEventoDetEventoDescEvento
        Public Property xJust As String
        <XmlAttribute> Public Property versao As TEventoInfEventoDetEventoVersao
    End Class
End Namespace

Namespace ManifestacaoDestinatarioRetorno

    ''' <summary>
    ''' retEvento fica Nothing quando a SEFAZ rejeitou o lote inteiro.
    ''' </summary>
    Public Class TProcEvento
        Public Property retEvento As TRetEvento
    End Class

    <XmlRoot("retEvento", [Namespace]:=Core.NS), XmlType([Namespace]:=Core.NS)>
    Public Class TRetEvento
        Public Property infEvento As TRetEventoInfEvento
    End Class

    <XmlType([Namespace]:=Core.NS)>
    Public Class TRetEventoInfEvento
        Public Property cStat As String
        Public Property xMotivo As String
    End Class
End Namespace
