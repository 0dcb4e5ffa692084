Imports System.Text
Imports DoctorsOffice.Util.Orms
Imports DorreVex.CALROLIA.DAL

Namespace cmdHandlers

    ''' <summary>
    ''' Classe para processar as tarefas do DorreVex
    ''' O DorreVex permite o retorno de informações do laudo a pedido de outros aplicativos executado sob o
    ''' Contexto de outro usuário.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class cmdDadosCALROLIA

        Private Shared conexao As Global.PribeVio.BtrvConnection = Principal.Cn
        ''' <summary>
        ''' Shared by every call, so it holds only the outcome of the most recent task;
        ''' ExecutaTarefaDorreVex clears it and AutenticaClienteDorreVex fills it with either a
        ''' summary of the authenticated client or the exception message.
        ''' </summary>
        Public Shared LastEventDescription As String
        ''' <summary>
        ''' Set to True only by the Catch in AutenticaClienteDorreVex and cleared at the start of
        ''' each ExecutaTarefaDorreVex, so callers read it right after the task that produced it.
        ''' </summary>
        Public Shared LastEventHadError As Boolean

        'valor para uso na operação de update online
        ' Ver métodos
        '   - UpdateDocumento
        '   - InsertDocumento
        '
        Public Shared statusOP As Integer

#Region " Constantes STATUS RETORNOS (AUTH) "

        ''' <summary>
        ''' AutenticaClienteDorreVex compares Paciente.CodMedico with this value, and a match
        ''' classifies the record as a reseller before any contract data is read.
        ''' </summary>
        Private Const cCodigoRevenda As Integer = 2

        ''' <summary>
        ''' These values go into ClasseCliente.TipoDorreVex: 1 for clients with a contract or
        ''' subscription, 2 for clients without one.
        ''' </summary>
        Private Const cTipoDorreVexClinica As Integer = 1
        Private Const cTipoDorreVexUsuarios As Integer = 2

        ''' <summary>
        ''' These values go into TipoCliente and TipoUsuarioAtual; the reseller branch writes 3 into
        ''' both fields.
        ''' </summary>
        Private Const cTipoClienteDorreVex As Integer = 1
        Private Const cTipoClienteGeral As Integer = 2
        Private Const cTipoClienteRevenda As Integer = 3
        Private Const cTipoClienteDegustacao As Integer = 4   'CLIENTES NOVOS, QUE AINDA NÃO TEM CONTRATO FECHADO, MAS QUE O ATENDENTE PRECISA LIBERAR O DOCTORS PARA FAZERMOS A APRESENTAÇÃO

#End Region

        ''' <summary>
        ''' These share the values 1 and 2 with cTipoClienteDorreVex and cTipoClienteGeral, and both
        ''' sets are written into TipoCliente, so either name yields the same stored number.
        ''' </summary>
        Private Const cClienteDorreVex As Integer = 1
        Private Const cClienteGeral As Integer = 2

        ''' <summary>
        ''' Result codes: 0 means success and every failure code is negative. In this class statusOP
        ''' is assigned cResultadoOk.
        ''' </summary>
        Private Const cResultadoOk As Integer = 0
        Private Const cResultadoNaoTemPermissao As Integer = -1
        Private Const cResultadoPendenciaFinanceira As Integer = -2
        Private Const cResultadoSenhaInvalida As Integer = -3
        Private Const cResultadoTimeOut As Integer = -4
        Private Const cResultadoErroBtrieve As Integer = -5
        Private Const cResultadoErroSenhaUsuarioInvalida As Integer = -6
        Private Const cResultadoErroUsuarioInexistente As Integer = -7
        Private Const cResultadoComandoInvalido As Integer = -8
        Private Const cResultadoUsuarioSemPermissaoLogin As Integer = -9
        Private Const cResultadoUsuarioSemPermissaoAcessoRemoto As Integer = -10
        Private Const cResultadoUsuarioNaoAtivo As Integer = -11
        Private Const cResultadoNumeroSerieInvalido As Integer = -12
        Private Const cResultadoErroInterno As Integer = -13

#Region " Métodos públicos " '------------------------------------------------------------------------------

        ''' <summary>
        ''' Dispatches a task by its exact Comando string and returns the reply as bytes: JSON for
        ''' client authentication, key=value text for the license check, and a serialized DataSet
        ''' for the reseller list. A command that matches no Case leaves the Select, and the
        ''' function returns Nothing, the default for Byte().
        ''' </summary>
        Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As ServicosDoctors.ClasseTarefa) As Byte()

            ' Cleared before the Nothing check, so a previous task's description is never reported
            ' for this one.
            LastEventDescription = String.Empty
            LastEventHadError = False

            If Tarefa Is Nothing Then Return Nothing

            ' Parametros is a semicolon-separated string, and each handler splits it and picks its
            ' own fields.
            Dim parametros As String = Tarefa.Parametros

            Select Case Tarefa.Comando

                Case "AUTENTICA_START_DORREVEX"

                    ' AutenticaClienteDorreVex always returns a ClasseCliente, even after an
                    ' error, so the caller always gets a JSON object. On failure its fields are
                    ' defaults, and the error is in LastEventDescription.
                    Dim jsonCliente As String = ConvertClasseClienteToJson(AutenticaClienteDorreVex(parametros))

                    Return System.Text.Encoding.UTF8.GetBytes(jsonCliente)

                Case "AUTENTICA_USUARIO_CLINICA"

                Case "GET_EPROTEQ_AUTENTICA"

                    ' The reply is either the success text ending in ";Hash=..." or
                    ' "Status=1;Erro=...", encoded as UTF-8.
                    Dim retNew As String = getEProteqAutenticacao(parametros)
                    Return System.Text.Encoding.UTF8.GetBytes(retNew)

                ' The DataSet holds either no table or one table of the reseller's clients, and
                ' utilWebService turns it into bytes.
                Case "GET_CLIENTES_REVENDA"

                    '' RECUPERANDO OS CLIENTES QUE ESTÃO ASSOCIADOS A ESTA REVENDA...
                    Return utilWebService.DataSetToByteArray(getClientesRevenda(Tarefa.Parametros))

            End Select
        End Function

        ''' <summary>
        ''' Uses the serial number in the first field to find the guia/Paciente record. It reads
        ''' that record's CodConvenio as the reseller code, then lists every Paciente with that
        ''' CodConvenio and CodMedico 6. Each miss along the way returns an empty DataSet rather
        ''' than Nothing.
        ''' </summary>
        Public Shared Function getClientesRevenda(ByVal Params As String) As DataSet
            Dim sql As String = "select guia.Matricula, guia.CodPaciente, Paciente.Nome,Paciente.Naturalidade,Paciente.CodMedico,Paciente.StatusFinanceiro,Paciente.Cidade,Paciente.Estado,Paciente.CodConvenio,Paciente.Medico from guia join Paciente on guia.CodPaciente=Paciente.CodPaciente where guia.Matricula='@NumeroSerie'"
            Dim sqlClientes As String = "select Paciente.CodPaciente,Paciente.Nome, Paciente.CodConvenio, Paciente.CodMedico,Paciente.Cidade,Paciente.Estado, guia.Matricula from Paciente join Guia on Paciente.CodPaciente=Guia.CodPaciente where Paciente.CodConvenio=@CodConvenio AND Paciente.CodMedico=6"

            ' Split on a string containing no ';' returns a one-element array holding the whole
            ' string, so paramsArray(0) always exists; a Nothing Params throws
            ' NullReferenceException.
            Dim paramsArray() As String = Params.Split(";")
            Dim nsCliente As String = paramsArray(0).Trim()
            Dim chavePrivada As String = DoctorsOffice.Util.AgendamentoOnline.AgOnlineKeys.getAPIPESPrivateKeyV2(utilGenerics.getNumerosFromString(nsCliente), Now().ToString("yyyyMMdd"), True)

            Dim retDt As DataSet = New DataSet()

            ' SELECT CLIENTE E REVENDA
            '
            Dim sqlClienteRevenda As String = sql.Replace("@NumeroSerie", nsCliente.Replace("'", "''"))
            '
            Dim dtClienteRevenda As DataTable = dalGenerics.getDataTableFromSQL(sqlClienteRevenda)

            ' A Nothing result or a serial number with no guia row ends here with the empty
            ' DataSet.
            If dtClienteRevenda IsNot Nothing AndAlso dtClienteRevenda.Rows.Count > 0 Then

                ' The column is read by its table-prefixed name, as the join query returns it.
                ' Convert.ToInt32 throws on empty or non-numeric text, and nothing in this method
                ' catches it.
                Dim codRevenda As Integer = Convert.ToInt32(dtClienteRevenda.Rows(0)("Paciente.CodConvenio").ToString().Trim())

                '' SELECT DA REVENDA
                '
                If codRevenda > 0 Then

                    ' codRevenda is an Integer, so it goes into the query unquoted; for example 15
                    ' gives "Paciente.CodConvenio=15".
                    Dim sqlRevenda As String = sqlClientes.Replace("@CodConvenio", codRevenda.ToString())
                    Dim dtClientesDaRevenda As DataTable = dalGenerics.getDataTableFromSQL(sqlRevenda)

                    If dtClientesDaRevenda IsNot Nothing AndAlso dtClientesDaRevenda.Rows.Count > 0 Then

                        ' The table is added only when it has rows, so callers can test
                        ' Tables.Count for 0 or 1 instead of checking for empty tables.
                        retDt.Tables.Add(dtClientesDaRevenda)

                    End If

                End If

            End If

            Return retDt

        End Function

#End Region '---------------------------------------------------------------------------------------

#Region " Métodos de autenticação do DorreVex " '---------------------------------------------------

        ''' <summary>
        ''' Resolves the serial number in the first field to a client record and classifies it.
        ''' CodMedico equal to cCodigoRevenda means a reseller. Otherwise, "SATV" in Naturalidade
        ''' means a subscriber with a general contract. Any other record is classified by its
        ''' contract rows through getDadosContratoCliente. SMS settings are then loaded for every
        ''' found client. Exceptions are caught and recorded in the shared event fields, and the
        ''' partly filled object is returned.
        ''' </summary>
        Public Shared Function AutenticaClienteDorreVex(ByVal param As String) As ServicosDoctors.ClasseCliente

            ' Only p(0) is used; any further fields are ignored.
            Dim p() As String = param.Split(";")
            Dim cliente As New ServicosDoctors.ClasseCliente()
            Dim nomeCliente As String = ""

            Try

                ' If the query helper returns Nothing, the Rows access below throws and lands in
                ' the Catch, which sets LastEventHadError.
                Dim dt_Paciente As DataTable = getDadosDoClienteParaLoginDorreVex(p(0))

                ' When the serial number has no row, the default ClasseCliente is returned, and
                ' the description below is still built from its default values.
                If (dt_Paciente.Rows.Count > 0) Then

                    cliente.NS = dt_Paciente.Rows(0)("Guia.Matricula").ToString().Trim()
                    cliente.CodCliente = dt_Paciente.Rows(0)("Guia.CodPaciente").ToString().Trim()

                    nomeCliente = dt_Paciente.Rows(0)("Paciente.Nome").ToString().Trim()

                    ' A blank or non-numeric CodConvenio throws here, so none of the fields below
                    ' are filled and the error path is taken.
                    cliente.CodRevenda = Convert.ToInt32(dt_Paciente.Rows(0)("Paciente.CodConvenio").ToString().Trim())

                    ' If assigning NomeCALROLIA raises an exception, the name is stored in
                    ' NomeCliente instead and authentication continues.
                    Try

                        cliente.NomeCALROLIA = nomeCliente

                    Catch ex As Exception

                        cliente.NomeCliente = nomeCliente

                    End Try

                    ' The match is case-insensitive because the text is uppercased first; for
                    ' example "satv-01" becomes "SATV-01" and gives Assinante = True.
                    cliente.Assinante = (dt_Paciente.Rows(0)("Paciente.Naturalidade").ToString().Trim().ToUpper().IndexOf("SATV") <> -1)
                    ' Only the exact text "4" counts as a financial pending; any other value,
                    ' including empty, gives False. getEProteqAutenticacao applies the same rule.
                    cliente.PendenciaFinanceiro = IIf(dt_Paciente.Rows(0)("Paciente.StatusFinanceiro").ToString().Trim() = "4", True, False)
                    cliente.Cidade = dt_Paciente.Rows(0)("Paciente.Cidade").ToString()
                    cliente.UF = dt_Paciente.Rows(0)("Paciente.Estado").ToString()

                    ' DataRow lookup falls back to a case-insensitive match when no column has
                    ' this exact casing, so "Codmedico" finds the "Paciente.CodMedico" column. A
                    ' blank value makes Convert.ToInt32 throw.
                    If (Convert.ToInt32(dt_Paciente.Rows(0)("Paciente.Codmedico").ToString()) = cCodigoRevenda) Then

                        ' Resellers skip the contract lookup entirely; their type comes only from
                        ' CodMedico.
                        cliente.TipoCliente = cTipoClienteRevenda
                        cliente.TipoUsuarioAtual = cTipoClienteRevenda
                        cliente.TipoDorreVex = cTipoDorreVexClinica

                        ' statusOP is assigned only on these success paths. When no row is found
                        ' or an exception occurs, it keeps the value from the previous call.
                        statusOP = cResultadoOk

                    Else

                        If cliente.Assinante Then

                            cliente.TipoCliente = cClienteDorreVex
                            cliente.TipoDorreVex = cTipoDorreVexClinica
                            cliente.TipoUsuarioAtual = cTipoClienteDorreVex
                            cliente.ContratoGeral = True

                        Else

                            ' Non-subscribers get TipoCliente, TipoDorreVex, Assinante and the
                            ' contract fields from their Clinica rows with formato ASSINATU.
                            getDadosContratoCliente(cliente.CodCliente, cliente)

                        End If

                        statusOP = cResultadoOk

                    End If

                    ' Runs for every found client after classification, whichever branch was
                    ' taken.
                    getDadosContratoSMS(cliente.CodCliente, cliente)

                End If

                ' Built even when no row was found; in that case the name is empty and the flags
                ' show their default values.
                LastEventDescription = "Autenticou: " & nomeCliente & " (Assinante:" & cliente.Assinante.ToString() & "/TipoCliente:" & cliente.TipoCliente.ToString() & "/TipoDorreVex:" & cliente.TipoDorreVex.ToString() & "/SMS:" & cliente.UsaSMS.ToString() & ")"

            Catch ex As Exception

                LastEventDescription = "Erro 'AUTENTICA_CLIENTE_CALROLIA': " & ex.Message
                LastEventHadError = True

            End Try

            Return cliente

        End Function

        ''' <summary>
        ''' Re-reads the contract rows for cliente.CodCliente and updates the client's type and
        ''' subscription fields in place.
        ''' </summary>
        Public Shared Function AutenticaUsuarioClinica(ByRef cliente As ServicosDoctors.ClasseCliente) As Integer

            getDadosContratoCliente(cliente.CodCliente, cliente)

        End Function


        '----------------------------------------------------------------------------------------------
        Private Shared Function getDadosDoClienteParaLoginDorreVex(ByVal nsCliente As String) As DataTable

            ' Single quotes in the serial number are doubled so the value stays inside the SQL
            ' string literal; for example A'1 becomes 'A''1'.
            Dim sqlPaciente As String = "select guia.Matricula, guia.CodPaciente, Paciente.Nome,Paciente.Naturalidade,Paciente.CodMedico,Paciente.StatusFinanceiro,Paciente.Cidade,Paciente.Estado,Paciente.CodConvenio from guia join Paciente on guia.CodPaciente=Paciente.CodPaciente where guia.Matricula='@NumeroSerie'"
            sqlPaciente = sqlPaciente.Replace("@NumeroSerie", nsCliente.Replace("'", "''"))

            Return dalGenerics.getDataTableFromSQL(sqlPaciente)

        End Function

        ''' <summary>
        ''' Collects SMS settings from Clinica rows whose formato is SMS in any case, because UCASE
        ''' is applied in the query. An attribute "chave" supplies the API key and "usuario"
        ''' supplies the user. When several rows share an attribute, the later row's value wins.
        ''' </summary>
        Private Shared Sub getDadosContratoSMS(ByVal CodCliente As Integer, ByRef cliente As ServicosDoctors.ClasseCliente)

            Dim sqlClinica As String = "select * from clinica where codpaciente=@CodCliente and UCASE(formato)='SMS'"
            sqlClinica = sqlClinica.Replace("@CodCliente", CodCliente.ToString())

            Dim usaSMS As Boolean = False
            Dim atributo As String = ""
            Dim usuario As String = ""
            Dim apiKey As String = ""
            Dim provider As String = ""

            Dim dt As DataTable = dalGenerics.getDataTableFromSQL(sqlClinica)

            If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then

                For Each row As DataRow In dt.Rows

                    ' Attribute names are trimmed and lowercased, so "Chave " and "CHAVE" both
                    ' match "chave".
                    atributo = row("ATRIBUTO").ToString().Trim().ToLower()

                    Select Case atributo

                        Case "chave"

                            apiKey = row("HISTORICO").ToString().Trim()

                        Case "usuario"

                            usuario = row("HISTORICO").ToString().Trim()

                    End Select

                Next

                ' One value is enough; for example a row with only usuario "abc" gives UsaSMS =
                ' True with an empty key.
                If apiKey.Length > 0 OrElse usuario.Length > 0 Then
                    usaSMS = True
                End If


            End If

            ' The four fields are written even when no SMS rows exist, so stale values on the
            ' object are replaced by False and empty strings.
            cliente.UsaSMS = usaSMS
            cliente.SmsUsuario = usuario
            cliente.SmsApiKey = apiKey
            cliente.SmsProvider = provider

        End Sub

        ''' <summary>
        ''' Returns the column names in column order. The array is sized Columns.Count - 1, so a
        ''' table with no columns gives an empty array.
        ''' </summary>
        Private Shared Function getColNamesFromDt(ByRef dt As DataTable) As String()

            Dim colNames(dt.Columns.Count - 1) As String
            Dim counter As Integer = 0

            For Each col As DataColumn In dt.Columns

                colNames.SetValue(col.ColumnName, counter)
                counter += 1

            Next

            Return colNames

        End Function

