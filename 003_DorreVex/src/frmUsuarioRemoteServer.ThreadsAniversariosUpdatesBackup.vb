Imports System.IO
Imports System.Net
Imports System.Threading
Imports DorreVex.utilMachine
Imports DorreVex.utilStr
Imports DorreVex.cmdEnvioSMS
Imports DorreVex.utilLogs
Imports DorreVex.ServicosDoctors
Imports ZenleTro
Imports DorreVex.cmdMySQL
Imports Tx4oleLib
Imports DorreVex.utilDiversos

Partial Public Class frmUsuarioRemoteServer
    Inherits Form


#Region "ATRIBUTOS"



#End Region

    Private Sub ThreadPesquisaAgendamento_DoWork(sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ThreadPesquisaAgendamento.DoWork
        ' BackgroundWorker threads do not take the form's culture, so the Brazilian culture is set
        ' here; the custom formats below such as "dd/MM/yyyy HH:mm" then use "/" as the date
        ' separator whatever the machine's regional settings are.
        Thread.CurrentThread.CurrentCulture = Globals.BrCultureInfo
        Thread.CurrentThread.CurrentUICulture = Globals.BrCultureInfo

        ' Stays True from here until RunWorkerCompleted clears it, so the flag covers the whole
        ' run including the logging step.
        EnviandoPesquisa = True
        Dim possuiPesquisas As Boolean = False
        Dim DataProximoEnvio As Date
        Dim AnotacaoExtra As String = ""
        Dim errPesquisa As String = ""
        Dim current_hour As Integer

        '>> Se estiver em modo debug, vai fazer envios a cada 10 minutos, pois o tempo para testes de envio é escasso
        '>> Se estiver em modo normal (release) tem que fazer tudo direitinho, para não dar pinta...
        Dim IntervaloPadraoPorMinuto As Integer = IIf(Globals.IsModoDebug, 10, 20)

        Try

            ' The handler is kept in a form field, so it is built only on the first run and reused
            ' by later runs.
            If daoPesquisa Is Nothing Then daoPesquisa = New cmdHandlers.cmdEnvioPesquisa

            ' Every object in this chain must exist before the table is touched; otherwise the
            ' else branch reports the handler's last error and reschedules.
            If (daoPesquisa IsNot Nothing) AndAlso
                cmdHandlers.cmdEnvioPesquisa.dbPesquisa IsNot Nothing _
            AndAlso cmdHandlers.cmdEnvioPesquisa.dbPesquisa.Table IsNot Nothing Then

                ' Connections are opened only when the table is closed, so a run that follows one
                ' that left the table open does not reconnect.
                If Not cmdHandlers.cmdEnvioPesquisa.dbPesquisa.Table.IsOpen Then cmdHandlers.cmdEnvioPesquisa.AbreConexoes()

                AnotacaoExtraParaDebug = ""

                ' The returned text becomes the debug notes, and possuiPesquisas chooses the
                ' schedule below; it starts False, so if nothing sets it the 5-minute path is
                ' taken.
                AnotacaoExtraParaDebug = daoPesquisa.ProcessaPesquisaAgendamento(possuiPesquisas)

                If possuiPesquisas Then
                    ' The next run time depends on the current hour: hours 8 to 18 use the short
                    ' interval, later hours move to tomorrow morning, and hours before 8 move to
                    ' this morning.
                    Select Case System.DateTime.Now.Hour
                        Case 8 To 18
                            ' Now plus the interval, with seconds dropped: at 14:37:45 with a
                            ' 20-minute interval the result is 14:57:00.
                            DataProximoEnvio = New Date(Now.AddMinutes(IntervaloPadraoPorMinuto).Year, Now.AddMinutes(IntervaloPadraoPorMinuto).Month, Now.AddMinutes(IntervaloPadraoPorMinuto).Day, Now.AddMinutes(IntervaloPadraoPorMinuto).Hour, Now.AddMinutes(IntervaloPadraoPorMinuto).Minute, 0, 0)
                        Case Is > 18
                            ' Tomorrow at 08 with a random minute from 1 up to
                            ' cTempoIntervaloPesquisaAgendamentos. The minute must fall in 0–59 or
                            ' the Date constructor throws, and the catch then schedules a retry in
                            ' 10 minutes.
                            DataProximoEnvio = New Date(Now.AddDays(1).Year, Now.AddDays(1).Month, Now.AddDays(1).Day, 8, ZenleTro.URandom.getRandomIntBetween(1, cTempoIntervaloPesquisaAgendamentos), 0)
                        Case Else
                            ' Before 08 the run moves to 08 of the same day, with a random minute
                            ' chosen the same way as the case above.
                            DataProximoEnvio = New Date(Now.Year, Now.Month, Now.Day, 8, ZenleTro.URandom.getRandomIntBetween(1, cTempoIntervaloPesquisaAgendamentos), 0)
                    End Select
                    ' The new time goes into Globals, where the code that decides when to start
                    ' this worker can read it.
                    Globals.ProximaDataHoraProcessarPesquisaAgendamentos = DataProximoEnvio
                Else
                    '>> Envia Pesquisa a cada 5 minutos
                    DataProximoEnvio = Now.AddMinutes(5)
                    Globals.ProximaDataHoraProcessarPesquisaAgendamentos = DataProximoEnvio
                End If

            Else
                ' Builds the message from the handler's last error code and its description.
                errPesquisa = "Erro #" & cmdHandlers.cmdEnvioPesquisa.dbPesquisa.LastError.ToString() & ": " & cmdHandlers.cmdEnvioPesquisa.dbPesquisa.LastErrorDescription

                AnotacaoExtra = errPesquisa
                AnotacaoExtraParaDebug = AnotacaoExtra

                ' Val parses the leading number of the version text, so "5.2" gives 5.2 and text
                ' with no leading digits gives 0; both are below 6 and turn the task off.
                If Val(Globals.VersaoDoctors) < 6 Then
                    AnotacaoExtraParaDebug = AnotacaoExtraParaDebug & "|Versão Doctors (" & Globals.VersaoDoctors.Trim() & ") é incompatível com serviço Pesquisa. Necessário versão 6 ou superior. Tarefa foi desativada."
                    Globals.PesquisaDesativado = True
                    ' Exit Try skips the retry scheduling below, so the stored next time stays as
                    ' it was, but Finally still closes the tables.
                    Exit Try
                End If

                possuiPesquisas = False
                ' The table could not be opened, so the next attempt comes 10 minutes later and
                ' the notes are replaced with that retry time.
                DataProximoEnvio = Now.AddMinutes(10)
                Globals.ProximaDataHoraProcessarPesquisaAgendamentos = DataProximoEnvio
                AnotacaoExtraParaDebug = "Erro ao abrir tabela Pesquisa|Abortado envios de pesquisas de Agendamento|" & _
                                        "Tentará novamente em " & DataProximoEnvio.ToString("dd/MM/yyyy HH:mm") & "| "
            End If


        Catch ex As Exception
            ' Any exception drops the pending flag, so the suffix after the Try is not added and
            ' the retry 10 minutes out is kept.
            possuiPesquisas = False
            DataProximoEnvio = Now.AddMinutes(10)

            AnotacaoExtraParaDebug = " |Erro ao enviar pesquisa de agendamento:" & ex.Message

            Globals.ProximaDataHoraProcessarPesquisaAgendamentos = DataProximoEnvio
            AnotacaoExtraParaDebug = AnotacaoExtraParaDebug & "|Tentará novamente em 10 minutos| "
        Finally
            ' Runs on every path, including Exit Try and exceptions, so tables opened in this run
            ' are closed before the worker ends.
            daoPesquisa.FecharTabelas()
        End Try


        ' The pipe characters split the text into separate log lines when RunWorkerCompleted
        ' handles it.
        If possuiPesquisas Then AnotacaoExtraParaDebug = " |" & AnotacaoExtraParaDebug & "|Proximos envios em: " & DataProximoEnvio.ToString("dd/MM/yyyy HH:mm") & "| "

    End Sub

    ''' <summary>
    ''' Runs after DoWork has returned, so the shared notes field is complete before it is split and
    ''' logged.
    ''' </summary>
    Private Sub ThreadPesquisaAgendamento_RunWorkerCompleted(sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ThreadPesquisaAgendamento.RunWorkerCompleted

        If Globals.IsModoDebug Then
            ' Each pipe-separated piece becomes its own event line, and nothing is logged outside
            ' debug mode; empty pieces such as the one after a trailing "| " are still passed to
            ' AnotarEvento.
            Dim msgs As String() = AnotacaoExtraParaDebug.Split("|"c)
            For Each item As String In msgs
                AnotarEvento(item)
            Next
        End If

        AnotacaoExtraParaDebug = ""
        EnviandoPesquisa = False
        ' The counter goes back to zero after every run, whatever the outcome.
        ContadorPesquisaAgendamento = 0
    End Sub


    Private Sub ProcessarSMSAniversariantes()

        ' Nothing starts unless the Globals check allows birthday SMS.
        If Globals.EnviamSMSAniversariantes() Then
            ' IsBusy is tested as well as EnviandoSMS because the flag is only set once DoWork is
            ' already running on the worker thread.
            If Not ThreadSMSAniversarios.IsBusy AndAlso Not EnviandoSMS Then
                ThreadSMSAniversarios.RunWorkerAsync()
            End If
        End If
    End Sub

    Private Sub ThreadSMSAniversarios_DoWork(sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ThreadSMSAniversarios.DoWork
        Thread.CurrentThread.CurrentCulture = Globals.BrCultureInfo
        Thread.CurrentThread.CurrentUICulture = Globals.BrCultureInfo

        ' AnotacaoExtraParaDebug is the same field that every worker in this class writes, and
        ' each DoWork clears it first.
        EnviandoSMS = True
        AnotacaoExtraParaDebug = ""

        Try
            If daoSMS Is Nothing Then daoSMS = New cmdEnvioSMS

            If (daoSMS IsNot Nothing) AndAlso
                cmdEnvioSMS.dbListaMsg IsNot Nothing AndAlso cmdEnvioSMS.dbListaMsg.Table IsNot Nothing Then

                If Not cmdEnvioSMS.dbListaMsg.Table.IsOpen Then cmdEnvioSMS.AbreConexoes()

                AnotacaoExtraParaDebug = ""
                ' Passes today's month and day as four digits, for example "0307" for March 7,
                ' which matches birthdays on any year.
                AnotacaoExtraParaDebug = daoSMS.ProcessaSMSAniversariantes(Now.ToString("MMdd"))

            End If

        Catch ex As Exception
            AnotacaoExtraParaDebug = "erro ao enviar SMS de confirmacao de agendamento: " & ex.Message
        Finally
            ' Tables are closed on every path, including when the table checks above fail and
            ' nothing was processed.
            daoSMS.FecharTabelas()
        End Try


    End Sub

    ''' <summary>
    ''' In debug mode each pipe-separated note is logged; then the notes are cleared and the busy
    ''' flag is released, so the next call can start a new run.
    ''' </summary>
    Private Sub ThreadSMSAniversarios_RunWorkerCompleted(sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ThreadSMSAniversarios.RunWorkerCompleted

        If Globals.IsModoDebug Then
            Dim msgs As String() = AnotacaoExtraParaDebug.Split("|"c)
            For Each item As String In msgs
                AnotarEvento(item)
            Next
        End If

        AnotacaoExtraParaDebug = ""
        EnviandoSMS = False
    End Sub

    Private Sub ChecarUpdatesDoctors()

        ' Unlike the SMS and survey paths, the flag is set on the calling thread before the worker
        ' starts, so a second call made before DoWork begins is refused too.
        If Not ThreadChecaUpdatesDoctors.IsBusy AndAlso Not ChecandoUpdateDoctors Then
            AnotarEvento("- Verificando e baixando atualizacoes Doctors, aguarde...")
            ChecandoUpdateDoctors = True
            ThreadChecaUpdatesDoctors.RunWorkerAsync()
        End If
    End Sub

    Private Sub ThreadChecaUpdatesDoctors_DoWork(sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ThreadChecaUpdatesDoctors.DoWork
        AnotacaoExtraParaDebug = ""

        Thread.CurrentThread.CurrentCulture = Globals.BrCultureInfo
        Thread.CurrentThread.CurrentUICulture = Globals.BrCultureInfo

        Try
            Dim qtdeDoctorsAtualizados As Integer = 0
            Dim AnotacoesUpdates As String = ""
            Dim proximaChecagem As Integer = 0
            ' The three values are passed by reference; proximaChecagem is read below as a number
            ' of hours until the next check.
            cmdUpdateDoctors.VerificaUpdateDoctorsENotifica(qtdeDoctorsAtualizados, AnotacoesUpdates, proximaChecagem)

            ' A returned 0 means 23 hours; otherwise it is that many hours from now, so 6 at 10:00
            ' gives 16:00.
            If proximaChecagem = 0 Then
                Globals.ProximaDataHoraChecarPorUpdateDoctors = Now.AddHours(23)
            Else
                Globals.ProximaDataHoraChecarPorUpdateDoctors = Now.AddHours(proximaChecagem)
            End If

            AnotacaoExtraParaDebug = AnotacoesUpdates

        Catch ex As Exception

            ' On an exception the next check time is not changed, so the existing schedule stays
            ' in force.
            utilLogs.RegistraDiarioUpdate("ERRO EXCECAO na thread [ThreadChecaUpdatesDoctors]:[" & ex.Message & "]")
            AnotacaoExtraParaDebug = "Erro ao tentar checar por update Doctors: " & ex.Message

        End Try

    End Sub

    Private Sub ThreadChecaUpdatesDoctors_RunWorkerCompleted(sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ThreadChecaUpdatesDoctors.RunWorkerCompleted

        Try
            ' A failure while closing connections is ignored so that the Finally block still logs
            ' the notes and clears the flag.
            cmdUpdateDoctors.FechaConexoes()
        Catch ex As Exception
        Finally
            ' The notes are logged as one line and in any mode, unlike the other workers, which
            ' log only in debug mode.
            If AnotacaoExtraParaDebug.Trim.Length > 0 Then
                AnotarEvento(AnotacaoExtraParaDebug)
            End If
            ChecandoUpdateDoctors = False
        End Try
    End Sub

    ''' <summary>The backup FTP server's address: the setting DORREVEX_URL_FTP_BACKUP points it elsewhere (e.g. this machine).</summary>
    Private Shared Function UrlFtpBackup() As String
        ' The If operator falls back to the default address only when the variable is not set at
        ' all.
        Return If(Environment.GetEnvironmentVariable("DORREVEX_URL_FTP_BACKUP"), "ftp://files.example/")
    End Function

    Private Sub ChecaEnvioDeBackup()
        Dim request As System.Net.FtpWebRequest
        Dim response As System.Net.FtpWebResponse
        Dim reader As System.IO.StreamReader
        Dim responseStream As System.IO.Stream


        ' Nothing happens until the Globals check reports that the cloud backup has been made.
        If Not Globals.BKP_NUVEM_FEITO() Then Exit Sub

        ' When NS equals this one value, this machine only prepares the daily remote folder and
        ' never starts the upload worker.
        If NS = "DO200997-0893/1" Then


            ' The field holds the ddMMyyyy stamp of the last day the folder was confirmed, so the
            ' FTP work runs at most once per successful day.
            If PASTA_CRIADA_DORREVEX_CALROLIA <> Now.ToString("ddMMyyyy") Then

                Dim TODAY_ROOT_DIR As String = ""
                Dim timerline As String = ""
' The labels make a climb-and-descend loop: make the day folder, and if that fails make the month
' folder, then the year folder; each success jumps back down a level to retry the one below.
CriarPastaDia:
                Try
                    timerline = "DIA"
                    ' Path segments are not zero-padded, so month 3 and day 7 give ".../3/7", the
                    ' same layout the upload worker builds.
                    request = DirectCast(System.Net.WebRequest.Create(UrlFtpBackup() & Now.Year.ToString & "/" & Now.Month.ToString & "/" & Now.Day.ToString), System.Net.FtpWebRequest)
                    request.Method = "MKD"
                    request.Credentials = New System.Net.NetworkCredential("backup", cSenhaDorreVex)
                    response = DirectCast(request.GetResponse(), System.Net.FtpWebResponse)
                    responseStream = response.GetResponseStream()
                    reader = New System.IO.StreamReader(responseStream)
                    Console.WriteLine(reader.ReadToEnd())
                Catch ex As Exception
                    ' A day folder that could not be made usually means its month folder is
                    ' missing, so the month is tried next.
                    GoTo CriarPastaMes
                End Try
                GoTo PastaCriada
CriarPastaMes:
                Try
                    timerline = "MES"
                    request = DirectCast(System.Net.WebRequest.Create(UrlFtpBackup() & Now.Year.ToString & "/" & Now.Month.ToString), System.Net.FtpWebRequest)
                    request.Method = "MKD"
                    request.Credentials = New System.Net.NetworkCredential("backup", cSenhaDorreVex)
                    response = DirectCast(request.GetResponse(), System.Net.FtpWebResponse)
                    responseStream = response.GetResponseStream()
                    reader = New System.IO.StreamReader(responseStream)
                    Console.WriteLine(reader.ReadToEnd())
                Catch ex As Exception
                    GoTo CriarPastaAno
                End Try
                ' With the month now made, control goes back to create the day folder.
                GoTo CriarPastaDia
' Reached only after both the day and month failed; if the year is made, control goes back down to
' the month.
CriarPastaAno:
                Try
                    timerline = "ANO"
                    request = DirectCast(System.Net.WebRequest.Create(UrlFtpBackup() & Now.Year.ToString), System.Net.FtpWebRequest)
                    request.Method = "MKD"
                    request.Credentials = New System.Net.NetworkCredential("backup", cSenhaDorreVex)
                    response = DirectCast(request.GetResponse(), System.Net.FtpWebResponse)
                    responseStream = response.GetResponseStream()
                    reader = New System.IO.StreamReader(responseStream)
                    Console.WriteLine(reader.ReadToEnd())
                Catch ex As Exception
                    ' When even the year cannot be made, the folders may already exist, so listing
                    ' the day folder is used as the final test.
                    GoTo ListarPastaDia
                End Try
                GoTo CriarPastaMes
ListarPastaDia:
                Try
                    timerline = "ANO"
                    request = DirectCast(System.Net.WebRequest.Create(UrlFtpBackup() & Now.Year.ToString & "/" & Now.Month.ToString & "/" & Now.Day.ToString), System.Net.FtpWebRequest)
                    request.Method = "NLST"
                    request.Credentials = New System.Net.NetworkCredential("backup", cSenhaDorreVex)
                    response = DirectCast(request.GetResponse(), System.Net.FtpWebResponse)
                    responseStream = response.GetResponseStream()
                    reader = New System.IO.StreamReader(responseStream)
                Catch ex As Exception


                    ' The listing failed as well, so the folder is treated as missing.
                    GoTo PastaNaoCriada

                End Try

' The stamp is recorded only here, which stops further attempts for the rest of the day.
PastaCriada:
                PASTA_CRIADA_DORREVEX_CALROLIA = Now.ToString("ddMMyyyy")
                Try

                    reader.Close()
                    response.Close()
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try

                Exit Sub
' The stamp is cleared so the next call tries the whole sequence again; failures while closing the
' reader and response are logged as folder-creation errors.
PastaNaoCriada:
                PASTA_CRIADA_DORREVEX_CALROLIA = ""
                Try
                    reader.Close()
                    response.Close()
                Catch ex As Exception

                    utilLogs.EscreveLogErroEnvioSMS("UsuarioRemoteServer.vb", "ChecaEnvioDeBackup", "CRIAÇÂO DE DIRETORIO", "Erro durante a criação de diretorio para salvar backup", 0, ex.ToString(), "")

                End Try
            End If

            ' The folder-preparing machine returns here, so it never reaches the upload below.
            Return
        End If


        If Not ThreadEnviaBKP_Nuvem.IsBusy AndAlso Not BKP_JA_ENVIADO Then
            ' The flag is set before the worker starts so later calls do not launch it again; the
            ' worker sets it back to False on failure to allow a retry.
            BKP_JA_ENVIADO = True
            ThreadEnviaBKP_Nuvem.RunWorkerAsync()
        End If

    End Sub


    Private Sub ThreadEnviaBKP_Nuvem_DoWork(sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ThreadEnviaBKP_Nuvem.DoWork
        Thread.CurrentThread.CurrentCulture = Globals.BrCultureInfo
        Thread.CurrentThread.CurrentUICulture = Globals.BrCultureInfo

        AnotacaoExtraParaDebug = ""
        Dim BKP_nome_arquivo As String = ""
        Dim Nome_arq As String = ""
        Dim Source_ftpUrl As String = ""
        Dim ftpUrl As String = ""
        Dim sourceFile As String = ""
        Dim cod_erro As String = "0500"
        Try

            BKP_nome_arquivo = ""
            ' The file name to look for comes from NS with every "DO", "-" and "/" removed, plus
            ' "_" and today's yyyyMMdd, so "DOAB-1/2" becomes "AB12_" followed by the date.
            Nome_arq = NS

            Nome_arq = Nome_arq.Replace("DO", "") : Nome_arq = Nome_arq.Replace("-", "") : Nome_arq = Nome_arq.Replace("/", "")
            Nome_arq = Nome_arq & "_" & Now.ToString("yyyyMMdd")
            cod_erro = "0501"
            ' cod_erro records the stage reached, and the catch logs it: 0501 means listing TEMP,
            ' 0502 building the request, 0503 reading the file, 0504 writing the stream, 0505
            ' reading the response.
            For Each sourceFile In Directory.GetFiles(DiretorioSistema & "\TEMP")

                ' The match is against the full path, and only the first matching file is sent in
                ' a run.
                If sourceFile.Contains(Nome_arq) Then

                    cod_erro = "0502"
                    ' The remote path puts the file under the unpadded year/month/day folder
                    ' prepared by the other branch of ChecaEnvioDeBackup.
                    BKP_nome_arquivo = Path.GetFileName(sourceFile) : BKP_nome_arquivo = Now.Year.ToString & "/" & Now.Month.ToString & "/" & Now.Day.ToString & "/" & BKP_nome_arquivo

                    Source_ftpUrl = UrlFtpBackup() : ftpUrl = Source_ftpUrl & BKP_nome_arquivo


                    Dim request As FtpWebRequest = DirectCast(WebRequest.Create(ftpUrl), FtpWebRequest)
                    ' Username e Password
                    request.Method = WebRequestMethods.Ftp.UploadFile
                    request.Credentials = New NetworkCredential("backup", cSenhaDorreVex)
                    cod_erro = "0503"
                    ' Copia o arquivo para o buffer
                    Dim buffer As Byte() = IO.File.ReadAllBytes(sourceFile)
                    ' Configura a requisição
                    request.ContentLength = buffer.Length
                    cod_erro = "0504"
                    ' Pega o stream para escrita do arquivo na requisição FTP
                    Dim requestStream As Stream = request.GetRequestStream()
                    ' The whole file is held in memory and written in a single call, and
                    ' ContentLength is set to its exact size.
                    requestStream.Write(buffer, 0, buffer.Length)
                    requestStream.Close()
                    cod_erro = "0505"
                    ' Pega a resposta do servidor FTP
                    Dim response As FtpWebResponse = DirectCast(request.GetResponse(), FtpWebResponse)
                    Console.WriteLine("Upload completo. Status: {0}", response.StatusDescription)


                    ' Success requires both the 226 status and this exact description after
                    ' trimming; any other reply counts as a failure.
                    If (response.StatusCode = FtpStatusCode.ClosingData) AndAlso (response.StatusDescription.Trim = "226 Transfer OK") Then
                        BKP_JA_ENVIADO = True
                        ' Records today's date as dd/MM/yyyy under Backup/BackupNuvemEnviado in
                        ' doctors.ini.
                        ZenleTro.UIni.INIWrite(DiretorioSistema & "\doctors.ini", "Backup", "BackupNuvemEnviado", Now.ToString("dd/MM/yyyy")) ''SALVA A DATA DO BACKUP ENVIADO

                        ' Deleting the file stops the same backup from being matched and sent
                        ' again on a later run.
                        My.Computer.FileSystem.DeleteFile(sourceFile) ''APAGA O ARQUIVO PARA NÃO SER PROCESSADO NOVAMENTE NA NUVEM

                    Else
                        ' Random.Next excludes its upper bound and throws if
                        ' cTempoIntervaloWPPAgendamentos is below 20.
                        BKP_JA_ENVIADO = False
                        'Atualiza  intervalo para tentar enviar back-up caso tenha erro (Entre 20 e 50 minutos, para dar tempo da internet se recuperar)
                        cTempoIntervaloChecarEnvioBKP = New Random().Next(20, cTempoIntervaloWPPAgendamentos)

                    End If

                    response.Close()


                    ' Only one file is sent per run; if no file matches, this worker leaves
                    ' BKP_JA_ENVIADO as it was set before the start.
                    Exit For
                End If

            Next

        Catch ex As Exception
            ' Any exception clears the flag and picks a new random retry interval, as in the
            ' failed-reply branch.
            BKP_JA_ENVIADO = False
            'Atualiza  intervalo para tentar enviar back-up caso tenha erro (Entre 20 e 50 minutos, para dar tempo da internet se recuperar)
            cTempoIntervaloChecarEnvioBKP = New Random().Next(20, cTempoIntervaloWPPAgendamentos)

            ' The log entry carries the stage code last reached, which identifies the step that
            ' failed.
            utilLogs.EscreveLogErroEnvioSMS("UsuarioRemoteServer.vb", "ThreadEnviaBKP_DoWork", cod_erro, "Erro na thread de envio de backup", 0, ex.ToString(), "")
        End Try
    End Sub

    Private Sub btTestesDebug_Click(sender As Object, e As System.EventArgs) Handles btTestesDebug.Click


    End Sub

    Private Sub ThreadUpdateGlobalVariables_DoWork(sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ThreadUpdateGlobalVariables.DoWork

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Child components are disposed only when called from Dispose(), not from a finalizer.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base form is disposed in Finally, so it runs even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
