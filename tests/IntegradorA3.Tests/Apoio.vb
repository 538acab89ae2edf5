<Assembly: Apartment(Threading.ApartmentState.STA)>

''' <summary>
''' Antes de todos os testes: uma pasta de trabalho nova (config.xml, logs, documentos guardados) e, na
''' loja CurrentUser\My do Mono, um certificado válido e um vencido, importados como o usuário faria.
''' </summary>
<SetUpFixture>
Public Class Ambiente
    Public Const CNPJ As String = "11222333000181"
    Public Const CERT_VALIDO As String = "CN=IntegradorA3 Teste Valido"
    Public Const CERT_VENCIDO As String = "CN=IntegradorA3 Teste Vencido"
    Public Shared Pasta As String
    Public Shared Nacional As Global.Sefaz.SubstitutaSefaz
    Public Shared Remoto As Global.ServicoRemoto.SubstitutaServicoRemoto

    <OneTimeSetUp>
    Public Sub Preparar()
        Pasta = Path.Combine(Path.GetTempPath, "integradora3-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Pasta)
        Directory.SetCurrentDirectory(Pasta)
        Importar(CERT_VALIDO, Today.AddYears(-1), Today.AddYears(1))
        Importar(CERT_VENCIDO, Today.AddYears(-3), Today.AddYears(-2))
    End Sub

    Private Shared Sub Importar(ByVal nome As String, ByVal inicio As Date, ByVal fim As Date)
        Using loja As New X509Store(StoreName.My, StoreLocation.CurrentUser)
            loja.Open(OpenFlags.ReadWrite)
            For Each antigo As X509Certificate2 In loja.Certificates.Find(X509FindType.FindBySubjectDistinguishedName, nome, False)
                loja.Remove(antigo)
            Next
        End Using
        Dim pfx As String = Path.Combine(Pasta, Guid.NewGuid.ToString("N") & ".pfx")
        Executar("makecert", "-r -n """ & nome & """ -b " & inicio.ToString("MM\/dd\/yyyy") & " -e " & fim.ToString("MM\/dd\/yyyy") & " -p12 " & pfx & " senha")
        Executar("certmgr", "-add -c -p senha My " & pfx)
    End Sub

    Private Shared Sub Executar(ByVal programa As String, ByVal argumentos As String)
        Using processo As Process = Process.Start(New ProcessStartInfo(programa, argumentos) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            processo.StandardOutput.ReadToEnd()
            processo.WaitForExit()
            If processo.ExitCode <> 0 Then Throw New InvalidOperationException(programa & " " & argumentos)
        End Using
    End Sub

    ''' <summary>
    ''' As substitutas da SEFAZ (uma NF-e por página) e do serviço remoto, novas, nas portas que app.config dá.
    ''' </summary>
    Public Shared Sub IniciarSubstitutas()
        Nacional = New Global.Sefaz.SubstitutaSefaz(Path.Combine(TestContext.CurrentContext.TestDirectory, "notas"), 1)
        Nacional.Iniciar(New Uri(ConfigurationManager.AppSettings("NFe.AN.Producao")).Port)
        Remoto = New Global.ServicoRemoto.SubstitutaServicoRemoto(Path.Combine(Pasta, Guid.NewGuid.ToString("N")))
        Remoto.Iniciar(New Uri(New WsServicoRemoto.ServicoRemoto().Url).Port)
    End Sub

    Public Shared Sub PararSubstitutas()
        Nacional.Parar()
        Remoto.Parar()
    End Sub

    Public Shared Sub GravarConfig(ByVal cnpj As String, ByVal uf As Integer, Optional ByVal proxy As String = "")
        File.WriteAllText("config.xml", "<config><dados><cnpj>" & cnpj & "</cnpj><uf>" & uf & "</uf></dados>" & proxy & "</config>")
    End Sub

    Public Shared ReadOnly Property Principal As frmPrincipal
        Get
            Return Global.IntegradorA3.My.MyProject.Forms.frmPrincipal
        End Get
    End Property

    ''' <summary>
    ''' O serviço de monitoramento (verificarWs) que o frmPrincipal iniciou por último.
    ''' </summary>
    Public Shared Function Trabalho() As Threading.Thread
        Return GetType(frmPrincipal).GetField("_thWs", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Principal)
    End Function

    ''' <summary>
    ''' Descarta os formulários do programa, para que o próximo teste os abra do começo.
    ''' </summary>
    Public Shared Sub FecharFormularios()
        ' Um serviço de monitoramento que um teste falho deixou rodando pararia o processo de testes.
        If Trabalho() IsNot Nothing Then Trabalho.Abort()
        With Global.IntegradorA3.My.MyProject.Forms
            .frmPrincipal = Nothing
            .frmDados = Nothing
            .frmConfiguraProxy = Nothing
        End With
        File.Delete("config.xml")
        Globals.proxy = Nothing
    End Sub
End Class

''' <summary>
''' Responde, no lugar do usuário, aos diálogos modais que o programa abre (MessageBox, Meus dados, a seleção
''' de certificado): anota o título de cada um e o fecha, ou deixa a ação dada preenchê-lo e fechá-lo.
''' </summary>
Public Class Dialogos
    Implements IDisposable

    Public ReadOnly Titulos As New List(Of String)
    Private ReadOnly _acao As Func(Of Form, Boolean)
    Private ReadOnly _abertos As New HashSet(Of Form)
    Private WithEvents _relogio As New Timer With {.Interval = 100}

    ''' <param name="acao">Recebe cada diálogo; devolve True quando ela mesma o fechou.</param>
    Public Sub New(Optional ByVal acao As Func(Of Form, Boolean) = Nothing)
        _acao = acao
        _relogio.Start()
    End Sub

    Private Sub Responder(ByVal sender As Object, ByVal e As EventArgs) Handles _relogio.Tick
        _abertos.RemoveWhere(Function(f) Not f.Visible)
        ' Só o de cima: no Mono, o Close de um diálogo que tem outro por cima não o fecha; ele é fechado de novo
        ' quando volta a ser o de cima.
        Dim dialogo As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
        If dialogo Is Nothing Then Return
        If _abertos.Add(dialogo) Then
            Titulos.Add(dialogo.Text)
            ' Fora deste Tick, para que o relógio atenda também os diálogos que a ação abrir.
            dialogo.BeginInvoke(New Action(Sub() If _acao Is Nothing OrElse Not _acao(dialogo) Then dialogo.Close()))
        Else
            dialogo.BeginInvoke(New Action(AddressOf dialogo.Close))
        End If
    End Sub

    ''' <summary>
    ''' Ação que escolhe, na seleção de certificado, o primeiro cujo nome contém o dado.
    ''' </summary>
    Public Shared Function Escolher(ByVal nome As String) As Func(Of Form, Boolean)
        Return Function(dialogo As Form)
                   If dialogo.Name <> "frmSelecaoCertificado" Then Return False
                   Dim lista As ListBox = dialogo.Controls.OfType(Of ListBox).First
                   lista.SelectedIndex = lista.Items.Cast(Of String).ToList.FindIndex(Function(item) item.Contains(nome))
                   dialogo.AcceptButton.PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>
    ''' Processa as mensagens da tela até a condição valer, por no máximo 30 segundos.
    ''' </summary>
    Public Shared Sub Aguardar(ByVal condicao As Func(Of Boolean))
        Dim limite As Date = Now.AddSeconds(30)
        While Not condicao() AndAlso Now < limite
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Assert.That(condicao(), "Tempo esgotado")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _relogio.Dispose()
    End Sub
End Class

''' <summary>
''' Um proxy HTTP pequeno nesta máquina: responde 407 a quem não se autentica (Basic), anota cada pedido
''' autenticado como "usuario:senha endereço" e o repassa ao mesmo endereço em localhost.
''' </summary>
Public Class ProxyDeTeste
    Public ReadOnly Pedidos As New Concurrent.ConcurrentQueue(Of String)
    Private ReadOnly _ouvinte As New Net.HttpListener

    Public Sub New(ByVal porta As Integer)
        _ouvinte.Prefixes.Add("http://*:" & porta & "/")
        _ouvinte.Start()
        Dim atendimento As New Threading.Thread(AddressOf Atender) With {.IsBackground = True}
        atendimento.Start()
    End Sub

    Public Sub Parar()
        _ouvinte.Close()
    End Sub

    Private Sub Atender()
        Try
            While True
                Dim contexto As Net.HttpListenerContext = _ouvinte.GetContext
                Dim credencial As String = contexto.Request.Headers("Proxy-Authorization")
                If credencial Is Nothing Then
                    contexto.Response.StatusCode = 407
                    contexto.Response.AddHeader("Proxy-Authenticate", "Basic realm=""proxy""")
                    contexto.Response.Close()
                    Continue While
                End If
                ' RawUrl traz o endereço pedido ao proxy; Url, no Mono, traz a porta do proxy.
                Pedidos.Enqueue(Text.Encoding.UTF8.GetString(Convert.FromBase64String(credencial.Substring("Basic ".Length))) & " " & contexto.Request.RawUrl)
                Dim repasse As Net.HttpWebRequest = Net.WebRequest.Create(New UriBuilder(contexto.Request.RawUrl) With {.Host = "localhost"}.Uri)
                repasse.Method = contexto.Request.HttpMethod
                repasse.ContentType = contexto.Request.ContentType
                repasse.Headers("SOAPAction") = contexto.Request.Headers("SOAPAction")
                Using corpo As Stream = repasse.GetRequestStream
                    contexto.Request.InputStream.CopyTo(corpo)
                End Using
                Using resposta As Net.HttpWebResponse = repasse.GetResponse
                    contexto.Response.ContentType = resposta.ContentType
                    resposta.GetResponseStream.CopyTo(contexto.Response.OutputStream)
                End Using
                contexto.Response.Close()
            End While
        Catch ex As Exception
            ' Parado, ou um repasse falhou: o teste o percebe pelos pedidos que não chegam.
        End Try
    End Sub
End Class
