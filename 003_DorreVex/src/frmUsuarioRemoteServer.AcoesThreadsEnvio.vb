' Handles the remote-server form's menu, tray, button and timer events, and runs the background
' workers that send queued SMS, WPP messages and Pesquisas, plus the appointment-confirmation
' runs. Each starter method calls RunWorkerAsync only when its worker is idle and the shared
' Enviando flags allow it. Each DoWork opens its dao's tables, processes the queue, leaves its
' messages in AnotacaoExtraParaDebug and closes the tables in Finally. The matching
' RunWorkerCompleted runs on the UI thread, logs that text in debug mode and clears the busy flag,
' which lets the next run start. A timer sweep deletes online-agenda reservations left unchanged
' for too long and refreshes the online agendas.
Imports System.Threading
Imports PribeVio
Imports ZenleTro
Imports DorreVex.cmdHandlers
Imports DorreVex.CALROLIA.Model
Imports DorreVex.cmdHandlers.cmdAgendaMedica


Partial Public Class frmUsuarioRemoteServer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A reservation counts as orphaned when more than this many minutes have passed since its last
    ''' change; the comparison is strict, so exactly 13 minutes is kept and 13.5 is removed.
    ''' </summary>
    Private Const cTempoMaximoReservaAgendamento As Integer = 13 'minutos
    ''' <summary>
    ''' Passed as the upper bound of the random minute after 08:00 when the confirmation runs are
    ''' moved to the next morning.
    ''' </summary>
    Private Const cTempoIntervaloPesquisaAgendamentos As Integer = 55 ' Random: até 55 minutos após as 08:00:00

    ' SMS

#Region "AcoesOuEventos"

#Region "ToolStrip"

    ''' <summary>
    ''' Shuts the whole application down: it closes the SMS tables, then the database connection,
    ''' removes the tray icon, closes the form and calls Application.Exit. Each close has its own
    ''' Try, so one failure does not stop the later steps.
    ''' </summary>
    Private Sub itemFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles itemFechar.Click

        Try
            ' Errors here are ignored so that shutdown always reaches the connection close and
            ' Application.Exit.
            If Not daoSMS Is Nothing Then daoSMS.FecharTabelas()
        Catch ex As Exception
        End Try

        ' fechar conexões com o banco
        If Not Cn Is Nothing Then
            Try
                Cn.Close()
            Catch
            End Try
        End If

        ' The tray icon is disposed before exiting so it does not stay in the notification area
        ' after the process ends.
        TrayIcon.Dispose()

        ' tentar fechar form
        Try
            Me.Close()
        Catch ex As Exception
        End Try
        ' Processes pending messages from Close before formPrincipal is cleared and the
        ' application exits.
        Application.DoEvents()

        formPrincipal = Nothing


        ' fechar como um todo
        Application.Exit()

    End Sub
    ''' <summary>
    ''' Only hides the form, so the application keeps running in the tray; itemAbrir brings it back.
    ''' </summary>
    Private Sub btFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFechar.Click
        Hide()
    End Sub

#Region "TrayIcon"
    ''' <summary>
    ''' The window state is reset before showing, so a form that was minimized when hidden comes
    ''' back at normal size.
    ''' </summary>
    Private Sub itemAbrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles itemAbrir.Click
        Me.WindowState = FormWindowState.Normal
        Me.Show()
        Me.Visible = True
    End Sub