#End Region

#Region " Métodos publicos para uso do EProteq MGT e Regulação " '-----------------------------------

        ''' <summary>
        ''' Checks a serial number's license, updates the license rows, and returns a signed
        ''' key=value string. The input fields are NS, remote IP, the caller's procedencia/version,
        ''' the MGT version and the call parameters. The NS gives cdPaciente, the Paciente row gives
        ''' the médico fields and financial status, and the Clinica rows (read through cmdClinica)
        ''' give the rental, active and call-parameter flags. The stored call parameters are then
        ''' synced, the rental validity is extended or inserted, and the response is hashed. Any
        ''' failure returns "Status=1;Erro=..." or the DB error code. Finally always logs and closes
        ''' the cmdClinica files.
        ''' </summary>
        Public Shared Function getEProteqAutenticacao(ByVal parametros As String) As String

            ' ... #################################################################################################################
            '
            Dim p() As String = parametros.Split(";")
            '
            ' Padrão: NS ; IP remoto ; DoctorsVersion ; EProteqMgtVersion ; ParametrosChamada ... ###############################
            '
            ' ... #################################################################################################################

            Dim temp As String

            ' The placeholders are replaced with String.Replace, which is case-sensitive, so
            ' "@EProteqAtivo" must keep this exact casing. The template ends with ';' so that
            ' "Hash=" can be appended directly.
            Dim pattStrVnd As String = "Status=@STATUS;Locacao=@LOCACAO;DtValidade=@DTVALIDADE;SituacaoFicha=@SITUACAOFICHA;ClienteTemPendencia=@PENDENCIA;EProteqAtivo=@EProteqAtivo;VersaoDoctors=@VERSAODOCTORS;QtLicencas=@QTLicencas;VersaoDorreVex=@VERSAODORREVEX;Assinante=@ASSINANTE;"
            ' Error replies carry only Status and Erro, with no hash.
            Dim pattStrErr As String = "Status=@STATUS;Erro=@ERRO"

            ' assinante comes from Globals.IsClienteAssinante, not from the record looked up for
            ' this NS.
            Dim result As String = "", statusCode As Integer = 0, cdPaciente As Integer = 0, cdMedico As String = "", assinante As Boolean = Globals.IsClienteAssinante
            Dim med As String = "", nsPaciente As String = "", eprVersion As String = "", dtValidade As String = "00/00/0000", pendenciaFinanceiro As Boolean = False, locacao As Boolean = False, temAtributoLocacao As Boolean = False, eProteqAtivo As Boolean = False

            ' dtInitValidateLocacao is 30 days from the moment of the call; for example a call on
            ' 10/01 at 14:00 gives 09/02 at 14:00, and this value is used both as the stored
            ' validity and as DtValidade.
            Dim dtHoje As String = Now().ToString("yyyyMMdd"), dtInitValidateLocacao As DateTime = Now().AddDays(30), procedencia As String = "", statusFinanceiro As String = ""

            Dim cStatusErro As Integer = 0, cMsgErro As String = ""
            Dim info As New Collection
            ' needToExtendLoc becomes True when a "validade locação" row already exists, which
            ' makes the code update that row instead of inserting a new one.
            Dim allOK As Boolean = True, needToExtendLoc As Boolean = False

            Dim remoteIP As String = "0.0.0.0", fileToUpdate As String = "", parametrosChamadaCadastro As String = ""
            Dim parametrosChamada As String = ""

            Try
                nsPaciente = p(0)
                Debug.Print("NS: " & nsPaciente)
                If Not (UBound(p) < 1) Then remoteIP = p(1)
                If Not (UBound(p) < 2) Then procedencia = p(2)
                If Not (UBound(p) < 3) Then eprVersion = p(3)
                If Not (UBound(p) < 4) Then parametrosChamada = p(4)

                Dim sqlPacienteTemplate As String = "select guia.Matricula, guia.CodPaciente, Paciente.Nome,Paciente.Naturalidade,Paciente.CodMedico,Paciente.StatusFinanceiro,Paciente.Cidade,Paciente.Estado,Paciente.CodConvenio,Paciente.Medico from guia join Paciente on guia.CodPaciente=Paciente.CodPaciente where guia.Matricula='@NumeroSerie'"
                ' The untrimmed p(0) is used in the query, so surrounding spaces in the NS would
                ' not match the stored Matricula.
                Dim sqlPacienteFinal As String = sqlPacienteTemplate.Replace("@NumeroSerie", p(0).Replace("'", "''"))
                Dim pDt As DataTable = dalGenerics.getDataTableFromSQL(sqlPacienteFinal)

                ' AUTENTICANDO O CÓDIGO DA FICHA DA PACIENTE
                If pDt IsNot Nothing AndAlso pDt.Rows.Count > 0 Then
                    ' SUCESSO NA BUSCA DO NS
                    If Not Int32.TryParse(pDt.Rows(0)("Guia.CodPaciente").ToString().Trim(), cdPaciente) Then
                        ' A CodPaciente that does not parse as Int32 is reported with status 1,
                        ' and the method stops at the check below.
                        allOK = False : cStatusErro = 1 : cMsgErro = "Erro ao obter o código do cliente a partir do DataTable"
                    End If
                Else
                    allOK = False : cStatusErro = 1 : cMsgErro = "Busca no InfoPaciente retornou vazio ao buscar este Número de Série"
                End If

                ' ... 1ª PREVENÇÃO
                '
                If Not allOK Then

                    ' For example "Status=1;Erro=Busca no InfoPaciente retornou vazio ao buscar
                    ' este Número de Série".
                    result = pattStrErr.Replace("@STATUS", cStatusErro.ToString()).Replace("@ERRO", cMsgErro)

                    ' A Return inside Try still runs the Finally block, so failed lookups are
                    ' logged and the files are closed.
                    Return result

                End If

                ' PEGANDO DADOS DO CÓDIGO DA FICHA:
                Dim sqlClienteTemplate As String = "select * from paciente where codpaciente=@CodPaciente"
                Dim sqlClienteFinal As String = sqlClienteTemplate.Replace("@CodPaciente", cdPaciente.ToString())
                Dim cDt As DataTable = dalGenerics.getDataTableFromSQL(sqlClienteFinal)

                If cDt IsNot Nothing AndAlso cDt.Rows.Count > 0 Then

                    ' These raw texts are sent back later: MEDICO as QtLicencas and CODMEDICO as
                    ' SituacaoFicha.
                    med = cDt.Rows(0)("MEDICO").ToString().Trim()
                    cdMedico = cDt.Rows(0)("CODMEDICO").ToString().Trim()
                    statusFinanceiro = cDt.Rows(0)("STATUSFINANCEIRO").ToString().Trim()

                    pendenciaFinanceiro = IIf(statusFinanceiro = "4", True, False)

                    ' A procedencia sent by the caller takes precedence. The stored fallback has
                    ' its ';' replaced by spaces so it cannot split fields in the
                    ' semicolon-delimited reply.
                    If procedencia.Trim() = "" Then
                        procedencia = cDt.Rows(0)("PROCEDENCIA").ToString().Trim().Replace(";", " ")
                    End If

                Else

                    allOK = False : cStatusErro = 1 : cMsgErro = "Busca no Paciente retornou vazio ao buscar pelo código da ficha"

                End If

                ' ... 2ª PREVENÇÃO
                '
                If Not allOK Then

                    result = pattStrErr.Replace("@STATUS", cStatusErro.ToString()).Replace("@ERRO", cMsgErro)

                    Return result

                End If

                ' OBTENDO TODAS AS INFORMAÇÕES DA TABELA DE CONTRATO CLIENTE...

                If cmdClinica.getClinicaByPaciente(cdPaciente, info) Then

                    ' Each item of the Collection is cast to ClasseORMClinica; an item of another
                    ' type throws InvalidCastException, which the outer Catch turns into a status
                    ' 1 reply.
                    For Each cadastro As ClasseORMClinica In info

                        '' LÓGICA DE AUTENTICAÇÃO DE CONTRATO DE LICENÇA
                        '
                        If cadastro.Formato.ToString().ToLower().Trim() = "assinatu" Then

                            ' Under formato "assinatu", an attribute containing "locação" whose
                            ' Historico contains "sim" or "true" in any case turns locacao on; for
                            ' example Atributo "Locação", Historico "Sim".
                            If cadastro.Atributo.ToString().ToLower().Trim().Contains("locação") Then

                                temAtributoLocacao = True
                                If cadastro.Historico.ToString().ToLower().Trim().Contains("sim") Or cadastro.Historico.ToString().ToLower().Trim().Contains("true") Then
                                    locacao = True
                                End If

                            End If

                        End If

                        '' LÓGICA DE AUTENTICAÇÃO DE PARA O EPROTEQ...
                        '
                        If cadastro.Formato.ToString().ToLower().Trim() = "eproteq" Then

                            ' ElseIf order matters: "ativo" is tested first, so an attribute
                            ' containing "ativo" is never treated as call parameters or validity.
                            If cadastro.Atributo.ToString().ToLower().Trim().Contains("ativo") Then

                                ' SE TEM A PERMISSÃO DO MGT ATIVADA PARA ESTE MEDICO ... OK...
                                If cadastro.Historico.ToString().ToLower().Trim().Contains("sim") Or cadastro.Historico.ToString().ToLower().Trim().Contains("true") Then

                                    eProteqAtivo = True

                                End If

                            ElseIf cadastro.Atributo.ToString().ToLower().Trim().Contains("parametros chamada") Then

                                ' A stored value of 3 characters or fewer after trimming counts as
                                ' absent, so a row like "abc" leads to a new insert below rather
                                ' than an update.
                                parametrosChamadaCadastro = IIf(cadastro.Historico.ToString().Trim().Length > 3, cadastro.Historico.ToString().Trim(), "")

                            ElseIf cadastro.Atributo.ToString().ToLower().Trim().Contains("validade locação") Then

                                needToExtendLoc = True

                            End If

                        End If

                    Next

                    '
                    '   :: OBJETIVO :: CADA VEZ QUE O PACIENTE LOGAR NO SISTEMA PELO MÓDULO DE DOCTORS, EPROTEQ E REGULAÇÃO
                    '                A VALIDADE DA LOCAÇÃO SERA PRORROGADA IMEDIATAMENTE POR 30 DIAS (NO CADASTRO, E SE NÃO TIVER)
                    '
                    If parametrosChamada <> "" Then

                        ' With no usable stored parameters, a new eproteq row is written with
                        ' CodMedico 1 and today's date.
                        If parametrosChamadaCadastro = "" Then

                            ' INSERT DO PARAMETRO DE CHAMADA DO MGT, CASO DISPARE O PROCESSO PELO DORREVEX A CADA CHAMADA QUE VEM PELA PORTA 80

                            Dim regClinica As ClasseORMClinica = New ClasseORMClinica() With {.Atributo = "Parametros Chamada", .CodMedico = 1, .CodPaciente = cdPaciente, .DataConsulta = Now().ToString("dd/MM/yyyy"), .Formato = "eproteq", .Historico = parametrosChamada.Trim()}

                            ' A failed insert is swallowed so the license check still produces its
                            ' reply.
                            Try
                                cmdClinica.InsertLinhaClinica(regClinica)
                            Catch ex As Exception
                                Dim ret As String = "Excecao ao tentar insert no atributo 'ParametrosChamada'"
                            End Try


                        Else

                            ' When the parameters differ, every row whose attribute contains
                            ' "parametros chamada" receives the new text and today's date.
                            If parametrosChamadaCadastro <> parametrosChamada Then

                                ' UPDATE DO PARAMETRO DE CHAMADA DO MGT
                                '
                                For Each cadastro As ClasseORMClinica In info

                                    If cadastro.Atributo.ToString().ToLower().Trim().Contains("parametros chamada") Then

                                        cadastro.Historico = parametrosChamada
                                        cadastro.DataConsulta = Now().ToString("dd/MM/yyyy")

                                        Try
                                            ' Update errors are swallowed here too, unlike the
                                            ' validity updates below, which abort with an error
                                            ' reply.
                                            cmdClinica.UpdateLinhaClinica(cadastro)
                                        Catch ex As Exception
                                            Dim ret As String = "Excecao ao tentar update no atributo 'ParametrosChamada'"
                                        End Try

                                    End If

                                Next

                            End If

                        End If

                    End If

                    ' SE TEM LOCAÇÃO ATIVA E NÃO TEM PENDÊNCIA ... DEVEMOS EXTENDER O PERIODO DE VALIDADE DA LICENÇA ...
                    If locacao AndAlso Not pendenciaFinanceiro Then

                        ' Extension happens only for an active rental with no financial pending.
                        ' An existing validity row is updated; otherwise a new one is inserted.
                        If needToExtendLoc Then

                            For Each cadastro As ClasseORMClinica In info

                                ' UPDATE DA VALIDADE
                                If cadastro.Formato.ToString().ToLower().Trim().Contains("eproteq") Then
                                    If cadastro.Atributo.ToString().ToLower().Trim().Contains("validade locação") Then

                                        ' The row stores the full timestamp "dd/MM/yyyy HH:mm:ss",
                                        ' while the reply's DtValidade carries only the date part.
                                        cadastro.Historico = dtInitValidateLocacao.ToString("dd/MM/yyyy HH:mm:ss")
                                        cadastro.DataConsulta = Now().ToString("dd/MM/yyyy")

                                        ' On failure, cmdClinica.dbClinica.LastError fills both
                                        ' Status and Erro.
                                        If Not cmdClinica.UpdateLinhaClinica(cadastro) Then
                                            allOK = False
                                            result = pattStrErr.Replace("@STATUS", cmdClinica.dbClinica.LastError.ToString()).Replace("@ERRO", CStr(cmdClinica.dbClinica.LastError))

                                            Return result
                                        End If

                                        ' Only the first matching validity row is updated.
                                        Exit For

                                    End If
                                End If

                            Next

                        Else

                            ' INSERT DA VALIDADE
                            Dim regClinica As ClasseORMClinica = New ClasseORMClinica() With {.Atributo = "Validade Locação", .CodMedico = 1,
                                                                                            .CodPaciente = cdPaciente, .DataConsulta = Now().ToString("dd/MM/yyyy"),
                                                                                            .Formato = "eproteq", .Historico = dtInitValidateLocacao.ToString("dd/MM/yyyy HH:mm:ss")}

                            ' Insert failure returns the DB error, as the update branch does.
                            If Not cmdClinica.InsertLinhaClinica(regClinica) Then

                                allOK = False
                                result = pattStrErr.Replace("@STATUS", cmdClinica.dbClinica.LastError.ToString()).Replace("@ERRO", CStr(cmdClinica.dbClinica.LastError))

                                Return result

                            End If

                        End If

                    End If


                Else

                    ' No Clinica rows, or a False from getClinicaByPaciente, makes the whole check
                    ' fail with status 1.
                    allOK = False
                    result = pattStrErr.Replace("@STATUS", "1").Replace("@ERRO", "Busca no Clinica retornou vazio ao buscar por este código de cliente")

                    Return result

                End If

                ' For example, locacao True with StatusFinanceiro "4" gives "00/00/0000", and the
                ' validity row is not extended either. A subscriber with no pending gets the date
                ' 30 days ahead even without a rental.
                dtValidade = IIf((locacao Or assinante) AndAlso Not pendenciaFinanceiro, dtInitValidateLocacao.ToString("dd/MM/yyyy"), "00/00/0000")

                ' IIf returns Object, and each value is converted to its string when passed to
                ' Replace, so the flags appear as "True" or "False".
                result = pattStrVnd.Replace("@STATUS", "0") _
                                   .Replace("@LOCACAO", locacao.ToString()) _
                                   .Replace("@DTVALIDADE", dtValidade) _
                                   .Replace("@SITUACAOFICHA", cdMedico) _
                                   .Replace("@PENDENCIA", IIf(pendenciaFinanceiro, "True", "False")) _
                                   .Replace("@EProteqAtivo", IIf(eProteqAtivo, "True", "False")) _
                                   .Replace("@VERSAODOCTORS", procedencia) _
                                   .Replace("@QTLicencas", med) _
                                   .Replace("@VERSAODORREVEX", Globals.GetVersaoDorreVex()) _
                                   .Replace("@ASSINANTE", IIf(assinante, "True", "False"))

                ' The hash input is the reply text plus today's date as yyyyMMdd plus a constant
                ' suffix, so a receiver holding the same suffix can recompute it on the same day.
                temp = result & Now().ToString("yyyyMMdd") & "HASH_SECRET_PLACEHOLDER"

                Dim md5Final As String = utilGenerics.getHashMD5FromString(temp)

                ' The reply becomes for example "...;Assinante=False;Hash=<md5 of temp>"; result
                ' itself keeps the text without the hash.
                Return result & "Hash=" & md5Final

            Catch ex As Exception

                ' Any unexpected exception, including invalid casts or DB errors, becomes a status
                ' 1 reply with the exception message.
                result = pattStrErr.Replace("@STATUS", "1").Replace("@ERRO", ex.Message())

                Return result

            Finally

                ' Logging errors are ignored so that closing the files below still runs.
                Try
                    ' On success, result holds the reply without the Hash field, so the log entry
                    ' differs from the bytes returned.
                    utilLogs.EscreveLogEProteq(nsPaciente, remoteIP, result)
                Catch ex As Exception
                End Try

                ' Runs on every exit path, including the early returns, so cmdClinica files opened
                ' by getClinicaByPaciente or the insert and update calls are closed.
                cmdClinica.FechaArquivos()

            End Try

        End Function

