Imports DorreVex.CALROLIA.Model
Imports DorreVex.CALROLIA.DAL
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Utils
Imports Newtonsoft.Json
Imports DorreVex.ServicosDoctors
Imports System.Web.Services
Imports System.Web
Imports ZenleTro
Imports PribeVio
Imports DoctorsOffice.util.Orms
Imports DoctorsOffice.Util.Models
Imports DoctorsOffice.Util.AgendamentoOnline
Namespace cmdHandlers
''' <summary>
''' Guided-survey records are handled in two ways here. Remote tasks read a survey model or store
''' answers through the shared entry points ExecutaTarefaDorreVex, Get_Pesquisa and
''' Insert_Pesquisa_Resposta. A scheduled instance creates pending PESQUISAGUIADA rows from past
''' appointments and then sends the queued rows by WhatsApp or SMS. The data access objects are
''' Shared, so every instance and every shared method works on the same open tables.
''' </summary>
Public Class cmdEnvioPesquisa
    ''' <summary>
    ''' Status of the last operation, shared by all instances. ExecutaTarefaDorreVex clears it
    ''' before each task. Get_Pesquisa uses codes 8000 to 8010, and getPesquisaByStatus uses 800 and
    ''' 900 or copies the table error.
    ''' </summary>
    Public Shared LastEventDescription As String
    Public Shared LastErrorCode As Integer
    Public Shared LastEventHadError As Boolean
    ''' <summary>
    ''' Path of doctors.ini. The constructor sets it before getAPIKey and getNomeFantasia run,
    ''' because both of them read from this file.
    ''' </summary>
    Private DoctorsINI As String
    Private AgendasINI As String
    ''' <summary>
    ''' Set at the start of each ProcessaFilaDePesquisasPendentes run.
    ''' </summary>
    Private DtHoraUltimoProcessamento As DateTime
    ''' <summary>
    ''' Set each time the queue run re-reads the fantasy name and key from the INI file.
    ''' </summary>
    Private DtHoraUltimoINICheck As DateTime
    ''' <summary>
    ''' Loaded in the constructor and refreshed at the end of a queue run when
    ''' Globals.IsTimeToUpdateINI allows it.
    ''' </summary>
    Private ApiKey As String
    ''' <summary>
    ''' Default area code passed to AjustaTelefoneCelular when phone numbers are normalized. The
    ''' field is Shared, so each new instance overwrites it for all instances.
    ''' </summary>
    Private Shared dddPadrao As String
    Private NomeFantasia As String
    ''' <summary>
    ''' Shared table handles. AbreConexoes opens dbPesquisa on PESQUISAGUIADA and dbPesquisaResposta
    ''' on PESQUISAGUIADARESPOSTA, and the WithEvents handlers below supply the row objects for
    ''' them.
    ''' </summary>
    Public Shared WithEvents dbPesquisa As ClasseDataAccess
    Public Shared WithEvents dbModeloPesquisa As ClasseDataAccess
    Public Shared WithEvents dbModeloPesquisaItem As ClasseDataAccess
    Public Shared WithEvents dbPesquisaResposta As ClasseDataAccess
    ''' <summary>
    ''' Created lazily in ProcessaPesquisaAgendamento over the shared cmd. It is used to read and
    ''' update an appointment's EnviarPesquisa flag.
    ''' </summary>
    Private dbAgendaMedica As dalAgendaMedica
    ''' <summary>
    ''' Template for the full survey link. getUrlCompletaPesquisa fills {NS} from the serial number
    ''' and {CDP} from the survey code.
    ''' </summary>
    Private UrlPesquisaAgendamentoPadrao As String = "https://survey.example/Pesquisa.aspx?NS={NS}&CDP={CDP}"
    Shared DiretorioSistema As String = DorreVex.Principal.DiretorioSistema
    Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"
    ''' <summary>
    ''' Command over the principal connection. It is passed to cmdAgendaMedica and dalAgendaMedica
    ''' so that appointment lookups use this connection.
    ''' </summary>
    Shared cmd As New BtrvCommand("", DorreVex.Principal.Cn)

    ''' <summary>
    ''' The data layer raises CreateNewObject when it needs an empty row object. Answering with
    ''' ClasseORMPesquisa makes the collections filled by GetByFilter hold that type, which the For
    ''' Each loops over ListaSMS rely on.
    ''' </summary>
    Private Shared Sub dbPesquisa_CreateNewObject(ByRef Obj As Object) Handles dbPesquisa.CreateNewObject
        Obj = New ClasseORMPesquisa()
    End Sub

    ''' <summary>
    ''' Same factory role for answer rows, so dbPesquisaResposta builds ClasseORMPesquisaResposta
    ''' objects.
    ''' </summary>
    Private Shared Sub dbPesquisaResposta_CreateNewObject(ByRef Obj As Object) Handles dbPesquisaResposta.CreateNewObject
        Obj = New ClasseORMPesquisaResposta()
    End Sub

    ''' <summary>
    ''' SMS sender used by the queue run for records whose TiposEnvios contains "S".
    ''' </summary>
    Private cmdSMS As cmdEnvioSMS
    ''' <summary>
    ''' The order matters: DoctorsINI must be set before getAPIKey and getNomeFantasia read it.
    ''' dddPadrao is loaded before any phone is adjusted, and AbreConexoes runs last so the shared
    ''' tables are ready for the first call.
    ''' </summary>
    Public Sub New()
        DoctorsINI = Principal.DiretorioSistema & "\doctors.ini"
        AgendasINI = Principal.DiretorioSistema & "\dados\agendas.ini"
        ApiKey = getAPIKey()
        dddPadrao = utilGenerics.getDDDPadrao()
        NomeFantasia = getNomeFantasia()
        cmdSMS = New cmdEnvioSMS()
        AbreConexoes()
    End Sub

    ''' <summary>
    ''' Opens the two shared tables lazily and can be called again at any time. A table that is
    ''' already open is left alone, and a missing handle is created first. It returns False at the
    ''' first failed Init, so a failure on PESQUISAGUIADA leaves the answer table untouched. The
    ''' callers then read LastError and LastErrorDescription from the handle that failed.
    ''' </summary>
    Public Shared Function AbreConexoes() As Boolean
        If dbPesquisa Is Nothing Then
            dbPesquisa = New ClasseDataAccess()
        End If
        If dbPesquisa.Table Is Nothing OrElse dbPesquisa.Table.IsOpen = False Then
            ' DataBasePath is Shared on ClasseDataAccess, so it is set again right before each
            ' Init in case another caller changed it.
            ClasseDataAccess.DataBasePath = DorreVex.Principal.DiretorioSistema & "\DADOS"
            Dim retorno As Boolean = False
            retorno = dbPesquisa.Init(TabelasDoctors.enumTabelasDoctors.PESQUISAGUIADA)
            If retorno = False Then
                Return False
            End If
        End If

        If dbPesquisaResposta Is Nothing Then
            dbPesquisaResposta = New ClasseDataAccess()
        End If
        If dbPesquisaResposta.Table Is Nothing OrElse dbPesquisaResposta.Table.IsOpen = False Then
            ClasseDataAccess.DataBasePath = DorreVex.Principal.DiretorioSistema & "\DADOS"
            Dim retorno As Boolean = False
            retorno = dbPesquisaResposta.Init(TabelasDoctors.enumTabelasDoctors.PESQUISAGUIADARESPOSTA)
            If retorno = False Then
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Closes both shared tables and swallows errors, so a failing close on one table still lets
    ''' the other close. Because the handles stay non-null with a closed Table, every later user
    ''' goes through the IsOpen checks and reopens them with AbreConexoes.
    ''' </summary>
    Public Sub FecharTabelas()
        If Not Me.dbPesquisa Is Nothing Then
            Try
                Me.dbPesquisa.CloseTable()
            Catch ex As Exception

            End Try
        End If

        If Not Me.dbPesquisaResposta Is Nothing Then
            Try
                Me.dbPesquisaResposta.CloseTable()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Entry point for remote tasks. Parametros is split on ";", so "x;42" becomes {"x","42"}, and
    ''' the array is passed to the handler named by Comando. The handler's text is returned as UTF-8
    ''' bytes. Any exception in a handler is turned into an "erro; ..." text with LastErrorCode
    ''' 8000. A command that matches no Case leaves dados as Nothing, and Nothing is returned.
    ''' </summary>
    Public Shared Function ExecutaTarefaDorreVex(Tarefa As ClasseTarefa) As Byte()
        Dim dados As Byte()
        cmdEnvioPesquisa.LastEventDescription = ""
        cmdEnvioPesquisa.LastEventHadError = False
        cmdEnvioPesquisa.LastErrorCode = 0
        ' Holds the command name, so the Catch message can say which command failed.
        Dim comando = "'"
        Dim params As String() = Tarefa.Parametros.Split(";")
        Try
            comando = Tarefa.Comando

            Select Case Tarefa.Comando
                Case "GET_PESQUISA"
                    ' ASCIIEncoding.UTF8 is the inherited Encoding.UTF8, so accented characters in
                    ' the JSON or the error text survive the conversion to bytes.
                    dados = System.Text.ASCIIEncoding.UTF8.GetBytes(cmdEnvioPesquisa.Get_Pesquisa(params))
                Case "INSERT_PESQUISA_RESPOSTA"
                    dados = System.Text.ASCIIEncoding.UTF8.GetBytes(cmdEnvioPesquisa.Insert_Pesquisa_Resposta(params))
            End Select

        Catch ex As Exception
            cmdEnvioPesquisa.LastEventHadError = True
            cmdEnvioPesquisa.LastEventDescription = "erro; Exception no comando " & comando & ". " & ex.Message
            cmdEnvioPesquisa.LastErrorCode = 8000
            dados = System.Text.ASCIIEncoding.UTF8.GetBytes(cmdEnvioPesquisa.LastEventDescription)
        End Try

        Return dados
    End Function

    ''' <summary>
    ''' Returns the JSON of an mdlPesquisa for one PESQUISAGUIADA record. The model's item rows are
    ''' embedded as a JSON string, and patient, doctor and appointment data are added when the
    ''' record is tied to an appointment. Every failure returns a readable error text instead of
    ''' throwing. Fewer than two params raises before the Try, and ExecutaTarefaDorreVex reports
    ''' that with code 8000.
    ''' </summary>
    Public Shared Function Get_Pesquisa(params As String()) As String
        Dim CodPesquisa As String = params(0).ToString.Trim
        Dim jsonPesquisasIn As String = params(1).ToString.Trim
        Dim iCodPesquisa As Integer
        ' The survey code comes from the second parameter. "" and "0" are rejected as missing, and
        ' a non-numeric value such as "abc" makes Long.Parse throw, which yields the exception
        ' message.
        If jsonPesquisasIn <> "" AndAlso jsonPesquisasIn <> "0" Then
            Try
                iCodPesquisa = Long.Parse(jsonPesquisasIn)
            Catch exx As Exception
                Return "Erro: Exceção de Codigo de pesquisa"
            End Try
        Else
            Return "Erro: Codigo de pesquisa invalido ou não informado"
        End If

        Try
            ' Reopens the tables when the handle is missing or closed. A failed open copies the
            ' table error into the shared status fields before returning.
            If Not cmdEnvioPesquisa.dbPesquisa Is Nothing Then
                If cmdEnvioPesquisa.dbPesquisa.Table Is Nothing OrElse cmdEnvioPesquisa.dbPesquisa.Table.IsOpen = False Then
                    If cmdEnvioPesquisa.AbreConexoes() = False Then
                        cmdEnvioPesquisa.LastEventHadError = True
                        cmdEnvioPesquisa.LastEventDescription = "erro; Exception Abrir conexões " & cmdEnvioPesquisa.dbPesquisa.LastErrorDescription
                        cmdEnvioPesquisa.LastErrorCode = cmdEnvioPesquisa.dbPesquisa.LastError
                        Return "Erro: Não foi possivel ler arquivos"
                    End If
                End If
            Else
                If cmdEnvioPesquisa.AbreConexoes() = False Then
                    cmdEnvioPesquisa.LastEventHadError = True
                    cmdEnvioPesquisa.LastEventDescription = "erro; Exception Abrir conexões " & cmdEnvioPesquisa.dbPesquisa.LastErrorDescription
                    cmdEnvioPesquisa.LastErrorCode = cmdEnvioPesquisa.dbPesquisa.LastError
                    Return "Erro: Não foi possivel ler arquivos"
                End If
            End If

            Dim objPesquisa As ClasseORMPesquisa = New ClasseORMPesquisa()
            ' When no record has this code, the whole If is skipped and the final fallback error
            ' text at the end of the method is returned.
            If dbPesquisa.GetById(objPesquisa, iCodPesquisa) Then
                Dim CodModeloPesquisa As Integer = 0
                CodModeloPesquisa = objPesquisa.CodModeloPesquisa
                ' A record with no model code cannot be shown as a form, so it is reported with
                ' code 8001.
                If CodModeloPesquisa = 0 Then
                    cmdEnvioPesquisa.LastEventHadError = True
                    cmdEnvioPesquisa.LastEventDescription = "erro; Codigo de Modelo de pesquisa invalido"
                    cmdEnvioPesquisa.LastErrorCode = 8001
                    Return "Erro: Codigo de Modelo de pesquisa invalido"
                End If

                Dim sqlmodelo As String = ""
                ' The code is an Integer turned into text, so only digits reach the SQL.
                sqlmodelo = "Select * from MODELOPESQUISA WHERE codmodelopesquisa=" & objPesquisa.CodModeloPesquisa.ToString.Trim

                Dim tb As DataTable = dalGenerics.getDataTableFromSQL(sqlmodelo)
                ' Only the first MODELOPESQUISA row is used. An empty result gives error 8004.
                If tb.Rows.Count > 0 AndAlso Not tb.Rows(0) Is Nothing Then
                    Dim drModelo As DataRow = tb.Rows(0)
                    Dim modelo As mdlPesquisa = New mdlPesquisa(drModelo)

                    sqlmodelo = "Select * from MODELOPESQUISAITEM where CODMODELOPESQUISA=" & objPesquisa.CodModeloPesquisa.ToString.Trim
                    Dim lstItens As DataTable = dalGenerics.getDataTableFromSQL(sqlmodelo)
                    Try
                        If Not lstItens Is Nothing Then
                            Dim JsonItens As String = ""
                            ' Json.NET writes a DataTable as an array of row objects. The array is
                            ' stored as a string property, so it appears JSON-escaped inside the
                            ' outer JSON built below.
                            JsonItens = JsonConvert.SerializeObject(lstItens)
                            modelo.LstItensModeloPesquisaJSON = JsonItens
                        Else
                            cmdEnvioPesquisa.LastEventHadError = True
                            cmdEnvioPesquisa.LastEventDescription = "erro; Lista de itens do modelo não foi encontrada"
                            cmdEnvioPesquisa.LastErrorCode = 8002
                            Return "erro; Lista de itens do modelo não foi encontrada"
                        End If
                    Catch ex As Exception
                        cmdEnvioPesquisa.LastEventHadError = True
                        cmdEnvioPesquisa.LastEventDescription = "erro; Exceção na leitura de itens do modelo"
                        cmdEnvioPesquisa.LastErrorCode = 8003
                        Return "erro; Exceção na leitura de itens do modelo"
                    End Try

                    ' Records without an appointment return the model alone. Otherwise the
                    ' appointment found by code and agenda name fills the doctor, patient, service
                    ' type and date.
                    If objPesquisa.Codigoagendamento <> 0 Then
                        Dim objAG As mdlAgendaMedica = cmdAgendaMedica.getObjByCodAgendamento(objPesquisa.Codigoagendamento, objPesquisa.NomeAgenda, cmdEnvioPesquisa.cmd)
                        ' Passing True lets the lookup fall back to the agenda owner when the
                        ' agenda name is not itself a doctor code.
                        modelo.NomeMedico = getNomeMedicoByAgenda(objAG.NomeAgenda.ToUpper, True)
                        modelo.NomePaciente = objAG.NomePaciente.Trim
                        modelo.CodigoPaciente = objAG.CodPaciente
                        modelo.DescricaoTipoAtendimento = objAG.TipoAgendamento
                        modelo.DataAgendamento = objAG.Data
                    Else

                    End If
                    Dim json As String = ""
                    json = JsonConvert.SerializeObject(modelo)

                    Return json
                Else
                    cmdEnvioPesquisa.LastEventHadError = True
                    cmdEnvioPesquisa.LastEventDescription = "erro; nenhum modelo encontrado"
                    cmdEnvioPesquisa.LastErrorCode = 8004
                    Return "erro; nenhum modelo encontrado"
                End If
            Else

            End If

        Catch ex As Exception
            cmdEnvioPesquisa.LastEventHadError = True
            cmdEnvioPesquisa.LastEventDescription = "erro; Execeção na busca"
            cmdEnvioPesquisa.LastErrorCode = 8010
            Return "erro; Execeção na busca"
        End Try
        Return "ERRO: Erro não ação de busca de pesqusia"
    End Function

    ''' <summary>
    ''' Stores the answers for one survey. params(1) is a JSON array of answer objects and params(2)
    ''' is the survey code. Each answer gets the current timestamp and that code, and the parent
    ''' survey is then marked "R" with the same timestamp. A non-numeric or missing third parameter
    ''' throws before the Try and surfaces through ExecutaTarefaDorreVex as code 8000.
    ''' </summary>
    Public Shared Function Insert_Pesquisa_Resposta(params As String()) As String
        Dim CodPesquisa As String = ""
        Dim jsonRespostas As String = ""
        Dim DtHoraResposta As String = ""
        Dim CodigoPesquisa As Long = 0

        CodPesquisa = params(0).ToString.Trim
        jsonRespostas = params(1).ToString.Trim
        CodigoPesquisa = Long.Parse(params(2).ToString.Trim)
        Try
            ' An empty JSON text, or an array that deserializes to no items, writes nothing but
            ' still ends with the success text below.
            If jsonRespostas <> "" Then
                Dim lstRespostas As New List(Of ClasseORMPesquisaResposta)
                lstRespostas = JsonConvert.DeserializeObject(Of List(Of ClasseORMPesquisaResposta))(jsonRespostas)
                If Not lstRespostas Is Nothing AndAlso lstRespostas.Count > 0 Then
                    If cmdEnvioPesquisa.dbPesquisaResposta.Table Is Nothing OrElse cmdEnvioPesquisa.dbPesquisaResposta.Table.IsOpen = False Then
                        If cmdEnvioPesquisa.AbreConexoes() = False Then
                            cmdEnvioPesquisa.LastEventHadError = True
                            cmdEnvioPesquisa.LastEventDescription = "erro; Exception Abrir conexões " & cmdEnvioPesquisa.dbPesquisaResposta.LastErrorDescription
                            cmdEnvioPesquisa.LastErrorCode = cmdEnvioPesquisa.dbPesquisaResposta.LastError
                            Return "Erro: Não foi possivel ler arquivos"
                        End If
                    End If
                    For Each resp As ClasseORMPesquisaResposta In lstRespostas
                        ' The format puts an eight-digit yyyyMMdd date directly before HH:mm, with
                        ' no separator, giving a 13-character text that matches the DataHora
                        ' format used by the queue run.
                        DtHoraResposta = Now.ToString("yyyyMMddHH:mm")
                        resp.DataHoraResposta = DtHoraResposta
                        resp.CodPesquisa = CodigoPesquisa
                        ' RespostaLonga is copied into Resposta, so both columns carry the same
                        ' answer text.
                        resp.Resposta = resp.RespostaLonga
                        If cmdEnvioPesquisa.dbPesquisaResposta.Insert(resp) Then

                        End If
                    Next
                    ' The parent record is loaded by the numeric code from params(2). It receives
                    ' the timestamp of the last answer processed, and status "R" marks it as
                    ' answered.
                    Dim orm As New ClasseORMPesquisa()
                    If dbPesquisa.GetById(orm, CodigoPesquisa) Then
                        orm.DataHoraResposta = DtHoraResposta
                        orm.Status = "R"
                        If dbPesquisa.Update(orm) Then

                        End If
                    Else
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Return "SUCESSO;OK"
    End Function

    ''' <summary>
    ''' Builds the pending survey rows for past appointments. For each agenda configuration and each
    ''' allowed service type with a model, it finds the appointments on the day DiasApos days ago.
    ''' It skips flagged or already-surveyed appointments, inserts a PESQUISAGUIADA row with status
    ''' "P" and the personalised text, fetches a short link when the text asks for one, and marks
    ''' the appointment's EnviarPesquisa as "E". Sending happens later in
    ''' ProcessaFilaDePesquisasPendentes. It returns a summary text, and ExecucaoSemErros is True
    ''' only when no exception escapes.
    ''' </summary>
    Public Function ProcessaPesquisaAgendamento(ByRef ExecucaoSemErros As Boolean) As String
        Dim ret As String = ""
        Dim cont As Integer = 0
        Dim contOneAG As Integer = 0
        Dim ListaAGPesquisar As New Collection
        Dim UrlCompleta As String = ""
        Dim UrlCurta As String = ""
        Dim RespostaUrlCurta As String = ""
        Dim Fones As String = ""
        Dim Protocolo As String = "'"
        Dim VetoGet() As String
        Dim CodAgMedico As String = ""
        Dim CodAG As Integer
        Dim NomePaciente As String = ""
        Dim NomePacienteSimples As String = ""
        Dim data As String = ""
        Dim hora As String = ""
        Dim NomeMedico As String = ""
        Dim objParams As String = ""
        Dim FoneCelular As String = ""
        Dim FoneFixo As String = ""
        Dim codTipoEnvio As String = ""
        Dim EnviaPesquisa As String = "N"
        Dim objPesquisaAgendamento As ClasseORMPesquisa
        Dim pesquisa As String = ""
        Dim macros As utilMacros
        Dim CodTipoAtendimento As Integer
        Dim datainicial As Date
        Dim dataFinal As Date
        Try
            ListaAGPesquisar = cmdAgendaMedica.getListaAgendasEnviarPesquisaAgendamento("*")
            If Not ListaAGPesquisar Is Nothing Then
                For Each objConfigPesquisa As mdlAgendaPESQUISAConfig In ListaAGPesquisar
                    contOneAG = 0
                    ' One configuration may cover several agendas separated by "|". The array is
                    ' passed as a whole to the appointment query.
                    Dim arrNomeAgenda() As String = objConfigPesquisa.NomeAgenda.Split("|")
                    ' In support mode without SMS log mode, configurations are skipped once 10
                    ' surveys in total have been created. cont grows only after a configuration
                    ' finishes, so the first configuration can by itself reach the per-agenda
                    ' limit of 10.
                    If Globals.IsNsSuporte() = True AndAlso Globals.SMSModoLog = False AndAlso cont >= 10 Then
                        Continue For
                    End If

                    Dim MesmoDiaUtilAnterior = objConfigPesquisa.PesquisaAgendaEnviarDiaUtil
                    Dim MsgPesquisaOriginal As String = objConfigPesquisa.PesquisaAgendaTextoOriginal
                    For Each tipoAtendimento As ClasseORMPesquisaTipoAtend In objConfigPesquisa.PesquisaTipoAtendimentosPermitidos
                        Dim dias As Integer = tipoAtendimento.DiasApos

                        ' With the business-day option, a target day on a weekend is moved two
                        ' more days back. With DiasApos 1 on a Monday, t is -1 and lands on
                        ' Sunday, so t becomes -3 and the search uses the previous Friday. Start
                        ' and end are always the same single day.
                        If MesmoDiaUtilAnterior = True Then
                            Dim t As Integer = dias * -1
                            datainicial = Now.AddDays(t)
                            dataFinal = datainicial
                            If Now.AddDays(t).DayOfWeek = DayOfWeek.Sunday OrElse Now.AddDays(t).DayOfWeek = DayOfWeek.Saturday Then
                                t = (dias + 2) * -1
                                datainicial = Now.AddDays(t)
                                dataFinal = datainicial
                            End If
                        Else
                            Dim t As Integer = dias * -1
                            datainicial = Now.AddDays(t)
                            dataFinal = datainicial
                        End If

                        Dim ModeloEnvio As Integer = tipoAtendimento.ModeloEnviar
                        ' A service type with no model to send creates no surveys.
                        If ModeloEnvio = 0 Then
                            Continue For
                        End If
                        ' Channel codes are appended as "E", ";S" and ";W". Email plus WhatsApp
                        ' gives "E;W" and SMS alone gives ";S". Later tests use Contains, so the
                        ' leading ";" does no harm, while an empty result makes the queue run skip
                        ' the record.
                        codTipoEnvio = ""
                        If objConfigPesquisa.PesquisaPermiteEnvioEMAIL = True Then
                            If tipoAtendimento.EnviarPesquisaEMAIL = "S" Then
                                codTipoEnvio = "E"
                            End If
                        End If
                        If objConfigPesquisa.PesquisaPermiteEnvioSMS = True Then
                            If tipoAtendimento.EnviarPesquisaSMS = "S" Then
                                codTipoEnvio &= ";" & "S"
                            End If
                        End If
                        If objConfigPesquisa.PesquisaPermiteEnvioWPP = True Then
                            If tipoAtendimento.EnviarPesquisaZAP = "S" Then
                                codTipoEnvio &= ";" & "W"
                            End If
                        End If

                        CodTipoAtendimento = tipoAtendimento.CodTipoAtendimento
                        ' Dates are passed as dd/MM/yyyy text for the single day computed above,
                        ' filtered by the service type's TipoAtendimento.
                        Dim objds As DataSet = cmdAgendaMedica.ObtemAgendamentosParaPesquisa(arrNomeAgenda, datainicial.ToString("dd/MM/yyyy"), dataFinal.ToString("dd/MM/yyyy"), tipoAtendimento.TipoAtendimento, "")
                        If Not objds Is Nothing AndAlso objds.Tables.Count > 0 AndAlso objds.Tables(0).Rows.Count > 0 Then 'Se encontrou agendamento para enviar hoje : SIM >
                            For Each row As DataRow In objds.Tables(0).Rows
                                ' Per-configuration cap in support mode: after 10 surveys are
                                ' created for this configuration, its remaining appointments are
                                ' skipped.
                                If Globals.IsNsSuporte() = True AndAlso Globals.SMSModoLog = False AndAlso contOneAG >= 10 Then
                                    Continue For
                                End If
                                ' "N" means never survey this appointment. "E" is written further
                                ' down after a survey row is created, so an appointment is not
                                ' processed again on later runs.
                                EnviaPesquisa = row("EnviarPesquisa").ToString.Trim
                                If EnviaPesquisa.Contains("N") = True OrElse EnviaPesquisa.Contains("E") = True Then
                                    'NÃO Enviar Pesquisa.
                                    Continue For
                                End If


                                '*************************************************************************************
                                Dim NAMEAG As String
                                Dim inCODAG As Integer = 0
                                Dim inTelefone As Integer = 0
                                Dim CodPaciente As Integer = 0
                                ' A non-numeric patient code leaves CodPaciente at 0.
                                int32.TryParse(row("CODPACIENTE").ToString.Trim, CodPaciente)
                                Dim arrPalavras() As String
                                UrlCompleta = ""
                                ' @keyUrlShort is replaced by the key returned from the shortener
                                ' once the survey code is known.
                                UrlCurta = "http://short.example/u/@keyUrlShort"
                                CodAgMedico = row("CODAGENDAMENTO").ToString.Trim
                                NAMEAG = row("NOMEAGENDA").ToString.Trim
                                ' Appointments whose code is not an Integer are skipped.
                                ' PesquisaJaEnviadoParaAgendamento also answers True when its
                                ' lookup fails, so those appointments are skipped rather than
                                ' surveyed twice.
                                If int32.TryParse(CodAgMedico, inCODAG) Then
                                    If Me.PesquisaJaEnviadoParaAgendamento(NAMEAG, inCODAG) = True Then
                                        Continue For
                                    End If
                                Else
                                    Continue For
                                End If


                                '*************************************************************************************
                                NomePaciente = utilGenerics.getStringNormalizada(row("NOMEPACIENTE").ToString.Trim)
                                arrPalavras = NomePaciente.Split(" ")
                                ' The first word of the normalised name is used for the
                                ' @NomePacienteSimples macro.
                                NomePacienteSimples = arrPalavras(0)

                                ' Both phone columns are adjusted with the default area code. The
                                ' choice between them is made further down by the configuration's
                                ' PesquisaAgendaFoneAEnviar.
                                FoneCelular = utilGenerics.AjustaTelefoneCelular(row("TELEFONE").ToString.Trim, dddPadrao)
                                FoneFixo = utilGenerics.AjustaTelefoneCelular(row("TELEFONE2").ToString.Trim, dddPadrao)

                                ' IIf evaluates both branches, so getNomeMedicoByAgenda runs even
                                ' when the row already carries NOMEMEDICO. The row's name wins
                                ' when it is not empty.
                                NomeMedico = IIf(row("NOMEMEDICO").ToString.Trim.Length > 0, row("NOMEMEDICO").ToString.Trim.ToUpper, getNomeMedicoByAgenda(NAMEAG.ToUpper, True))
                                ' Gives 0 when no doctor name matches and -1 when the lookup
                                ' throws. That value is stored as CodMedico.
                                CodAG = getCodigoMedicoByNome(NomeMedico)
                                ' The first 10 characters are taken as the dd/MM/yyyy date. A
                                ' shorter value throws, and the outer Catch then ends the whole
                                ' run.
                                data = row("DATA").ToString.Trim.Substring(0, 10)
                                hora = row("HORA").ToString.Trim.ToUpper
                                Fones = Me.getFoneEnviarPesquisaConfirmaAgendamento(FoneCelular, FoneFixo, objConfigPesquisa.PesquisaAgendaFoneAEnviar)

                                objPesquisaAgendamento = New ClasseORMPesquisa()

                                ' Parameters use the "@Macro=value|@Macro=value" shape that
                                ' ReplaceMacrosEspecificas splits first on "|" and then on "=".
                                objParams = "@NomePacienteSimples=" & NomePacienteSimples & "|@PrimeiroNomeMedico=" & _
                                    getPrimeiroNomeMedico(NomeMedico) & "|@NomeCompletoPaciente=" & NomePaciente & "|@NomeMedico=" &
                                    utilGenerics.getStringNormalizada(NomeMedico) & "|@DataAg=" & data & "|@HoraAg=" & hora & "|@Protocolo=Protocolo:" & Protocolo & "@LinkPesquisa" & "=" & UrlCurta


                                pesquisa = ReplaceMacrosEspecificas(MsgPesquisaOriginal, objParams)
                                ' Agenda-and-patient macros are resolved after the survey-specific
                                ' ones, so text from the first pass can still carry common macros.
                                macros = New utilMacros(NAMEAG, CodPaciente)
                                pesquisa = macros.SubstituiMacrosComuns(pesquisa, 0, 0, 0)


                                ' CodPesquisa 0 and status "P" make a new pending row for the
                                ' queue run. DataHoraAgendamento is the inverted yyyyMMdd date
                                ' followed by the hour text.
                                With objPesquisaAgendamento
                                    .CodPesquisa = 0
                                    .CodPaciente = CodPaciente
                                    .CodModeloPesquisa = ModeloEnvio
                                    .CodMedico = CodAG
                                    .CodAtendimento = CodTipoAtendimento
                                    .Status = "P"
                                    .DataHoraAgendamento = utilData.getDataInvertidaFromString(data, eFormatoDataString.DDMMYYY) & hora
                                    .NomeAgenda = NAMEAG
                                    .Codigoagendamento = Convert.ToInt32(CodAgMedico)
                                    .FonesEnvio = Fones
                                    .Mensagem = pesquisa 'vai substituir pelo UrlCurta depois
                                    .TiposEnvios = codTipoEnvio
                                End With

                                ' The row is stored first so it gets a code that the survey link
                                ' can carry. If the insert fails, the appointment is neither
                                ' counted nor marked "E".
                                If dbPesquisa.Insert(objPesquisaAgendamento) Then 'Inserir o objPesquisaAgendamento em PESQUISAGUIADA
                                    ' The macro text is still present only when the template asked
                                    ' for a link, because the first pass could not fill it without
                                    ' a survey code.
                                    If objPesquisaAgendamento.Mensagem.Contains("@LinkPesquisa=") Then
                                        ' Reloads the last record so that CodPesquisa holds the
                                        ' stored code used in the full link.
                                        If dbPesquisa.GetLast(objPesquisaAgendamento) Then
                                            UrlCompleta = getUrlCompletaPesquisa(Principal.NS, objPesquisaAgendamento.CodPesquisa.ToString)
                                            RespostaUrlCurta = getUrlCurtaCalroliaApi(UrlCompleta)
                                            RespostaUrlCurta = RespostaUrlCurta.Replace("""", "")
                                            ' After quotes are removed, the reply must contain
                                            ' "sucesso" and not "erro". "sucesso:abc12" splits on
                                            ' ":" into exactly two parts and gives the key
                                            ' "abc12"; any other shape skips the appointment. A
                                            ' skipped row stays stored with status "P", and the
                                            ' appointment is not marked "E".
                                            If RespostaUrlCurta.Contains("erro") = True OrElse RespostaUrlCurta.Contains("sucesso") = False Then
                                                Continue For
                                            Else
                                                VetoGet = RespostaUrlCurta.Split(":")
                                                If UBound(VetoGet) = 1 Then
                                                    Protocolo = VetoGet(1)
                                                    UrlCurta = UrlCurta.Replace("@keyUrlShort", Protocolo)
                                                Else
                                                    Continue For
                                                End If
                                            End If

                                            ' Rebuilt with the key now known. "@Hora" & "Ag" is
                                            ' the same @HoraAg macro as in the first pass.
                                            objParams = "@NomePacienteSimples=" & NomePacienteSimples & "|@PrimeiroNomeMedico=" & _
                                               getPrimeiroNomeMedico(NomeMedico) & "|@NomeCompletoPaciente=" & NomePaciente & "|@NomeMedico=" &
                                               utilGenerics.getStringNormalizada(NomeMedico) & "|@DataAg=" & data & "|@Hora" & "Ag=" & hora & "|@Protocolo=" & "Protocolo:" & Protocolo & "@LinkPesquisa" & "=" & UrlCurta

                                            pesquisa = ReplaceMacrosEspecificas(MsgPesquisaOriginal, objParams)
                                            macros = New utilMacros(NAMEAG, CodPaciente)
                                            pesquisa = macros.SubstituiMacrosComuns(pesquisa, 0, 0, 0)

                                            objPesquisaAgendamento.Mensagem = pesquisa
                                            ' The stored text is replaced with the version
                                            ' carrying the short link. If that update fails, the
                                            ' appointment is not counted or marked.
                                            If dbPesquisa.Update(objPesquisaAgendamento) Then 'Atualiza a PESQUISAGUIADA com o link já encurtado.
                                            Else
                                                Continue For
                                            End If
                                        End If
                                    End If
                                    ' Counted once the row is stored, whether or not a link was
                                    ' needed.
                                    contOneAG += 1

                                    ' Atualizar a pesquisa na AgendaMedica para status = E
                                    Dim objAG As String = "AGENDA_" & NAMEAG.ToUpper
                                    ' Both placeholders are filled by Replace. CodAgMedico already
                                    ' parsed as an Integer above, so only digits go into the WHERE
                                    ' clause.
                                    Dim strObjAG As String = "select top 1 * from @AgendaMedica where codagendamento=@codAgendamento"

                                    Dim tbAgenda As DataTable = New DataTable()

                                    If dbAgendaMedica Is Nothing Then
                                        dbAgendaMedica = New dalAgendaMedica(cmd)
                                    End If

                                    tbAgenda = dbAgendaMedica.dbSelectToDataTable(strObjAG.Replace("@AgendaMedica", objAG).Replace("@codAgendamento", CodAgMedico))
                                    Dim objAGnovo As mdlAgendaMedica
                                    If Not tbAgenda Is Nothing AndAlso tbAgenda.Rows.Count > 0 Then
                                        objAGnovo = New mdlAgendaMedica(tbAgenda.Rows(0))
                                        If Not objAGnovo Is Nothing Then
                                            ' The update runs only when the row read back has the
                                            ' same appointment code. Writing "E" makes the check
                                            ' on EnviarPesquisa skip this appointment on later
                                            ' runs.
                                            If Not objAGnovo Is Nothing AndAlso objAGnovo.CodAgendamento = inCODAG Then
                                                objAGnovo.NomeAgenda = NAMEAG.ToUpper
                                                objAGnovo.EnviarPesquisa = "E"
                                                If dbAgendaMedica Is Nothing Then
                                                    dbAgendaMedica = New dalAgendaMedica(cmd)
                                                End If
                                                Dim inx As Integer = 0
                                                inx = dbAgendaMedica.dbUpdate(objAGnovo)
                                            End If
                                        End If
                                    End If

                                End If
                            Next
                        End If
                    Next

                    ' One summary entry per configuration, ended by "|". The date shown is the one
                    ' computed for the last service type looped over.
                    ret &= "Enviados " & contOneAG.ToString & " Pesquisas de agendamento da agenda " & objConfigPesquisa.NomeAgenda &
                        " dia " & datainicial.ToString("dd/MM/yyyy") & "|"

                    cont += contOneAG
                Next 'Próximo agendamento

            End If
            ret &= "Total de Pesquisas de agendamento enviados: " & cont.ToString & " - concluído ás " & Now.ToString("dd/MM/yyyy HH:mm:ss")
            ExecucaoSemErros = True
        Catch ex As Exception
            ' An escaping exception replaces the summary built so far and reports the run as
            ' failed.
            ret = "erro: 'MALINA' " & ex.Message
            ExecucaoSemErros = False
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Sends queued surveys. It reads up to 50 records with status "P", keeps those with a model, a
    ''' channel list and a due DataEnviar, and fills the text macros. The record is saved as "E"
    ''' before any channel is called, and a failed send changes it to "F" with the API's reply. The
    ''' two ByRef counters report how many records were read and how many channel sends succeeded.
    ''' At the end, the fantasy name and API key are refreshed from the INI file when it is time.
    ''' </summary>
    Public Function ProcessaFilaDePesquisasPendentes(Optional ByRef TotalEnviadosDaFila As Integer = 0, Optional ByRef TotalObtidoDaFila As Integer = 0) As Boolean
        Dim strSTEP As String = ""
        Dim retorno As String = ""
        Dim ListaSMS As Collection
        Dim bEnviarAgora As Boolean = False
        Dim HojeDate As String = Now.ToString("yyyyMMdd")
        Dim HoraMinuto As String = Now.ToString("HH:mm")
        Dim bEnviado As Boolean = False
        Dim bPesquisaComBotoesDeCancela As Boolean = False
        Dim macros As utilMacros
        Try
            DtHoraUltimoProcessamento = Now
            ListaSMS = New Collection
            strSTEP = "0500"
            ' On failure, getPesquisaByStatus leaves ListaSMS empty. The error is logged unless
            ' the shared code is 0 or 9, and the loop below then does nothing.
            If getPesquisaByStatus("P", ListaSMS) = True Then
            Else
                If Me.LastErrorCode > 0 And Me.LastErrorCode <> 9 Then
                    retorno = "Erro ao obter as pesquisas pendentes de envio"
                    utilLogs.EscreveLogErroEnvioSMS("cmdEnvioPesquisa.vb", "getPesquisaByStatus", strSTEP, retorno, 0, LastEventDescription, "")
                End If
            End If

            strSTEP = "0505"
            TotalObtidoDaFila = ListaSMS.Count


            For Each objSMS As ClasseORMPesquisa In ListaSMS
                Try
                    ' The filter already asked for "P", but the status is checked again per record
                    ' before any send.
                    If objSMS.Status <> "P" Then
                        Continue For
                    End If

                    If objSMS.CodModeloPesquisa <= 0 Then
                        Continue For
                    End If

                    If objSMS.TiposEnvios = "" Then
                        Continue For
                    End If

                    bEnviarAgora = False
                    bPesquisaComBotoesDeCancela = False
                    ' An empty DataEnviar means send now. Otherwise both values are eight-digit
                    ' yyyyMMdd texts, so text order equals date order and any day on or after
                    ' DataEnviar is due.
                    If objSMS.DataEnviar.Length = 0 Then
                        bEnviarAgora = True
                    ElseIf HojeDate >= objSMS.DataEnviar Then
                        bEnviarAgora = True
                    End If

                    ' In support mode without SMS log mode, the run stops sending once 10 channel
                    ' sends have succeeded. Later records stay "P".
                    If Globals.IsNsSuporte() = True AndAlso Globals.SMSModoLog = False AndAlso TotalEnviadosDaFila >= 10 Then
                        bEnviarAgora = False
                    End If


                    If bEnviarAgora Then
                        strSTEP = "0510"
                        Dim parametros As String = ""
                        Dim UrlPesquisa As String = ""

                        ' Macro values are built only for records tied to an appointment whose
                        ' text still holds a macro. Other records go on with empty parametros, so
                        ' only the fixed macros are replaced.
                        If objSMS.NomeAgenda <> "" AndAlso objSMS.Codigoagendamento <> 0 AndAlso objSMS.Mensagem.Contains("@") Then

                            bEnviado = True

                            ' The button marker is removed in the four spellings listed. Its
                            ' presence selects the WhatsApp message with Responder and Cancelar
                            ' buttons.
                            If objSMS.Mensagem.ToUpper.Contains("@BOTAOCONFIRMACANCELA") Then
                                objSMS.Mensagem = objSMS.Mensagem.Replace("@BOTAOCONFIRMACANCELA", "").Replace("@BotaoConfirmaCancela", "").Replace("@Botaoconfirmacancela", "").Replace("@botaoconfirmacancela", "")
                                bPesquisaComBotoesDeCancela = True
                            End If

                            strSTEP = "0515"
                            Dim dbMeds As DataTable = dalMemoryTables.getDataTableBySQL("select CODIGO, NOME from medico")

                            strSTEP = "0520"
                            Dim objAg As mdlAgendaMedica = cmdAgendaMedica.getObjByCodAgendamento(objSMS.Codigoagendamento, objSMS.NomeAgenda, cmd)
                            If Not objAg Is Nothing Then

                                strSTEP = "0525"
                                ' A lookup that returns a different appointment is logged and the
                                ' record is left pending.
                                If objAg.CodAgendamento <> objSMS.Codigoagendamento Then
                                    Dim msgResumo As String = "Objeto Agendamento não cofere com Objeto Pesquisa"
                                    Dim msgDetalheErro As String = "objAg.CodAgendamento diferente de objPesquisa.Codigoagendamento  " & cmdAgendaMedica.LastEventDescription
                                    utilLogs.EscreveLogErroEnvioSMS("cmdEnvioPesquisa.vb", "ProcessaFilaDePesquisasPendentes", strSTEP.ToString, msgResumo, objSMS.CodPesquisa, msgDetalheErro, "")
                                    Continue For
                                End If
                                strSTEP = "0530"
                                Dim mensa As String = objSMS.Mensagem
                                Dim UrlCurtaModelo As String = "http://short.example/u/@keyUrlShort"
                                Dim NamePaciente As String = utilGenerics.getStringNormalizada(objAg.NomePaciente.ToString.Trim)
                                strSTEP = "0535"
                                Dim arrPalavras() As String = NamePaciente.Split(" ")
                                Dim NomePacienteSimples As String = arrPalavras(0)
                                Dim DataAgen As String = objAg.Data
                                Dim HoraAgen As String = objAg.Hora.ToUpper
                                Dim NomeMedico As String = getNomeMedicoByAgenda(objSMS.NomeAgenda.ToUpper, True)
                                Dim UrlCurta As String = ""
                                Dim Protocolo As String = ""
                                Dim SubStringChar() As String
                                strSTEP = "0540"

                                ' The full link is kept apart from the short one because the
                                ' WhatsApp buttons use the full link.
                                UrlPesquisa = getUrlCompletaPesquisa(Principal.NS, objSMS.CodPesquisa.ToString)

                                strSTEP = "0545"
                                UrlCurta = getUrlCurtaCalroliaApi(UrlPesquisa)

                                strSTEP = "0550"
                                UrlCurta = UrlCurta.Replace("""", "")

                                ' Same reply shape as in ProcessaPesquisaAgendamento: only a
                                ' two-part "sucesso:key" reply fills Protocolo and the short link.
                                If UrlCurta.Contains("sucesso") Then
                                    strSTEP = "0555"
                                    SubStringChar = UrlCurta.Split(":")

                                    If UBound(SubStringChar) = 1 Then
                                        Protocolo = SubStringChar(1).Trim
                                        UrlCurta = UrlCurtaModelo.Replace("@keyUrlShort", Protocolo)
                                    End If
                                End If
                                ' Without a key, a text that carries the link stays pending, to be
                                ' tried again on a later run.
                                If Protocolo.Length = 0 AndAlso objSMS.Mensagem.Contains("@LinkPesquisa") Then Continue For
                                strSTEP = "0560"
                                parametros = "@NomePacienteSimples=" & NomePacienteSimples & "|@PrimeiroNomeMedico=" & _
                             getPrimeiroNomeMedico(NomeMedico) & "|@NomeCompletoPaciente=" & NamePaciente & "|@NomeMedico=" &
                             utilGenerics.getStringNormalizada(NomeMedico) & "|@DataAg=" & DataAgen & "|@HoraAg=" & HoraAgen & "|@Protocolo=Protocolo:" & Protocolo & "|@LinkPesquisa" & "=" & UrlCurta
                            Else
                                Dim msgResumo As String = "Falha ao tentar encontrar um Agendamento para pesquisa"
                                Dim msgDetalheErro As String = "Chamou cmdAgendaMedica.getObjByCodAgendament e não retornou o Agendamento. " & cmdAgendaMedica.LastEventDescription
                                utilLogs.EscreveLogErroEnvioSMS("cmdEnvioPesquisa.vb", "ProcessaFilaDePesquisasPendentes", strSTEP.ToString, msgResumo, objSMS.CodPesquisa, msgDetalheErro, "")
                                Continue For
                            End If
                        End If

                        strSTEP = "0565"
                        ' With empty parametros, this step still replaces @NomeFantasia,
                        ' @DataAtual, @HoraAtual and the encaixe placeholders.
                        objSMS.Mensagem = ReplaceMacrosEspecificas(objSMS.Mensagem, parametros)
                        macros = New utilMacros(objSMS.NomeAgenda.ToUpper, objSMS.CodPaciente)
                        objSMS.Mensagem = macros.SubstituiMacrosComuns(objSMS.Mensagem, 0, 0, 0)

                        strSTEP = "0570"
                        ' Same 13-character yyyyMMddHH:mm shape as the answer timestamps.
                        objSMS.DataHora = Now.ToString("yyyyMMdd") & Now.ToString("HH:mm")
                        ' The record is saved as "E" before sending, so a later run does not pick
                        ' it up again even if this run stops during a send.
                        objSMS.Status = "E"
                        objSMS.ObsStatus = "Enviado automaticamente via DorreVex"

                        strSTEP = "0575"
                        ' When the save fails, nothing is sent and the record keeps its stored
                        ' status.
                        If setUpdatePesquisa(objSMS) Then
                            If objSMS.TiposEnvios.Contains("W") Then
                                strSTEP = "0580"
                                If bPesquisaComBotoesDeCancela = True Then
                                    Dim listBotoes As New List(Of String)
                                    ' Each button is a ";"-separated text. The Cancelar button
                                    ' reuses the full link with &CANCEL=T appended.
                                    listBotoes.Add("1;Responder;2;" & UrlPesquisa)
                                    listBotoes.Add("2;Cancelar;2;" & UrlPesquisa & "&CANCEL=T")

                                    If cmdEnvioWpps.EnviarMensagemDeTextoComBotoes_Livres(objSMS.Mensagem, listBotoes, objSMS.FonesEnvio, retorno) = True Then
                                        'ENVIADO COM SUCESSO.
                                        TotalEnviadosDaFila += 1
                                    Else
                                        strSTEP = "0585"
                                        ' A failure reply containing "200" is taken as a send that
                                        ' did go out, so the record stays "E". Any other reply
                                        ' marks it "F" and stores the reply, without quotes, in
                                        ' ObsStatus.
                                        If retorno.ToLower.Contains("200") = False Then
                                            objSMS.Status = "F"
                                            objSMS.ObsStatus = retorno.Replace("""", "").Replace("'", "").Trim
                                            setUpdatePesquisa(objSMS)
                                        Else
                                            'Provavelmente foi enviado com sucesso, e a API não retornou a informação correta do sucesso
                                        End If
                                    End If
                                Else
                                    If cmdEnvioWpps.EnviarMensagemDeTexto_Livre(objSMS.Mensagem, objSMS.FonesEnvio, retorno) = True Then
                                        'ENVIADO COM SUCESSO.
                                        TotalEnviadosDaFila += 1
                                    Else
                                        strSTEP = "0585"
                                        If retorno.ToLower.Contains("200") = False Then
                                            objSMS.Status = "F"
                                            objSMS.ObsStatus = retorno.Replace("""", "").Replace("'", "").Trim
                                            setUpdatePesquisa(objSMS)
                                        Else
                                            'Provavelmente foi enviado com sucesso, e a API não retornou a informação correta do sucesso
                                        End If
                                    End If
                                End If
                            End If
                            ' SMS is tried independently of WhatsApp, so a record with both
                            ' channels can add 2 to TotalEnviadosDaFila. A failure on either
                            ' channel writes "F".
                            If objSMS.TiposEnvios.Contains("S") Then
                                strSTEP = "0580.1"
                                If cmdSMS.EnviaSMS_V2(objSMS.Mensagem, objSMS.FonesEnvio, objSMS.NomeAgenda, objSMS.Codigoagendamento, retorno) = True Then
                                    'ENVIADO COM SUCESSO.
                                    TotalEnviadosDaFila += 1
                                Else
                                    strSTEP = "0585.1"
                                    If retorno.ToLower.Contains("200") = False Then
                                        'Não conseguiu enviar.
                                        objSMS.Status = "F"
                                        objSMS.ObsStatus = retorno.Replace("""", "").Replace("'", "").Trim
                                        setUpdatePesquisa(objSMS)
                                    Else
                                        'Provavelmente foi enviado com sucesso, e a API não retornou a informação correta do sucesso
                                    End If
                                End If
                            End If
                        Else
                            Dim erro As String = dbPesquisa.LastError.ToString & ": " & dbPesquisa.LastErrorDescription
                            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioWPPs", "setUpdateWpps", strSTEP, "Erro ao tentar Update em ListaEnvioMensagens", objSMS.CodPesquisa, erro, "")
                            Continue For
                        End If

                        strSTEP = "0590"

                        ' A 300 ms pause between records spaces out the calls to the sending APIs.
                        Threading.Thread.Sleep(300)
                    End If
                Catch ex As Exception
                    Dim msg As String = "Falha ao processar um ObjWPP individual"
                    utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS.vb", "ProcessaFilaDeSMSPendentes", strSTEP.ToString, msg, objSMS.CodPesquisa, ex.ToString, "")
                End Try
            Next
        Catch ex As Exception
            Dim msg As String = "Falha geral na tarefa de processar WPPs Pendentes"
            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioSMS.vb", "ProcessaFilaDeSMSPendentes", strSTEP.ToString, msg, 0, ex.ToString, "")

        End Try
        Try
            strSTEP = "0595"
            ' Runs even after a general failure of the loop, so the name and key used for the next
            ' run are still refreshed.
            If Globals.IsTimeToUpdateINI(0.1) Then
                strSTEP = "0600"
                DtHoraUltimoINICheck = Now
                NomeFantasia = getNomeFantasia()
                ApiKey = getAPIKey()
            End If
        Catch ex As Exception
            Dim msg As String = "Falha ao fazer UPDATEINI"
            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioWpps.vb", "ProcessaFilaDeSMSPendentes", strSTEP, msg, 0, ex.ToString, "")
        End Try
    End Function

    ''' <summary>
    ''' Opcao 0 takes the first phone and 1 takes the second. Opcao 2 prefers the first and any
    ''' other value prefers the second, but only when that phone has exactly 11 characters. With
    ''' Opcao 2 and a 10-character first phone, the second phone is returned even if it is empty.
    ''' </summary>
    Private Function getFoneEnviarPesquisaConfirmaAgendamento(ByVal Fone1 As String, ByVal Fone2 As String, ByVal Opcao As Integer) As String
        Dim ret As String = ""
        Select Case Opcao
            Case 0
                ret = Fone1
            Case 1
                ret = Fone2
            Case 2
                If Fone1.Length = 11 Then
                    ret = Fone1
                Else
                    ret = Fone2
                End If
            Case Else
                If Fone2.Length = 11 Then
                    ret = Fone2
                Else
                    ret = Fone1
                End If
        End Select

        Return ret
    End Function

    ''' <summary>
    ''' Reopens the shared table when needed and saves the record. A failed update or an exception
    ''' is logged with the survey code and gives False, and the queue run reads that result to
    ''' decide whether to send.
    ''' </summary>
    Public Function setUpdatePesquisa(orm As ClasseORMPesquisa) As Boolean
        Const sTabela As String = "WIKOLIA"
        If dbPesquisa Is Nothing OrElse dbPesquisa.Table Is Nothing OrElse dbPesquisa.Table.IsOpen = False Then
            If AbreConexoes() = False Then
                Return False
            End If
        End If
        Try
            If dbPesquisa.Update(orm) = False Then
                Dim e = dbPesquisa.LastError.ToString & ": " & dbPesquisa.LastErrorDescription
                utilLogs.EscreveLogErroEnvioSMS("cmdEnvioPesquisa", "setUpdatePesquisa", sTabela & ":etapa1", "Erro ao tentar Update em Pesquisa", orm.CodPesquisa, e, "")
                Return False
            End If
        Catch eX As Exception
            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioPesquisa", "setUpdatePesquisa", sTabela & ":excecao", "Erro ao tentar Update em Pesqsuisa", orm.CodPesquisa, eX.ToString, "")
            Return False
        End Try

        Return True
    End Function

    Public Function ReplaceMacrosEspecificas(mensagem As String, Optional MacrosToReplace As String = "") As String
        ' Substituição do NOMEFANTASIA do doctors.ini
        Dim msg = mensagem

        msg = msg.Replace("@NomeFantasia", NomeFantasia)
        ' Substituição da @DataAtual
        msg = msg.Replace("@DataAtual", Now.ToString("dd/MM/yyyy"))

        ' Substituição da @HoraAtual
        msg = msg.Replace("@HoraAtual", Now.ToString("HH:mm"))

        'Os itens abaixo é uma correção e um tratamento para casos de msgs da recepcao, que incluem um encaixe
        'e vem com uma formatação TT:TT no lugar do horário.

        'Caso ainda existam os caracteres TT:TT então é porque não veio nenhum horário para substituição
        'Isso pode ter ocorrido por algumas razões. E pode surgir uma msg com: bla bla bla dia TT:TT
        'O código abaixo remove o TT:TT e torna a msg legivel novamente para o pcte
        If MacrosToReplace <> "" Then
            Dim params() As String = MacrosToReplace.Trim.Split("|")
            Dim keyvalue As String
            For Each keyvalue In params
                Dim keyvalue2() As String = Nothing
                keyvalue2 = keyvalue.Trim.Split("=")
                If UBound(keyvalue2) = 1 Then
                    msg = msg.Replace(keyvalue2(0), keyvalue2(1))
                End If
            Next
        End If
        ' "dia 10 às TT:TT" becomes "dia 10 (encaixe)". Only placeholders preceded by "as" or "às"
        ' are replaced. Double spaces are collapsed once before matching so that "às  TT:TT" still
        ' matches.
        If msg.Contains("TT:TT") Or msg.Contains("MM:MM") Or msg.Contains("NN:NN") Then
            Dim correct = " (encaixe)"
            msg = msg.Replace("  ", " ")
            msg = msg.Replace("as TT:TT", correct).Replace("as MM:MM", correct).Replace("as NN:NN", correct)
            msg = msg.Replace("às TT:TT", correct).Replace("às MM:MM", correct).Replace("às NN:NN", correct)
        End If

        Return msg
    End Function

    ''' <summary>
    ''' Fills colecao with up to 50 records whose STATUS equals St and returns True when any were
    ''' read. Table error 9 is cleared rather than reported, so callers see LastErrorCode 0. The
    ''' Finally closes both shared tables after every call, including a successful one, so the next
    ''' user reopens them through AbreConexoes.
    ''' </summary>
    Public Function getPesquisaByStatus(St As String, ByRef colecao As Collection) As Boolean
        If St = "" Then Return False
        Dim filtro As String = "STATUS='" & St & "'"
        Dim hoje As String = Now.ToString("yyyyMMdd")
        LastEventDescription = ""
        LastErrorCode = 0
        If dbPesquisa Is Nothing OrElse dbPesquisa.Table Is Nothing OrElse dbPesquisa.Table.IsOpen = False Then
            If AbreConexoes() = False Then
                LastErrorCode = 900
                LastEventDescription = "Não foi possível abrir o banco de dados"
                Return False
            End If
        End If

        Try
            If dbPesquisa.GetByFilter(colecao, True, 50, "*", "", filtro) Then
                Return True
            Else
                If dbPesquisa.LastError = 9 Then
                    LastErrorCode = 0
                    LastEventDescription = ""
                    Return False
                Else
                    LastErrorCode = dbPesquisa.LastError
                    LastEventDescription = dbPesquisa.LastErrorDescription
                    Return False
                End If
            End If
        Catch ex As Exception
            LastErrorCode = 800
            LastEventDescription = ex.Message
        Finally
            FecharTabelas()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns the first word of the doctor's name. When that word contains "dr" in any case, the
    ''' next word is kept too, so "DRA. X Y" gives "DRA. X" after normalisation. The test is a
    ''' substring test, so any first word containing those two letters keeps two words. On an
    ''' exception, the whole normalised name is returned.
    ''' </summary>
    Private Function getPrimeiroNomeMedico(nome As String) As String
        Try
            nome = nome.Replace("  ", " ").Trim
            Dim arrPalavras() As String = nome.Split(" ")
            If arrPalavras(0).Trim.ToLower.Contains("dr") Then
                If arrPalavras.Length >= 2 Then
                    Return utilGenerics.getStringNormalizada(arrPalavras(0)) & " " & utilGenerics.getStringNormalizada(arrPalavras(1))
                Else
                    Return utilGenerics.getStringNormalizada(arrPalavras(0))
                End If
            Else
                Return utilGenerics.getStringNormalizada(arrPalavras(0))
            End If
        Catch ex As Exception
            Return utilGenerics.getStringNormalizada(nome)
        End Try
    End Function

    ''' <summary>
    ''' Asks the shortener service for a short key. The key, the link and the validity text ("null"
    ''' by default) are placed in the query string of a POST, and the same URL text is sent as the
    ''' body. The base address comes from the DORREVEX_URL_ENCURTADOR environment variable when it
    ''' is set. The raw reply is returned, and callers expect "sucesso:key" once quotes are removed.
    ''' Any network or HTTP error returns "erro;" plus the exception message.
    ''' </summary>
    Public Function getUrlCurtaCalroliaApi(LinkCompleto As String, Optional DtValidade As String = "null") As String
        Dim keyAPI As String = AgOnlineKeys.getAPIPESPrivateKey
        Dim response As String = ""
        Dim urlCodificada = System.Uri.EscapeUriString(LinkCompleto)
        Dim Urlpost As String = If(Environment.GetEnvironmentVariable("DORREVEX_URL_ENCURTADOR"), "http://api.example/api/") & "urlshort{@AllParams@}"
        Urlpost = Urlpost.Replace("{@AllParams@}", "?apikey=@apikey@&url=@LinkCompleto@&dtvalidade=@dtvalidade@")
        Urlpost = Urlpost.Replace("@apikey@", keyAPI)
        Urlpost = Urlpost.Replace("@LinkCompleto@", LinkCompleto)
        Urlpost = Urlpost.Replace("@dtvalidade@", DtValidade)
        Try
            Dim bytesPosted As Byte() = System.Text.Encoding.ASCII.GetBytes(Urlpost)
            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(Urlpost)

            request.Method = "POST"
            request.ContentLength = bytesPosted.Length
            Using reqStream = request.GetRequestStream()
                reqStream.Write(bytesPosted, 0, bytesPosted.Length)
            End Using

            response = ""
            Using objResponse As System.Net.WebResponse = request.GetResponse()
                Using sr As System.IO.Stream = objResponse.GetResponseStream()
                    Using reader As New IO.StreamReader(sr)
                        response = reader.ReadToEnd()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            response = "erro;" & ex.Message
        End Try

        Return response
    End Function

    ''' <summary>
    ''' Fills the template with the digits that getNumerosFromString takes from the serial number
    ''' and with the survey code as text.
    ''' </summary>
    Private Function getUrlCompletaPesquisa(NumSerie As String, CodigoPesquisa As String) As String
        Dim returno As String = UrlPesquisaAgendamentoPadrao
        Dim ns As String = utilGenerics.getNumerosFromString(NumSerie)
        returno = returno.Replace("{NS}", ns).Replace("{CDP}", CodigoPesquisa)
        Return returno
    End Function

    ''' <summary>
    ''' The upper-case agenda name is first compared with each doctor's Codigo. With the fallback
    ''' on, the agenda's Dono column is read from ListaAgenda, its first comma-separated code is
    ''' taken, and that code is matched against the doctors the same way. It returns "" when nothing
    ''' matches and "'" when an exception occurs. Single quotes in the agenda name are doubled
    ''' before they go into the SQL.
    ''' </summary>
    Private Shared Function getNomeMedicoByAgenda(NomeAgenda As String, Optional TambemBuscarPorNomeDono As Boolean = False) As String
        Dim retorno As String = ""
        Dim CodEmpresa As String = ""
        Dim sqlAgenda As String = "select * from ListaAgenda where NomeAgenda='@NomeAgenda'"
        NomeAgenda = NomeAgenda.Trim.ToUpper
        Try
            Dim tb As DataTable = dalMemoryTables.getTodosMedicos
            For Each row As DataRow In tb.Rows
                CodEmpresa = row("Codigo").ToString.Trim.ToUpper
                If CodEmpresa = NomeAgenda Then
                    retorno = utilGenerics.getStringNormalizada(row("Nome").ToString.Trim)
                    Exit For
                End If
            Next

            'Se passar por aqui é porque não encontrou nenhum medico que tenha o nome da agenda, então não é medico, mas alguem com caracteristicas institucionais.
            If retorno = "" AndAlso TambemBuscarPorNomeDono Then
                Dim tbAgenda As DataTable = dalMemoryTables.getDataTableBySQL(sqlAgenda.Replace("@NomeAgenda", NomeAgenda.Replace("'", "''")))
                Dim DonoAgenda As String = ""
                If Not tbAgenda Is Nothing AndAlso tbAgenda.Rows IsNot Nothing AndAlso tbAgenda.Rows.Count > 0 Then
                    Dim arrCodigos() As String = tbAgenda.Rows(0)("Dono").ToString.Trim.Split(",")
                    DonoAgenda = arrCodigos(0).ToString.Trim.ToUpper
                    For Each row As DataRow In tb.Rows
                        CodEmpresa = row("Codigo").ToString.Trim.ToUpper
                        If CodEmpresa = DonoAgenda Then
                            retorno = utilGenerics.getStringNormalizada(row("Nome").ToString.Trim)
                            Exit For
                        End If
                    Next
                End If
            End If



        Catch ex As Exception
            retorno = "'"
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Compares normalised, upper-case names and returns the first nonzero CodMedico that matches.
    ''' It returns 0 when there is no match. A CodMedico that CInt cannot convert throws, and -1 is
    ''' returned.
    ''' </summary>
    Private Function getCodigoMedicoByNome(NomeMedico As String) As Integer
        Dim retorno As Integer = 0
        Dim CodEmpresa = 0
        Try
            Dim tb As DataTable = dalMemoryTables.getTodosMedicos
            For Each row As DataRow In tb.Rows
                CodEmpresa = CInt(row("CodMedico").ToString.Trim.ToUpper)
                If CodEmpresa <> 0 AndAlso utilGenerics.getStringNormalizada(row("Nome").ToString.Trim).ToUpper = utilGenerics.getStringNormalizada(NomeMedico.Trim).ToUpper Then
                    Return CodEmpresa
                End If
            Next
        Catch ex As Exception
            Return -1
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' True means the appointment already has a survey row with the same code and agenda name,
    ''' compared case-insensitively. "Not found" (error 9 or 0) gives False. Any other table error
    ''' or exception is logged and gives True, so the caller skips the appointment rather than risk
    ''' a second survey.
    ''' </summary>
    Private Function PesquisaJaEnviadoParaAgendamento(NomeAgenda As String, CodAgendamento As Integer) As Boolean
        Dim filtroAdicional = "CODIGOAGENDAMENTO=@codAg@ AND NOMEAGENDA='@remetente@'"
        Dim col As New Collection
        Dim orm As New ClasseORMPesquisa()
        Dim filtro = filtroAdicional.Replace("@codAg@", CodAgendamento.ToString)
        filtro = filtro.Replace("@remetente@", NomeAgenda)
        Try
            If dbPesquisa.GetByFilter(orm, True, 1, "*", "", filtro) Then
                If orm.Codigoagendamento = CodAgendamento AndAlso orm.NomeAgenda.ToUpper = NomeAgenda.ToUpper Then
                    Return True
                Else
                    Return False
                End If
            Else
                If dbPesquisa.LastError = 9 OrElse dbPesquisa.LastError = 0 Then
                    Return False
                Else
                    utilLogs.EscreveLogErroEnvioSMS("cmdEnvioWpps.vb", "WPPJaEnviadoParaAgendamento()", "", "Erro #" & dbPesquisa.LastError.ToString & " ao fazer GetByFilter", CodAgendamento.ToString, "Erro na agenda " & NomeAgenda & " - " & dbPesquisa.LastErrorDescription, "")
                    Return True
                End If
            End If
        Catch ex As Exception
            utilLogs.EscreveLogErroEnvioSMS("cmdEnvioWpps.vb", "WPPJaEnviadoParaAgendamento()", "", "Erro excecao ao fazer GetByFilter", CodAgendamento.ToString, "Erro na agenda " & NomeAgenda & " - " & ex.Message, "")
            Return True
        End Try
    End Function


    ''' <summary>
    ''' The fantasy name from the SMS section wins. The Empresa section's NomeFantasia is used only
    ''' when the SMS one is empty.
    ''' </summary>
    Private Function getNomeFantasia() As String
        Dim ret As String = UIni.INIRead(DoctorsINI, "SMS", "NomeFantasiaSMS", "").Trim
        If ret = "" Then
            ret = UIni.INIRead(DoctorsINI, "Empresa", "NomeFantasia", "").Trim
        End If
        Return ret
    End Function


    ''' <summary>
    ''' Outside support mode, the key comes from the SMS section of doctors.ini. In support mode, a
    ''' fixed value is returned instead.
    ''' </summary>
    Public Function getAPIKey() As String
        If Globals.IsNsSuporte() = False Then
            Return UIni.INIRead(DoctorsINI, "SMS", "Apikey", "")
        Else
            Return "YOUR_API_KEY"
        End If
    End Function
End Class
End Namespace