#End Region

    ''' <summary>
    ''' ShowDialog blocks until the dialog closes; Dispose then releases it, so the next use of the
    ''' default instance builds a new form.
    ''' </summary>
    Private Sub ItemInformacoes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemInformacoes.Click
        frmInformacoes.ShowDialog()
        frmInformacoes.Dispose()
    End Sub

    Private Sub btReiniciar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReiniciar.Click
        ' fechar todas conexões
        Dim contFechadas As Integer = 0
        ' Counts Btrieve tables that are open (the memory tables among them are no BtrvTable); the
        ' connection is closed and reopened only when at least one is open, and the count is logged
        ' as the number of tables closed.
        For i As Integer = 0 To Cn.SQL.Tables.Count - 1
            If TypeOf Cn.SQL.Tables(i) Is BtrvTable Then
                If CType(Cn.SQL.Tables(i), BtrvTable).IsOpen Then
                    contFechadas += 1
                End If
            End If
        Next
        ' Logged before any reconnect, so the event appears even when the count is 0 and the
        ' connection is left alone.
        AnotarEvento("DorreVex reiniciado! '" & contFechadas & "' tabelas fechadas.")
        If contFechadas > 0 Then
            Cn.Close()
            Cn.Open()
        End If

    End Sub

    ''' <summary>
    ''' Copies the checkbox state into InicializandoAutomatico on every change.
    ''' </summary>
    Private Sub chkIniciarAutomatico_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIniciarAutomatico.CheckStateChanged
        InicializandoAutomatico = chkIniciarAutomatico.Checked
    End Sub

    Private Sub btAtualizarDorreVex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAtualizarDorreVex.Click

        ' When VerificarAtualizacoes reports an update, the application restarts; otherwise only
        ' the Doctors update check runs.
        If VerificarAtualizacoes() Then
            ' Baixará novos arquivos e reiniciará depois
            Reiniciar()
        Else
            ChecarUpdatesDoctors()
        End If

    End Sub

    ''' <summary>
    ''' Opens the debugger modally, the same as btDebug_Click.
    ''' </summary>
    Private Sub btDebugger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        frmDebugger.ShowDialog()
    End Sub
    ''' <summary>
    ''' Shows or hides every debug-only control together; with False, all of them are hidden.
    ''' </summary>
    Private Sub setFormByModoDebug(ByVal isModoDebug As Boolean)
        chkProcessarTarefas.Visible = isModoDebug
        btLimparEventos.Visible = isModoDebug
        btLogin.Visible = isModoDebug
        btProximatarefa.Visible = isModoDebug
        btSQL.Visible = isModoDebug
        btDebug.Visible = isModoDebug

        If isModoDebug Then
            btTestesDebug.Visible = True
        Else
            btTestesDebug.Visible = False
        End If

    End Sub
#End Region


    ''' <summary>
    ''' Periodic refresh that runs only when the online agenda is in use and a user is logged in; it
    ''' passes False, while the manual button passes True.
    ''' </summary>
    Private Sub TimerAtualizaAgendasOnline_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerAtualizaAgendasOnline.Tick
        If UtilizaAgendaOnline AndAlso Logado Then
            RefrescaAgendasOnline(False)
        End If
    End Sub

    Private Sub TimerAgOnlineChecaReservasOrfas_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerAgOnlineChecaReservasOrfas.Tick
        Dim qtdeReservas As Integer = 0
        Dim qtdeReservasExcluidas As Integer = 0
        If UtilizaAgendaOnline Then
            ' With a missing or empty list the sweep does nothing, and no event is logged.
            If Not listReservas Is Nothing AndAlso listReservas.Count > 0 Then
                qtdeReservas = listReservas.Count
                ' Any exception ends the sweep where it stands; reservations already deleted are
                ' then removed from the list and the error is reported in the event log.
                Dim listOrfas As New List(Of String)
                Try
                    ' Now is read once, so every reservation is measured against the same instant.
                    Dim now As Date = Date.Now

                    Dim agenda As mdlAgendaMedica
                    Dim dataHoraUltimaAlteracao As Date
                    ' Deleted reservations are collected in listOrfas and removed from
                    ' listReservas only after this loop, so its Values are never changed while
                    ' they are being enumerated.
                    For Each agenda In listReservas.Values
                        dataHoraUltimaAlteracao = agenda.getDataHoraUltimaAlteracao
                        ' A MinValue timestamp is treated as having no last change, so that
                        ' reservation is never deleted by this sweep.
                        If dataHoraUltimaAlteracao <> Date.MinValue Then
                            ' Example: last change at 10:00 and now 10:14 gives 14 > 13, so the
                            ' reservation is deleted; at 10:13 exactly it gives 13, which is kept.
                            If now.Subtract(dataHoraUltimaAlteracao).TotalMinutes > cTempoMaximoReservaAgendamento Then
                                ' Reserva ÓRFÃ encontrada
                                If ExcluiReservaOrfa(agenda) Then
                                    ' OK
                                    listOrfas.Add(agenda.NomeAgenda.ToUpper.Trim & "_" & agenda.CodAgendamento.ToString)
                                End If
                            End If
                        End If
                    Next

                    ' Depois de excluido no Banco, remover do list para não enviar no update
                    If listOrfas.Count > 0 Then
                        ' The count covers only the reservations whose database deletion returned
                        ' True.
                        qtdeReservasExcluidas = listOrfas.Count
                        For Each caminhoAgenda As String In listOrfas
                            ' The keys are built as upper-cased, trimmed NomeAgenda + "_" +
                            ' CodAgendamento; a key not found in listReservas is skipped.
                            If listReservas.ContainsKey(caminhoAgenda) Then
                                listReservas.Remove(caminhoAgenda)
                            End If

                            ' Runs once for each removed key, so three orphans trigger three
                            ' refreshes.
                            RefrescaAgendasOnline(False)
                        Next

                        ' Example message: 2 deleted out of 5 reservations gives "Excluídas 2 de 5
                        ' reservas...".
                        AnotarEvento("Excluídas " & qtdeReservasExcluidas.ToString & " de " & qtdeReservas.ToString & " reservas de agendamento órfãs.")
                    End If
                Catch ex As Exception
                    ' Reservations already deleted from the database before the exception are
                    ' still removed from the list, and the logged count is only those.
                    For Each caminhoAgenda As String In listOrfas
                        If listReservas.ContainsKey(caminhoAgenda) Then
                            listReservas.Remove(caminhoAgenda)
                        End If
                    Next
                    AnotarEvento("Erro ao excluir reservas de agendamento órfãs (" & listOrfas.Count.ToString & " excluídas): " & ex.Message)
                End Try
            End If
        End If


    End Sub

    ''' <summary>
    ''' Manual refresh; passes True, unlike the timer's False.
    ''' </summary>
    Private Sub btAtualizaAgendas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAtualizaAgendas.Click
        RefrescaAgendasOnline(True)
    End Sub

    Private Sub btDebug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDebug.Click
        frmDebugger.ShowDialog()
    End Sub

