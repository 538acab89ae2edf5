' Parte comum das substitutas de servidores em stubs/: um HttpListener só nesta máquina (localhost),
' que atende um pedido de cada vez numa thread própria, e o envelope SOAP das respostas.

Public MustInherit Class ServidorHttp
    Private ReadOnly _ouvinte As New HttpListener

    Public Sub Iniciar(ByVal porta As Integer)
        _ouvinte.Prefixes.Add("http://localhost:" & porta & "/")
        _ouvinte.Start()
        Dim atendimento As New Thread(AddressOf Atender) With {.IsBackground = True}
        atendimento.Start()
    End Sub

    Public Sub Parar()
        _ouvinte.Close()
    End Sub

    Private Sub Atender()
        While True
            Dim contexto As HttpListenerContext
            Try
                contexto = _ouvinte.GetContext
            Catch ex As Exception
                Return ' parado
            End Try
            Dim tipo As String = "text/xml; charset=utf-8"
            Dim resposta As String
            Try
                resposta = Responder(contexto.Request, tipo)
            Catch ex As Exception
                contexto.Response.StatusCode = 500
                tipo = "text/plain; charset=utf-8"
                resposta = ex.ToString
            End Try
            Dim corpo As Byte() = Text.Encoding.UTF8.GetBytes(resposta)
            Try
                contexto.Response.ContentType = tipo
                contexto.Response.OutputStream.Write(corpo, 0, corpo.Length)
                contexto.Response.Close()
            Catch ex As Exception
                ' O cliente se foi no meio do pedido (um serviço parado por Abort), ou a substituta parou.
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Devolve o corpo da resposta ao pedido; tipo traz o Content-Type, que pode ser trocado.
    ''' </summary>
    Protected MustOverride Function Responder(ByVal pedido As HttpListenerRequest, ByRef tipo As String) As String

    ''' <summary>
    ''' O elemento dentro do Body de um envelope SOAP, 1.1 ou 1.2.
    ''' </summary>
    Protected Shared Function LerCorpoSoap(ByVal pedido As HttpListenerRequest) As XElement
        Return XDocument.Load(pedido.InputStream).Root.Elements.First(Function(e) e.Name.LocalName = "Body").Elements.First
    End Function

    Protected Shared Function EnvelopeSoap(ByVal nsEnvelope As XNamespace, ByVal conteudo As XElement) As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" & New XElement(nsEnvelope + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", nsEnvelope), New XElement(nsEnvelope + "Body", conteudo)).ToString(SaveOptions.DisableFormatting)
    End Function
End Class
