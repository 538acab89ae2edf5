' Substituta da biblioteca NF-e do fornecedor: pedido de download de NF-e (downloadNFe 1.00) e seu retorno.
Namespace DownloadNotaEletronica

    Public Enum TAmb
        <XmlEnum("1")> Item1
        <XmlEnum("2")> Item2
    End Enum

    Public Enum TVerDownloadNFe
        <XmlEnum("1.00")> Item100
    End Enum

    Public Enum TDownloadNFeXServ
        <XmlEnum("DOWNLOAD NFE")> DOWNLOADNFE
    End Enum

    <XmlRoot("downloadNFe", [Namespace]:=Core.NS), XmlType([Namespace]:=Core.NS)>
    Public Class TDownloadNFe
        Public Property tpAmb As TAmb
        Public Property xServ As TDownloadNFeXServ
        Public Property CNPJ As String
        <XmlElement("chNFe")> Public Property chNFe As String()
        <XmlAttribute> Public Property versao As TVerDownloadNFe
    End Class

    <XmlRoot("retDownloadNFe", [Namespace]:=Core.NS), XmlType([Namespace]:=Core.NS)>
    Public Class TRetDownloadNFe
        Public Property cStat As String
        Public Property xMotivo As String
        <XmlElement("retNFe")> Public Property retNFe As TRetDownloadNFeRetNFe()
    End Class

    <XmlType([Namespace]:=Core.NS)>
    Public Class TRetDownloadNFeRetNFe
        Public Property cStat As String
        Public Property xMotivo As String
        <XmlElement("procNFe", GetType(TRetDownloadNFeRetNFeProcNFe))> Public Property Item As Object
    End Class

    ''' <summary>
    ''' Any guarda o elemento nfeProc como veio da SEFAZ.
    ''' </summary>
    <XmlType([Namespace]:=Core.NS)>
    Public Class TRetDownloadNFeRetNFeProcNFe
        <XmlAnyElement> Public Property Any As XmlElement
    End Class
End Namespace
