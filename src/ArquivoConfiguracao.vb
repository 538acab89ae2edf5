''' <summary>
''' config.xml na pasta atual, no formato que frmPrincipal.CarregarConfiguracoes lê:
''' &lt;config&gt;&lt;dados&gt;&lt;cnpj/&gt;&lt;uf/&gt;&lt;/dados&gt;&lt;proxy&gt;&lt;endereco/&gt;&lt;usuario/&gt;&lt;senha/&gt;&lt;/proxy&gt;&lt;/config&gt;.
''' </summary>
Public Module ArquivoConfiguracao

    ''' <summary>
    ''' Um arquivo ausente ou ilegível começa uma configuração nova.
    ''' </summary>
    Public Function Ler() As XElement
        Try
            Return XElement.Load("config.xml")
        Catch ex As Exception
            Return <config/>
        End Try
    End Function

    ''' <summary>
    ''' Troca o bloco de mesmo nome (dados ou proxy), ou o remove quando bloco é Nothing, e mantém os demais.
    ''' </summary>
    Public Sub GravarBloco(ByVal nome As String, ByVal bloco As XElement)
        Dim config As XElement = Ler()
        config.Elements(nome).Remove()
        If bloco IsNot Nothing Then config.Add(bloco)
        config.Save("config.xml")
    End Sub
End Module
