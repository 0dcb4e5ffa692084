Imports Newtonsoft.Json
Imports PribeVio
Imports DoctorsOffice.Util
Imports ZenleTro
Imports DoctorsOffice.Util.Orms
Imports System.Globalization

Namespace cmdHandlers
''' <summary>
''' Serves the patient-area commands that ExecutaTarefaDorreVex dispatches. Each command reads the
''' patient, agenda, pre-consultation, survey and attachment tables plus INI settings, and returns a
''' JSON-serialized DataTable or Tuple as UTF-8 bytes. All members are Shared, so the table handles,
''' the professional and user caches and the LastEvent fields are common to all callers. A command
''' opens its tables through InicializaDB and fills one DataRow; getPacienteCompleto and
''' getPacienteCompleto_ByCod then release the handles through FinalizaDb before returning.
''' </summary>
Public Class cmdAreaPaciente
    ''' <summary>
    ''' Each handle is declared WithEvents so that the matching CreateNewObject handler below can
    ''' supply its record type. Because the handles are Shared, a table opened by one command stays
    ''' in use by the next command until FinalizaDb clears it.
    ''' </summary>
    Private Shared WithEvents dbPaciente As ClasseDataAccess
    Private Shared WithEvents dbGuia As ClasseDataAccess
    Private Shared WithEvents dbAgendaMedica As ClasseDataAccess
    Private Shared WithEvents dbPreConsulta As ClasseDataAccess
    Private Shared WithEvents dbPesquisa As ClasseDataAccess
    Private Shared WithEvents dbAnexos As ClasseDataAccess
    Private Shared WithEvents dbProfissionais As ClasseDataAccess
    Private Shared WithEvents dbUsuarios As ClasseDataAccess
    ''' <summary>
    ''' These three fields describe the outcome of the last command. ExecutaTarefaDorreVex resets
    ''' them before each dispatch, and a handler sets them when it fails.
    ''' </summary>
    Public Shared LastEventDescription As String
    Public Shared LastErrorCode As Integer
    Public Shared LastEventHadError As Boolean
    ''' <summary>
    ''' Cache of user records filled by CarregarUsuariosDoctors and scanned by
    ''' ObterFotoDetalhePessoa. It is never cleared here, so it outlives FinalizaDb closing the user
    ''' table.
    ''' </summary>
    Shared colUsuarios As Collection
    ''' <summary>
    ''' Shared field initializers run in declaration order, so DiretorioSistema must stay above
    ''' DiretorioDadosPublico, which is built from it.
    ''' </summary>
    Private Shared DiretorioSistema As String = Principal.DiretorioSistema
    Private Shared DiretorioDadosPublico As String = String.Concat(DiretorioSistema, "\DADOS")
    ''' <summary>
    ''' Cache of professional records, initially empty. The first lookup fills it from
    ''' dbProfissionais, and later lookups reuse it without rereading the table.
    ''' </summary>
    Private Shared colProfissionais As New Collection

#Region "IniciaDB"

    ''' <summary>
    ''' Answers the CreateNewObject event of dbAgendaMedica with a new ClasseORMAgendaMedica. This
    ''' is the type that the loops below cast this table's results to.
    ''' </summary>
    Private Shared Sub dbAgendaMedica_CreateNewObject(ByRef Obj As Object) Handles dbAgendaMedica.CreateNewObject
        Obj = New Orms.ClasseORMAgendaMedica
    End Sub

    ''' <summary>
    ''' Each handler below follows the same pattern for its own handle. The type assigned here must
    ''' match the type that the For Each loops over that table's results expect, or the cast fails.
    ''' </summary>
    Private Shared Sub dbPaciente_CreateNewObject(ByRef Obj As Object) Handles dbPaciente.CreateNewObject
        Obj = New ClasseORMPacientes
    End Sub

    Private Shared Sub dbGuia_CreateNewObject(ByRef Obj As Object) Handles dbGuia.CreateNewObject
        Obj = New ClasseORMInfoPaciente
    End Sub

    Private Shared Sub dbPreConsulta_CreateNewObject(ByRef Obj As Object) Handles dbPreConsulta.CreateNewObject
        Obj = New ClasseORMPreConsulta
    End Sub

    Private Shared Sub dbPesquisa_CreateNewObject(ByRef Obj As Object) Handles dbPesquisa.CreateNewObject
        Obj = New ClasseORMPesquisa
    End Sub

    Private Shared Sub dbAnexos_CreateNewObject(ByRef Obj As Object) Handles dbAnexos.CreateNewObject
        Obj = New ClasseORMAnexos
    End Sub

    Private Shared Sub dbProfissionais_CreateNewObject(ByRef Obj As Object) Handles dbProfissionais.CreateNewObject
        Obj = New ClasseORMProfissionais
    End Sub

    Private Shared Sub dbUsuarios_CreateNewObject(ByRef Obj As Object) Handles dbUsuarios.CreateNewObject
        Obj = New ClasseORMUsuarioDoctors
    End Sub

    ''' <summary>
    ''' Opens the tables a command needs and reports failure through the return value and MsgErro
    ''' instead of throwing. With abrirBancosGerais, each general table is recreated only when its
    ''' handle is Nothing or its table is closed, so repeated calls reuse what is open. A non-empty
    ''' Agenda replaces the agenda handle, and CarregarUsuarios adds the user table. The first
    ''' failing Init stops the sequence and leaves the tables already opened as they are. An
    ''' exception becomes False with its message in MsgErro.
    ''' </summary>
    Private Shared Function InicializaDB(Optional ByVal abrirBancosGerais As Boolean = True, Optional ByVal Agenda As String = "",
                                         Optional ByVal CarregarUsuarios As Boolean = False, Optional ByRef MsgErro As String = "") As Boolean
        Try

            '------------------------------------------ ABRE BANCOS GERAIS -----------------------------------------------
            If abrirBancosGerais Then

                If (dbPaciente Is Nothing) OrElse Not dbPaciente.Table.IsOpen Then
                    dbPaciente = New ClasseDataAccess
                    ' DataBasePath is set on ClasseDataAccess itself, not on the handle. It is
                    ' therefore reset to the public DADOS folder before each Init, because the
                    ' agenda block further down switches it to Geral.DiretorioDados.
                    ClasseDataAccess.DataBasePath = DiretorioDadosPublico
                    If Not dbPaciente.Init(TabelasDoctors.enumTabelasDoctors.ePacientes, ClasseDataAccess.enumDataBaseType.eBtrieve) Then
                        MsgErro = "Erro ao abrir arquivo de Pacientes: " & dbPaciente.LastErrorDescription & " - " & dbPaciente.LastError.ToString
                        Return False
                    End If
                    ' Set only after a successful Init. The Pesquisa, Anexos and Profissionais
                    ' blocks do not set this property.
                    dbPaciente.AlwaysGetBtrievePosition = True
                End If

                If (dbGuia Is Nothing) OrElse Not dbGuia.Table.IsOpen Then
                    dbGuia = New ClasseDataAccess
                    ClasseDataAccess.DataBasePath = DiretorioDadosPublico
                    If Not dbGuia.Init(TabelasDoctors.enumTabelasDoctors.eInfoPaciente, ClasseDataAccess.enumDataBaseType.eBtrieve) Then
                        MsgErro = "Erro ao abrir arquivo Guia: " & dbGuia.LastErrorDescription & " - " & dbGuia.LastError.ToString
                        Return False
                    End If
                    dbGuia.AlwaysGetBtrievePosition = True
                End If
                'inicializando tabela de pré-consultas
                If (dbPreConsulta Is Nothing) OrElse Not dbPreConsulta.Table.IsOpen Then
                    dbPreConsulta = New ClasseDataAccess
                    ClasseDataAccess.DataBasePath = DiretorioDadosPublico
                    If Not dbPreConsulta.Init(TabelasDoctors.enumTabelasDoctors.ePreConsulta, ClasseDataAccess.enumDataBaseType.eBtrieve) Then
                        MsgErro = "Erro ao abrir arquivo de Pre Consulta: " & dbPreConsulta.LastErrorDescription & " - " & dbPreConsulta.LastError.ToString
                        Return False
                    End If
                    dbPreConsulta.AlwaysGetBtrievePosition = True
                End If
                'Pesquisa
                If (dbPesquisa Is Nothing) OrElse Not dbPesquisa.Table.IsOpen Then
                    dbPesquisa = New ClasseDataAccess
                    ClasseDataAccess.DataBasePath = DiretorioDadosPublico
                    If Not dbPesquisa.Init(TabelasDoctors.enumTabelasDoctors.ePesquisas, ClasseDataAccess.enumDataBaseType.eBtrieve) Then
                        MsgErro = "Erro ao abrir arquivo de Pesquisa: " & dbPesquisa.LastErrorDescription & " - " & dbPesquisa.LastError.ToString
                        Return False
                    End If
                End If
                'fim

                If (dbAnexos Is Nothing) OrElse Not dbAnexos.Table.IsOpen Then
                    dbAnexos = New ClasseDataAccess
                    ClasseDataAccess.DataBasePath = DiretorioDadosPublico
                    If Not dbAnexos.Init(TabelasDoctors.enumTabelasDoctors.eAnexos, ClasseDataAccess.enumDataBaseType.eBtrieve) Then
                        MsgErro = "Erro ao abrir arquivo de Anexos: " & dbAnexos.LastErrorDescription & " - " & dbAnexos.LastError.ToString
                        Return False
                    End If

                    ' After a successful Init the table is opened explicitly if it is still
                    ' closed; the Profissionais block below repeats the same guard.
                    If dbAnexos IsNot Nothing AndAlso dbAnexos.Table IsNot Nothing Then
                        If dbAnexos.Table.IsOpen = False Then
                            dbAnexos.Table.Open()
                        End If
                    End If
                End If

                If (dbProfissionais Is Nothing) OrElse Not dbProfissionais.Table.IsOpen Then
                    dbProfissionais = New ClasseDataAccess
                    ClasseDataAccess.DataBasePath = DiretorioDadosPublico
                    If Not dbProfissionais.Init(TabelasDoctors.enumTabelasDoctors.eProfissionais, ClasseDataAccess.enumDataBaseType.eBtrieve) Then
                        MsgErro = "Erro ao abrir arquivo de Profissionais: " & dbProfissionais.LastErrorDescription & " - " & dbProfissionais.LastError.ToString
                        Return False
                    End If

                    If dbProfissionais IsNot Nothing AndAlso dbProfissionais.Table IsNot Nothing Then
                        If dbProfissionais.Table.IsOpen = False Then
                            dbProfissionais.Table.Open()
                        End If
                    End If
                End If

            End If

            'SE O NOME DA AGENDA FOI PASSADO O NOVO BANCO RECEBE A AGENDA
            If Agenda IsNot Nothing AndAlso Agenda <> "" Then
                ' The name is normalized to a file name: "recepcao01" becomes "RECEPCAO01.MED". A
                ' name that already contains ".med" in any letter case is kept exactly as given.
                If Not Agenda.ToUpper.Contains(".MED") Then
                    Agenda = Agenda.ToUpper & ".MED"
                End If
                Dim x = TabelasDoctors.AgendaMedica
                Dim sDataBasePath As String = DiretorioDadosPublico & "\" & Agenda
                ' The joined path is checked before any table object is built. A name that
                ' resolves outside DADOS, such as one that climbs with "..", fails with the
                ' invalid-name message, and the current agenda handle is left untouched.
                If Not CaminhoDentroDaBase(sDataBasePath, DiretorioDadosPublico) Then
                    MsgErro = "Nome de agenda inválido: " & Agenda
                    Return False
                End If
                Dim t = New BtrvTable(sDataBasePath, x)

                ' Any agenda already open is closed and replaced, so only one agenda table is held
                ' at a time. Callers that walk several agendas call this once per agenda and read
                ' each agenda before moving on.
                If dbAgendaMedica IsNot Nothing AndAlso dbAgendaMedica.Table IsNot Nothing Then
                    dbAgendaMedica.CloseTable()
                End If
                dbAgendaMedica = New ClasseDataAccess
                ' The class-level path is switched to Geral.DiretorioDados for this Init. The
                ' table object built from the checked path is passed as the third argument, and
                ' the next general block resets the path.
                ClasseDataAccess.DataBasePath = Geral.DiretorioDados
                If Not dbAgendaMedica.Init(TabelasDoctors.enumTabelasDoctors.eAgendaMedica, ClasseDataAccess.enumDataBaseType.eBtrieve, t) Then
                    MsgErro = "Erro ao abrir arquivo de Agenda medica " & Agenda & ": " & dbAgendaMedica.LastErrorDescription & " - " & dbAgendaMedica.LastError.ToString
                    Debug.Print(dbAgendaMedica.LastErrorDescription)
                    Return False
                End If

                ' Init may succeed with the table still closed, so it is opened here before the
                ' caller filters on it.
                If Not dbAgendaMedica.Table.IsOpen Then
                    dbAgendaMedica.Table.Open()
                End If


            End If

            If CarregarUsuarios Then
                ' A new user handle is created only when the field is Nothing. If a handle exists
                ' but its table was closed, the check below reopens that table rather than
                ' building a new handle.
                If dbUsuarios Is Nothing Then
                    dbUsuarios = New ClasseDataAccess
                    ClasseDataAccess.DataBasePath = DiretorioDadosPublico
                    If Not dbUsuarios.Init(TabelasDoctors.enumTabelasDoctors.eUsuarioDoctors, ClasseDataAccess.enumDataBaseType.eBtrieve) Then
                        MsgErro = "Erro ao abrir arquivo de Usuarios: " & dbUsuarios.LastErrorDescription & " - " & dbUsuarios.LastError.ToString
                        Return False
                    End If
                End If

                If dbUsuarios IsNot Nothing AndAlso Not dbUsuarios.Table.IsOpen Then
                    dbUsuarios.Table.Open()
                End If

            End If

        Catch ex As Exception
            Debug.Print(ex.Message)
            MsgErro = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Normalizes both paths and tests whether the candidate starts with the base folder plus one
    ''' separator, ignoring case. With base C:\Sys\DADOS, C:\Sys\DADOS\A.MED passes.
    ''' C:\Sys\DADOS\..\A.MED resolves to C:\Sys\A.MED and fails. The trailing separator also makes
    ''' C:\Sys\DADOS2\A.MED fail. A path GetFullPath cannot resolve throws, and the method returns
    ''' False.
    ''' </summary>
    Private Shared Function CaminhoDentroDaBase(ByVal caminho As String, ByVal baseDir As String) As Boolean
        Try
            Dim baseCompleta As String = IO.Path.GetFullPath(baseDir).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
            Return IO.Path.GetFullPath(caminho).StartsWith(baseCompleta, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Releases the handles that InicializaDB opens so that the next command reopens fresh tables.
    ''' dbProfissionais is not touched here, so it stays open and InicializaDB reuses it. The result
    ''' is True whatever happens.
    ''' </summary>
    Private Shared Function FinalizaDb() As Boolean
        If dbPaciente IsNot Nothing AndAlso dbPaciente.Table IsNot Nothing Then
            If dbPaciente.Table.IsOpen Then
                ' The Paciente, Guia and Anexos handles are set to Nothing only when their table
                ' was open. A handle whose table is already closed is kept, and InicializaDB
                ' replaces it because its IsOpen check fails.
                dbPaciente.Table.Close()
                dbPaciente = Nothing
            End If
        End If
        If dbGuia IsNot Nothing AndAlso dbGuia.Table IsNot Nothing Then
            If dbGuia.Table.IsOpen Then
                dbGuia.Table.Close()
                dbGuia = Nothing
            End If
        End If
        ' Errors while closing pre-consultations, surveys or users are swallowed, so a failing
        ' close does not stop the remaining handles from being released.
        Try
            If dbPreConsulta IsNot Nothing AndAlso dbPreConsulta.Table IsNot Nothing Then
                dbPreConsulta.CloseTable()
                dbPreConsulta = Nothing
            End If
        Catch ex As Exception
            Dim ss = ex.Message
        End Try
        If dbPesquisa IsNot Nothing Then
            Try
                dbPesquisa.CloseTable()
                dbPesquisa = Nothing
            Catch ex As Exception

            End Try
        End If
        If dbAnexos IsNot Nothing AndAlso dbAnexos.Table IsNot Nothing Then
            If dbAnexos.Table.IsOpen Then
                dbAnexos.Table.Close()
                dbAnexos = Nothing
            End If
        End If
        ' The agenda handle is closed through CloseTable whenever it has a table, whether or not
        ' that table is open, and is then cleared.
        If dbAgendaMedica IsNot Nothing AndAlso dbAgendaMedica.Table IsNot Nothing Then
            dbAgendaMedica.CloseTable()
            dbAgendaMedica = Nothing
        End If
        ' Closing the user table does not empty colUsuarios. CarregarUsuariosDoctors therefore
        ' keeps serving the cached users and does not reopen this table while the cache has
        ' entries.
        If dbUsuarios IsNot Nothing Then
            Try
                dbUsuarios.CloseTable()
                dbUsuarios = Nothing
            Catch ex As Exception

            End Try
        End If
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Entry point for patient-area tasks. It clears the LastEvent fields, splits the parameters,
    ''' and routes on the exact, case-sensitive Comando text to one handler whose bytes are returned
    ''' unchanged. A handler failure that it catches itself returns its own bytes or Nothing. An
    ''' exception that escapes a handler becomes UTF-8 error text here.
    ''' </summary>
    Public Shared Function ExecutaTarefaDorreVex(Tarefa As ServicosDoctors.ClasseTarefa) As Byte()
        LastEventDescription = String.Empty
        LastEventHadError = False
        LastErrorCode = 0

        Dim nomeMetodo As String = "'"
        ' Parameters arrive as one ';'-separated string. For example, "123;AGENDA1" becomes
        ' {"123","AGENDA1"}. Each handler checks how many entries it needs and which position
        ' means what.
        Dim sParametros As String() = Tarefa.Parametros.Split(";")
        Try
            nomeMetodo = Tarefa.Comando
            Select Case Tarefa.Comando
                Case "GET_PACIENTE_COMPLETO"
                    Return getPacienteCompleto(sParametros)
                Case "GET_PACIENTE_COMPLETO_BY_AGENDAMENTO"
                    Return getPacienteCompleto_ByAgendamento(sParametros)
                Case "GET_PACIENTE_COMPLETO_BY_CODPACIENTE"
                    Return getPacienteCompleto_ByCod(sParametros)
                Case "GET_CHECKIN_CONFIG"
                    ' The check-in configuration is the only result built as a string here, so it
                    ' is encoded to UTF-8 at this point.
                    Dim configJSON As String = getCheckinConfig()
                    Return System.Text.Encoding.UTF8.GetBytes(configJSON)
                Case "GET_ANEXOS"
                    Return getAnexos(sParametros)
                Case "GET_HTML_ABOUT"
                    Return getHtmlAbout()
            End Select
        Catch ex As Exception
            ' An escaped exception produces, for example, "erro; Exception no comando GET_ANEXOS.
            ' <message>". It is both stored in LastEventDescription and returned as the response
            ' body.
            LastEventHadError = True
            LastEventDescription = "erro; " & "Exception no comando " & nomeMetodo & ". " & ex.Message
            LastErrorCode = Enumeracoes.eCodigoErroDorreVexAPI.eException
            Return System.Text.Encoding.UTF8.GetBytes(LastEventDescription)
        End Try
        ' Reached only when Comando matches none of the cases above. The LastEvent fields then
        ' remain in their cleared state.
        Return Nothing
    End Function

