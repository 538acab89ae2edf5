' Substituta da biblioteca NF-e do fornecedor: pedido de distribuição de DF-e (distDFeInt 1.00).
Namespace DistirbuicaoDFe

    Public Enum TipoPessoa
        PessoaJuridica
        PessoaFisica
    End Enum

    Public Enum TAmb
        <XmlEnum("1")> Item1
        <XmlEnum("2")> Item2
    End Enum

    Public Enum TVerDistDFe
        <XmlEnum("1.00")> Item100
    End Enum

    <XmlRoot("distDFeInt", [Namespace]:=Core.NS), XmlType([Namespace]:=Core.NS)>
    Public Class distDFeInt
        <XmlAttribute> Public Property versao As TVerDistDFe
        Public Property tpAmb As TAmb
        Public Property cUFAutor As Integer

        ''' <summary>
        ''' TipoPessoa decide se o documento sai como CNPJ ou como CPF.
        ''' </summary>
        <XmlIgnore> Public Property cpfCnpj As String
        <XmlIgnore> Public Property TipoPessoa As TipoPessoa

        Public Property CNPJ As String
            Get
                Return If(TipoPessoa = TipoPessoa.PessoaJuridica, cpfCnpj, Nothing)
            End Get
            Set(value As String)
                cpfCnpj = value
            End Set
        End Property

        Public Property CPF As String
            Get
                Return If(TipoPessoa = TipoPessoa.PessoaFisica, cpfCnpj, Nothing)
            End Get
            Set(value As String)
                cpfCnpj = value
            End Set
        End Property

        <XmlElement("distNSU")> Public Property TipoConsulta As distDFeIntDistNSU
    End Class

    <XmlType([Namespace]:=Core.NS)>
    Public Class distDFeIntDistNSU
        Public Property ultNSU As String
    End Class
End Namespace