#Region "Thread_EnvioSMSKoobin"

    ''' <summary>
    ''' Starts the SMS queue worker if it can; the counter is reset whether or not the worker
    ''' starts.
    ''' </summary>
    Private Sub ChecarEnviarSMSEmails()
        If SMSDesativado Then Exit Sub

        ' checa thread de envio
        If Not ThreadEnvioSMS.IsBusy AndAlso Not EnviandoSMS Then
            ' The IsBusy check avoids calling RunWorkerAsync on a worker that is still running.
            ' EnviandoSMS is also set by the confirmation worker, so the two SMS jobs do not
            ' overlap.
            ThreadEnvioSMS.RunWorkerAsync()
        End If

        ContadorSMSEnviarDaLista = 0
    End Sub
    ''' <summary>
    ''' Runs on a worker thread, which gets its own culture settings here so dates and numbers
    ''' follow BrCultureInfo.
    ''' </summary>
    Private Sub ThreadEnvioSMS_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ThreadEnvioSMS.DoWork
        Thread.CurrentThread.CurrentCulture = BrCultureInfo
        Thread.CurrentThread.CurrentUICulture = BrCultureInfo

        ' Cleared first so the completion handler logs only this run's text.
        AnotacaoExtraParaDebug = ""

        ' Set on the worker thread and cleared only in RunWorkerCompleted, so it stays True until
        ' the UI thread has handled the end of the run.
        EnviandoSMS = True

        Dim m As String = " |Erro ao abrir tabela ListaEnvioMensagens"
        Dim result As String = ""
        ' Holds the last step reached; it is written to the error log so the log shows where an
        ' exception happened.
        Dim localizacao As String = "0500"

        Try

            ' The dao is created once and kept for later runs and for shutdown in
            ' itemFechar_Click.
            If daoSMS Is Nothing Then
                localizacao = "0505"
                daoSMS = New cmdEnvioSMS
            End If

            localizacao = "0510"

            ' The table is reopened when closed, because the Finally block below closes it at the
            ' end of every run.
            If Not daoSMS Is Nothing AndAlso Not cmdEnvioSMS.dbListaMsg Is Nothing AndAlso Not cmdEnvioSMS.dbListaMsg.Table Is Nothing Then

                If Not cmdEnvioSMS.dbListaMsg.Table.IsOpen Then
                    cmdEnvioSMS.AbreConexoes()
                End If
                localizacao = "0515"

                Dim qtde As Integer = 0
                Dim qtdeTotal As Integer = 0

                ' qtde and qtdeTotal are read after the call as the sent count and the queued
                ' total.
                daoSMS.ProcessaFilaDeSMSPendentes(qtde, qtdeTotal)

                ' A message is written only when something was in the queue, so an empty queue
                ' logs nothing.
                If qtde > 0 Or qtdeTotal > 0 Then
                    AnotacaoExtraParaDebug = "Enviados " & qtde.ToString & " de " & qtdeTotal.ToString & " SMS que estavam em fila."
                End If

                localizacao = "0520"

            Else
                ' The table is not available: this branch sets the check interval to 175, builds
                ' the error text, and then either disables SMS or schedules a retry.
                localizacao = "0525"

                ' aguardar para tentar de novo
                cTempoIntervaloChecarSMS = 175

                result = "Erro #" & cmdEnvioSMS.dbListaMsg.LastError.ToString & ": " & cmdEnvioSMS.dbListaMsg.LastErrorDescription
                AnotacaoExtraParaDebug = m & "|" & result

                localizacao = "0530"

                ' Se Versao Doctors menor que 6, interromper tarefa
                If Val(Globals.VersaoDoctors) < 6 Then
                    ' Val reads the leading number: "5.2" gives 5.2 and disables SMS; "6.0" gives
                    ' 6 and keeps it; text that is not numeric gives 0 and also disables it. Once
                    ' SMSDesativado is set, both SMS starters exit at once.
                    AnotacaoExtraParaDebug &= "|" & "Versão Doctors (" & Globals.VersaoDoctors.Trim & ") é incompatível com serviço SMS. Necessário versão 6 ou superior. Tarefa foi desativada."
                    SMSDesativado = True
                Else
                    ' The trailing "| " adds one more, almost empty segment when the text is split
                    ' for logging.
                    AnotacaoExtraParaDebug &= "|Tentará novamente após 5 minutos| "
                End If
            End If

        Catch ex As Exception
            ' Exceptions go only to the error log with localizacao; they are not added to the
            ' debug text shown in the event list.
            utilLogs.EscreveLogErroEnvioSMS("UsuarioRemoteServer.vb", "ThreadEnvioSMS_DoWork", localizacao, "Erro na thread de processamento de SMS pendentes", 0, ex.ToString, "")
        Finally

            ' Tables are closed on success and on failure; the next run reopens them through
            ' AbreConexoes.
            daoSMS.FecharTabelas()

        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread. Each pipe-separated piece of the worker's text becomes a separate
    ''' event, and in debug mode only.
    ''' </summary>
    Private Sub ThreadEnvioSMS_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ThreadEnvioSMS.RunWorkerCompleted
        Dim destinatarioSplit As String
        Dim detalheSplit() As String

        If IsModoDebug Then
            If AnotacaoExtraParaDebug.Length > 0 Then
                detalheSplit = AnotacaoExtraParaDebug.Split("|"c)
                For Each destinatarioSplit In detalheSplit
                    AnotarEvento(destinatarioSplit)
                Next
            End If
        End If

        ' LIMPAR VARIÁVEIS DE console
        EnviandoSMS = False
        ' Clearing EnviandoSMS here is what lets both SMS starters launch again.
        ContadorSMSEnviarDaLista = 0
    End Sub