#Region "GetCodProfissional/GetUsuario"
    ''' <summary>
    ''' Finds the CodProfissional whose Usuario equals the given name, ignoring case; the first
    ''' match wins. The callers use the result as CODMEDICO in the survey filter.
    ''' </summary>
    Private Shared Function getCodigoProfissional_ByUsuario(ByVal usuario As String) As Integer
        ' The cache is loaded lazily through a default InicializaDB call, which opens all general
        ' tables. If that load yields no rows, the next lookup tries again.
        If colProfissionais Is Nothing OrElse colProfissionais.Count < 1 Then
            If (InicializaDB()) Then
                dbProfissionais.GetAll(colProfissionais)
            End If
        End If
        If colProfissionais IsNot Nothing AndAlso colProfissionais.Count >= 1 Then
            For Each prof As ClasseORMProfissionais In colProfissionais
                If prof.Usuario.ToUpper = usuario.ToUpper Then
                    Return prof.CodProfissional
                End If
            Next
        End If
        ' Nothing converted to Integer is 0. An unknown user therefore yields code 0, and the
        ' callers' survey filter then uses CODMEDICO=0.
        Return Nothing
    End Function

    ''' <summary>
    ''' Reverse lookup over the same cache: it returns the Usuario of the first professional with
    ''' the given code, or "" when none matches or the cache cannot be loaded.
    ''' </summary>
    Private Shared Function getUsuarioProfissiona_ByCodigol(ByVal codigo As Integer) As String
        If colProfissionais Is Nothing OrElse colProfissionais.Count < 1 Then
            If (InicializaDB()) Then
                dbProfissionais.GetAll(colProfissionais)
            End If
        End If
        If colProfissionais IsNot Nothing AndAlso colProfissionais.Count >= 1 Then
            For Each prof As ClasseORMProfissionais In colProfissionais
                If prof.CodProfissional = codigo Then
                    Return prof.Usuario
                End If
            Next
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Same lazy cache and case-insensitive name match as getCodigoProfissional_ByUsuario, but it
    ''' returns the whole record. Callers test the result for Nothing to decide whether an agenda
    ''' belongs to a professional or must be described from agendas.ini.
    ''' </summary>
    Private Shared Function getProfissional_By_Usuario(ByVal usuario As String) As ClasseORMProfissionais
        If colProfissionais Is Nothing OrElse colProfissionais.Count < 1 Then
            If (InicializaDB()) Then
                dbProfissionais.GetAll(colProfissionais)
            End If
        End If
        If colProfissionais IsNot Nothing AndAlso colProfissionais.Count >= 1 Then
            For Each prof As ClasseORMProfissionais In colProfissionais
                If prof.Usuario.ToUpper = usuario.ToUpper Then
                    Return prof
                End If
            Next
        End If
        Return Nothing
    End Function
#End Region

#Region "getPacienteCompleto"
    ''' <summary>
    ''' Returns True as soon as one appointment's Data text equals today's date formatted as
    ''' dd/MM/yyyy, so both sides must use that format. A Nothing collection gives False. Any
    ''' exception, such as an item that is not a ClasseORMAgendaMedica, is swallowed and also gives
    ''' False.
    ''' </summary>
    Protected Shared Function possuiAgendamentoHoje(ByVal colAgendamentos As Collection) As Boolean
        Try
            If colAgendamentos IsNot Nothing Then
                For Each agenda As Orms.ClasseORMAgendaMedica In colAgendamentos
                    If agenda.Data = Now.ToString("dd/MM/yyyy") Then
                        Return True
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Builds the full patient summary across every agenda flagged for the patient area. At least
    ''' two parameters are required, but only the first, the patient code, is read. The general
    ''' tables are opened first; the patient and guia records fill the row; then each enabled agenda
    ''' is opened in turn to collect the next 30 days of appointments, its permissions, its
    ''' professional and its rescheduling limits. The result is the JSON of a one-row table. Invalid
    ''' input returns Nothing.
    ''' </summary>
    Protected Shared Function getPacienteCompleto_ByCod(ByVal params() As String) As Byte()
        If params IsNot Nothing AndAlso params.Length >= 2 Then
            Dim codigoPaciente As String = ""
            Dim codigo As Integer = 0

            ' Verificações de sanidade
            codigoPaciente = params(0)

            ' IsNumeric and TryParse are both needed. "1.5" or "3000000000" pass IsNumeric but
            ' fail Integer.TryParse, and the method then reports eConversaoDeParametroFalhou.
            If codigoPaciente <> "" AndAlso codigoPaciente <> "0" AndAlso IsNumeric(codigoPaciente) Then

                ' Verificações de sanidade
                If Integer.TryParse(codigoPaciente, codigo) = False Then
                    LastEventHadError = True
                    LastErrorCode = Enumeracoes.eCodigoErroDorreVexAPI.eConversaoDeParametroFalhou
                    LastEventDescription = "Erro ao converter codigo do paciente"
                    Return Nothing
                End If

                Dim msgErro As String = ""
                ' Only the general tables are opened here. Agenda tables are opened one at a time
                ' inside the loop further down.
                If InicializaDB(, , , msgErro) = False Then
                    LastEventHadError = True
                    LastErrorCode = Enumeracoes.eCodigoErroDorreVexAPI.eErroAoAbrirBaseDeDadosNecessaria
                    LastEventDescription = "Erro ao inicializar banco de dados - " & msgErro
                    Return Nothing
                End If

                Dim dt As DataTable
                Dim ormPaciente As New ClasseORMPacientes
                Dim ormInfoPaciente As New ClasseORMInfoPaciente

                Try
                    ' When no patient has this code, the LastEvent fields are not set, FinalizaDb
                    ' is not called, and the method falls through to return Nothing.
                    If dbPaciente.GetById(ormPaciente, codigo) Then
                        dt = criaDtRetorno_PacienteCompleto()
                        Dim dr As DataRow = dt.NewRow
                        ' TEMFICHA is True because the patient record was found.
                        dr("TEMFICHA") = True
                        ' The guia record is optional. When it is missing, ormInfoPaciente stays a
                        ' fresh object, and its blank fields are copied into the row.
                        If dbGuia.GetById(ormInfoPaciente, codigo) Then

                        End If

                        insereORMPaciente_in_DataRow(ormPaciente, ormInfoPaciente, dr)

                        'Pre consulta de hoje
                        ' 7. ler pre consultas de hoje e abertas
                        Dim colPreConsulta As New Collection

                        Dim ormPreConsulta As New ClasseORMPreConsulta
                        ' Today's pre-consultations for the patient; DATACONSULTA is compared in
                        ' yyyyMMdd form. The values written in this block are overwritten after
                        ' the agenda loop, so the row finally carries the loop's result.
                        If dbPreConsulta.GetByFilter(colPreConsulta, True, , "*", "CODPACIENTE=" & codigoPaciente.ToString & " AND DATACONSULTA='" & Now.ToString("yyyyMMdd") & "'") Then
                            If colPreConsulta.Count > 0 Then
                                dr("PreConsultaHoje") = True
                                Dim numPreConsultas As Integer = 0
                                For Each preConsulta As ClasseORMPreConsulta In colPreConsulta
                                    ' Only pre-consultation records whose Atributo contains "@"
                                    ' are counted. With three records of which one has "@", the
                                    ' count is 1.
                                    If preConsulta.Atributo.Contains("@") Then
                                        numPreConsultas = numPreConsultas + 1
                                    End If
                                Next
                                dr("NumPreConsultasProximas") = numPreConsultas
                            End If

                        Else
                            dr("PreConsultaHoje") = False
                            dr("NumPreConsultasProximas") = 0
                        End If

                        'pesquisas do pacientes
                        Dim colPesquisas As New Collection

                        Dim sCondWhere As String = "STATUS='E'"
                        Dim sCondWhere2 As String = "CODPACIENTE=" & codigoPaciente.ToString &
                             " AND DATAHORA>='" & Now.AddDays(-30).ToString("yyyyMMdd") & "' AND DATAHORA<='" & Now.ToString("yyyyMMdd") & "'"
                        ' The two conditions are passed separately: surveys with STATUS 'E' for
                        ' this patient, dated from 30 days ago through today, for any
                        ' professional. If the filter succeeds with no rows, the column is left
                        ' DBNull rather than 0.
                        If dbPesquisa.GetByFilter(colPesquisas, True, , "*", sCondWhere, sCondWhere2) Then
                            If colPesquisas.Count > 0 Then
                                dr("NumPesquisasResponder") = colPesquisas.Count
                            End If

                        Else
                            dr("NumPesquisasResponder") = 0
                        End If


                        Dim colReceitas As New Collection
                        ' Counts every active attachment of type 1 or 2 inserted in the last 30
                        ' days, with no check on file name or extension. getPacienteCompleto does
                        ' restrict its count to PDFs.
                        If dbAnexos.GetByFilter(colReceitas, True, , "*", "STATUS='A' AND DATAINSERCAO>='" & Now.AddDays(-30).ToString("yyyyMMdd") & "'", "CODPACIENTE=" & codigoPaciente.ToString & " AND (TIPOANEXO=1 OR TIPOANEXO=2)") Then
                            dr("NumReceitasGeradas") = colReceitas.Count
                        Else
                            dr("NumReceitasGeradas") = 0
                        End If

                        'Obter configuração do check-in
                        Dim configCheckinString As String = Globals.GetIniValor("Doctors.ini", "DadosCheckin", "*")
                        If configCheckinString = "" Then
                            configCheckinString = "[DadosCheckin].CHECKINNomeClinica=" & vbCrLf & "[DadosCheckin].CHECKINMenssagem=Agradecemos sua presença" & vbCrLf & "[DadosCheckin].CHECKINPedirCPF=1" & vbCrLf & "[DadosCheckin].CHECKINPedirTelefone=1" & vbCrLf & "[DadosCheckin].CHECKINCaminhoLogo=" & vbCrLf & "[DadosCheckin].CHECKINTempoLiberado=30" & vbCrLf & "[DadosCheckin].CHECKINTolerancia=15" & vbCrLf & "[DadosCheckin].CHECKINNCCheckin=0" & vbCrLf & "[DadosCheckin].CHECKINNCTolerancia=0" & vbCrLf & "[DadosCheckin].CHECKINHabilitado=1" & vbCrLf
                        End If

                        dr("DadosConfigCheckin") = configCheckinString

                        Dim clinicaString As String = ""
                        ' The whole Empresa section of Doctors.ini is passed through as text,
                        ' empty if the section is missing.
                        clinicaString = Globals.GetIniValor("Doctors.ini", "Empresa", "*")
                        dr("DadosClinica") = clinicaString

                        Dim dictAgendamentos As New Dictionary(Of String, Collection)
                        Dim dictPermissoesAgenda As New Dictionary(Of String, String)
                        Dim dictProfissionaisDasAgendas As New Dictionary(Of String, CALROLIA.Model.mdlProfissional)
                        ' getTodasAgendas returns one row per agenda with the two requested
                        ' columns. Only rows whose USAAREAPACIENTE is "S" are processed below.
                        Dim dtAgendas As DataTable = cmdAgendaMedica.getTodasAgendas(0, "NOMEAGENDA,USAAREAPACIENTE")

                        Dim colAgendamentosAtuais As New Collection
                        Dim nomeAgenda As String = ""
                        Dim usaAreaPaciente As String = ""
                        Dim qtdPreConsultas As Integer = 0
                        Dim PreConsultaHoje As Boolean = False
                        Dim dictPermitiAlterarAgendamento As New Dictionary(Of String, String)

                        'verificando pré-consulta de hoje
                        For Each drAg As DataRow In dtAgendas.Rows
                            nomeAgenda = drAg("NOMEAGENDA").ToString()
                            usaAreaPaciente = drAg("USAAREAPACIENTE").ToString()
                            If usaAreaPaciente = "S" Then
                                ' InicializaDB is called with abrirBancosGerais False, so only the
                                ' agenda table is swapped. The general tables opened earlier stay
                                ' in use. A failing agenda aborts the whole request.
                                If InicializaDB(False, nomeAgenda, , msgErro) = False Then
                                    LastEventHadError = True
                                    LastErrorCode = Enumeracoes.eCodigoErroDorreVexAPI.eErroAoAbrirBaseDeDadosNecessaria
                                    LastEventDescription = "Erro ao inicializar banco de dados - " & msgErro
                                    Return Nothing
                                End If

                                ' Appointment dates are filtered as dd/MM/yyyy text, from today
                                ' through 30 days ahead.
                                Dim sData As String = "DATA>='" & Now.ToString("dd/MM/yyyy") & "' AND DATA<='" & Now.AddDays(30).ToString("dd/MM/yyyy") & "'"
                                Dim sFiltro As String = "CODPACIENTE=" & codigoPaciente.ToString

                                ' On success the appointments accumulate in colAgendamentosAtuais.
                                ' The zeros written on failure are replaced if any other agenda
                                ' later supplies appointments.
                                If dbAgendaMedica.GetByFilter(colAgendamentosAtuais, True, , "*", sData, sFiltro) Then

                                Else
                                    dr("NumAgendamentosProximos") = 0
                                    dr("PossuiAgendamentoHoje") = False
                                    dr("AgendamentoProximo") = Nothing
                                End If

                                sData = ""
                                sFiltro = ""
                                ' The agenda's whole section of DADOS\areapaciente.ini is stored
                                ' under the agenda name and serialized into Permissoes at the end.
                                Dim ConfigPermissao As String = Globals.GetIniValor("DADOS\areapaciente.ini", nomeAgenda.ToUpper, "*")
                                ' Dictionary.Add throws on a repeated key. Two agenda rows with
                                ' the same name would therefore end in the exception handler and
                                ' its error bytes.
                                dictPermissoesAgenda.Add(nomeAgenda, ConfigPermissao)
                                ConfigPermissao = ""

                                Dim profissional As New ClasseORMProfissionais
                                ' The agenda name is first treated as a professional's user name.
                                ' When no professional has that name, the agenda is described from
                                ' agendas.ini instead.
                                profissional = getProfissional_By_Usuario(nomeAgenda)
                                If profissional IsNot Nothing Then
                                    Dim prof As CALROLIA.Model.mdlProfissional = New CALROLIA.Model.mdlProfissional(profissional)
                                    prof.Especialidade = prof.obtemEspecialidade(prof.CBOS)
                                    ' The photo is looked up by professional code among the users
                                    ' and embedded as Base64, or left as "" when none is found.
                                    prof.Foto = ObterFotoDetalhePessoa(prof.CodProfissional.ToString)
                                    dictProfissionaisDasAgendas.Add(nomeAgenda, prof)
                                    prof = Nothing
                                Else
                                    Dim nomeUsuarioDoctors As String = ""
                                    Dim infoAgendaConfig As String = ""

                                    Dim agendaInfo As New mdlAgendaConfig
                                    ' agendas.ini supplies the agenda owner (DonoAgenda) and a
                                    ' pipe-separated description (InfoAgenda). Both default to ""
                                    ' when absent.
                                    nomeUsuarioDoctors = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", nomeAgenda, "DonoAgenda", "")
                                    infoAgendaConfig = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", nomeAgenda, "InfoAgenda", "")
                                    ' "Clínica geral|Pediatria" gives DescricaoAgenda "Clínica
                                    ' geral" and Especialidade "Pediatria". With fewer than two
                                    ' parts, both fields stay unset.
                                    Dim arr As String() = infoAgendaConfig.Split("|")
                                    If arr IsNot Nothing Then
                                        If UBound(arr) >= 1 Then
                                            agendaInfo.DescricaoAgenda = arr(0)
                                            agendaInfo.Especialidade = arr(1)
                                        End If
                                    End If

                                    agendaInfo.NomeAgenda = nomeAgenda
                                    agendaInfo.DonoAgenda = nomeUsuarioDoctors
                                    agendaInfo.AgendaMedica = False

                                    If nomeUsuarioDoctors <> "" Then
                                        ' DonoAgenda may list several users separated by commas.
                                        ' Only the first is used, so "USR1,USR2" resolves to USR1.
                                        Dim arrDono As String() = nomeUsuarioDoctors.Split(",")
                                        nomeUsuarioDoctors = arrDono(0)
                                    End If
                                    ' An owner entry containing "<" is not looked up as a
                                    ' professional.
                                    If nomeUsuarioDoctors <> "" AndAlso Not nomeUsuarioDoctors.Contains("<") Then
                                        profissional = New ClasseORMProfissionais
                                        profissional = getProfissional_By_Usuario(nomeUsuarioDoctors)
                                    End If

                                    Dim agendasInfoStrings As New List(Of mdlAgendaConfig)
                                    agendasInfoStrings.Add(agendaInfo)
                                    ' This column is rewritten for each agenda that has no
                                    ' professional, so after the loop it holds only the last such
                                    ' agenda's configuration.
                                    dr("DadosAgendasConfig") = JsonConvert.SerializeObject(agendasInfoStrings)

                                    Dim prof As CALROLIA.Model.mdlProfissional = New CALROLIA.Model.mdlProfissional(profissional)
                                    prof.Especialidade = prof.obtemEspecialidade(prof.CBOS)
                                    prof.Foto = ObterFotoDetalhePessoa(prof.CodProfissional.ToString)
                                    dictProfissionaisDasAgendas.Add(nomeAgenda, prof)
                                    prof = Nothing
                                End If
                                profissional = Nothing
                                Dim codProf As Integer = 0
                                codProf = getCodigoProfissional_ByUsuario(nomeAgenda)

                                'checar se paga por pré-consulta
                                If possuiAgendamentoHoje(colAgendamentosAtuais) Then
                                    Dim PermitirPreConsulta As Boolean = False
                                    Dim valorPermissao As String = ""
                                    valorPermissao = ObtemValorPermissaoAreaPaciente("PermissaoAreaPacientePreConsulta", "DADOS\areapaciente.ini", nomeAgenda.ToUpper)
                                    ' The permission value "-1" means enabled. Any other value, or
                                    ' a missing key (""), disables pre-consultation for this
                                    ' agenda.
                                    PermitirPreConsulta = IIf(valorPermissao = "-1", True, False)
                                    If PermitirPreConsulta Then
                                        Dim sFormatoAgenda As String = ""
                                        ' An agenda with a fixed pre-consultation format counts
                                        ' once, however many appointments it has today.
                                        sFormatoAgenda = cmdPreConsulta.ObtemFormatoFixoAgenda(nomeAgenda)
                                        PreConsultaHoje = True
                                        If sFormatoAgenda <> "" Then
                                            qtdPreConsultas += 1
                                        Else

                                            ' Without a fixed format, each of today's appointments
                                            ' is counted by its Tipo. "CONSULTA / RETORNO" adds
                                            ' one for each part that has a pre-consultation
                                            ' format. A single "CONSULTA" always adds 1.
                                            For Each ag As Orms.ClasseORMAgendaMedica In colAgendamentosAtuais
                                                If ag.Data = Now.ToString("dd/MM/yyyy") Then
                                                    Dim tipos As String() = ag.Tipo.Split("/")
                                                    If tipos.Length > 1 Then
                                                        Dim acao As String = ""
                                                        For Each tipo As String In tipos
                                                            acao = cmdPreConsulta.ObterFormatoPreConsultaTipoAtendimento(tipo.Trim)
                                                            If acao <> "" Then
                                                                qtdPreConsultas += 1
                                                            End If
                                                        Next

                                                    ElseIf tipos.Length = 1 Then
                                                        qtdPreConsultas += 1
                                                    End If
                                                End If
                                            Next
                                        End If

                                    End If
                                End If

                                'fim
                                '
                                ' NOVO ---> pegar o timeout de alteração e cancelamento de um agendamento

                                Dim ConfigPermiteAlterarAgenda As String = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", nomeAgenda, "LINKPermitiAlterarAgendamento", "1")
                                ' Both settings default to "1". Here they are kept as text, such
                                ' as
                                ' "LINKPermitiAlterarAgendamento=1;LINKHorasMaxPermitiAlterar=24".
                                ' The single-agenda commands store a typed mdlAgendaConfig
                                ' instead, so clients see two shapes.
                                Dim ConfigHorasMaxPermitiAlterar As String = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", nomeAgenda, "LINKHorasMaxPermitiAlterar", "1")
                                Dim valorConfiguracaoGrava As String = ""
                                valorConfiguracaoGrava = "LINKPermitiAlterarAgendamento=" & ConfigPermiteAlterarAgenda & ";" & "LINKHorasMaxPermitiAlterar=" & ConfigHorasMaxPermitiAlterar
                                dictPermitiAlterarAgendamento.Add(nomeAgenda, valorConfiguracaoGrava)

                                'fim

                                If colAgendamentosAtuais IsNot Nothing AndAlso colAgendamentosAtuais.Count > 0 Then
                                    dictAgendamentos.Add(nomeAgenda, colAgendamentosAtuais)
                                    colAgendamentosAtuais = Nothing
                                    colAgendamentosAtuais = New Collection
                                End If
                            End If
                        Next
                        ' The loop totals replace the earlier per-patient pre-consultation values.
                        dr("PreConsultaHoje") = PreConsultaHoje
                        dr("NumPreConsultasProximas") = qtdPreConsultas
                        dr("DictPermitiAlterarAgendamento") = JsonConvert.SerializeObject(dictPermitiAlterarAgendamento)
                        'Agendamentos de todas as agendas liberadas para o paciente
                        insereAgendamentosInfo_in_DataRow(dictAgendamentos, dr, nomeAgenda)
                        'Permissões das agendas do paciente
                        dr("Permissoes") = JsonConvert.SerializeObject(dictPermissoesAgenda)
                        'Dados dos profissionais das agendas
                        dr("DadosProfissionalAgenda") = JsonConvert.SerializeObject(dictProfissionaisDasAgendas)
                        ' "*" marks a result that spans every enabled agenda rather than a single
                        ' one.
                        dr("NomeAgenda") = "*"
                        dt.Rows.Add(dr)

                        ' The handles are released before serialization; the DataTable is already
                        ' complete and no longer needs them.
                        FinalizaDb()
                        Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(dt))
                    End If
                Catch ex As Exception
                    Debug.Print(ex.Message)
                    cmdAreaPaciente.LastEventHadError = True
                    cmdAreaPaciente.LastEventDescription = "erro; " & ex.Message
                    cmdAreaPaciente.LastErrorCode = Enumeracoes.eCodigoErroDorreVexAPI.eException
                    utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "cmdAreaPaciente", "getPacienteCompleto", "", ex.Message, "ERROR", ex.Message, "")
                    Return System.Text.Encoding.UTF8.GetBytes(cmdAreaPaciente.LastEventDescription)
                End Try
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the patient summary for one agenda. params(0) is the patient code and params(1) the
    ''' agenda or user name that InicializaDB opens. Appointments of the next 30 days,
    ''' pre-consultations, surveys and PDF prescriptions are tied to the professional resolved from
    ''' that name. The result is the JSON of a one-row table. Invalid input returns Nothing, and
    ''' exceptions are logged together with the last msgetapa step reached.
    ''' </summary>
    Protected Shared Function getPacienteCompleto(ByVal params() As String) As Byte()
        If params IsNot Nothing AndAlso params.Length >= 2 Then
            Dim codigoPaciente As String = ""
            Dim codigo As Integer = 0
            Dim nomeUsuario As String = ""
            Dim msgetapa As String = ""
            Try
                ' Verificações de sanidade
                msgetapa = "001"
                codigoPaciente = params(0)
                nomeUsuario = params(1)

                msgetapa = "002"
                If codigoPaciente <> "" AndAlso codigoPaciente <> "0" AndAlso IsNumeric(codigoPaciente) AndAlso nomeUsuario <> "" Then

                    ' Verificações de sanidade
                    msgetapa = "003"
                    If Integer.TryParse(codigoPaciente, codigo) = False Then
                        LastEventHadError = True
                        LastErrorCode = Enumeracoes.eCodigoErroDorreVexAPI.eConversaoDeParametroFalhou
                        LastEventDescription = "Erro ao converter codigo do paciente"
                        Return Nothing
                    End If

                    Dim msgErro As String = ""
                    msgetapa = "004"
                    ' Passing the name opens the general tables plus that agenda. A name rejected
                    ' by CaminhoDentroDaBase ends here with eErroAoAbrirBaseDeDadosNecessaria.
                    If InicializaDB(, nomeUsuario, , msgErro) = False Then
                        LastEventHadError = True
                        LastErrorCode = Enumeracoes.eCodigoErroDorreVexAPI.eErroAoAbrirBaseDeDadosNecessaria
                        LastEventDescription = "Erro ao inicializar banco de dados - " & msgErro
                        Return Nothing
                    End If

                    Dim dt As DataTable
                    Dim ormPaciente As New ClasseORMPacientes
                    Dim ormInfoPaciente As New ClasseORMInfoPaciente

                    msgetapa = "005"
                    If dbPaciente.GetById(ormPaciente, codigo) Then
                        msgetapa = "006"
                        dt = criaDtRetorno_PacienteCompleto()
                        Dim dr As DataRow = dt.NewRow
                        'Inserir no dr as infos do paciente
                        'Inserir no dr as infos dos agendamentos
                        dr("TEMFICHA") = True
                        msgetapa = "007"
                        If dbGuia.GetById(ormInfoPaciente, codigo) Then

                        End If



                        'Obter infos dos agendamentos do paciente
                        Dim colAgendamentos As New Collection
                        Dim sData As String = "DATA>='" & Now.ToString("dd/MM/yyyy") & "' AND DATA<='" & Now.AddDays(30).ToString("dd/MM/yyyy") & "'"
                        Dim sFiltro As String = "CODPACIENTE=" & codigoPaciente.ToString

                        msgetapa = "008"
                        insereORMPaciente_in_DataRow(ormPaciente, ormInfoPaciente, dr)
                        msgetapa = "009"
                        'les agendamentos do proximo mes


                        Dim dictAgendamentos As New Dictionary(Of String, Collection)
                        ' The dictionary always gets exactly one entry. If the filter succeeds
                        ' with no rows, the merge still runs and writes 0 appointments,
                        ' PossuiAgendamentoHoje False and an empty list "[]".
                        If dbAgendaMedica.GetByFilter(colAgendamentos, True, , "*", sData, sFiltro) Then
                            dictAgendamentos.Add(nomeUsuario, colAgendamentos)
                            msgetapa = "010"
                            insereAgendamentosInfo_in_DataRow(dictAgendamentos, dr, nomeUsuario)
                        Else
                            msgetapa = "011"
                            dr("NumAgendamentosProximos") = 0
                            dr("PossuiAgendamentoHoje") = False
                            dr("AgendamentoProximo") = Nothing
                        End If

                        dr("NomeAgenda") = nomeUsuario


                        ' Professional resolution: first by the agenda name, then through the
                        ' first DonoAgenda owner in agendas.ini. When both fail,
                        ' DadosProfissionalAgenda stays DBNull.
                        Dim profissional As New ClasseORMProfissionais
                        msgetapa = "018"
                        profissional = getProfissional_By_Usuario(nomeUsuario)
                        If profissional IsNot Nothing Then

                            Dim prof As CALROLIA.Model.mdlProfissional = New CALROLIA.Model.mdlProfissional(profissional)
                            prof.Especialidade = prof.obtemEspecialidade(prof.CBOS)
                            prof.Foto = ObterFotoDetalhePessoa(prof.CodProfissional.ToString)
                            Dim d As New Dictionary(Of String, CALROLIA.Model.mdlProfissional)
                            d.Add(nomeUsuario, prof)
                            dr("DadosProfissionalAgenda") = JsonConvert.SerializeObject(d)
                        Else

                            Dim nomeUsuarioDoctors As String = ""
                            Dim infoAgendaConfig As String = ""

                            Dim agendaInfo As New mdlAgendaConfig
                            nomeUsuarioDoctors = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", nomeUsuario, "DonoAgenda", "")
                            infoAgendaConfig = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", nomeUsuario, "InfoAgenda", "")
                            Dim arr As String() = infoAgendaConfig.Split("|")
                            If arr IsNot Nothing Then
                                If UBound(arr) >= 1 Then
                                    agendaInfo.DescricaoAgenda = arr(0)
                                    agendaInfo.Especialidade = arr(1)
                                End If
                            End If

                            agendaInfo.NomeAgenda = nomeUsuario
                            agendaInfo.DonoAgenda = nomeUsuarioDoctors
                            agendaInfo.AgendaMedica = False

                            If nomeUsuarioDoctors <> "" Then
                                Dim arrDono As String() = nomeUsuarioDoctors.Split(",")
                                nomeUsuarioDoctors = arrDono(0)
                            End If
                            If nomeUsuarioDoctors <> "" AndAlso Not nomeUsuarioDoctors.Contains("<") Then
                                profissional = New ClasseORMProfissionais
                                profissional = getProfissional_By_Usuario(nomeUsuarioDoctors)
                            End If

                            Dim agendasInfoStrings As New List(Of mdlAgendaConfig)
                            agendasInfoStrings.Add(agendaInfo)
                            dr("DadosAgendasConfig") = JsonConvert.SerializeObject(agendasInfoStrings)

                            If profissional IsNot Nothing Then
                                Dim prof As CALROLIA.Model.mdlProfissional = New CALROLIA.Model.mdlProfissional(profissional)
                                prof.Especialidade = prof.obtemEspecialidade(prof.CBOS)
                                prof.Foto = ObterFotoDetalhePessoa(prof.CodProfissional.ToString)
                                Dim d As New Dictionary(Of String, CALROLIA.Model.mdlProfissional)
                                d.Add(nomeUsuario, prof)
                                dr("DadosProfissionalAgenda") = JsonConvert.SerializeObject(d)
                            End If


                        End If
                        ' The resolved professional's Usuario, or else the agenda name, identifies
                        ' the professional for the survey code lookup and the MEDICO filter on
                        ' prescriptions.
                        Dim nomeProfOuUsuarioDoctors As String = If(profissional IsNot Nothing, profissional.Usuario, nomeUsuario)
                        Dim codProf As Integer = 0
                        msgetapa = "012"
                        codProf = getCodigoProfissional_ByUsuario(nomeProfOuUsuarioDoctors)
                        ' The merge above or the failure branch always sets this column, so the
                        ' comparison never sees DBNull.
                        If dr("PossuiAgendamentoHoje") = True Then
                            'novo
                            Dim PermitirPreConsulta As Boolean = False
                            Dim valorPermissao As String = ""
                            valorPermissao = ObtemValorPermissaoAreaPaciente("PermissaoAreaPacientePreConsulta", "DADOS\areapaciente.ini", nomeUsuario.ToUpper)
                            PermitirPreConsulta = IIf(valorPermissao = "-1", True, False)
                            If PermitirPreConsulta Then
                                Dim sFormatoAgenda As String = ""
                                sFormatoAgenda = cmdPreConsulta.ObtemFormatoFixoAgenda(nomeUsuario)
                                dr("PreConsultaHoje") = True
                                If sFormatoAgenda <> "" Then
                                    dr("NumPreConsultasProximas") = 1
                                Else

                                    ' Same counting rule as in getPacienteCompleto_ByCod, applied
                                    ' to this agenda's appointments for today.
                                    Dim qtdPreConsulta As Integer = 0
                                    For Each ag As Orms.ClasseORMAgendaMedica In colAgendamentos
                                        If ag.Data = Now.ToString("dd/MM/yyyy") Then
                                            Dim tipos As String() = ag.Tipo.Split("/")
                                            If tipos.Length > 1 Then
                                                Dim acao As String = ""
                                                For Each tipo As String In tipos
                                                    acao = cmdPreConsulta.ObterFormatoPreConsultaTipoAtendimento(tipo.Trim)
                                                    If acao <> "" Then
                                                        qtdPreConsulta = qtdPreConsulta + 1
                                                    End If
                                                Next

                                            ElseIf tipos.Length = 1 Then
                                                qtdPreConsulta = qtdPreConsulta + 1
                                            End If
                                        End If
                                    Next
                                    dr("NumPreConsultasProximas") = qtdPreConsulta
                                End If

                            Else
                                msgetapa = "014"
                                dr("PreConsultaHoje") = False
                                dr("NumPreConsultasProximas") = 0
                            End If
                        Else
                            msgetapa = "014.1"
                            dr("PreConsultaHoje") = False
                            dr("NumPreConsultasProximas") = 0
                        End If

                        'pesquisas
                        Dim colPesquisas As New Collection

                        Dim sCondWhere As String = "STATUS='E'"
                        ' Unlike the all-agenda summary, surveys here are limited to the
                        ' professional's code, which is 0 when the name is not a professional.
                        Dim sCondWhere2 As String = "CODPACIENTE=" & codigoPaciente.ToString &
                        " AND CODMEDICO=" & codProf.ToString &
                        " AND DATAHORA>='" & Now.AddDays(-30).ToString("yyyyMMdd") & "' AND DATAHORA<='" & Now.ToString("yyyyMMdd") & "'"

                        msgetapa = "015"
                        If dbPesquisa.GetByFilter(colPesquisas, True, , "*", sCondWhere, sCondWhere2) Then
                            If colPesquisas.Count > 0 Then
                                dr("NumPesquisasResponder") = colPesquisas.Count
                            End If

                        Else
                            dr("NumPesquisasResponder") = 0
                        End If


                        Dim colReceitas As New Collection
                        ' Prescriptions are active type 1 or 2 attachments of this patient
                        ' inserted in the last 30 days for this professional. Only PDFs with both
                        ' a path and a file name are counted.
                        sCondWhere = "STATUS='A' AND MEDICO='" & nomeProfOuUsuarioDoctors.ToString & "'"
                        sCondWhere2 = "CODPACIENTE=" & codigoPaciente.ToString &
                        " AND DATAINSERCAO>='" & Now.AddDays(-30).ToString("yyyyMMdd") & "' AND (TIPOANEXO=1 OR TIPOANEXO=2)"

                        msgetapa = "016"
                        If dbAnexos.GetByFilter(colReceitas, True, , "*", sCondWhere, sCondWhere2) Then
                            Dim col As Integer = 0
                            Dim ormAnexo As ClasseORMAnexos
                            For Each ormAnexo In colReceitas
                                If ormAnexo.CaminhoArquivo <> "" AndAlso ormAnexo.NomeArquivo <> "" AndAlso ormAnexo.NomeArquivo.ToString.ToLower.Contains(".pdf") Then col = col + 1
                            Next
                            dr("NumReceitasGeradas") = col
                        Else
                            dr("NumReceitasGeradas") = 0
                        End If

                        msgetapa = "017"
                        ' The agenda's whole areapaciente.ini section is returned under the agenda
                        ' name as it was given, while the section itself is looked up in upper
                        ' case.
                        Dim permissoes2 As String = Globals.GetIniValor("DADOS\areapaciente.ini", nomeUsuario.ToUpper, "*")
                        Dim dictPermissoes As New Dictionary(Of String, String)
                        dictPermissoes.Add(nomeUsuario, permissoes2)
                        dr("Permissoes") = JsonConvert.SerializeObject(dictPermissoes)

                        'Obter configuração do check-in
                        msgetapa = "019"
                        Dim configCheckinString As String = Globals.GetIniValor("Doctors.ini", "DadosCheckin", "*")
                        If configCheckinString = "" Then
                            configCheckinString = "[DadosCheckin].CHECKINNomeClinica=" & vbCrLf & "[DadosCheckin].CHECKINMenssagem=Agradecemos sua presença" & vbCrLf & "[DadosCheckin].CHECKINPedirCPF=1" & vbCrLf & "[DadosCheckin].CHECKINPedirTelefone=1" & vbCrLf & "[DadosCheckin].CHECKINCaminhoLogo=" & vbCrLf & "[DadosCheckin].CHECKINTempoLiberado=30" & vbCrLf & "[DadosCheckin].CHECKINTolerancia=15" & vbCrLf & "[DadosCheckin].CHECKINNCCheckin=0" & vbCrLf & "[DadosCheckin].CHECKINNCTolerancia=0" & vbCrLf & "[DadosCheckin].CHECKINHabilitado=1" & vbCrLf
                        End If

                        dr("DadosConfigCheckin") = configCheckinString

                        Dim clinicaString As String = ""
                        msgetapa = "020"
                        clinicaString = Globals.GetIniValor("Doctors.ini", "Empresa", "*")
                        dr("DadosClinica") = clinicaString

                        ' NOVO ---> pegar o timeout de alteração e cancelamento de um agendamento
                        Dim ConfigPermiteAlterarAgenda As String = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", nomeUsuario, "LINKPermitiAlterarAgendamento", "1")
                        Dim ConfigHorasMaxPermitiAlterar As String = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", nomeUsuario, "LINKHorasMaxPermitiAlterar", "1")
                        Dim dictPermitiAlterarAgendamento As New Dictionary(Of String, mdlAgendaConfig)
                        Dim valorConfiguracaoGrava As New mdlAgendaConfig
                        valorConfiguracaoGrava.LINKPermitiAlterarAgendamento = IIf(ConfigPermiteAlterarAgenda = "1", True, False)
                        ' Integer.Parse throws on a non-numeric LINKHorasMaxPermitiAlterar, and
                        ' the request then ends in the exception handler. The default "1" gives a
                        ' one-hour limit.
                        valorConfiguracaoGrava.LINKHorasMaxPermitiAlterar = Integer.Parse(ConfigHorasMaxPermitiAlterar)

                        dictPermitiAlterarAgendamento.Add(nomeUsuario, valorConfiguracaoGrava)
                        dr("DictPermitiAlterarAgendamento") = JsonConvert.SerializeObject(dictPermitiAlterarAgendamento)
                        'FIM

                        dt.Rows.Add(dr)

                        ' The handles are released only on this success path. The early returns
                        ' and the exception path leave them open for InicializaDB to reuse.
                        FinalizaDb()
                        Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(dt))


                    End If
                End If
            Catch ex As Exception
                utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "cmdAreaPaciente", "getPacienteCompleto", msgetapa, ex.Message, "ERROR", ex.Message, "")
                Debug.Print(ex.Message)
                cmdAreaPaciente.LastEventHadError = True
                cmdAreaPaciente.LastEventDescription = "erro; " & ex.Message
                cmdAreaPaciente.LastErrorCode = Enumeracoes.eCodigoErroDorreVexAPI.eException
                Return System.Text.Encoding.UTF8.GetBytes(cmdAreaPaciente.LastEventDescription)
            End Try
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Turns the DadosCheckin section of Doctors.ini into the JSON of a one-row table with typed
    ''' columns. The logo file named in the settings is embedded as Base64 in CHECKINLogo. Errors
    ''' are rethrown to the caller, which ExecutaTarefaDorreVex converts into error text.
    ''' </summary>
    Public Shared Function getCheckinConfig() As String
        Try
            Dim dt As New DataTable
            dt.Columns.Add("CHECKINNomeClinica", GetType(String))
            dt.Columns.Add("NumeroDeSerieCliente", GetType(String))
            dt.Columns.Add("CHECKINMenssagem", GetType(String))
            dt.Columns.Add("CHECKINPedirCPF", GetType(Boolean))
            dt.Columns.Add("CHECKINPedirTelefone", GetType(Boolean))
            dt.Columns.Add("CHECKINCaminhoLogo", GetType(String))
            dt.Columns.Add("CHECKINTempoLiberado", GetType(Integer))
            dt.Columns.Add("CHECKINTolerancia", GetType(Integer))
            dt.Columns.Add("CHECKINNCCheckin", GetType(String))
            dt.Columns.Add("CHECKINNCTolerancia", GetType(Boolean))
            dt.Columns.Add("CHECKINHabilitado", GetType(Boolean))
            dt.Columns.Add("CHECKINQrCodeDinamico", GetType(Boolean))
            dt.Columns.Add("CHECKINLogo", GetType(String))

            Dim dr As DataRow = dt.NewRow
            Dim configCheckinString As String = Globals.GetIniValor("Doctors.ini", "DadosCheckin", "*")
            ' The section is split on line feeds. Any carriage return left on a value is stripped
            ' below.
            Dim sDadosCheckin As String() = configCheckinString.Split(Chr(10))
            If sDadosCheckin.Length > 0 Then
                Dim caminhoLogo As String = ""
                Dim configName As String = ""
                Dim configValue As String = ""
                For Each vLinha As String In sDadosCheckin
                    If vLinha <> "" Then
                        ' "[DadosCheckin].CHECKINTolerancia=15\r" becomes the name
                        ' "CHECKINTolerancia" and the value "15". A line without "=" throws on the
                        ' index, and a value that itself contains "=" is cut at that sign.
                        vLinha = vLinha.Replace("[DadosCheckin].", "")
                        configName = vLinha.Split("=")(0)
                        configValue = vLinha.Split("=")(1)

                        configValue = configValue.Replace(vbCrLf, "").Replace(Chr(10), "").Replace(Chr(13), "").Trim()
                        If configName = "CHECKINCaminhoLogo" Then
                            caminhoLogo = configValue
                        End If
                        ' The two time settings are parsed as integer minutes, and a non-numeric
                        ' value throws. The listed flags become True only for "1"; any other
                        ' value, such as "0" or "sim", becomes False.
                        If configName = "CHECKINTempoLiberado" OrElse configName = "CHECKINTolerancia" Then
                            dr(configName) = Integer.Parse(configValue.Replace(vbCrLf, "").Replace(Chr(10), "").Replace(Chr(13), "").Trim())
                        ElseIf configName = "CHECKINPedirCPF" OrElse configName = "CHECKINPedirTelefone" OrElse configName = "CHECKINNCTolerancia" OrElse configName = "CHECKINHabilitado" OrElse configName = "CHECKINQrCodeDinamico" Then
                            If configValue = "1" Then
                                dr(configName) = True
                            Else
                                dr(configName) = False
                            End If
                        Else
                            ' Names that are not columns of the table are ignored.
                            ' CHECKINNCCheckin is declared as a String column, so it arrives here
                            ' and is kept as text.
                            If dt.Columns.Contains(configName) Then
                                dr(configName) = configValue.Replace(vbCrLf, "").Replace(Chr(10), "").Replace(Chr(13), "").Trim()
                            End If
                        End If

                    End If
                Next

                ' "@dirsistema" in the logo path is replaced by the system folder. Because the
                ' path is lower-cased first, the rest of the path is also lower case.
                If caminhoLogo <> "" Then
                    Try
                        If caminhoLogo.ToLower.Contains("@dirsistema") Then
                            caminhoLogo = caminhoLogo.ToLower.Replace("@dirsistema", DiretorioSistema)
                        End If
                        ' A missing or unreadable logo file is ignored, and CHECKINLogo then stays
                        ' empty.
                        Dim btyeLogo As Byte() = IO.File.ReadAllBytes(caminhoLogo)
                        'Conversão
                        Dim logoEmBase64 As String = Convert.ToBase64String(btyeLogo)
                        dr("CHECKINLogo") = logoEmBase64
                    Catch

                    End Try
                End If
                dt.Rows.Add(dr)
            End If

            Return JsonConvert.SerializeObject(dt)


        Catch ex As Exception
            ' The exception is rethrown unchanged, so callers receive the original error.
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Builds the patient summary around one appointment. params(0) is the appointment id in the
    ''' agenda table and params(1) the agenda name. The appointment supplies the patient code and
    ''' today's flag, and the patient data and counters are added only when the appointment has a
    ''' patient record. The result is the JSON of a one-row table. Invalid input returns Nothing,
    ''' and exceptions are logged with the last step reached.
    ''' </summary>
    Public Shared Function getPacienteCompleto_ByAgendamento(ByVal params() As String) As Byte()
        If params IsNot Nothing AndAlso params.Length >= 2 Then
            Dim msgetapa As String = ""
            Try
                Dim sCodigoAgendamento As String = ""
                Dim codigoAgendamento As Integer = 0
                Dim nomeAgendaUsuario As String = ""

                ' Verificações de sanidade
                msgetapa = "001"
                sCodigoAgendamento = params(0)
                nomeAgendaUsuario = params(1)

                msgetapa = "002"
                If sCodigoAgendamento <> "" AndAlso sCodigoAgendamento <> "0" AndAlso IsNumeric(sCodigoAgendamento) AndAlso nomeAgendaUsuario <> "" Then

                    ' Verificações de sanidade
                    msgetapa = "003"
                    If Integer.TryParse(sCodigoAgendamento, codigoAgendamento) = False Then
                        LastEventHadError = True
                        LastErrorCode = Enumeracoes.eCodigoErroDorreVexAPI.eConversaoDeParametroFalhou
                        LastEventDescription = "Erro ao converter codigo do agendamento"
                        Return Nothing
                    End If

                    Dim msgErro As String = ""
                    msgetapa = "004"
                    If InicializaDB(, nomeAgendaUsuario, , msgErro) = False Then
                        LastEventHadError = True
                        LastErrorCode = Enumeracoes.eCodigoErroDorreVexAPI.eErroAoAbrirBaseDeDadosNecessaria
                        LastEventDescription = "Erro ao inicializar banco de dados - " & msgErro
                        Return Nothing
                    End If

                    Dim dt As DataTable
                    Dim ormPaciente As New ClasseORMPacientes
                    Dim ormInfoPaciente As New ClasseORMInfoPaciente

                    Dim ormAgMedica As New Orms.ClasseORMAgendaMedica

                    msgetapa = "005"
                    ' The id is looked up in the agenda opened just above. An id that is not found
                    ' skips the row entirely and leads to FinalizaDb and Nothing.
                    If dbAgendaMedica.GetById(ormAgMedica, codigoAgendamento) Then
                        If ormAgMedica IsNot Nothing Then

                            msgetapa = "006"
                            dt = criaDtRetorno_PacienteCompleto()

                            ' The agenda name is written onto the appointment so that the
                            ' serialized list tells the client which agenda it came from.
                            ormAgMedica.NomeAgenda = nomeAgendaUsuario
                            Dim lista As New List(Of Orms.ClasseORMAgendaMedica)
                            lista.Add(ormAgMedica)

                            msgetapa = "007"
                            Dim dr As DataRow = dt.NewRow

                            'Inserir no dr as infos dos agendamentos
                            msgetapa = "008"
                            ' The appointment columns describe just this appointment: a count of
                            ' 1, today's flag from its dd/MM/yyyy date, and a one-element list.
                            dr("NumAgendamentosProximos") = 1
                            dr("PossuiAgendamentoHoje") = IIf(ormAgMedica.Data = Now.ToString("dd/MM/yyyy"), True, False)
                            dr("AgendamentoProximo") = JsonConvert.SerializeObject(lista)
                            dr("NomeAgenda") = nomeAgendaUsuario


                            Dim profissional As New ClasseORMProfissionais

                            msgetapa = "020"
                            profissional = getProfissional_By_Usuario(nomeAgendaUsuario)
                            If profissional IsNot Nothing Then
                                Dim prof As CALROLIA.Model.mdlProfissional = New CALROLIA.Model.mdlProfissional(profissional)
                                prof.Especialidade = prof.obtemEspecialidade(prof.CBOS)
                                prof.Foto = ObterFotoDetalhePessoa(prof.CodProfissional.ToString)
                                Dim d As New Dictionary(Of String, CALROLIA.Model.mdlProfissional)
                                d.Add(nomeAgendaUsuario, prof)
                                msgetapa = "021"
                                dr("DadosProfissionalAgenda") = JsonConvert.SerializeObject(d)
                            Else
                                'A AGENDA É DE UM USUÁRIO 'COMUM' E NAO ESTA RELACIONAD A UM PROFISSIONAL (EX: RECEPCAO01)
                                'AS INFORMAÇÕES CONTIDAS AQUI SÃO AS INFORMAÇÕES DO ARQUIVO DE CONFIGURAÇÃO DA AGENDA E DEVE SER TRANSFORMADA EM UMA "ClasseORMProfissionais"
                                'Dados: Nome Agenda / Especialidade / descrição da agenda e etc.
                                Dim nomeUsuarioDoctors As String = ""
                                Dim infoAgendaConfig As String = ""

                                Dim agendaInfo As New mdlAgendaConfig
                                nomeUsuarioDoctors = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", nomeAgendaUsuario, "DonoAgenda", "")
                                infoAgendaConfig = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", nomeAgendaUsuario, "InfoAgenda", "")
                                Dim arr As String() = infoAgendaConfig.Split("|")
                                If arr IsNot Nothing Then
                                    If UBound(arr) >= 1 Then
                                        agendaInfo.DescricaoAgenda = arr(0)
                                        agendaInfo.Especialidade = arr(1)
                                    End If
                                End If

                                agendaInfo.NomeAgenda = nomeAgendaUsuario
                                agendaInfo.DonoAgenda = nomeUsuarioDoctors
                                agendaInfo.AgendaMedica = False

                                If nomeUsuarioDoctors <> "" Then
                                    Dim arrDono As String() = nomeUsuarioDoctors.Split(",")
                                    nomeUsuarioDoctors = arrDono(0)
                                End If
                                If nomeUsuarioDoctors <> "" AndAlso Not nomeUsuarioDoctors.Contains("<") Then
                                    profissional = New ClasseORMProfissionais
                                    profissional = getProfissional_By_Usuario(nomeUsuarioDoctors)
                                End If

                                Dim agendasInfoStrings As New List(Of mdlAgendaConfig)
                                agendasInfoStrings.Add(agendaInfo)
                                dr("DadosAgendasConfig") = JsonConvert.SerializeObject(agendasInfoStrings)

                                If profissional IsNot Nothing Then
                                    Dim prof As CALROLIA.Model.mdlProfissional = New CALROLIA.Model.mdlProfissional(profissional)
                                    prof.Especialidade = prof.obtemEspecialidade(prof.CBOS)
                                    prof.Foto = ObterFotoDetalhePessoa(prof.CodProfissional.ToString)
                                    Dim d As New Dictionary(Of String, CALROLIA.Model.mdlProfissional)
                                    d.Add(nomeAgendaUsuario, prof)
                                    dr("DadosProfissionalAgenda") = JsonConvert.SerializeObject(d)
                                End If
                            End If
                            ' The resolved professional's Usuario, or else the agenda name, drives
                            ' the survey code and the prescription MEDICO filter below.
                            Dim nomeProfOuUsuarioDoctors As String = If(profissional IsNot Nothing, profissional.Usuario, nomeAgendaUsuario)

                            msgetapa = "009"
                            If ormAgMedica.TemFicha Then    'mudei de objectValue = true para diferente de falso, porque o atributo temficha não é booleano
                                Dim codPaciente As Long = 0
                                codPaciente = ormAgMedica.CodPaciente
                                msgetapa = "010"
                                ' When the appointment has a patient record but the patient code
                                ' is not found, TEMFICHA and the counters stay DBNull. When there
                                ' is no record at all, the Else branch writes False and zeros.
                                If dbPaciente.GetById(ormPaciente, codPaciente) Then
                                    dr("TEMFICHA") = True

                                    msgetapa = "011"
                                    If dbGuia.GetById(ormInfoPaciente, codPaciente) Then

                                    End If

                                    msgetapa = "012"
                                    insereORMPaciente_in_DataRow(ormPaciente, ormInfoPaciente, dr)

                                    Dim codProf As Integer = 0
                                    codProf = getCodigoProfissional_ByUsuario(nomeProfOuUsuarioDoctors)

                                    Dim PermitirPreConsulta As Boolean = False
                                    Dim valorPermissao As String = ""
                                    valorPermissao = ObtemValorPermissaoAreaPaciente("PermissaoAreaPacientePreConsulta", "DADOS\areapaciente.ini", nomeAgendaUsuario.ToUpper)
                                    PermitirPreConsulta = IIf(valorPermissao = "-1", True, False)
                                    ' Pre-consultation needs both the agenda permission "-1" and
                                    ' an appointment dated today. For example, a permitted
                                    ' appointment tomorrow gives PreConsultaHoje False and 0.
                                    If PermitirPreConsulta AndAlso ormAgMedica.Data = Now.ToString("dd/MM/yyyy") Then
                                        Dim sFormatoAgenda As String = ""
                                        sFormatoAgenda = cmdPreConsulta.ObtemFormatoFixoAgenda(nomeAgendaUsuario)
                                        dr("PreConsultaHoje") = True
                                        If sFormatoAgenda <> "" Then
                                            dr("NumPreConsultasProximas") = 1
                                        Else

                                            ' With Tipo "CONSULTA / EXAME", each part that has a
                                            ' pre-consultation format adds one to the count. A
                                            ' single Tipo gives 1.
                                            Dim tipos As String() = ormAgMedica.Tipo.Split("/")
                                            If tipos.Length > 1 Then
                                                Dim qtdPreConsulta As Integer = 0
                                                Dim acao As String = ""
                                                For Each tipo As String In tipos
                                                    acao = cmdPreConsulta.ObterFormatoPreConsultaTipoAtendimento(tipo.Trim)
                                                    If acao <> "" Then
                                                        qtdPreConsulta = qtdPreConsulta + 1
                                                    End If
                                                Next
                                                dr("NumPreConsultasProximas") = qtdPreConsulta

                                            ElseIf tipos.Length = 1 Then
                                                dr("NumPreConsultasProximas") = 1
                                            End If
                                        End If

                                    Else
                                        msgetapa = "015"
                                        dr("PreConsultaHoje") = False
                                        dr("NumPreConsultasProximas") = 0
                                    End If

                                    Dim colPesquisas As New Collection
                                    Dim sCondWhere As String = "STATUS='E'"
                                    ' Surveys with STATUS 'E' for this patient and professional
                                    ' code, dated from 30 days ago through today. If the filter
                                    ' succeeds with no rows, the column stays DBNull.
                                    Dim sCondWhere2 As String = "CODPACIENTE=" & codPaciente.ToString &
                                        " AND CODMEDICO=" & codProf.ToString &
                                        " AND DATAHORA>='" & Now.AddDays(-30).ToString("yyyyMMdd") & "' AND DATAHORA<='" & Now.ToString("yyyyMMdd") & "'"

                                    msgetapa = "016"
                                    If dbPesquisa.GetByFilter(colPesquisas, True, , "*", sCondWhere, sCondWhere2) Then
                                        If colPesquisas.Count > 0 Then
                                            dr("NumPesquisasResponder") = colPesquisas.Count
                                        End If
                                    Else
                                        dr("NumPesquisasResponder") = 0
                                    End If

                                    Dim colReceitas As New Collection
                                    ' Only PDF attachments with both a file name and a path are
                                    ' counted, as in getPacienteCompleto.
                                    sCondWhere = "STATUS='A' AND MEDICO='" & nomeProfOuUsuarioDoctors.ToString & "'"
                                    sCondWhere2 = "CODPACIENTE=" & codPaciente.ToString &
                                        " AND DATAINSERCAO>='" & Now.AddDays(-30).ToString("yyyyMMdd") & "' AND (TIPOANEXO=1 OR TIPOANEXO=2)"

                                    msgetapa = "017"
                                    If dbAnexos.GetByFilter(colReceitas, True, , "*", sCondWhere, sCondWhere2) Then
                                        Dim col As Integer = 0
                                        Dim ormAnexo As ClasseORMAnexos
                                        For Each ormAnexo In colReceitas
                                            If ormAnexo.CaminhoArquivo <> "" AndAlso ormAnexo.NomeArquivo <> "" AndAlso ormAnexo.NomeArquivo.ToString.ToLower.Contains(".pdf") Then col = col + 1
                                        Next
                                        dr("NumReceitasGeradas") = col
                                    Else
                                        dr("NumReceitasGeradas") = 0
                                    End If
                                End If
                            Else
                                ' Without a patient record the counters are written as explicit
                                ' False and zeros, so the client gets no DBNull here.
                                msgetapa = "018"
                                dr("TEMFICHA") = False
                                dr("PreConsultaHoje") = False
                                dr("NumPreConsultasProximas") = 0
                                dr("NumPesquisasResponder") = 0
                                dr("NumReceitasGeradas") = 0
                            End If

                            msgetapa = "019"
                            Dim permissoes2 As String = Globals.GetIniValor("DADOS\areapaciente.ini", nomeAgendaUsuario.ToUpper, "*")
                            Dim dictPermissoes As New Dictionary(Of String, String)
                            dictPermissoes.Add(nomeAgendaUsuario, permissoes2)
                            dr("Permissoes") = JsonConvert.SerializeObject(dictPermissoes)

                            'Obter configuração do check-in
                            msgetapa = "022"
                            Dim configCheckinString As String = Globals.GetIniValor("Doctors.ini", "DadosCheckin", "*")
                            If configCheckinString = "" Then
                                configCheckinString = "[DadosCheckin].CHECKINNomeClinica=" & vbCrLf & "[DadosCheckin].CHECKINMenssagem=Agradecemos sua presença" & vbCrLf & "[DadosCheckin].CHECKINPedirCPF=1" & vbCrLf & "[DadosCheckin].CHECKINPedirTelefone=1" & vbCrLf & "[DadosCheckin].CHECKINCaminhoLogo=" & vbCrLf & "[DadosCheckin].CHECKINTempoLiberado=30" & vbCrLf & "[DadosCheckin].CHECKINTolerancia=15" & vbCrLf & "[DadosCheckin].CHECKINNCCheckin=0" & vbCrLf & "[DadosCheckin].CHECKINNCTolerancia=0" & vbCrLf & "[DadosCheckin].CHECKINHabilitado=1" & vbCrLf
                            End If

                            dr("DadosConfigCheckin") = configCheckinString

                            Dim clinicaString As String = ""

                            msgetapa = "023"
                            clinicaString = Globals.GetIniValor("Doctors.ini", "Empresa", "*")
                            dr("DadosClinica") = clinicaString


                            ' NOVO ---> pegar o timeout de alteração e cancelamento de um agendamento
                            Dim ConfigPermiteAlterarAgenda As String = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", nomeAgendaUsuario, "LINKPermitiAlterarAgendamento", "1")
                            Dim ConfigHorasMaxPermitiAlterar As String = UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", nomeAgendaUsuario, "LINKHorasMaxPermitiAlterar", "1")
                            Dim dictPermitiAlterarAgendamento As New Dictionary(Of String, mdlAgendaConfig)
                            Dim valorConfiguracaoGrava As New mdlAgendaConfig
                            valorConfiguracaoGrava.LINKPermitiAlterarAgendamento = IIf(ConfigPermiteAlterarAgenda = "1", True, False)
                            valorConfiguracaoGrava.LINKHorasMaxPermitiAlterar = Integer.Parse(ConfigHorasMaxPermitiAlterar)

                            dictPermitiAlterarAgendamento.Add(nomeAgendaUsuario, valorConfiguracaoGrava)
                            dr("DictPermitiAlterarAgendamento") = JsonConvert.SerializeObject(dictPermitiAlterarAgendamento)
                            'FIM

                            msgetapa = "024"

                            dt.Rows.Add(dr)

                            ' This success path returns without calling FinalizaDb; the tables
                            ' stay open and InicializaDB reuses them on the next call.
                            Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(dt))

                        End If
                    End If
                    ' Reached when the appointment is not found.
                    FinalizaDb()
                End If
            Catch ex As Exception
                utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "cmdAreaPaciente", "getPacienteCompleto_ByAgendamento", msgetapa, ex.Message, "ERROR", ex.Message, "")
                Debug.Print(ex.Message)
                cmdAreaPaciente.LastEventHadError = True
                cmdAreaPaciente.LastEventDescription = "erro; " & ex.Message
                cmdAreaPaciente.LastErrorCode = Enumeracoes.eCodigoErroDorreVexAPI.eException
                Return System.Text.Encoding.UTF8.GetBytes(cmdAreaPaciente.LastEventDescription)
            End Try
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads one key from the agenda's section. GetIniValor returns the section as lines of the
    ''' form "[SECTION].Key=Value", and this method returns the value of the first line whose key
    ''' matches, or "" when none does. A non-empty line without "=" or "." throws on the index, and
    ''' the exception propagates to the caller.
    ''' </summary>
    Private Shared Function ObtemValorPermissaoAreaPaciente(nomeChave As String, INI As String, nomeAgenda As String) As String
        Dim strPermissoes As String = ""
        strPermissoes = Globals.GetIniValor(INI, nomeAgenda, "*")
        If strPermissoes <> "" Then
            Dim arrPerm As String() = strPermissoes.Split(vbCrLf)
            If arrPerm.Length > 0 Then
                For Each vLinha As String In arrPerm
                    If vLinha <> "" Then
                        Dim vConfigName As String = ""
                        Dim vConfigValue As String = ""
                        vConfigName = vLinha.Split("=")(0)
                        vConfigValue = vLinha.Split("=")(1)
                        ' For "[AGENDA1].PermissaoAreaPacientePreConsulta=-1", the text after the
                        ' first "." is kept, and "-1" is returned once the trimmed key matches.
                        vConfigName = vConfigName.Split(".")(1) 'Retirando o nome da agenda
                        If vConfigName <> "" Then
                            If vConfigName.Trim = nomeChave.Trim Then
                                Return vConfigValue
                            End If

                        End If
                    End If
                Next
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Lists a patient's PDF attachments. The parameters are code, start date, end date and an
    ''' optional user name. Errors are returned as a JSON Tuple such as {"Item1":400,"Item2":"..."},
    ''' and success as (200, "OK", table JSON). No matching attachments, fewer than three parameters
    ''' or an exception all return Nothing; an exception also sets the LastEvent fields.
    ''' </summary>
    Public Shared Function getAnexos(ByVal params As String()) As Byte()
        Try
            If params IsNot Nothing AndAlso params.Length >= 3 Then
                Dim codPaciente As String = ""
                Dim codigo As Integer = 0
                Dim usuario As String = ""
                Dim dtInicial As String = ""
                Dim dtFinal As String = ""

                ' Verificações de sanidade
                codPaciente = params(0)
                dtInicial = params(1)
                dtFinal = params(2)
                If params.Length > 3 Then
                    usuario = params(3)
                End If
                If codPaciente = "" Then
                    ' An empty code is answered with a 400 tuple rather than Nothing, so the
                    ' client receives a readable error.
                    Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New Tuple(Of Integer, String)(400, "Erro: Parametros da requisição incorretos")))
                End If

                If Integer.TryParse(codPaciente, codigo) = False Then
                    Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New Tuple(Of Integer, String)(400, "Erro: Não foi possível converter os dados")))
                End If

                ' The dates and the user name are placed between quotes in the filter, so any
                ' value containing "'" is rejected with a 400 tuple.
                If InStr(dtInicial, "'") > 0 OrElse InStr(dtFinal, "'") > 0 OrElse InStr(usuario, "'") > 0 Then
                    Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New Tuple(Of Integer, String)(400, "Erro: Parametros da requisição incorretos")))
                End If

                ' A missing start date defaults to 30 days ago and a missing end date to today,
                ' both in the yyyyMMdd form compared against DATAINSERCAO.
                If dtInicial = "" Then
                    dtInicial = Now.AddDays(-30).ToString("yyyyMMdd")
                End If

                If dtFinal = "" Then
                    dtFinal = Now.ToString("yyyyMMdd")
                End If
                Dim msgErro As String = ""
                ' A failing database open reports a generic 400 to the client. The detailed
                ' message in msgErro is not passed on.
                If InicializaDB(, , , msgErro) = False Then
                    LastEventHadError = True
                    LastErrorCode = Enumeracoes.eCodigoErroDorreVexAPI.eErroAoAbrirBaseDeDadosNecessaria
                    LastEventDescription = "Erro ao inicializar banco de dados"
                    Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New Tuple(Of Integer, String)(400, "Erro: problemas no servidor")))
                End If

                'Criar condição WHERE do btrieve de acordo com o que foi passado
                Dim sCondWhere As String = ""
                Dim sCondWhere2 As String = ""
                ' With a user name the filter adds MEDICO; without one, attachments of any
                ' professional for the patient are returned.
                If usuario <> "" Then
                    sCondWhere = "STATUS='A' AND MEDICO='" & usuario & "'"
                    sCondWhere2 = "DATAINSERCAO>='" & dtInicial & "' AND DATAINSERCAO<='" & dtFinal & "' AND CODPACIENTE=" & codPaciente
                Else
                    sCondWhere = "STATUS='A' AND CODPACIENTE=" & codPaciente.ToString
                    sCondWhere2 = "DATAINSERCAO>='" & dtInicial & "' AND DATAINSERCAO<='" & dtFinal & "'"

                End If

                Dim colAnexos As New Collection
                If dbAnexos.GetByFilter(colAnexos, True, , "*", sCondWhere, sCondWhere2) Then
                    If colAnexos IsNot Nothing And colAnexos.Count > 0 Then
                        Dim ormProfissional As New ClasseORMProfissionais
                        Dim dt As DataTable = criaDtRetorno_Anexo()
                        'Encontrando as informaçoes do profissional de forma mais rapida
                        If usuario <> "" Then
                            ' The professional is resolved once, from the given user name or else
                            ' from the first attachment's Medico. The resulting name is applied to
                            ' every row, even when later attachments name another professional.
                            ormProfissional = getProfissional_By_Usuario(usuario)
                        Else
                            Dim strCodigo As String = ""
                            Dim ormAnexos As New ClasseORMAnexos
                            ormAnexos = colAnexos.Item(1)
                            If ormAnexos IsNot Nothing Then
                                If ormAnexos.Medico <> "" Then
                                    ormProfissional = getProfissional_By_Usuario(ormAnexos.Medico)
                                End If
                            End If

                        End If
                        'Adicionar as informaçoes encontradas em dois objetos, o primeiro o ormAnexos, se essa lista um dia tiver outros objetos, sera necessario criar um objeto auxiliar
                        For Each OrmAnexos As ClasseORMAnexos In colAnexos
                            ' Only attachments with a file name, a path and ".pdf" in the name
                            ' become rows. If none qualify, the result is still 200 with an empty
                            ' table.
                            If OrmAnexos.NomeArquivo <> "" AndAlso OrmAnexos.CaminhoArquivo <> "" AndAlso OrmAnexos.NomeArquivo.ToString.ToLower.Contains(".pdf") Then
                                Dim dr As DataRow = dt.NewRow
                                insereORMAnexo_in_DataRow(OrmAnexos, dr)
                                dr("NomeCompletoProfissional") = If(ormProfissional IsNot Nothing, ormProfissional.NomeProfissional, "")
                                dt.Rows.Add(dr)
                            End If
                        Next

                        ' The table is serialized separately and nested as the string Item3 of the
                        ' tuple, so clients must parse it a second time.
                        Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New Tuple(Of Integer, String, String)(200, "OK", Newtonsoft.Json.JsonConvert.SerializeObject(dt))))
                    End If
                End If
            End If
        Catch ex As Exception
            LastEventHadError = True
            LastEventDescription = "erro; " & ex.Message
            LastErrorCode = Enumeracoes.eCodigoErroDorreVexAPI.eException
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the About HTML page as UTF-8 bytes. The file path comes from the AREA_PACIENTE
    ''' section of areapaciente.ini, and any failure, including an empty path, returns Nothing
    ''' without setting the LastEvent fields.
    ''' </summary>
    Public Shared Function getHtmlAbout() As Byte()
        Try
            Dim caminho As String = "\Dados\areapaciente.ini"
            Dim caminhoHtml As String = ""
            caminhoHtml = Globals.GetIniValor(caminho, "AREA_PACIENTE", "CaminhoHTMLAbout")
            If caminhoHtml <> "" Then
                ' GetIniValor returns the line as "CaminhoHTMLAbout=path", so the text after the
                ' first "=" is the path.
                caminhoHtml = caminhoHtml.Split("=")(1)
                caminhoHtml = caminhoHtml.Trim
            End If
            Dim paginaHTML As String = ""
            If caminhoHtml.ToUpper.Contains("@DIRSISTEMA") Then
                ' "@DIRSISTEMA" is replaced in any letter case by the system folder, for example
                ' "@dirsistema\about.html".
                caminhoHtml = Replace(caminhoHtml, "@DIRSISTEMA", DiretorioSistema, 1, -1, CompareMethod.Text)
            End If
            ' An empty or missing path throws here, and the empty Catch turns that into the
            ' Nothing result.
            paginaHTML = System.IO.File.ReadAllText(caminhoHtml)
            Return System.Text.Encoding.UTF8.GetBytes(paginaHTML)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' One column per member name that ClasseORMAnexos reports, plus NomeCompletoProfissional. The
    ''' columns carry no explicit type, so the DataTable gives them the String default.
    ''' </summary>
    Private Shared Function criaDtRetorno_Anexo() As DataTable
        Dim dt As New DataTable

        Dim ormAnexos As New ClasseORMAnexos
        Dim sMembrosAnexos As String() = ormAnexos.ObtemMembros()

        For Each sCampo As String In sMembrosAnexos
            dt.Columns.Add(sCampo)
        Next
        dt.Columns.Add("NomeCompletoProfissional", GetType(String))

        Return dt
    End Function
    ''' <summary>
    ''' Result schema shared by the three patient commands: TEMFICHA, every patient member, every
    ''' guia member except its CODPACIENTE, then the aggregate and JSON-text columns that the
    ''' commands fill.
    ''' </summary>
    Private Shared Function criaDtRetorno_PacienteCompleto() As DataTable
        Dim dt As New DataTable
        Dim ormPaciente As New ClasseORMPacientes
        Dim ormInfoPaciente As New ClasseORMInfoPaciente
        dt.Columns.Add("TEMFICHA", GetType(Boolean))
        'O campo CodPaciente de ClasseORMPacientes tem que ficar acima do campo CodPaciente de ClasseORMInfoPaciente
        Dim sMembrosPaciente As String() = ormPaciente.ObtemMembros()
        For Each sCampo As String In sMembrosPaciente
            dt.Columns.Add(sCampo)
        Next

        Dim sMembrosInfoPaciente As String() = ormInfoPaciente.ObtemMembros()
        For Each sCampo As String In sMembrosInfoPaciente
            ' The guia's CODPACIENTE is skipped because DataTable rejects a second column with a
            ' name that already exists, and the patient's CodPaciente is already present.
            If sCampo.ToUpper.ToString = "CODPACIENTE" Then
            Else
                dt.Columns.Add(sCampo)
            End If
        Next

        dt.Columns.Add("AgendamentoProximo", GetType(String))
        dt.Columns.Add("PossuiAgendamentoHoje", GetType(Boolean))
        dt.Columns.Add("NomeAgenda", GetType(String))
        dt.Columns.Add("NumAgendamentosProximos", GetType(Integer))

        dt.Columns.Add("PreConsultaHoje", GetType(Boolean))
        dt.Columns.Add("NumPreConsultasProximas", GetType(Integer))
        dt.Columns.Add("NumPesquisasResponder", GetType(Integer))
        dt.Columns.Add("NumReceitasGeradas", GetType(Integer))
        dt.Columns.Add("Permissoes", GetType(String))
        dt.Columns.Add("DadosProfissionalAgenda", GetType(String))
        dt.Columns.Add("DadosConfigCheckin", GetType(String))
        dt.Columns.Add("DadosClinica", GetType(String))
        dt.Columns.Add("DadosAgendasConfig", GetType(String))
        dt.Columns.Add("DictPermitiAlterarAgendamento", GetType(String))
        Return dt
    End Function
    ''' <summary>
    ''' Copies each attachment field into the column of the same name. Every name used here must be
    ''' among the members that criaDtRetorno_Anexo added, or the DataRow indexer throws. A Nothing
    ''' row is skipped.
    ''' </summary>
    Private Shared Sub insereORMAnexo_in_DataRow(ByVal ormAnexo As ClasseORMAnexos, ByRef dr As DataRow)
        If dr IsNot Nothing Then
            dr("IdSeq") = ormAnexo.IdSeq
            dr("Status") = ormAnexo.Status
            dr("TituloAnexo") = ormAnexo.TituloAnexo
            dr("ExtensaoAnexo") = ormAnexo.ExtensaoAnexo
            dr("TipoAnexo") = ormAnexo.TipoAnexo
            dr("NomeArquivo") = ormAnexo.NomeArquivo
            dr("CaminhoArquivo") = ormAnexo.CaminhoArquivo
            dr("Permissao") = ormAnexo.Permissao
            dr("CodDonoAnexo") = ormAnexo.CodDonoAnexo
            dr("CodPaciente") = ormAnexo.CodPaciente
            dr("ChaveHistorico") = ormAnexo.ChaveHistorico
            dr("Assinado") = ormAnexo.Assinado
            dr("NomeCertificado") = ormAnexo.NomeCertificado
            dr("DataAssinatura") = ormAnexo.DataAssinatura
            dr("HoraAssinatura") = ormAnexo.HoraAssinatura
            dr("DocumentoAssinante") = ormAnexo.DocumentoAssinante
            dr("CodUsuarioAssinou") = ormAnexo.CodUsuarioAssinou
            dr("Medico") = ormAnexo.Medico
            dr("DataInsercao") = ormAnexo.DataInsercao
            dr("HoraInsercao") = ormAnexo.HoraInsercao
            dr("DataAteracao") = ormAnexo.DataAteracao
            dr("HoraAteracao") = ormAnexo.HoraAteracao
            dr("UsrInsercao") = ormAnexo.UsrInsercao
            dr("UsrAlteracao") = ormAnexo.UsrAlteracao
            dr("EnviadoEmail") = ormAnexo.EnviadoEmail
            dr("Compartilhado") = ormAnexo.Compartilhado
            dr("Impresso") = ormAnexo.Impresso
            dr("AcessadoOnline") = ormAnexo.AcessadoOnline
            dr("FlagAnexo") = ormAnexo.FlagAnexo
            dr("CodAcesso") = ormAnexo.CodAcesso
            dr("Resumo") = ormAnexo.Resumo
        End If

    End Sub

    ''' <summary>
    ''' Fills the row from the patient record and then the guia record. CodPaciente comes from the
    ''' patient; from the guia, only the document, CPF, e-mail and social name are copied. Each
    ''' column must exist in criaDtRetorno_PacienteCompleto's schema.
    ''' </summary>
    Private Shared Sub insereORMPaciente_in_DataRow(ByVal ormPaciente As ClasseORMPacientes, ByVal ormInfoPaciente As ClasseORMInfoPaciente, ByRef dr As DataRow)
        If dr IsNot Nothing Then
            'Incluindo CODPACIENTE, NOME
            dr("CodPaciente") = ormPaciente.CodPaciente
            dr("Nome") = ormPaciente.Nome
            dr("DtEntrada") = ormPaciente.DtEntrada     ' Data Cadastro
            dr("DtUltimaConsulta") = ormPaciente.DtUltimaConsulta
            dr("DtRetorno") = ormPaciente.DtRetorno
            dr("DtNascimento") = ormPaciente.DtNascimento
            dr("CodMedico") = ormPaciente.CodMedico
            dr("NomeFonetico") = ormPaciente.NomeFonetico
            dr("Sexo") = ormPaciente.Sexo
            dr("Cor") = ormPaciente.Cor
            dr("EstadoCivil") = ormPaciente.EstadoCivil
            dr("Endereco") = ormPaciente.Endereco
            dr("Estado") = ormPaciente.Estado
            dr("Cidade") = ormPaciente.Cidade
            dr("CEP") = ormPaciente.CEP
            dr("Fone") = ormPaciente.Fone
            dr("TipoFone") = ormPaciente.TipoFone
            dr("Profissao") = ormPaciente.Profissao
            dr("Procedencia") = ormPaciente.Procedencia
            dr("Naturalidade") = ormPaciente.Naturalidade
            dr("Pai") = ormPaciente.Pai
            dr("Mae") = ormPaciente.Mae
            dr("Conjuge") = ormPaciente.Conjuge
            dr("Medico") = ormPaciente.Medico
            dr("CodConvenio") = ormPaciente.CodConvenio
            dr("NVisitas") = ormPaciente.NVisitas
            dr("UltimoAtendimento") = ormPaciente.UltimoAtendimento
            dr("Documento") = ormInfoPaciente.Documento
            dr("CPF") = ormInfoPaciente.CPF
            dr("EMail") = ormInfoPaciente.EMail
            dr("NomeSocial") = ormInfoPaciente.NomeSocial


        End If
    End Sub

    ''' <summary>
    ''' Single-collection variant. It writes the count and today's flag, then stores only the first
    ''' appointment after an ordinal sort of the Data text, as one object rather than a list.
    ''' </summary>
    Private Shared Sub insereAgendamentosInfo_in_DataRow(ByVal colAgendamentos As Collection, ByRef dr As DataRow)
        If Not colAgendamentos Is Nothing AndAlso colAgendamentos.Count > 0 Then
            Dim mdlAgendamentosInfo As New List(Of Orms.ClasseORMAgendaMedica)
            dr("NumAgendamentosProximos") = colAgendamentos.Count
            For Each agendamento As Orms.ClasseORMAgendaMedica In colAgendamentos
                If agendamento.Data = Now.ToString("dd/MM/yyyy") Then
                    dr("PossuiAgendamentoHoje") = True
                End If
                mdlAgendamentosInfo.Add(agendamento)
            Next

            mdlAgendamentosInfo.Sort(Function(x, y) x.Data.CompareTo(y.Data))
            dr("AgendamentoProximo") = JsonConvert.SerializeObject(mdlAgendamentosInfo.Item(0))

        End If


    End Sub
    ''' <summary>
    ''' Merges the appointments of every agenda key: it sums their counts, sets
    ''' PossuiAgendamentoHoje when any appointment is dated today, and tags each appointment with
    ''' its agenda. The whole list, sorted by date, is stored as JSON. An empty or Nothing
    ''' dictionary leaves the row untouched.
    ''' </summary>
    Private Shared Sub insereAgendamentosInfo_in_DataRow(ByVal dictAgendamentos As Dictionary(Of String, Collection), ByRef dr As DataRow, ByVal nomeAgenda As String)
        If Not dictAgendamentos Is Nothing AndAlso dictAgendamentos.Count > 0 Then
            Dim mdlAgendamentosInfo As New List(Of Orms.ClasseORMAgendaMedica)
            Dim totalEventos As Integer = 0
            ' The flag starts as False so that a dictionary whose collections have no appointment
            ' today still yields False rather than DBNull.
            dr("PossuiAgendamentoHoje") = False
            For Each d As KeyValuePair(Of String, Collection) In dictAgendamentos
                Dim col As New Collection
                col = d.Value
                totalEventos = totalEventos + col.Count
                For Each agenda As Orms.ClasseORMAgendaMedica In col
                    If agenda.Data = Now.ToString("dd/MM/yyyy") Then
                        dr("PossuiAgendamentoHoje") = True
                    End If
                    ' NomeAgenda is set on the appointment objects themselves, so the caller's
                    ' collections see the change as well.
                    agenda.NomeAgenda = d.Key
                    mdlAgendamentosInfo.Add(agenda)
                Next
                col = Nothing
                col = New Collection
            Next

            dr("NumAgendamentosProximos") = totalEventos
            ' The dates are parsed as dd/MM/yyyy before comparing, so a date in the 3rd of the
            ' next month sorts after the 28th of the current month. A Data value in another format
            ' throws, and the calling command then returns its error bytes.
            mdlAgendamentosInfo.Sort(Function(x, y) DateTime.ParseExact(x.Data, "dd/MM/yyyy", CultureInfo.InvariantCulture).CompareTo(DateTime.ParseExact(y.Data, "dd/MM/yyyy", CultureInfo.InvariantCulture)))
            dr("AgendamentoProximo") = JsonConvert.SerializeObject(mdlAgendamentosInfo)

        End If


    End Sub
    ''' <summary>
    ''' Loads the user table into colUsuarios once, opening only that table. If the open fails, or
    ''' the table is empty, the cache stays unfilled and the next call tries again.
    ''' </summary>
    Private Shared Sub CarregarUsuariosDoctors()

        If colUsuarios Is Nothing OrElse colUsuarios.Count < 1 Then
            If (InicializaDB(abrirBancosGerais:=False, CarregarUsuarios:=True)) Then
                colUsuarios = New Collection
                If dbUsuarios IsNot Nothing Then
                    dbUsuarios.GetAll(colUsuarios)
                End If
            Else
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks up the user whose CodUsuario text equals the given professional code and returns that
    ''' person's image as Base64. It returns "" when no user matches or no image loads.
    ''' </summary>
    Private Shared Function ObterFotoDetalhePessoa(ByVal codigoProfissional As String) As String
        CarregarUsuariosDoctors()
        If colUsuarios IsNot Nothing Then
            Dim usuario As ClasseORMUsuarioDoctors = Nothing
            For Each user As ClasseORMUsuarioDoctors In colUsuarios
                If user.CodUsuario.ToString = codigoProfissional Then
                    usuario = user
                    Exit For
                End If
            Next
            If usuario IsNot Nothing Then
                Dim detPessoa As String = ""
                detPessoa = usuario.CodDetalhePessoa.ToString
                If detPessoa <> "" Then
                    If detPessoa <> "" Then
                        ' The user's CodDetalhePessoa selects the image passed to
                        ' cmdImagem.carregaImagem; a Nothing result falls through to "".
                        Dim imgResult As Byte() = cmdImagem.carregaImagem(detPessoa)
                        If Not imgResult Is Nothing Then
                            Return Convert.ToBase64String(imgResult)
                        End If
                    End If
                End If
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Decides whether check-in is open for an appointment dated today, in minutes until the
    ''' appointment time. Without exemptions the window runs from tempoLiberarCheckin minutes before
    ''' to toleranciaLiberarCheckin minutes after. ncCheckin removes the early limit and
    ''' ncTolerancia the late limit. Any other date, or an unparsable date or time, gives False.
    ''' </summary>
    Public Shared Function verificaSeJaLiberouCheckin(ByVal dataAgendamento As String, ByVal horarioAgendamento As String, ByVal tempoLiberarCheckin As Integer, ByVal toleranciaLiberarCheckin As Integer, ByVal ncCheckin As Boolean, ByVal ncTolerancia As Boolean) As Boolean
        Try
            Dim dataDoAgendamento As DateTime = DateTime.ParseExact(dataAgendamento, "dd/MM/yyyy", CultureInfo.InvariantCulture)
            Dim dataAtual As DateTime = Now
            If dataDoAgendamento.Date = dataAtual.Date Then   'Verificando se o agendamento é de hoje
                Dim dataHoraString As String = dataAgendamento & " " & horarioAgendamento
                ' The time must be in HH:mm form; "9:05" fails to parse, and the Catch returns
                ' False.
                Dim dataFinalAgendamento As DateTime = DateTime.ParseExact(dataHoraString, "dd/MM/yyyy HH:mm", CultureInfo.InvariantCulture)
                Dim diferencaEmMinutos As Double = (dataFinalAgendamento - dataAtual).TotalMinutes

                If ncCheckin AndAlso ncTolerancia Then
                    Return True
                ElseIf Not ncCheckin AndAlso Not ncTolerancia AndAlso diferencaEmMinutos <= tempoLiberarCheckin AndAlso diferencaEmMinutos >= toleranciaLiberarCheckin * -1 Then
                    Return True
                Else
                    If Not ncCheckin Then
                        ' With only ncTolerancia set, only the early limit applies. At 10:50 the
                        ' difference of −20 still opens check-in, while at 9:50 the difference of
                        ' 40 exceeds 30 and does not.
                        If ncTolerancia AndAlso diferencaEmMinutos <= tempoLiberarCheckin Then
                            Return True
                        End If
                    End If
                    If Not ncTolerancia Then
                        ' With only ncCheckin set, only the late limit applies. At 9:00 the
                        ' difference of 90 opens check-in, but a difference of −20 against a
                        ' tolerance of 15 does not.
                        If ncCheckin AndAlso diferencaEmMinutos >= toleranciaLiberarCheckin * -1 Then
                            Return True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Debug.Print("Erro na verificação de liberação de check-in: " & ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Tells whether today's appointment is already more than the tolerance late. ncTolerancia
    ''' disables the check, and future, past or unparsable dates all give False.
    ''' </summary>
    Public Shared Function verificaSePassouTolerancia(ByVal dataAgendamento As String, ByVal horarioAgendamento As String, ByVal toleranciaLiberarCheckin As Integer, ByVal ncTolerancia As Boolean) As Boolean
        Try
            Dim dataDoAgendamento As DateTime = DateTime.ParseExact(dataAgendamento, "dd/MM/yyyy", CultureInfo.InvariantCulture)
            Dim dataAtual As DateTime = Now
            If dataDoAgendamento.Date = dataAtual.Date Then   'Verificando se o agendamento é de hoje
                Dim dataHoraString As String = dataAgendamento & " " & horarioAgendamento
                Dim dataFinalAgendamento As DateTime = DateTime.ParseExact(dataHoraString, "dd/MM/yyyy HH:mm", CultureInfo.InvariantCulture)
                Dim diferencaEmMinutos As Double = (dataFinalAgendamento - dataAtual).TotalMinutes

                If ncTolerancia Then
                    Return False
                Else
                    ' For a 10:30 appointment with tolerance 15, at 10:50 the difference is −20 ≤
                    ' −15, so the tolerance has passed. At 10:40 the difference of −10 has not.
                    If Not ncTolerancia AndAlso diferencaEmMinutos <= toleranciaLiberarCheckin * -1 Then
                        Return True
                    End If
                End If
            ElseIf dataDoAgendamento.Date > dataAtual.Date Then 'Verificando se o agendamento é para frente
                Return False
            End If
        Catch ex As Exception
            Debug.Print("Erro na verificação de liberação de check-in: " & ex.Message)
        End Try
        Return False
    End Function

#End Region

End Class

End Namespace
