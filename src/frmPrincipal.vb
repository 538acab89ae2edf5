' Runs a desktop monitor that polls a remote service for pending NF-e work and carries it out with
' a user-chosen digital certificate. On load it reads config.xml into the shared cpfCnpj, UF and
' proxy values and asks for a certificate. Starting the service launches one worker thread that
' loops in verificarWs, dispatching each request to RealizarManifestacao (per-key manifestation
' plus optional download) or ExecutarConsultaDistribuicao (NSU-paged distribution queries).
' Progress reaches the text box through MostrarAndamento, and outcomes go back to the remote
' service with the same _token. The start/stop button's Text doubles as the service state.
Imports System.Threading
Imports System.Net
Imports System.IO
Imports System.Xml

Public Class frmPrincipal

    Public _estado As String
    ''' <summary>
    ''' Set in CarregarConfiguracoes and passed with every call to _servicoRemoto.
    ''' </summary>
    Public _token As String

    ''' <summary>
    ''' Used from the worker thread only; its Proxy is reassigned on every poll in verificarWs.
    ''' </summary>
    Private _servicoRemoto As New WsServicoRemoto.ServicoRemoto
    Private _armazenamento As New WsArmazenamento.Armazenamento
    ''' <summary>
    ''' Starts as an empty instance, not Nothing; InstanciarCertificado sets it to Nothing when the
    ''' user picks no certificate, which blocks IniciarPararServico from starting.
    ''' </summary>
    Private _certificado As New System.Security.Cryptography.X509Certificates.X509Certificate2
    Private _carregouDados As Boolean
    Private _semConfirmacaoSubject As Boolean
    Private _codUF As Enumeradores.SiglaUf
    Private _dataHora As Date
    Private _caminhoConsulta As String
    ''' <summary>
    ''' The single polling thread; aborted by a stop click, by the tenth failed poll, or by closing
    ''' the form.
    ''' </summary>
    Private _thWs As Thread
    Private _log As New Log

    Private Sub frm_principal_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The worker thread changes txtAndamento only through MostrarAndamento, on the form's thread.
        CheckForIllegalCrossThreadCalls = False
        CarregarConfiguracoes()
    End Sub

    Private Sub tsbMeusDados_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbMeusDados.Click
        frmDados.ShowDialog()
    End Sub

    Private Sub tsbSelecionarCertificado_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbSelecionarCertificado.Click
        InstanciarCertificado()
    End Sub

    Private Sub tsbIniciarPararServico_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbIniciarPararServico.Click
        IniciarPararServico()
    End Sub

    Private Sub tsbConfigurarProxy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbConfigurarProxy.Click
        frmConfiguraProxy.ShowDialog()
    End Sub

    Private Sub frm_principal_FormClosing(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.FormClosing
        ' Closing ends the worker, as a stop does. Mono's Application.Exit raises FormClosing again, so this
        ' handler is removed first.
        RemoveHandler FormClosing, AddressOf frm_principal_FormClosing
        If _thWs IsNot Nothing Then _thWs.Abort()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Reads the first config element: dados/cnpj into cpfCnpj, dados/uf into _codUF, and an
    ''' optional proxy block; it counts as loaded only when the document is valid and the
    ''' certificate prompt follows.
    ''' </summary>
    Public Sub CarregarConfiguracoes()
        _token = "TOKEN_SERVICO_REMOTO"
        If Not File.Exists("config.xml") Then
            MessageBox.Show("É a primeira vez que está executando o sistema?" & vbCrLf & "É necessário configurar seus dados.", "Mensagem")
            ' On a first run the dialog is shown and nothing else is loaded or prompted in this
            ' call.
            frmDados.ShowDialog()
        Else
            Try
                Dim xmlDoc As New XmlDocument
                txtAndamento.Text = "Iniciando o sistema e verificando configurações..."
                xmlDoc.Load("config.xml")
                Dim node As XmlNodeList = xmlDoc.GetElementsByTagName("config")
                ' A missing config, dados or cnpj element yields Nothing here, so the member
                ' access throws into the Catch and _carregouDados stays False.
                cpfCnpj = node(0)("dados")("cnpj").InnerText
                ' The uf text must be numeric; CInt converts it to the SiglaUf value, and
                ' non-numeric text throws into the Catch.
                _codUF = CInt(node(0)("dados")("uf").InnerText)

                ' The proxy block is optional, but once present its endereco, usuario and senha
                ' elements are all required.
                If node(0)("proxy") IsNot Nothing Then
                    proxy = New WebProxy(node(0)("proxy")("endereco").InnerText)
                    proxy.Credentials = New NetworkCredential(node(0)("proxy")("usuario").InnerText, node(0)("proxy")("senha").InnerText)
                End If
                ' Only 11 or 14 plain digits pass: a punctuated CNPJ such as "12.345.678/0001-99"
                ' has 18 characters and fails the length test, leaving the data unloaded and no
                ' certificate prompted.
                If cpfCnpj.Length = 14 OrElse cpfCnpj.Length = 11 Then
                    If IsNumeric(cpfCnpj) AndAlso _
                        _codUF <> Enumeradores.SiglaUf.NENHUM Then
                        _carregouDados = True
                        InstanciarCertificado()
                    End If
                End If
                txtAndamento.Text &= vbCrLf & "Configurações carregadas com sucesso!"
            Catch ex As Exception
                _log.GravarLogErro("frmPrincipal.CarregarConfiguracoes", ex)
            Finally
                ' Finally runs after success and after a caught error, so any failure above ends
                ' with this message.
                If Not _carregouDados Then MessageBox.Show("A configuração do seu CNPJ não pode ser localizada." & vbCrLf & "Configure o CNPJ na opção 'Meus dados'!", "Sem dados", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If
    End Sub

    Private Sub IniciarPararServico()
        Try
            ' The button text is the state: "Parado" starts, anything else stops. Each branch
            ' changes the text last, so the Catch message below still reads the state from before
            ' the click.
            If tsbIniciarPararServico.Text = "Parado" Then
                If _certificado IsNot Nothing Then
                    ' Turns off the Expect: 100-continue header for HTTP requests; verificarWs and
                    ' the distribution query set it again before their calls.
                    System.Net.ServicePointManager.Expect100Continue = False
                    _thWs = New Thread(AddressOf verificarWs)
                    _thWs.Start()
                    _log.GravarLogEvento("Serviço de monitoramento iniciado com sucesso!")
                    tsbIniciarPararServico.Image = My.Resources._stop
                    tsbIniciarPararServico.ToolTipText = "Parar serviço de monitoramento"
                    tsbIniciarPararServico.Text = "Iniciado"
                    MessageBox.Show("Serviço de monitoramento iniciado com sucesso!")
                Else
                    MessageBox.Show("É necessário informar um certificado para usar o serviço remoto!")
                End If

            Else
                ' Abort ends the worker wherever it is, including in the middle of a request.
                _thWs.Abort()
                _log.GravarLogEvento("Serviço de monitoramento parado com sucesso!")
                MessageBox.Show("Serviço de monitoramento parado com sucesso!")
                tsbIniciarPararServico.Image = My.Resources.play
                tsbIniciarPararServico.ToolTipText = "Iniciar serviço de monitoramento"
                tsbIniciarPararServico.Text = "Parado"
            End If
        Catch ex As Exception
            MessageBox.Show("Falha ao " & If(tsbIniciarPararServico.Text = "Parado", " iniciar", " parar") & " o serviço!")
            _log.GravarLogErro("Falha ao " & If(tsbIniciarPararServico.Text = "Parado", " iniciar", " parar") & " o serviço!", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces txtAndamento's text, or appends to it, on the form's thread: Mono's X11 driver crashes when
    ''' the worker thread changes the text box itself.
    ''' </summary>
    Private Sub MostrarAndamento(ByVal texto As String, Optional ByVal acrescentar As Boolean = False)
        ' Invoke blocks the worker until the form thread has run the update, so successive calls
        ' land in order and an append sees the text left by the previous call.
        Invoke(New MethodInvoker(Sub() txtAndamento.Text = If(acrescentar, txtAndamento.Text & texto, texto)))
    End Sub

    ''' <summary>
    ''' Loops until the thread is aborted: asks the remote service for the next request for cpfCnpj,
    ''' runs it, then sleeps 3 seconds.
    ''' </summary>
    Private Sub verificarWs()
        ' falhas counts failed polls for the whole run and is never reset; semAcoesPendentes
        ' counts consecutive idle polls and resets whenever a request is found.
        Dim falhas As Integer = 0, semAcoesPendentes As Integer = 0
        MostrarAndamento("Iniciando verificação do serviço remoto")
        _log.GravarLogEvento("Iniciando verificação do serviço remoto")
        While True
            Try
                MostrarAndamento("Verificando se há alguma ação pendente...")
                _log.GravarLogEvento("Iniciando verificação do serviço remoto")
                System.Net.ServicePointManager.Expect100Continue = False
                ' Proxy is read again on every poll, so a later change to proxy applies at the
                ' next pass.
                _armazenamento.Proxy = proxy
                _servicoRemoto.Proxy = proxy
                Dim pedido As WsServicoRemoto.SolicitacaoServicoRemoto = _servicoRemoto.Verificar(cpfCnpj, _token)
                If pedido.tipoPedido = WsServicoRemoto.TipoServicoRemoto.ManifestacaoDestinatario Then
                    semAcoesPendentes = 0
                    _log.GravarLogEvento("Solicitação encontrada: Manifestação do Destinatário")
                    MostrarAndamento("Solicitação encontrada: Manifestação do Destinatário")
                    RealizarManifestacao(pedido)
                ElseIf pedido.tipoPedido = WsServicoRemoto.TipoServicoRemoto.NFeConsultaDistribuicaoDFe Then
                    semAcoesPendentes = 0
                    _log.GravarLogEvento("Solicitação encontrada: Consulta distribuição DFe")
                    MostrarAndamento("Solicitação encontrada: Consulta distribuição DFe")
                    ExecutarConsultaDistribuicao(pedido)
                Else
                    semAcoesPendentes += 1
                    ' Only the first idle poll in a row is logged; the text box still shows one
                    ' appended note per idle poll, replaced by the next pass's opening message.
                    If semAcoesPendentes = 1 Then _log.GravarLogEvento("Nenhuma solicitação encontrada: o serviço irá 'dormir' por 3 segundos" & vbCrLf & "NÃO SERÁ GRAVADO LOG ATÉ A PRÓXIMA SOLICITAÇÃO ENCONTRADA!")
                    MostrarAndamento(" Nenhuma solicitação encontrada", True)
                End If
                ' Reached after every handled request as well as idle polls; a failed poll skips
                ' it and retries at once.
                Threading.Thread.Sleep(3000)
            Catch ex As Exception
                _log.GravarLogErro("verificarWs", ex)
                falhas += 1
                ' BeginInvoke queues IniciarPararServico on the form thread and returns; with the
                ' button at "Iniciado" it takes the stop branch and aborts this thread. As falhas
                ' only grows, this happens once, on the tenth failure.
                If falhas = 10 Then BeginInvoke(New MethodInvoker(AddressOf IniciarPararServico))
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Pages through distribution results: each pass sends the current NSU, reads ultNSU from the
    ''' response, forwards the whole response to the remote service and repeats while that service
    ''' returns continuar other than 0.
    ''' </summary>
    Public Sub ExecutarConsultaDistribuicao(ByRef solicitacao As WsServicoRemoto.SolicitacaoServicoRemoto)
        Dim distribuicao As New Interfoc.NFe.DistirbuicaoDFe.distDFeInt
        Dim docXml As New System.Xml.XmlDocument
        ':::ARQUIVOS:::
        Dim caminhoBase As String = Path.Combine(Directory.GetCurrentDirectory, Globals.cpfCnpj, "NDeDistribuicaoDFe")
        Dim arqEnvio As String
        Dim arqRetorno As String
        Dim retornoWs As WsServicoRemoto.RetornoWs
        ' The request's dados holds the starting NSU, padded to 15 digits: "123" becomes
        ' "000000000000123".
        Dim ultimoNsu As String = solicitacao.dados.PadLeft(15, "0")

        If Not Directory.Exists(caminhoBase) Then Directory.CreateDirectory(caminhoBase)
        While True
            MostrarAndamento("Efetuando consulta de notas...")
            ' Both files are named by day and time to the second plus the NSU sent, so request and
            ' response of one pass pair up on disk.
            arqEnvio = Path.Combine(caminhoBase, Now.ToString("ddHHmmss") & "-env-" & ultimoNsu & ".xml")
            arqRetorno = Path.Combine(caminhoBase, Now.ToString("ddHHmmss") & "-ret-" & ultimoNsu & ".xml")
            With distribuicao
                .cUFAutor = _codUF
                .cpfCnpj = Globals.cpfCnpj
                ' A 14-character document is sent as a company, any other length as a person.
                .TipoPessoa = If(Globals.cpfCnpj.Length = 14, Interfoc.NFe.DistirbuicaoDFe.TipoPessoa.PessoaJuridica, Interfoc.NFe.DistirbuicaoDFe.TipoPessoa.PessoaFisica)
                .tpAmb = Interfoc.NFe.DistirbuicaoDFe.TAmb.Item1
                .versao = Interfoc.NFe.DistirbuicaoDFe.TVerDistDFe.Item100
                .TipoConsulta = New Interfoc.NFe.DistirbuicaoDFe.distDFeIntDistNSU
                .TipoConsulta.ultNSU = ultimoNsu
                MostrarAndamento(vbCrLf & "UF: " & _codUF & " CNPJ: " & cpfCnpj & " NSU: " & ultimoNsu, True)
            End With
            ' A new service object is built each pass with the current certificate.
            Dim consultaNotasService As New Interfoc.NFe.Servicos.ConsultaNotas(Interfoc.NFe.Core.TipoAmbiente.Producao, "", "", _certificado)
            Try
                ' The request file must be written before sending, and the proxy set on the
                ' service before the send.
                consultaNotasService.GerarConsultaDistribuicaoDFe(distribuicao, arqEnvio)
                If proxy IsNot Nothing Then consultaNotasService.SetProxy(proxy)
                System.Net.ServicePointManager.Expect100Continue = False
                consultaNotasService.EnviarConsultaDistribuicaoDfe(arqEnvio, arqRetorno)
                '::: marcando o ultimo NSU para usar na próxima operação :::
                docXml.Load(arqRetorno)
                ' The response's ultNSU becomes the starting NSU of the next pass and of the next
                ' file names.
                ultimoNsu = docXml.GetElementsByTagName("ultNSU")(0).InnerText
                MostrarAndamento("Consulta enviada à Sefaz...", True)
                retornoWs = _servicoRemoto.ProcessarConsultaNFeDistribuicaoDFe(solicitacao.idSolicitacao, cpfCnpj, docXml.OuterXml, _token)
                _log.GravarLogEvento(retornoWs.descricao & vbCrLf & retornoWs.informacoes)
                ' The remote service's "<br/>" separators become line breaks for the text box.
                MostrarAndamento("Resultado da consulta em processamento no sistema remoto..." & retornoWs.informacoes.Replace("<br/>", vbCr), True)
                If retornoWs.continuar = 0 Then
                    Exit While
                End If
            Catch ex As WebException
                ' Both catch blocks report Falha for the request and end the loop, so one failed
                ' pass abandons the remaining pages.
                _servicoRemoto.Atualizar(solicitacao.idSolicitacao, cpfCnpj, "Falha ao efetuar a consulta... (" & ex.Message & ")", WsServicoRemoto.StatusServicoRemoto.Falha, _token)
                _log.GravarLogErro("ExecutarConsultaDistribuicao -> WebException: " & ex.Message, ex)
                Exit While
            Catch ex As Exception
                _servicoRemoto.Atualizar(solicitacao.idSolicitacao, cpfCnpj, "Falha ao efetuar a consulta... (" & ex.Message & ")", WsServicoRemoto.StatusServicoRemoto.Falha, _token)
                _log.GravarLogErro("ExecutarConsultaDistribuicao", ex)
                Exit While
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Handles a comma-separated list of keys one at a time: maps the requested event code,
    ''' manifests each valid key, downloads the note when the system lacks it, and reports each
    ''' key's text to the remote service.
    ''' </summary>
    Public Sub RealizarManifestacao(ByRef solicitacao As WsServicoRemoto.SolicitacaoServicoRemoto)
        ' Spaces are kept: "K1, K2" gives a second key of 45 characters, which fails the length
        ' test below. An empty dados yields one empty key.
        Dim chaves() As String = solicitacao.dados.Split(",")
        Dim chave As String = ""
        Dim retornoManifestar As String = ""
        Dim manifestar As Interfoc.NFe.ManifestacaoDestinatario.TEventoInfEventoTpEvento
        Dim houveFalha As Boolean
        Try
            For posChave As Integer = 0 To chaves.Length - 1
                houveFalha = False
                chave = chaves(posChave)
                ' Maps each request member to its own event code (Item210200→210200 and so on).
                ' Item0 matches no case and leaves manifestar at 0, so the check below rejects every key.
                Select Case solicitacao.manifestacao
                    Case WsServicoRemoto.ManifestacaoDestinatarioNFe.Item210200
                        manifestar = 210200
                    Case WsServicoRemoto.ManifestacaoDestinatarioNFe.Item210210
                        manifestar = 210210
                    Case WsServicoRemoto.ManifestacaoDestinatarioNFe.Item210220
                        manifestar = 210220
                    Case WsServicoRemoto.ManifestacaoDestinatarioNFe.Item210240
                        manifestar = 210240
                End Select
                If CInt(manifestar) <> 210200 AndAlso CInt(manifestar) <> 210210 AndAlso CInt(manifestar) <> 210220 AndAlso CInt(manifestar) <> 210240 Then
                    _log.GravarLogEvento("O identificador " & CInt(manifestar) & " não é válido para manifestação de NF-e: " & chave)
                    retornoManifestar = "O identificador " & CInt(manifestar) & " não é válido para manifestação de NF-e: " & chave
                    houveFalha = True
                Else
                    If chaves(posChave).Length = 44 Then
                        MostrarAndamento("Efetuando manifestação da nota " & chaves(posChave))
                        ' The download decision below depends on this text: ManifestarNFe's
                        ' failure and rejection messages contain "Falha" or "rejeitada", so
                        ' rewording them changes which keys are downloaded.
                        retornoManifestar = ManifestarNFe(chaves(posChave), manifestar, solicitacao.descricao)

                        '::: verificando se o xml já existe no sistema :::
                        Dim existencia As Integer = CInt(_servicoRemoto.VerificarExistenciaNota(chaves(posChave), _token))
                        ' A note already stored with its protocol is not downloaded, and
                        ' houveFalha stays False whatever the manifestation text said.
                        If existencia = WsServicoRemoto.ExistenciaDocumento.ExisteComProtocolo Then
                            retornoManifestar &= "<br/>A NF-e já estava armazenada no sistema..."
                        Else
                            If Not retornoManifestar.Contains("rejeitada") AndAlso _
                                Not retornoManifestar.Contains("Falha") Then
                                retornoManifestar &= "<br/>" & EfetuarDownloadNota(chaves(posChave))
                            Else
                                houveFalha = True
                            End If
                        End If
                    Else
                        retornoManifestar = chaves(posChave) & " não é uma chave válida de NF-e"
                        houveFalha = True
                    End If
                End If
                MostrarAndamento(vbCrLf & retornoManifestar, True)
                ' Keys before the last report Andamento. The last key reports Concluido or Falha
                ' from its own houveFalha only, because the flag is reset for every key.
                _servicoRemoto.Atualizar(solicitacao.idSolicitacao, cpfCnpj, retornoManifestar, If(posChave = chaves.Count - 1, If(Not houveFalha, WsServicoRemoto.StatusServicoRemoto.Concluido, WsServicoRemoto.StatusServicoRemoto.Falha), WsServicoRemoto.StatusServicoRemoto.Andamento), _token)
            Next
        Catch ex As Exception
            ' An exception ends the loop, so later keys are never processed and the failure is
            ' reported against the key being handled.
            _log.GravarLogErro("fmrPrincipal.RealizarManifestacao", ex)
            retornoManifestar = "Falha ao realizar a manifestação da NF-e " & chave & " (falha no Integrador A3)"
            _servicoRemoto.Atualizar(solicitacao.idSolicitacao, cpfCnpj, retornoManifestar, WsServicoRemoto.StatusServicoRemoto.Falha, _token)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one signed manifestation event for a key, sends it and returns a readable outcome;
    ''' every path returns text rather than throwing.
    ''' </summary>
    Private Function ManifestarNFe(ByVal chave As String, _
                                   ByVal manifestacao As Interfoc.NFe.ManifestacaoDestinatario.TEventoInfEventoTpEvento, _
                                   ByVal justificativa As String) As String
        ' Envio and retorno files go under the document's MD-e folder, named by key, event code
        ' and a millisecond timestamp.
        Dim caminhoXmlMnfEnvio As String = Path.Combine(Application.StartupPath, Globals.cpfCnpj, "MD-e") & "\envio_mde-" & chave & "-" & CStr(CInt(manifestacao)) & Now.ToString("-yyyy-MM-dd HH-mm-ss-fff") & ".xml"
        Dim caminhoXmlMnfRetorno As String = Path.Combine(Application.StartupPath, Globals.cpfCnpj, "MD-e") & "\retorno_mde-" & chave & "-" & CStr(CInt(manifestacao)) & Now.ToString("yyyy-MM-dd HH-mm-ss-fff") & ".xml"
        Dim eventoManifestacao As New Interfoc.NFe.ManifestacaoDestinatario.TEvento
        Dim xmlDoc As New XmlDocument
        Try
            Dim servManifestacao As Interfoc.NFe.Servicos.Manifestacao
            With eventoManifestacao
                .versao = "1.00"
                .infEvento = New Interfoc.NFe.ManifestacaoDestinatario.TEventoInfEvento
                .infEvento.detEvento = New Interfoc.NFe.ManifestacaoDestinatario.TEventoInfEventoDetEvento
                .infEvento.detEvento.versao = Interfoc.NFe.ManifestacaoDestinatario.TEventoInfEventoDetEventoVersao.Item100
                ' The event code picks the description; only 210240 carries the justification,
                ' taken from the request's descricao.
                If CInt(manifestacao) = 210200 Then
                    .infEvento.detEvento.descEvento = Interfoc.NFe.ManifestacaoDestinatario.TEventoInfEventoDetEventoDescEvento.Confirmacaodaoperação
                ElseIf CInt(manifestacao) = 210220 Then
                    .infEvento.detEvento.descEvento = Interfoc.NFe.ManifestacaoDestinatario.TEventoInfEventoDetEventoDescEvento.Desconhecimentodaoperação
                ElseIf CInt(manifestacao) = 210240 Then
                    .infEvento.detEvento.descEvento = Interfoc.NFe.ManifestacaoDestinatario.TEventoInfEventoDetEventoDescEvento.Operaçãonãorealizada
                    .infEvento.detEvento.xJust = justificativa
                ElseIf CInt(manifestacao) = 210210 Then
                    .infEvento.detEvento.descEvento = Interfoc.NFe.ManifestacaoDestinatario.TEventoInfEventoDetEventoDescEvento.Ciênciadaoperação
                End If
                .infEvento.chNFe = chave
                ' The Id joins "ID", the event code, the 44-digit key and "01": for 210200 it is
                ' "ID210200" plus the key plus "01", 54 characters.
                .infEvento.Id = "ID" & CInt(manifestacao) & .infEvento.chNFe & "01"
                .infEvento.cOrgao = Interfoc.NFe.ManifestacaoDestinatario.TCOrgaoIBGE.Item91
                .infEvento.tpAmb = Interfoc.NFe.ManifestacaoDestinatario.TAmb.Item1
                .infEvento.Item = Globals.cpfCnpj
                ' Local time with its UTC offset, such as a "-03:00" suffix.
                .infEvento.dhEvento = Now.ToString("yyyy-MM-ddTHH:mm:sszzz")
                .infEvento.tpEvento = manifestacao
                .infEvento.nSeqEvento = "1"
                .infEvento.verEvento = "1.00"
                .infEvento.ItemElementName = If(Globals.cpfCnpj.Length = 14, Interfoc.NFe.ManifestacaoDestinatario.ItemChoiceType.CNPJ, Interfoc.NFe.ManifestacaoDestinatario.ItemChoiceType.CPF)
            End With
            If Not Directory.Exists(Path.Combine(Application.StartupPath, Globals.cpfCnpj, "MD-e")) Then
                Directory.CreateDirectory(Path.Combine(Application.StartupPath, Globals.cpfCnpj, "MD-e"))
            End If
            ' A failure while creating, configuring or signing returns before anything is sent.
            Try
                servManifestacao = New Interfoc.NFe.Servicos.Manifestacao(Interfoc.NFe.Core.TipoAmbiente.Producao, "", "", _certificado)
                If proxy IsNot Nothing Then servManifestacao.SetProxy(proxy)
                servManifestacao.GerarManifestacaoEAssinar(1, eventoManifestacao, caminhoXmlMnfEnvio)
            Catch ex As Exception
                _log.GravarLogErro("RealizarManifestacaoDestinatario", ex)
                Return "Falha ao gerar a manifestação da NF-e " & chave
            End Try

            Dim resultadoManifestacao As Interfoc.NFe.ManifestacaoDestinatarioRetorno.TProcEvento = servManifestacao.EnviarManifestacao(Interfoc.NFe.Core.SiglaUf.AN, caminhoXmlMnfEnvio, caminhoXmlMnfRetorno)
            ' With no retEvento the outcome is read from the raw response file's retEnvEvento
            ' cStat and xMotivo, reported as a rejection.
            If IsNothing(resultadoManifestacao.retEvento) Then
                Dim xmlDocManifestacao As New XmlDocument
                xmlDocManifestacao.Load(caminhoXmlMnfRetorno)
                Dim nodeManifestacao As XmlNodeList = xmlDocManifestacao.GetElementsByTagName("retEnvEvento")
                _log.GravarLogEvento("Manifestação da NF-e " & chave & " rejeitada (" & nodeManifestacao(0)("cStat").InnerText & " - " & nodeManifestacao(0)("xMotivo").InnerText & ")")
                Return "Manifestação da NF-e " & chave & " rejeitada (" & nodeManifestacao(0)("cStat").InnerText & " - " & nodeManifestacao(0)("xMotivo").InnerText & ")"
            Else
                '::: 135 e 573 -> evento já havia sido registrado no sistema :::
                If resultadoManifestacao.retEvento.infEvento.cStat = "135" Or resultadoManifestacao.retEvento.infEvento.cStat = "573" Then
                    Try
                        xmlDoc.Load(caminhoXmlMnfRetorno)
                        ' On 135 or 573 the response file is loaded and handed to the storage
                        ' service; its result only changes the wording returned.
                        If _armazenamento.ReceberXml2(xmlDoc, "CHAVE_ARMAZENAMENTO", False) Then
                            _log.GravarLogEvento("NF-e " & chave & " manifestada (evento salvo no sistema)")
                            Return "NF-e " & chave & " manifestada (evento salvo no sistema)"
                        Else
                            _log.GravarLogEvento("NF-e " & chave & " manifestada (evento não salvo no sistema)")
                            Return "NF-e " & chave & " manifestada (evento não salvo no sistema)"
                        End If
                    Catch
                        Return "Falha ao processar a manifestação da NF-e " & chave
                    End Try
                Else
                    ' Any other status is returned as a rejection with the status and reason from
                    ' the response.
                    _log.GravarLogEvento("Manifestação da NF-e " & chave & " rejeitada (" & resultadoManifestacao.retEvento.infEvento.cStat & " - " & resultadoManifestacao.retEvento.infEvento.xMotivo & ")")
                    Return "Manifestação da NF-e " & chave & " rejeitada (" & resultadoManifestacao.retEvento.infEvento.cStat & " - " & resultadoManifestacao.retEvento.infEvento.xMotivo & ")"
                End If
            End If
        Catch ex As Exception
            _log.GravarLogEvento("Falha ao realizar a manifestação da NF-e " & chave)
            _log.GravarLogErro("RealizarManifestacaoDestinatario", ex)
            Return "Falha ao realizar a manifestação da NF-e " & chave
        End Try
    End Function

    ''' <summary>
    ''' Requests the full NF-e for one key, stores the returned document through the storage service
    ''' and returns a readable outcome; every path returns text rather than throwing.
    ''' </summary>
    Private Function EfetuarDownloadNota(ByVal chave As String) As String
        Dim arq As String = Path.Combine(Application.StartupPath, Globals.cpfCnpj, "NF-e")
        Dim arqEnvio As String = arq & "\envio_donwload_nfe-" & Now.ToString("yyyy-MM-dd HH-mm-ss-fff") & ".xml"
        Dim arqRetorno As String = arq & "\retorno_download_nfe-" & Now.ToString("yyyy-MM-dd HH-mm-ss-fff") & ".xml"
        Dim doc As New XmlDocument
        Dim downloadXml As New Interfoc.NFe.DownloadNotaEletronica.TDownloadNFe
        Try
            downloadXml.versao = "1.00"
            ' One key per request, although the field is an array.
            downloadXml.chNFe = {chave}
            downloadXml.CNPJ = cpfCnpj
            downloadXml.tpAmb = Interfoc.NFe.DownloadNotaEletronica.TAmb.Item1
            downloadXml.versao = Interfoc.NFe.DownloadNotaEletronica.TVerDownloadNFe.Item100
            downloadXml.xServ = Interfoc.NFe.DownloadNotaEletronica.TDownloadNFeXServ.DOWNLOADNFE
            If Not Directory.Exists(Path.Combine(Application.StartupPath, Globals.cpfCnpj, "NF-e")) Then
                Directory.CreateDirectory(Path.Combine(Application.StartupPath, Globals.cpfCnpj, "NF-e"))
            End If
            Dim servNota As Interfoc.NFe.Servicos.DownloadNota
            Try
                servNota = New Interfoc.NFe.Servicos.DownloadNota(Interfoc.NFe.Core.TipoAmbiente.Producao, "", "", _certificado)
                If proxy IsNot Nothing Then servNota.SetProxy(proxy)
                servNota.GerarXmlDownload(1, downloadXml, arqEnvio)
            Catch ex As Exception
                _log.GravarLogErro("EfetuarDownloadNota", ex)
                _log.GravarLogEvento("Falha ao gerar o pedido de download da NF-e" & chave)
                Return "Falha ao gerar o pedido de download da NF-e" & chave
            End Try
            ' Sent to the national environment; request and response are kept as files under the
            ' NF-e folder.
            Dim retornoDownload As Interfoc.NFe.DownloadNotaEletronica.TRetDownloadNFe = servNota.DownloadNotas(Interfoc.NFe.Core.SiglaUf.AN, Interfoc.NFe.Core.TipoAmbienteDonwload.Producao, arqEnvio, arqRetorno)
            ' Two status checks apply: the batch status must be 139 and the first note's status
            ' 140 before a document is read; any other value is returned with its reason.
            If retornoDownload.cStat = "139" Then
                If retornoDownload.retNFe(0).cStat = "140" Then
                    ' The note's XML is taken from the embedded element of the first result and
                    ' loaded as a separate document.
                    doc.LoadXml(CType(retornoDownload.retNFe(0).Item, Interfoc.NFe.DownloadNotaEletronica.TRetDownloadNFeRetNFeProcNFe).Any.OuterXml)
                    If _armazenamento.ReceberXml2(doc, "CHAVE_ARMAZENAMENTO", False) > 3 Then
                        _log.GravarLogEvento("Donwload da NF-e " & chave & " efetuado (documento não salvo no sistema)")
                        Return "Donwload da NF-e " & chave & " efetuado (documento não salvo no sistema)"
                    Else
                        _log.GravarLogEvento("Donwload da NF-e " & chave & " efetuado (documento salvo no sistema)")
                        Return "Donwload da NF-e " & chave & " efetuado (documento salvo no sistema)"
                    End If
                Else
                    _log.GravarLogEvento("Donwload da NF-e " & chave & " não disponibilizado (" & retornoDownload.retNFe(0).cStat & " - " & retornoDownload.retNFe(0).xMotivo & ")")
                    Return "Donwload da NF-e " & chave & " não disponibilizado (" & retornoDownload.retNFe(0).cStat & " - " & retornoDownload.retNFe(0).xMotivo & ")"
                End If
            Else
                _log.GravarLogEvento("Donwload da NF-e " & chave & " não disponibilizado (" & retornoDownload.cStat & " - " & retornoDownload.xMotivo & ")")
                Return "Donwload da NF-e " & chave & " não disponibilizado (" & retornoDownload.cStat & " - " & retornoDownload.xMotivo & ")"
            End If
        Catch ex As Exception
            _log.GravarLogEvento("Falha ao tentar efetuar o donwload da NF-e " & chave)
            _log.GravarLogErro("EfetuarDownloadNota", ex)
            Return "Falha ao efetuar o download da NF-e " & chave
        End Try
    End Function

    ''' <summary>
    ''' Lets the user pick one certificate from the current user's personal store, then enables the
    ''' start button only when today falls inside its validity dates.
    ''' </summary>
    Public Sub InstanciarCertificado()
        Try
            Dim certificadoStore As New System.Security.Cryptography.X509Certificates.X509Store(System.Security.Cryptography.X509Certificates.StoreName.My, System.Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)
            certificadoStore.Open(System.Security.Cryptography.X509Certificates.OpenFlags.ReadOnly)
            Dim cert As System.Security.Cryptography.X509Certificates.X509Certificate2Collection
            cert = System.Security.Cryptography.X509Certificates.X509Certificate2UI.SelectFromCollection(certificadoStore.Certificates, "Certificado(s) Digital(is) disponível(is)", "Selecione o certificado digital para uso no aplicativo:", System.Security.Cryptography.X509Certificates.X509SelectionFlag.SingleSelection)
            ' Cleared first, so cancelling the dialog leaves no certificate and the service cannot
            ' start; the button's enabled state is left as it was.
            _certificado = Nothing
            If cert.Count > 0 Then
                _certificado = cert.Item(0)
            Else
                MessageBox.Show("Nenhum certificado encontrado.", "Sem certificado")
                Exit Sub
            End If
            If VerificarDatasCertificado() Then
                tsbIniciarPararServico.Enabled = True
            Else
                tsbIniciarPararServico.Enabled = False
                MessageBox.Show("O certificado selecionado está fora do período de validade.", "Certificado inválido")
            End If
        Catch ex As Exception
            _log.GravarLogErro("InstanciarCertificado", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Today's date (at midnight) must not be before the effective date nor after the expiry date.
    ''' An expiry at 10:00 today still passes all day, while an effective time of 15:00 today fails
    ''' until tomorrow. Unparseable date strings also fail.
    ''' </summary>
    Public Function VerificarDatasCertificado() As Boolean
        Dim dateFrom As Date
        If Not DateTime.TryParse(_certificado.GetEffectiveDateString, dateFrom) Then Return False

        Dim dateUntil As Date
        If Not DateTime.TryParse(_certificado.GetExpirationDateString, dateUntil) Then Return False

        If Date.Compare(Now.Date, dateFrom) < 0 Or Date.Compare(Now.Date, dateUntil) > 0 Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Returns the shared document number, which may be an 11-digit CPF as well as a CNPJ.
    ''' </summary>
    Public Function GetCnpj() As String
        Return cpfCnpj
    End Function

End Class