#End Region

#Region "Thread_EnvioWPP_Kerubin"

    ''' <summary>
    ''' Besides its own flag, it also waits for EnviandoSMS, so this starter never launches while an
    ''' SMS job is running.
    ''' </summary>
    Private Sub ChecarEnviarWPPEmails()
        If WPPDesativado Then Exit Sub

        ' checa thread de envio
        If Not ThreadEnvioWPPs.IsBusy AndAlso Not EnviandoWPP AndAlso Not EnviandoSMS Then
            ThreadEnvioWPPs.RunWorkerAsync()
        End If

        ContadorWPPEnviarDaLista = 0
    End Sub
    ''' <summary>
    ''' Works the same way as the SMS queue worker, but with daoWPP, cmdEnvioWpps and EnviandoWPP;
    ''' it writes to the same AnotacaoExtraParaDebug.
    ''' </summary>
    Private Sub ThreadEnvioWPPs_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ThreadEnvioWPPs.DoWork
        Thread.CurrentThread.CurrentCulture = BrCultureInfo
        Thread.CurrentThread.CurrentUICulture = BrCultureInfo

        AnotacaoExtraParaDebug = ""

        EnviandoWPP = True
        Dim m As String = " |Erro ao abrir tabela ListaEnvioMensagens"
        Dim result As String = ""
        Dim localizacao As String = "0500"
        Try

            If daoWPP Is Nothing Then
                localizacao = "0505"
                daoWPP = New cmdEnvioWpps
            End If

            localizacao = "0510"

            If Not daoWPP Is Nothing AndAlso Not cmdEnvioWpps.dbListaMsg Is Nothing AndAlso Not cmdEnvioWpps.dbListaMsg.Table Is Nothing Then

                If Not cmdEnvioWpps.dbListaMsg.Table.IsOpen Then
                    cmdEnvioWpps.AbreConexoes()
                End If

                localizacao = "0515"

                Dim qtdeWPP As Integer = 0
                Dim qtdeWPPTotal As Integer = 0

                ' qtdeWPP and qtdeWPPTotal are read after the call as the sent count and the
                ' queued total.
                daoWPP.ProcessaFilaDeWPPSPendentes(qtdeWPP, qtdeWPPTotal)

                If qtdeWPP > 0 Or qtdeWPPTotal > 0 Then
                    AnotacaoExtraParaDebug = "Enviados " & qtdeWPP.ToString & " de " & qtdeWPPTotal.ToString & " WPPs que estavam em fila."
                End If

                localizacao = "0520"

            Else
                ' The table is not available: the WPP check interval is set to 175 and the error
                ' text is built.
                localizacao = "0525"
                ' aguardar para tentar de novo
                cTempoIntervaloChecarWPP = 175

                result = "Erro #" & cmdEnvioWpps.dbListaMsg.LastError.ToString & ": " & cmdEnvioWpps.dbListaMsg.LastErrorDescription
                AnotacaoExtraParaDebug = m & "|" & result

                localizacao = "0530"
                ' Se Versao Doctors menor que 6, interromper tarefa
                If Val(Globals.VersaoDoctors) < 6 Then
                    ' Same Val rule as for SMS: a version below 6, or one that is not numeric,
                    ' sets WPPDesativado, which stops both WPP starters.
                    AnotacaoExtraParaDebug &= "|" & "Versão Doctors (" & Globals.VersaoDoctors.Trim & ") é incompatível com serviço SMS. Necessário versão 6 ou superior. Tarefa foi desativada."
                    WPPDesativado = True
                Else
                    AnotacaoExtraParaDebug &= "|Tentará novamente após 5 minutos| "
                End If
            End If

        Catch ex As Exception
            ' Written through the SMS error-log routine, with localizacao showing the last step
            ' reached.
            utilLogs.EscreveLogErroEnvioSMS("UsuarioRemoteServer.vb", "ThreadEnvioSMS_DoWork", localizacao, "Erro na thread de processamento de WPPs pendentes", 0, ex.ToString, "")
        Finally

            ' Closed on every outcome; the next run reopens the tables.
            daoWPP.FecharTabelas()

        End Try
    End Sub
    ''' <summary>
    ''' Logs the WPP worker's pipe-separated text in debug mode, then clears EnviandoWPP and the
    ''' counter.
    ''' </summary>
    Private Sub ThreadEnvioWPPs_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ThreadEnvioWPPs.RunWorkerCompleted
        Dim destinatarioSplit As String
        Dim detalheSplit() As String

        If IsModoDebug Then
            If AnotacaoExtraParaDebug.Length > 0 Then
                detalheSplit = AnotacaoExtraParaDebug.Split("|"c)
                For Each destinatarioSplit In detalheSplit
                    AnotarEvento(destinatarioSplit)
                Next
            End If
        End If

        ' LIMPAR VARIÁVEIS DE console
        EnviandoWPP = False
        ContadorWPPEnviarDaLista = 0
    End Sub