#End Region

#Region " Métodos privados " '------------------------------------------------------------------------

        ''' <summary>
        ''' Classifies a client from its Clinica rows with formato ASSINATU. A "contratos gerais"
        ''' row whose Historico mentions DORREVEX marks a general-contract subscriber and returns at
        ''' once. Otherwise the client is reset to general/non-subscriber, and a "contratos
        ''' individuais" row with DORREVEX marks a subscriber with individual contracts. An empty
        ''' table sets the non-subscriber defaults; a Nothing table leaves cliente unchanged.
        ''' </summary>
        Private Shared Sub getDadosContratoCliente(ByVal CodCliente As Integer, ByRef cliente As ServicosDoctors.ClasseCliente)

            Dim sqlClinica As String = "select * from clinica where codpaciente=@CodCliente and UCASE(formato)='ASSINATU'" ' DORREVEXv2
            sqlClinica = sqlClinica.Replace("@CodCliente", CodCliente.ToString())

            Dim dt_Paciente_clinica As DataTable = dalGenerics.getDataTableFromSQL(sqlClinica)

            Dim dataValidade As String
            Dim isDorreVexContract As Boolean
            Dim filValidade As String, filContrato As String
            If dt_Paciente_clinica IsNot Nothing AndAlso dt_Paciente_clinica.Rows.Count > 0 Then

                ' DoctorsOffice - ContratosGerais
                ' {DorreVex}

                ' TRATATIVA DO DORREVEX - Contratos Gerais
                '' -------------------------------------------------------------------

                dataValidade = "" : isDorreVexContract = False : filContrato = ""
                dataValidade = Now().ToShortDateString()
                Debug.Print(dataValidade)

                For Each row As DataRow In dt_Paciente_clinica.Rows

                    ' Attribute matching is a lowercase substring test, so "Contratos Gerais 2024"
                    ' also matches.
                    If (row("ATRIBUTO").ToString().Trim().ToLower().IndexOf("contratos gerais") <> -1) Then

                        dataValidade = row("HISTORICO").ToString().Trim().ToUpper()

                        ' Historico was uppercased, so the DORREVEX test is case-insensitive.
                        If (dataValidade.ToUpper().IndexOf("DORREVEX") <> -1) Then

                            isDorreVexContract = True
                            cliente.TipoCliente = cClienteDorreVex
                            cliente.TipoDorreVex = cTipoDorreVexClinica
                            cliente.TipoUsuarioAtual = cTipoClienteDorreVex
                            cliente.ContratoGeral = True

                            cliente.Assinante = True
                            ' Exit Sub skips the individual-contract pass, so a matching general
                            ' contract takes precedence over individual ones.
                            Exit Sub

                        End If

                    End If

                Next

                '' -------------------------------------------------------------------

                ' TRATATIVA DO DORREVEX - Contratos Individuais
                '' -------------------------------------------------------------------

                isDorreVexContract = False
                ' These defaults stay in place if no individual-contract row matches; the client
                ' ends as TipoCliente 2, TipoDorreVex 2 and not a subscriber.
                cliente.ContratoGeral = False
                cliente.TipoCliente = cClienteGeral
                cliente.TipoDorreVex = cTipoDorreVexUsuarios
                cliente.TipoUsuarioAtual = cTipoClienteGeral
                cliente.ContratoGeral = False
                cliente.ContratosIndividuais = ""
                cliente.Assinante = False

                dataValidade = "" : filValidade = ""

                For Each row As DataRow In dt_Paciente_clinica.Rows


                    ' Both passes read the same rows, so one row can be tested in both passes.
                    If (row("ATRIBUTO").ToString().Trim().ToLower().IndexOf("contratos individuais") <> -1) Then

                        dataValidade = row("HISTORICO").ToString().Trim().ToUpper()

                        If (dataValidade.ToUpper().IndexOf("DORREVEX") <> -1) Then

                            isDorreVexContract = True
                            cliente.TipoCliente = cClienteDorreVex
                            cliente.TipoDorreVex = cTipoDorreVexClinica
                            cliente.TipoUsuarioAtual = cTipoClienteDorreVex
                            cliente.ContratoGeral = False

                            cliente.Assinante = True

                            ' ContratosIndividuais gets the trimmed Historico in its original case
                            ' with null characters removed, not the uppercased copy used for
                            ' matching.
                            filValidade = row("HISTORICO").ToString().Trim().Replace(CType(vbNullChar, String), "")
                            Debug.Print(filValidade)
                            cliente.ContratosIndividuais = filValidade

                            ' The first matching row wins, and any later individual-contract rows
                            ' are not read.
                            Exit Sub

                        End If

                    End If

                Next

                ' -------------------------------------------------------------------

            Else

                ' An empty result sets the non-subscriber defaults; a Nothing result leaves every
                ' field as the caller passed it.
                If dt_Paciente_clinica IsNot Nothing Then

                    cliente.TipoDorreVex = cTipoDorreVexUsuarios
                    cliente.TipoCliente = cClienteGeral
                    cliente.ContratoGeral = False
                    cliente.ContratosIndividuais = ""
                    cliente.Assinante = False

                End If

            End If

        End Sub

#End Region

        Private Sub metodooriginalParte1()        '-----------------------------------------------

        End Sub


#Region " Métodos privados " '-------------------

        ''' <summary>
        ''' Used by ExecutaTarefaDorreVex to turn the authentication result into the JSON reply.
        ''' </summary>
        Private Shared Function ConvertClasseClienteToJson(ByVal obj As ServicosDoctors.ClasseCliente) As String

            Return ConvertObjetoToJson(obj)

        End Function

        ''' <summary>
        ''' Newtonsoft.Json's default settings serialize the object's public properties and fields
        ''' under their own names.
        ''' </summary>
        Private Shared Function ConvertObjetoToJson(ByVal obj As Object) As String

            Dim objJson As String = ""
            '
            ' OBTENDO UMA VERSÃO STANDARD DO JSON PAGANDO ALGUNS OVERHEAD DE PROCESSAMENTO
            '
            objJson = Newtonsoft.Json.JsonConvert.SerializeObject(obj)
            '
            Return objJson

        End Function

#End Region
    End Class
End Namespace
