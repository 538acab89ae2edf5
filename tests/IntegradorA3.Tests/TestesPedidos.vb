''' <summary>
''' Manifestação do destinatário e consulta da distribuição (jobs 5 e 6) e o laço que os busca no serviço
''' remoto, pelo frmPrincipal, com as duas substitutas rodando e o certificado válido escolhido.
''' </summary>
<TestFixture>
Public Class TestesPedidos
    Private Const CHAVE1 As String = "35261199888777000166550010000001011123456786"
    Private Const CHAVE2 As String = "35261199888777000166550010000001021234567893"
    Private Const CHAVE_DE_CPF As String = "41261255444333000122550010000000771345678908"
    Private Const CHAVE_INEXISTENTE As String = "35261199888777000166550010000009991999999990"
    ''' <summary>
    ''' CHAVE1 and CHAVE2 are expected to be manifested, downloaded and returned by distribution.
    ''' CHAVE_DE_CPF is expected to fail manifestation with code 0 and to get no resNFe file from
    ''' distribution. CHAVE_INEXISTENTE is expected to be rejected by the national substitute.
    ''' </summary>
    Private _dialogos As Dialogos

    <SetUp>
    Public Sub Abrir()
        ' The substitutes and the configuration are put in place before the dialog handler and the
        ' form are created. TearDown undoes these steps in reverse order.
        Ambiente.IniciarSubstitutas()
        Ambiente.GravarConfig(Ambiente.CNPJ, 35)
        ' A new dialog handler is made for each test and set to choose CERT_VALIDO. It is disposed
        ' in TearDown, so no handler carries over into the next test.
        _dialogos = New Dialogos(Dialogos.Escolher(Ambiente.CERT_VALIDO))
        Ambiente.Principal.Show()
    End Sub

    <TearDown>
    Public Sub Fechar()
        ' Dialogs go first, then forms, then the substitutes. This way no open form is left using
        ' a service that has already stopped.
        _dialogos.Dispose()
        Ambiente.FecharFormularios()
        Ambiente.PararSubstitutas()
    End Sub

    ''' <summary>
    ''' Põe o pedido na fila do serviço remoto e o entrega ao frmPrincipal como o laço de verificação o recebe.
    ''' </summary>
    Private Function Atender(ByVal tipoPedido As String, ByVal dados As String, Optional ByVal manifestacao As String = "0") As Global.ServicoRemoto.Solicitacao
        ' The assertions read Andamento and status from this returned object after the form has
        ' handled the request. The justification text is fixed for every call.
        Dim solicitacao As Global.ServicoRemoto.Solicitacao = Ambiente.Remoto.Incluir(Ambiente.CNPJ, tipoPedido, dados, manifestacao, "Justificativa da operação não realizada")
        ' Only one request is queued per call, so Verificar is expected to return the one just
        ' included.
        Dim pedido As WsServicoRemoto.SolicitacaoServicoRemoto = New WsServicoRemoto.ServicoRemoto().Verificar(Ambiente.CNPJ, "TOKEN_SERVICO_REMOTO")
        ' Any type other than ManifestacaoDestinatario is sent to the distribution consultation.
        If tipoPedido = "ManifestacaoDestinatario" Then
            Ambiente.Principal.RealizarManifestacao(pedido)
        Else
            Ambiente.Principal.ExecutarConsultaDistribuicao(pedido)
        End If
        Return solicitacao
    End Function

    Private Function TiposRegistrados() As String()
        ' This reads tpEvento from each event held by the national substitute, in the order they
        ' were recorded. Matching on LocalName ignores the XML namespace. First throws if an event
        ' has no tpEvento.
        Return Ambiente.Nacional.Eventos.Select(Function(e) e.Elements.First(Function(x) x.Name.LocalName = "tpEvento").Value).ToArray
    End Function

    <Test>
    Public Sub ManifestacaoRegistraBaixaEGuardaCadaChave()
        ' The two keys are separated by a comma. The request is expected to give one Andamento
        ' line per key, in the order the keys were given.
        Dim solicitacao As Global.ServicoRemoto.Solicitacao = Atender("ManifestacaoDestinatario", CHAVE1 & "," & CHAVE2, "210210")
        Assert.That(solicitacao.Andamento, [Is].EqualTo({
            "NF-e " & CHAVE1 & " manifestada (evento salvo no sistema)<br/>Donwload da NF-e " & CHAVE1 & " efetuado (documento salvo no sistema)",
            "NF-e " & CHAVE2 & " manifestada (evento salvo no sistema)<br/>Donwload da NF-e " & CHAVE2 & " efetuado (documento salvo no sistema)"}))
        Assert.That(solicitacao.status, [Is].EqualTo("Concluido"))
        ' Two events of the same type are expected, one for each key.
        Assert.That(TiposRegistrados, [Is].EqualTo({"210210", "210210"}))
        Assert.That(File.Exists(Ambiente.Remoto.Arquivo(CHAVE1, "nfeProc")) AndAlso File.Exists(Ambiente.Remoto.Arquivo(CHAVE2, "nfeProc")))
    End Sub

    <Test>
    Public Sub CadaManifestacaoChegaComSeuCodigoESemCodigoEhRecusada()
        Assert.That(Atender("ManifestacaoDestinatario", CHAVE1, "210200").status, [Is].EqualTo("Concluido"))
        Assert.That(Atender("ManifestacaoDestinatario", CHAVE2, "210220").status, [Is].EqualTo("Concluido"))
        Assert.That(TiposRegistrados, [Is].EqualTo({"210200", "210220"}))
        ' Code "0", which is also the default of Atender, is expected to be refused before any
        ' event reaches the national substitute. The count staying at two afterwards confirms
        ' this.
        Dim semCodigo As Global.ServicoRemoto.Solicitacao = Atender("ManifestacaoDestinatario", CHAVE_DE_CPF, "0")
        Assert.That(semCodigo.Andamento, [Is].EqualTo({"O identificador 0 não é válido para manifestação de NF-e: " & CHAVE_DE_CPF}))
        Assert.That(semCodigo.status, [Is].EqualTo("Falha"))
        Assert.That(TiposRegistrados.Length, [Is].EqualTo(2))
    End Sub

    <Test>
    Public Sub ChaveInvalidaOuRejeitadaFalhaSemDownload()
        ' "123" is expected to fail as an invalid key. The second key is valid in form but
        ' rejected. Each item gets its own line, and with both failing the whole request ends as
        ' Falha.
        Dim solicitacao As Global.ServicoRemoto.Solicitacao = Atender("ManifestacaoDestinatario", "123," & CHAVE_INEXISTENTE, "210210")
        Assert.That(solicitacao.Andamento, [Is].EqualTo({
            "123 não é uma chave válida de NF-e",
            "Manifestação da NF-e " & CHAVE_INEXISTENTE & " rejeitada (217 - Rejeição: NF-e não consta na base de dados da SEFAZ)"}))
        Assert.That(solicitacao.status, [Is].EqualTo("Falha"))
    End Sub

    <Test>
    Public Sub NotaJaArmazenadaComProtocoloNaoEhBaixada()
        ' An nfeProc file is placed before the request. The form should then report the note as
        ' already stored instead of downloading it.
        File.Copy(Path.Combine(TestContext.CurrentContext.TestDirectory, "notas", "nota1.xml"), Ambiente.Remoto.Arquivo(CHAVE1, "nfeProc"))
        Dim solicitacao As Global.ServicoRemoto.Solicitacao = Atender("ManifestacaoDestinatario", CHAVE1, "210210")
        Assert.That(solicitacao.Andamento, [Is].EqualTo({"NF-e " & CHAVE1 & " manifestada (evento salvo no sistema)<br/>A NF-e já estava armazenada no sistema..."}))
        Assert.That(solicitacao.status, [Is].EqualTo("Concluido"))
    End Sub

    <Test>
    Public Sub EventoDuplicadoContaComoManifestado()
        ' The first call records the event and the second repeats it. The stored reply for that
        ' event type is expected to carry cStat 573. The repeated request still ends as manifested
        ' and Concluido.
        Atender("ManifestacaoDestinatario", CHAVE1, "210210")
        Dim repetida As Global.ServicoRemoto.Solicitacao = Atender("ManifestacaoDestinatario", CHAVE1, "210210")
        Assert.That(XElement.Load(Ambiente.Remoto.Arquivo(CHAVE1, "retEnvEvento210210")).Descendants.First(Function(e) e.Name.LocalName = "infEvento").Elements.First(Function(e) e.Name.LocalName = "cStat").Value, [Is].EqualTo("573"))
        Assert.That(repetida.Andamento, [Is].EqualTo({"NF-e " & CHAVE1 & " manifestada (evento salvo no sistema)<br/>A NF-e já estava armazenada no sistema..."}))
        Assert.That(repetida.status, [Is].EqualTo("Concluido"))
    End Sub

    <Test>
    Public Sub DistribuicaoPaginaAteOFimEGuardaOsDocumentos()
        ' The distribution starts from "0", and two Andamento lines are expected for the run.
        Dim solicitacao As Global.ServicoRemoto.Solicitacao = Atender("NFeConsultaDistribuicaoDFe", "0")
        Assert.That(solicitacao.Andamento.Count, [Is].EqualTo(2))
        Assert.That(solicitacao.status, [Is].EqualTo("Concluido"))
        ' resNFe files are expected only for the first two keys.
        Assert.That({CHAVE1, CHAVE2, CHAVE_DE_CPF}.Select(Function(c) File.Exists(Ambiente.Remoto.Arquivo(c, "resNFe"))), [Is].EqualTo({True, True, False}))
    End Sub

    <Test>
    Public Sub DistribuicaoSemRespostaDaSefazFalha()
        ' The national substitute is stopped first, so the consultation gets no answer. A single
        ' Andamento line beginning with the failure text is expected.
        Ambiente.Nacional.Parar()
        Dim solicitacao As Global.ServicoRemoto.Solicitacao = Atender("NFeConsultaDistribuicaoDFe", "0")
        Assert.That(solicitacao.Andamento.Single, Does.StartWith("Falha ao efetuar a consulta..."))
        Assert.That(solicitacao.status, [Is].EqualTo("Falha"))
    End Sub

    <Test>
    Public Sub ServicoIniciadoAtendePedidoDaFila()
        ' O andamento só muda pelo thread da janela: o driver X11 do Mono cai quando outro thread o muda.
        Dim janela As Threading.Thread = Threading.Thread.CurrentThread, foraDaJanela As Boolean
        ' The handler runs on whichever thread changes the text. Comparing that thread with the
        ' test thread flags any change made from another thread.
        AddHandler Ambiente.Principal.txtAndamento.TextChanged, Sub() If Threading.Thread.CurrentThread IsNot janela Then foraDaJanela = True
        ' Both requests are queued before the service starts, so the loop has to pick up both from
        ' the queue by itself.
        Dim manifestacao As Global.ServicoRemoto.Solicitacao = Ambiente.Remoto.Incluir(Ambiente.CNPJ, "ManifestacaoDestinatario", CHAVE1, "210210", "")
        Dim solicitacao As Global.ServicoRemoto.Solicitacao = Ambiente.Remoto.Incluir(Ambiente.CNPJ, "NFeConsultaDistribuicaoDFe", "0", "0", "")
        Ambiente.Principal.tsbIniciarPararServico.PerformClick()
        ' The test waits until both statuses are Concluido. The second click then stops the
        ' service before the assertions run.
        Dialogos.Aguardar(Function() manifestacao.status = "Concluido" AndAlso solicitacao.status = "Concluido")
        Ambiente.Principal.tsbIniciarPararServico.PerformClick()
        ' Only the distribution request creates the resNFe file for CHAVE2, so its presence shows
        ' that request also ran.
        Assert.That(File.Exists(Ambiente.Remoto.Arquivo(CHAVE2, "resNFe")))
        Assert.That(foraDaJanela, [Is].False, "txtAndamento mudou fora do thread da janela")
    End Sub
End Class