#End Region

#Region "Thread_EnvioPesquisas"
    ''' <summary>
    ''' Starts only when no SMS, WPP or Pesquisa send is running.
    ''' </summary>
    Private Sub ChecarEnviarPesquisas()
        If PesquisaDesativado Then Exit Sub

        ' checa thread de envio
        If Not ThreadEnvioPesquisa.IsBusy AndAlso Not EnviandoWPP AndAlso Not EnviandoSMS AndAlso Not EnviandoPesquisa Then
            ThreadEnvioPesquisa.RunWorkerAsync()
        End If

        ContadorPesquisaEnviarDaLista = 0
    End Sub
    ''' <summary>
    ''' Same pattern as the queue workers, using daoPesquisa and the dbPesquisa table, with
    ''' EnviandoPesquisa as the busy flag.
    ''' </summary>
    Private Sub ThreadPesquisa_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ThreadEnvioPesquisa.DoWork
        Thread.CurrentThread.CurrentCulture = BrCultureInfo
        Thread.CurrentThread.CurrentUICulture = BrCultureInfo

        AnotacaoExtraParaDebug = ""

        EnviandoPesquisa = True
        Dim m As String = " |Erro ao abrir tabela Pesquisa"
        Dim result As String = ""
        Dim localizacao As String = "0500"
        Try

            If daoPesquisa Is Nothing Then
                localizacao = "0505"
                daoPesquisa = New cmdEnvioPesquisa
            End If

            localizacao = "0510"

            ' The dbPesquisa table is reopened when closed, since the Finally block closes it
            ' after each run.
            If Not daoPesquisa Is Nothing AndAlso Not cmdEnvioPesquisa.dbPesquisa Is Nothing AndAlso Not cmdEnvioPesquisa.dbPesquisa.Table Is Nothing Then

                If Not cmdEnvioPesquisa.dbPesquisa.Table.IsOpen Then
                    cmdEnvioPesquisa.AbreConexoes()
                End If

                localizacao = "0515"

                Dim qtdePesquisa As Integer = 0
                Dim qtdePesquisaTotal As Integer = 0

                daoPesquisa.ProcessaFilaDePesquisasPendentes(qtdePesquisa, qtdePesquisaTotal)

                If qtdePesquisa > 0 Or qtdePesquisaTotal > 0 Then
                    AnotacaoExtraParaDebug = "Enviados " & qtdePesquisa.ToString & " de " & qtdePesquisaTotal.ToString & " Pesquisas que estavam em fila."
                End If

                localizacao = "0520"

            Else
                localizacao = "0525"
                ' aguardar para tentar de novo
                cTempoIntervaloChecarPesquisa = 175

                result = "Erro #" & cmdEnvioPesquisa.dbPesquisa.LastError.ToString & ": " & cmdEnvioPesquisa.dbPesquisa.LastErrorDescription
                AnotacaoExtraParaDebug = m & "|" & result

                localizacao = "0530"
                ' Se Versao Doctors menor que 6, interromper tarefa
                If Val(Globals.VersaoDoctors) < 6 Then
                    ' A version below 6, or one that is not numeric, sets PesquisaDesativado,
                    ' which stops ProcessarPesquisaAgendamento and ChecarEnviarPesquisas.
                    AnotacaoExtraParaDebug &= "|" & "Versão Doctors (" & Globals.VersaoDoctors.Trim & ") é incompatível com serviço Pesquisa. Necessário versão 6 ou superior. Tarefa foi desativada."
                    PesquisaDesativado = True
                Else
                    AnotacaoExtraParaDebug &= "|Tentará novamente após 5 minutos| "
                End If
            End If

        Catch ex As Exception
            utilLogs.EscreveLogErroEnvioSMS("UsuarioRemoteServer.vb", "ThreadPesquisa_DoWork", localizacao, "Erro na thread de processamento de Pesquisas pendentes", 0, ex.ToString, "")
        Finally

            ' Tables are closed after every run, including after an exception.
            daoPesquisa.FecharTabelas()

        End Try
    End Sub
    ''' <summary>
    ''' Clearing EnviandoPesquisa re-enables both Pesquisa starters.
    ''' </summary>
    Private Sub ThreadPesquisa_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ThreadEnvioPesquisa.RunWorkerCompleted
        Dim destinatarioSplit As String
        Dim detalheSplit() As String

        If IsModoDebug Then
            If AnotacaoExtraParaDebug.Length > 0 Then
                detalheSplit = AnotacaoExtraParaDebug.Split("|"c)
                For Each destinatarioSplit In detalheSplit
                    AnotarEvento(destinatarioSplit)
                Next
            End If
        End If

        ' LIMPAR VARIÁVEIS DE console
        EnviandoPesquisa = False
        ContadorPesquisaEnviarDaLista = 0
    End Sub

