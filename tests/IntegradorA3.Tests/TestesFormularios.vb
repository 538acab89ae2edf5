''' <summary>
''' Início, Meus dados, certificado, iniciar/parar e proxy (jobs 1-4 e 7), pelos formulários do programa.
''' </summary>
<TestFixture>
Public Class TestesFormularios

    ''' <summary>
    ''' Each test uses the forms that My.Forms hands out by default. Without this reset, the next
    ''' test would reuse this test's window, its config.xml, its proxy in Globals and any monitoring
    ''' thread still running. TearDown runs even when the test failed, so the cleanup still happens.
    ''' </summary>
    <TearDown>
    Public Sub Fechar()
        Ambiente.FecharFormularios()
    End Sub

    <Test>
    Public Sub PrimeiraExecucaoPedeMeusDados()
        ' With no action, Dialogos records each modal dialog's title and closes it. These dialogs
        ' are modal, so Show returns only after all of them were closed, and the list is complete
        ' when the assert runs.
        Using dialogos As New Dialogos
            Ambiente.Principal.Show()
            Assert.That(dialogos.Titulos, [Is].EqualTo({"Mensagem", "Meus dados"}))
        End Using
    End Sub

    <Test>
    Public Sub ConfiguracaoValidaCarregaEPedeCertificado()
        ' config.xml is written in the working directory that Ambiente set up. A valid CNPJ and UF
        ' let the form load and go on to certificate selection. Dialogos then closes the selection
        ' with nothing chosen, which gives "Sem certificado".
        Ambiente.GravarConfig(Ambiente.CNPJ, 35)
        Using dialogos As New Dialogos
            Ambiente.Principal.Show()
            Assert.That(Ambiente.Principal.GetCnpj, [Is].EqualTo(Ambiente.CNPJ))
            Assert.That(dialogos.Titulos, [Is].EqualTo({"Certificado(s) Digital(is) disponível(is)", "Sem certificado"}))
        End Using
    End Sub

    ''' <summary>
    ''' In each case one field is broken and the other is valid: a CNPJ one digit short (13 instead
    ''' of 14), or UF 0. Either one alone is expected to stop the load at "Sem dados", before any
    ''' certificate dialog.
    ''' </summary>
    <TestCase("1122233300018", 35)>
    <TestCase(Ambiente.CNPJ, 0)>
    Public Sub ConfiguracaoInvalidaAvisaSemDados(ByVal cnpj As String, ByVal uf As Integer)
        Ambiente.GravarConfig(cnpj, uf)
        Using dialogos As New Dialogos
            Ambiente.Principal.Show()
            Assert.That(dialogos.Titulos, [Is].EqualTo({"Sem dados"}))
        End Using
    End Sub

    <Test>
    Public Sub MeusDadosGravaConfigMantendoProxyERecarrega()
        ' The CNPJ "123" fails on load, so the first title is "Sem dados". The proxy element
        ' checks that saving Meus dados rewrites only the dados part.
        Ambiente.GravarConfig("123", 35, "<proxy><endereco>http://proxy.exemplo:3128</endereco><usuario>u</usuario><senha>s</senha></proxy>")
        Using dialogos As New Dialogos(AddressOf PreencherMeusDados)
            Ambiente.Principal.Show()
            ' Clicking the button opens Meus dados while the test waits. PreencherMeusDados fills
            ' it in and saves. The program then reloads and asks for a certificate, which Dialogos
            ' closes.
            Ambiente.Principal.tsbMeusDados.PerformClick()
            Assert.That(dialogos.Titulos, [Is].EqualTo({"Sem dados", "Meus dados", "Certificado(s) Digital(is) disponível(is)", "Sem certificado"}))
        End Using
        ' The file is read only after the dialogs are gone. UF "43" is the number that RS was
        ' stored as through cboUF.
        Dim config As XElement = XElement.Load("config.xml")
        Assert.That(config.<dados>.<cnpj>.Value, [Is].EqualTo(Ambiente.CNPJ))
        Assert.That(config.<dados>.<uf>.Value, [Is].EqualTo("43"))
        Assert.That(config.<proxy>.<endereco>.Value, [Is].EqualTo("http://proxy.exemplo:3128"))
        Assert.That(Ambiente.Principal.GetCnpj, [Is].EqualTo(Ambiente.CNPJ))
    End Sub

    ''' <summary>
    ''' This is the action Dialogos calls for every modal dialog. Any other form gets False, so
    ''' Dialogos closes it. For frmDados it returns True, so Dialogos leaves closing to the Salvar
    ''' button.
    ''' </summary>
    Private Function PreencherMeusDados(ByVal dialogo As Form) As Boolean
        Dim dados As frmDados = TryCast(dialogo, frmDados)
        If dados Is Nothing Then Return False
        dados.txtCpfCnpj.Text = Ambiente.CNPJ
        dados.cboUF.SelectedValue = CInt(Enumeradores.SiglaUf.RS)
        dados.btnSalvar.PerformClick()
        Return True
    End Function

    <Test>
    Public Sub CertificadoSoHabilitaIniciarDentroDaValidade()
        Ambiente.GravarConfig(Ambiente.CNPJ, 35)
        ' With only the expired certificate chosen, the start button must stay disabled. The last
        ' dialog must be the warning, not the selection itself.
        Using dialogos As New Dialogos(Dialogos.Escolher(Ambiente.CERT_VENCIDO))
            Ambiente.Principal.Show()
            Assert.That(Ambiente.Principal.tsbIniciarPararServico.Enabled, [Is].False)
            Assert.That(dialogos.Titulos.Last, [Is].EqualTo("Certificado inválido"))
        End Using
        ' A new Dialogos with another action is used on the same open form. This time only the
        ' selection dialog may appear: choosing the valid certificate enables start with no
        ' further message.
        Using dialogos As New Dialogos(Dialogos.Escolher(Ambiente.CERT_VALIDO))
            Ambiente.Principal.tsbSelecionarCertificado.PerformClick()
            Assert.That(Ambiente.Principal.tsbIniciarPararServico.Enabled, [Is].True)
            Assert.That(dialogos.Titulos, [Is].EqualTo({"Certificado(s) Digital(is) disponível(is)"}))
        End Using
    End Sub

    <Test>
    Public Sub IniciaEParaOServico()
        ' The path is the log folder under the CNPJ, in the working directory, with one file per
        ' day. Deleting it first means the final assert sees only this test's lines.
        Dim log As String = Path.Combine(Ambiente.CNPJ, "log", "eventos", Now.ToString("yyyy-MM-dd") & ".txt")
        File.Delete(log)
        Ambiente.GravarConfig(Ambiente.CNPJ, 35)
        Ambiente.IniciarSubstitutas()
        Try
            Using dialogos As New Dialogos(Dialogos.Escolher(Ambiente.CERT_VALIDO))
                Ambiente.Principal.Show()
                Ambiente.Principal.tsbIniciarPararServico.PerformClick()
                Assert.That(Ambiente.Principal.tsbIniciarPararServico.Text, [Is].EqualTo("Iniciado"))
                Ambiente.Principal.tsbIniciarPararServico.PerformClick()
                Assert.That(Ambiente.Principal.tsbIniciarPararServico.Text, [Is].EqualTo("Parado"))
            End Using
        Finally
            Ambiente.PararSubstitutas()
        End Try
        ' Checked after Finally, since both messages must already be written once the second click
        ' has returned.
        Assert.That(File.ReadAllText(log), Does.Contain("Serviço de monitoramento iniciado com sucesso!").And.Contain("Serviço de monitoramento parado com sucesso!"))
    End Sub

    <Test>
    Public Sub FecharComOServicoIniciadoEncerraOTrabalho()
        Ambiente.GravarConfig(Ambiente.CNPJ, 35)
        Ambiente.IniciarSubstitutas()
        Try
            Using dialogos As New Dialogos(Dialogos.Escolher(Ambiente.CERT_VALIDO))
                Ambiente.Principal.Show()
                Ambiente.Principal.tsbIniciarPararServico.PerformClick()
                ' The thread is read through reflection before Close. After the form is closed,
                ' Ambiente.Principal may hand out a new form whose field holds no thread.
                Dim trabalho As Threading.Thread = Ambiente.Trabalho
                Ambiente.Principal.Close()
                ' Join returns False if the thread is still alive after 10 seconds, and the assert
                ' then fails with this message.
                Assert.That(trabalho.Join(10000), "O serviço de monitoramento seguiu depois da janela")
                ' Consome o WM_QUIT de Application.Exit, que fecharia o próximo diálogo deste processo.
                Application.DoEvents()
            End Using
        Finally
            Ambiente.PararSubstitutas()
        End Try
    End Sub

    <Test>
    Public Sub ServicoRemotoForaDoArParaODepoisDeDezFalhas()
        Dim log As String = Path.Combine(Ambiente.CNPJ, "log", "eventos", Now.ToString("yyyy-MM-dd") & ".txt")
        File.Delete(log)
        Ambiente.GravarConfig(Ambiente.CNPJ, 35)
        Using dialogos As New Dialogos(Dialogos.Escolher(Ambiente.CERT_VALIDO))
            Ambiente.Principal.Show()
            Ambiente.Principal.tsbIniciarPararServico.PerformClick()
            ' Aguardar keeps the message loop running for up to 30 seconds while the monitoring
            ' thread retries. It waits until the button shows "Parado" and the thread has ended.
            Dialogos.Aguardar(Function() Ambiente.Principal.tsbIniciarPararServico.Text = "Parado" AndAlso Not Ambiente.Trabalho.IsAlive)
        End Using
        ' Exactly one start line followed by one stop line, in that order. A service that
        ' restarted itself, or stopped twice, would leave more matches.
        Assert.That(Text.RegularExpressions.Regex.Matches(File.ReadAllText(log), "Serviço de monitoramento (iniciado|parado)").Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Value), [Is].EqualTo({"Serviço de monitoramento iniciado", "Serviço de monitoramento parado"}))
    End Sub

    <Test>
    Public Sub LogRecebeGravacoesSimultaneas()
        ' Log writes under the folder named by Globals.cpfCnpj, so it is set directly, with no
        ' form loaded.
        Globals.cpfCnpj = Ambiente.CNPJ
        Dim marca As String = Guid.NewGuid.ToString("N")
        Dim log As New Log
        ' 400 parallel calls are made, 200 events and 200 errors, each carrying a fresh GUID.
        ' Counting that mark in every .txt under log must give 400, which is one entry per call.
        ' Any lost or overwritten write lowers the count.
        Threading.Tasks.Parallel.For(0, 400, Sub(i) If i Mod 2 = 0 Then log.GravarLogEvento(marca) Else log.GravarLogErro(marca, New Exception))
        Dim entradas As Integer = Directory.GetFiles(Path.Combine(Ambiente.CNPJ, "log"), "*.txt", SearchOption.AllDirectories).Sum(Function(arquivo) Text.RegularExpressions.Regex.Matches(File.ReadAllText(arquivo), marca).Count)
        Assert.That(entradas, [Is].EqualTo(400))
    End Sub

    <Test>
    Public Sub LogSegueGravandoDepoisDeParadasNoMeioDaGravacao()
        Globals.cpfCnpj = Ambiente.CNPJ
        Dim log As New Log
        ' Como o serviço de monitoramento, que o Abort da parada pode pegar no meio de uma gravação.
        For parada As Integer = 1 To 100
            Dim gravador As New Threading.Thread(
                Sub()
                    Try
                        While True
                            log.GravarLogEvento("gravação interrompida")
                            log.GravarLogErro("gravação interrompida", New Exception)
                        End While
                    Catch ex As IOException
                        ' Uma gravação falhou: a verificação abaixo o mostra, sem derrubar o processo de testes.
                    End Try
                End Sub)
            ' Sem o contexto do NUnit: um Abort na troca de contexto da partida derruba o Mono (FailFast).
            Using Threading.ExecutionContext.SuppressFlow
                gravador.Start()
            End Using
            ' The sleep cycles through 1, 2, 3, 4 and 0 ms (parada Mod 5), so the Abort lands at
            ' different points of a write.
            Threading.Thread.Sleep(parada Mod 5)
            gravador.Abort()
            ' Join waits until the aborted writer has ended, so two rounds never write at the same
            ' time.
            gravador.Join()
        Next
        ' After 100 interrupted writes, both kinds of entry must still be written without an
        ' exception.
        Assert.DoesNotThrow(Sub() log.GravarLogEvento("depois das paradas"))
        Assert.DoesNotThrow(Sub() log.GravarLogErro("depois das paradas", New Exception))
    End Sub

    <Test>
    Public Sub VerificacaoUsaOProxyDoConfig()
        Const URL_SERVICO As String = "IntegradorA3_WsServicoRemoto_ServicoRemoto"
        ' My.Settings is shared by the whole test process, so the original URL is restored in
        ' Finally.
        Dim original As String = Global.IntegradorA3.My.MySettings.Default(URL_SERVICO)
        ' Um nome que só o proxy resolve: para localhost o Mono não usa proxy.
        Global.IntegradorA3.My.MySettings.Default(URL_SERVICO) = original.Replace("localhost", "servico-remoto.exemplo")
        ' Port 8703 matches the proxy address written into config.xml on the next line.
        Dim proxy As New ProxyDeTeste(8703)
        Ambiente.GravarConfig(Ambiente.CNPJ, 35, "<proxy><endereco>http://localhost:8703</endereco><usuario>usuario</usuario><senha>senha</senha></proxy>")
        Ambiente.IniciarSubstitutas()
        Try
            Dim solicitacao As Global.ServicoRemoto.Solicitacao = Ambiente.Remoto.Incluir(Ambiente.CNPJ, "NFeConsultaDistribuicaoDFe", "0", "0", "")
            Using dialogos As New Dialogos(Dialogos.Escolher(Ambiente.CERT_VALIDO))
                Ambiente.Principal.Show()
                Ambiente.Principal.tsbIniciarPararServico.PerformClick()
                Dialogos.Aguardar(Function() solicitacao.status = "Concluido")
                Ambiente.Principal.tsbIniciarPararServico.PerformClick()
            End Using
            ' The proxy records "user:password" and the address it was asked for. The remote
            ' service's host name is kept there, while the request itself was forwarded to
            ' localhost. Has.Some allows other requests, such as Atualizar, to be recorded as
            ' well.
            Assert.That(proxy.Pedidos, Has.Some.EqualTo("usuario:senha http://servico-remoto.exemplo:8701/ServicoRemoto.asmx"))
        Finally
            Global.IntegradorA3.My.MySettings.Default(URL_SERVICO) = original
            proxy.Parar()
            Ambiente.PararSubstitutas()
        End Try
    End Sub

    <Test>
    Public Sub ProxyGravadoELidoNaCarga()
        Ambiente.GravarConfig(Ambiente.CNPJ, 35)
        Using dialogos As New Dialogos(AddressOf PreencherProxy)
            Global.IntegradorA3.My.MyProject.Forms.frmConfiguraProxy.ShowDialog()
        End Using
        Assert.That(XElement.Load("config.xml").<dados>.<cnpj>.Value, [Is].EqualTo(Ambiente.CNPJ))
        Using dialogos As New Dialogos
            ' Showing the main form loads config.xml again, and that load is what fills
            ' Globals.proxy.
            Ambiente.Principal.Show()
        End Using
        ' Uri adds the trailing slash, so the saved address without one still compares equal.
        Assert.That(Globals.proxy.Address, [Is].EqualTo(New Uri("http://proxy.exemplo:3128/")))
        Dim credencial As Net.NetworkCredential = Globals.proxy.Credentials.GetCredential(Nothing, Nothing)
        Assert.That({credencial.UserName, credencial.Password}, [Is].EqualTo({"usuario", "senha"}))
    End Sub

    ''' <summary>
    ''' This action works like PreencherMeusDados, but for frmConfiguraProxy. Every other dialog is
    ''' left for Dialogos to close.
    ''' </summary>
    Private Function PreencherProxy(ByVal dialogo As Form) As Boolean
        Dim configuracao As frmConfiguraProxy = TryCast(dialogo, frmConfiguraProxy)
        If configuracao Is Nothing Then Return False
        configuracao.txtEndereco.Text = "http://proxy.exemplo:3128"
        configuracao.txtUsuario.Text = "usuario"
        configuracao.txtSenha.Text = "senha"
        configuracao.btnSalvar.PerformClick()
        Return True
    End Function
End Class