#End Region

#Region "Thread_EnvioSMS_ConfirmarAgendamentos"

    ''' <summary>
    ''' Starts the SMS confirmation worker unless SMS is disabled or another SMS job is running; its
    ''' counter is reset in the completion handler.
    ''' </summary>
    Private Sub ProcessarSMSConfirmacaoAgendamento()
        If SMSDesativado Then Exit Sub

        ' checa thread de envio
        If Not ThreadSMSConfirmacaoAgendamento.IsBusy AndAlso Not EnviandoSMS Then
            ThreadSMSConfirmacaoAgendamento.RunWorkerAsync()
        End If
    End Sub
    ''' <summary>
    ''' Besides sending, this worker sets ProximaDataHoraProcessarSMSAgendamentos, the time of the
    ''' next confirmation run.
    ''' </summary>
    Private Sub ThreadSMSConfirmacaoAgendamento_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ThreadSMSConfirmacaoAgendamento.DoWork
        Thread.CurrentThread.CurrentCulture = BrCultureInfo
        Thread.CurrentThread.CurrentUICulture = BrCultureInfo

        EnviandoSMS = True

        Dim processouOK As Boolean = False
        Dim proximaTentativa As Date

        Dim codDestinatario As String = ""
        Dim result As String = ""

        ' Minutes until the next run during working hours: 10 in debug mode and 20 otherwise.
        Dim cDuracao As Integer = CInt(IIf(IsModoDebug, 10, 20))
        Dim horaAtual As Integer

        Try
            If daoSMS Is Nothing Then
                daoSMS = New cmdEnvioSMS
            End If

            If Not daoSMS Is Nothing AndAlso Not cmdEnvioSMS.dbListaMsg Is Nothing AndAlso Not cmdEnvioSMS.dbListaMsg.Table Is Nothing Then
                If Not cmdEnvioSMS.dbListaMsg.Table.IsOpen Then
                    cmdEnvioSMS.AbreConexoes()
                End If

                AnotacaoExtraParaDebug = ""

                ' Returns the text to log and sets processouOK, which decides how the next run is
                ' scheduled.
                AnotacaoExtraParaDebug = daoSMS.ProcessaSMSConfirmacaoAgendamento(processouOK)

                '--
                If processouOK Then
                    Dim dataHoraAtual As Date = DateTime.Now
                    horaAtual = dataHoraAtual.Hour
                    ' Hours 8 to 18 inclusive count as working hours, so 18:59 still schedules a
                    ' run within cDuracao minutes.
                    If horaAtual >= 8 AndAlso horaAtual <= 18 Then
                        ' Example: at 14:37:45 with cDuracao 20 the next run is 14:57:00; the
                        ' seconds are set to zero.
                        proximaTentativa = New Date(Now.AddMinutes(cDuracao).Year, Now.AddMinutes(cDuracao).Month, Now.AddMinutes(cDuracao).Day, Now.AddMinutes(cDuracao).Hour, Now.AddMinutes(cDuracao).Minute, 0, 0)
                    Else
                        If horaAtual > 18 Then
                            ' After 18h the next run moves to tomorrow at 08:mm, with mm a random
                            ' minute, so several installations do not all run at 08:00.
                            proximaTentativa = New Date(Now.AddDays(1).Year, Now.AddDays(1).Month, Now.AddDays(1).Day, 8, URandom.getRandomIntBetween(1, cTempoIntervaloPesquisaAgendamentos), 0)
                        Else
                            ' Before 8h the next run is set for today at 08:mm; for example, at
                            ' 06:30 it waits until a random minute after 08:00.
                            proximaTentativa = New Date(Now.Year, Now.Month, Now.Day, 8, URandom.getRandomIntBetween(1, cTempoIntervaloPesquisaAgendamentos), 0)
                        End If
                    End If

                    ProximaDataHoraProcessarSMSAgendamentos = proximaTentativa
                Else
                    ' When nothing was processed, the next try is in 5 minutes, with no rounding.
                    proximaTentativa = Now.AddMinutes(5)
                    ProximaDataHoraProcessarSMSAgendamentos = proximaTentativa
                End If

            Else
                ' Error text from the table's last error, used as the debug text when the version
                ' check disables SMS.
                result = "Erro #" & cmdEnvioSMS.dbListaMsg.LastError.ToString & ": " & cmdEnvioSMS.dbListaMsg.LastErrorDescription

                AnotacaoExtraParaDebug = result

                ' Se Versao Doctors menor que 6, interromper tarefa
                If Val(Globals.VersaoDoctors) < 6 Then
                    AnotacaoExtraParaDebug &= "|" & "Versão Doctors (" & Globals.VersaoDoctors.Trim & ") é incompatível com serviço SMS. Necessário versão 6 ou superior. Tarefa foi desativada."
                    SMSDesativado = True
                Else
                    processouOK = False
                    ' For version 6 or higher the task is not disabled; it retries 10 minutes
                    ' later.
                    proximaTentativa = Now.AddMinutes(10)
                    ProximaDataHoraProcessarSMSAgendamentos = proximaTentativa

                    ' This replaces the error text built above with a message that gives the retry
                    ' time.
                    AnotacaoExtraParaDebug = "Erro ao abrir tabela ListaEnvioMensagens|Abortado envios de SMS Confirmacao de Agendamento|Tentará novamente em " & proximaTentativa.ToString("dd/MM/yyyy HH:mm") & "| "
                End If
            End If


        Catch ex As Exception
            ' On an exception the next run is also set 10 minutes ahead, so a failing run does not
            ' repeat at once.
            processouOK = False
            proximaTentativa = Now.AddMinutes(10)
            AnotacaoExtraParaDebug = " |Erro ao enviar SMS de confirmacao de agendamento:" & ex.Message

            ProximaDataHoraProcessarSMSAgendamentos = proximaTentativa
            AnotacaoExtraParaDebug &= "|Tentará novamente em 10 minutos| "
        Finally
            ' Tables are closed before the success text is built below.
            daoSMS.FecharTabelas()
        End Try

        ' Only on success, the worker's text is wrapped with the next-run time, for example
        ' "...|Proximos envios em: dd/MM/yyyy 14:57| ".
        If processouOK Then AnotacaoExtraParaDebug = " |" & AnotacaoExtraParaDebug & "|Proximos envios em: " & proximaTentativa.ToString("dd/MM/yyyy HH:mm") & "| "

    End Sub
    ''' <summary>
    ''' Logs the text only in debug mode, but clears it every time, so old text does not carry into
    ''' the next run.
    ''' </summary>
    Private Sub ThreadSMSConfirmacaoAgendamento_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ThreadSMSConfirmacaoAgendamento.RunWorkerCompleted

        If IsModoDebug Then

            Dim destinatarioSplit As String
            Dim detalheSplit() As String

            detalheSplit = AnotacaoExtraParaDebug.Split("|"c)
            For Each destinatarioSplit In detalheSplit
                AnotarEvento(destinatarioSplit)
            Next

        End If

        AnotacaoExtraParaDebug = ""

        ' limpar variáveis
        EnviandoSMS = False
        ' Releasing EnviandoSMS here lets the SMS queue worker and this one start again.
        ContadorSMSConfirmacaoAgendamento = 0
    End Sub
#End Region

#Region "Thread_EnvioWPP_ConfirmarAgendamentos"

    ''' <summary>
    ''' Blocked by either sending flag, so WPP confirmations never start while an SMS job is
    ''' running.
    ''' </summary>
    Private Sub ProcessarWPPConfirmacaoAgendamento()
        If WPPDesativado Then Exit Sub

        ' checa thread de envio
        If Not ThreadWPPConfirmacaoAgendamento.IsBusy AndAlso Not EnviandoWPP AndAlso Not EnviandoSMS Then
            ThreadWPPConfirmacaoAgendamento.RunWorkerAsync()
        End If
    End Sub
    ''' <summary>
    ''' Same scheduling as the SMS confirmation worker, but it sets
    ''' ProximaDataHoraProcessarWPPAgendamentos and uses EnviandoWPP.
    ''' </summary>
    Private Sub ThreadWPPConfirmacaoAgendamento_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ThreadWPPConfirmacaoAgendamento.DoWork
        Thread.CurrentThread.CurrentCulture = BrCultureInfo
        Thread.CurrentThread.CurrentUICulture = BrCultureInfo

        EnviandoWPP = True

        Dim processouOK As Boolean = False
        Dim proximaTentativa As Date

        Dim codDestinatario As String = ""
        Dim result As String = ""

        ' 10 minutes between working-hour runs in debug mode, 20 otherwise.
        Dim cDuracao As Integer = CInt(IIf(IsModoDebug, 10, 20))

        Dim horaAtual As Integer

        Try
            If daoWPP Is Nothing Then
                daoWPP = New cmdEnvioWpps
            End If

            If Not daoWPP Is Nothing AndAlso Not cmdEnvioWpps.dbListaMsg Is Nothing AndAlso Not cmdEnvioWpps.dbListaMsg.Table Is Nothing Then
                If Not cmdEnvioWpps.dbListaMsg.Table.IsOpen Then
                    cmdEnvioWpps.AbreConexoes()
                End If

                AnotacaoExtraParaDebug = ""

                AnotacaoExtraParaDebug = daoWPP.ProcessaWPPConfirmacaoAgendamento(processouOK)

                '--
                If processouOK Then
                    Dim dataHoraAtual As Date = DateTime.Now
                    horaAtual = dataHoraAtual.Hour
                    ' Same window as for SMS: 8h to 18h inclusive counts as working hours.
                    If horaAtual >= 8 AndAlso horaAtual <= 18 Then
                        proximaTentativa = New Date(Now.AddMinutes(cDuracao).Year, Now.AddMinutes(cDuracao).Month, Now.AddMinutes(cDuracao).Day, Now.AddMinutes(cDuracao).Hour, Now.AddMinutes(cDuracao).Minute, 0, 0)
                    Else
                        If horaAtual > 18 Then
                            ' After 18h: tomorrow at 08:00 plus a random minute.
                            proximaTentativa = New Date(Now.AddDays(1).Year, Now.AddDays(1).Month, Now.AddDays(1).Day, 8, URandom.getRandomIntBetween(1, cTempoIntervaloPesquisaAgendamentos), 0)
                        Else
                            ' Before 8h: today at 08:00 plus a random minute.
                            proximaTentativa = New Date(Now.Year, Now.Month, Now.Day, 8, URandom.getRandomIntBetween(1, cTempoIntervaloPesquisaAgendamentos), 0)
                        End If
                    End If
                    ProximaDataHoraProcessarWPPAgendamentos = proximaTentativa
                Else
                    ' Nothing processed: retry in 5 minutes.
                    proximaTentativa = Now.AddMinutes(5)
                    ProximaDataHoraProcessarWPPAgendamentos = proximaTentativa
                End If

            Else
                result = "Erro #" & cmdEnvioWpps.dbListaMsg.LastError.ToString & ": " & cmdEnvioWpps.dbListaMsg.LastErrorDescription

                AnotacaoExtraParaDebug = result

                ' Se Versao Doctors menor que 6, interromper tarefa
                If Val(Globals.VersaoDoctors) < 6 Then
                    AnotacaoExtraParaDebug &= "|" & "Versão Doctors (" & Globals.VersaoDoctors.Trim & ") é incompatível com serviço WPPs. Necessário versão 6 ou superior. Tarefa foi desativada."
                    WPPDesativado = True
                Else
                    processouOK = False
                    ' A table error on version 6 or higher schedules a retry 10 minutes later
                    ' instead of disabling WPP.
                    proximaTentativa = Now.AddMinutes(10)
                    ProximaDataHoraProcessarWPPAgendamentos = proximaTentativa

                    AnotacaoExtraParaDebug = "Erro ao abrir tabela ListaEnvioMensagens|Abortado envios de WPP Confirmacao de Agendamento|Tentará novamente em " & proximaTentativa.ToString("dd/MM/yyyy HH:mm") & "| "
                End If
            End If

        Catch ex As Exception
            ' On an exception the next run is moved 10 minutes ahead.
            processouOK = False
            proximaTentativa = Now.AddMinutes(10)
            AnotacaoExtraParaDebug = " |Erro ao enviar WPP de confirmacao de agendamento:" & ex.Message

            ProximaDataHoraProcessarWPPAgendamentos = proximaTentativa
            AnotacaoExtraParaDebug &= "|Tentará novamente em 10 minutos| "
        Finally
            ' Tables are closed on every outcome.
            daoWPP.FecharTabelas()
        End Try

        ' Only a successful run gets the next-run time added to its text.
        If processouOK Then AnotacaoExtraParaDebug = " |" & AnotacaoExtraParaDebug & "|Proximos envios em: " & proximaTentativa.ToString("dd/MM/yyyy HH:mm") & "| "

    End Sub
    ''' <summary>
    ''' Logs in debug mode, always clears the text, then releases EnviandoWPP so the WPP starters
    ''' can launch again.
    ''' </summary>
    Private Sub ThreadWPPConfirmacaoAgendamento_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ThreadWPPConfirmacaoAgendamento.RunWorkerCompleted

        If IsModoDebug Then

            Dim destinatarioSplit As String
            Dim detalheSplit() As String

            detalheSplit = AnotacaoExtraParaDebug.Split("|"c)
            For Each destinatarioSplit In detalheSplit
                AnotarEvento(destinatarioSplit)
            Next

        End If

        AnotacaoExtraParaDebug = ""

        ' limpar variáveis
        EnviandoWPP = False
        ContadorWPPConfirmacaoAgendamento = 0
    End Sub
#End Region

#Region "Thread_PesquisasAgendamento"
    ''' <summary>
    ''' Starts ThreadPesquisaAgendamento only when no SMS, WPP or Pesquisa send is running and
    ''' Pesquisa is not disabled.
    ''' </summary>
    Private Sub ProcessarPesquisaAgendamento()
        If PesquisaDesativado Then Exit Sub

        ' checa thread de envio
        If Not ThreadPesquisaAgendamento.IsBusy AndAlso Not EnviandoWPP AndAlso Not EnviandoSMS AndAlso Not EnviandoPesquisa Then
            ThreadPesquisaAgendamento.RunWorkerAsync()
        End If
    End Sub
#End Region

#End Region

End Class
