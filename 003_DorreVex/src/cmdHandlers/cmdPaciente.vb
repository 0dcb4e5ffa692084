' Handles the patient commands sent in as tasks: a lookup by CPF that returns a JSON summary, and
' a save that either inserts a new patient or updates an existing one. ExecutaTarefaDorreVex picks
' the handler from the command text and returns its reply as UTF-8 bytes. A save first checks the
' parameters and the JSON, then opens the four tables through AbreArquivos. It writes the main
' patient record, then the guia record and the observations record, all keyed by the same patient
' code, and always closes the tables through FechaArquivos. The phonetic-name helpers build the
' search key stored with each patient.
Imports PribeVio
Imports ZenleTro
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Models
Imports DoctorsOffice.Util.Orms
Imports DoctorsOffice.Util.TabelasDoctors
Imports DoctorsOffice.Util.Utils
Imports DorreVex.CALROLIA.DAL
Imports Newtonsoft.Json
Imports System.IO

Namespace cmdHandlers
    ''' <summary>
    ''' All members are Shared, so the table handles and the last-event fields are one set of state
    ''' used by every call.
    ''' </summary>
    Public Class cmdPaciente

        Private Shared vetComandos As String()
#Region "Public Variables"
        ''' <summary>
        ''' Cleared at the start of each task and set on failure; the save also writes a warning
        ''' here when a secondary record was not saved but the call still succeeded.
        ''' </summary>
        Public Shared LastEventDescription As String
        Public Shared LastEventHadError As Boolean
        ''' <summary>
        ''' The table handles are created and opened by AbreArquivos at the start of a save and
        ''' closed by FechaArquivos at its end; outside a save they may be Nothing or hold closed
        ''' tables.
        ''' </summary>
        Public Shared dbPaciente As ClasseDataAccess
        Public Shared dbConvenio As ClasseDataAccess
        Public Shared dbObs As ClasseDataAccess
        Public Shared dbGuia As ClasseDataAccess
        Private Shared ormPaciente As ClasseORMPacientes
        Private Shared ormConvenio As ClasseORMConvenios
        Private Shared ormGuia As ClasseORMInfoPaciente
        Private Shared ormObsPaci As ClasseORMObsPaciente
#End Region
        Private Shared DiretorioSistema As String = Principal.DiretorioSistema
        ''' <summary>
        ''' Folder of the data tables; AbreArquivos sets it as the shared database path before
        ''' opening each table.
        ''' </summary>
        Private Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"

        ''' <summary>
        ''' Shared connection used only by the CPF lookup, which runs SQL instead of going through
        ''' the table handles.
        ''' </summary>
        Private Shared conexao As BtrvConnection = Principal.Cn

#Region "Funcoes Sobre - Pacientes"


        ''' <summary>
        ''' Dispatches a task by its command text and returns the reply as UTF-8 bytes. An unknown
        ''' command falls through the Select without a Return, so the function returns Nothing; an
        ''' exception is recorded in LastEventDescription and LastEventHadError and also gives
        ''' Nothing.
        ''' </summary>
        Public Shared Function ExecutaTarefaDorreVex(Tarefa As DorreVex.ServicosDoctors.ClasseTarefa) As Byte()
            LastEventDescription = String.Empty
            LastEventHadError = False

            ' Parameters are separated by ';'. For the insert command the whole string goes to
            ' InsertUpdatePaciente, which splits it again into three, so the JSON may contain a ';'.
            Dim vetParamEntrada() As String = Tarefa.Parametros.Split(";"c)
            Try
                Select Case Tarefa.Comando
                    Case "AgOnlineGet_ByCPF"
                        ' Only the first parameter is used as the CPF; the reply is the JSON text
                        ' from ObtemPacienteByCPF, or an empty string if the lookup failed.
                        Return System.Text.Encoding.UTF8.GetBytes(ObtemPacienteByCPF(vetParamEntrada(0)))
                    ' On success MsgRetorno holds the patient code, so the reply reads like
                    ' "sucesso;Paciente alterado com sucesso. Cod;123"; on failure MsgRetorno
                    ' holds the reason and the reply starts with "erro;".
                    Case "INSERT_UPDATE_PACIENTE"
                        Dim MsgRetorno As String = ""
                        If InsertUpdatePaciente(Tarefa.Parametros, MsgRetorno) Then
                            Dim msgOK As String = "sucesso;" & MsgRetorno
                            System.Text.Encoding.UTF8.GetBytes(msgOK)
                            Return System.Text.Encoding.UTF8.GetBytes("sucesso;Paciente alterado com sucesso. Cod;" & MsgRetorno)
                        Else
                            Return System.Text.Encoding.UTF8.GetBytes("erro;" & MsgRetorno)
                        End If
                    Case Else
                End Select
            Catch ex As Exception
                LastEventDescription = ex.Message
                LastEventHadError = True
                Debug.Print(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Looks up one patient by CPF through a guia-to-paciente join and returns an
        ''' AgOnlinePacienteResumo serialized to JSON. When no row matches, the object is serialized
        ''' with its default values rather than returning empty text; any exception, including one
        ''' in the date fallback, returns "".
        ''' </summary>
        Public Shared Function ObtemPacienteByCPF(cpf As String) As String
            Dim cmdSqlAgOnline As BtrvCommand = New BtrvCommand("", conexao)
            Try
                Dim sql As String = "select top 1 guia.CPF, guia.EMAIL, guia.CODPACIENTE, paciente.nome, paciente.DTNASCIMENTO from guia join paciente on paciente.codpaciente=guia.codpaciente where guia.cpf='@cpf'"
                ' The CPF goes inside the quoted literal with each single quote doubled, so a
                ' quote in the input cannot end the string early; a Nothing CPF becomes an empty
                ' literal.
                sql = sql.Replace("@cpf", If(cpf, "").Replace("'", "''"))

                Dim myDalPaciente As DorreVex.CALROLIA.DAL.dalPaciente = New DorreVex.CALROLIA.DAL.dalPaciente(cmdSqlAgOnline)

                Dim dt As DataTable = New DataTable
                dt = myDalPaciente.dbSelectToDataTable(sql)
                Dim pacienteResumo As New DoctorsOffice.Util.AgendamentoOnline.AgOnlinePacienteResumo
                Dim iAux As Integer
                Dim dtAux As DateTime
                ' With "top 1" at most one row comes back, so the loop fills the summary once at
                ' most.
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each linha As DataRow In dt.Rows
                        ' A row whose patient code does not parse as an integer is skipped and
                        ' leaves the summary at its defaults.
                        If Integer.TryParse(linha("guia.CODPACIENTE").ToString(), iAux) Then
                            pacienteResumo.Codigo = iAux
                            pacienteResumo.CPF = linha("guia.CPF").ToString().Trim()
                            pacienteResumo.Email = linha("guia.EMAIL").ToString().Trim()
                            pacienteResumo.Nome = linha("paciente.NOME").ToString().Trim()
                            ' A parsed birth date is always written as dd/MM/yyyy, whatever form
                            ' the column held.
                            If (utilGeral.getDataNormalParse(linha("paciente.DTNASCIMENTO").ToString().Trim(), dtAux)) Then
                                pacienteResumo.DtNascimento = dtAux.ToString("dd/MM/yyyy")
                            Else
                                ' When parsing fails the raw text is cut to its first ten
                                ' characters; "05/03/1980 00:00:00" gives "05/03/1980". Text
                                ' shorter than ten characters throws here and the method returns
                                ' "".
                                pacienteResumo.DtNascimento = linha("paciente.DTNASCIMENTO").ToString().Trim().Substring(0, 10)
                            End If

                        End If

                    Next
                End If
                Return JsonConvert.SerializeObject(pacienteResumo)
            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Saves a patient from "CodUsuario;CodMedico;json" and returns True with the patient code
        ''' in MsgRetorno, or False with the reason. The main record is written first because its
        ''' code keys the guia and observation records. A failure on those two later records does
        ''' not make the call fail; it only leaves a warning in LastEventDescription, and the call
        ''' still returns True with the code.
        ''' </summary>
        Private Shared Function InsertUpdatePaciente(Params As String, ByRef MsgRetorno As String) As Boolean
            ' A limit of three parts keeps any ';' inside the JSON in the third part;
            ' "ADM;12;{...}" gives user "ADM", doctor "12" and the JSON.
            Dim vetParamEntrada() As String = Params.Split({";"c}, 3)
            Dim CodUsuario As String = ""
            Dim CodMedico As String = ""
            Dim iCodMedico As Short
            Dim ModelPacienteStr As String = ""
            Dim ModelPaciente As mdlPacienteInsertUpdate
            Dim IsInsert As Boolean = True
            Dim iCodPacienteRetorno As Integer = 0
            Dim Erro As String = String.Empty

            Try
                CodUsuario = IIf(vetParamEntrada.Length >= 0, vetParamEntrada(0), "")
                If CodUsuario = "" Then
                    MsgRetorno = "Usuário não identificado"
                    Return False
                End If
                CodMedico = IIf(vetParamEntrada.Length >= 1, vetParamEntrada(1), "")
                ' The doctor code must be present, must not be "0" and must fit in a Short; "12"
                ' passes, while "0", "" and "99999" are rejected.
                If CodMedico <> "" AndAlso CodMedico <> "0" Then
                    If Not Short.TryParse(CodMedico, iCodMedico) Then
                        MsgRetorno = "Codigo Medico não identificado"
                        Return False
                    End If
                Else
                    MsgRetorno = "Código médico que está cadastrando é inválido."
                    Return False
                End If

                ' A missing or empty third part is rejected before any deserializing; JSON that
                ' deserializes to Nothing, such as "null", is caught by the check that follows.
                ModelPacienteStr = If(vetParamEntrada.Length >= 3, vetParamEntrada(2), "")
                If ModelPacienteStr <> "" Then
                    ModelPaciente = JsonConvert.DeserializeObject(Of mdlPacienteInsertUpdate)(ModelPacienteStr)
                Else
                    MsgRetorno = "Objeto Json com dados do paciente é inválido"
                    Return False
                End If
                If ModelPaciente Is Nothing Then
                    MsgRetorno = "Erro ao converter Json com dados do paciente"
                    Return False
                End If

                ' A CodPaciente of zero in the JSON marks an insert; any other value is the code
                ' of the patient to update.
                IsInsert = IIf(ModelPaciente.CodPaciente = 0, True, False)

                ' Tables are opened only after the input is checked; the Finally block closes them
                ' on every path, including the early returns above it.
                If Not AbreArquivos() Then
                    LastEventHadError = True
                    LastEventDescription = "Não foi possível acessar o banco de dados no momento. 'Erro DorreVex 455'"
                    MsgRetorno = LastEventDescription
                    Return False
                End If

                'Verificar se já não existe um paciente com essas características já no DOCTORS antes de gravar
                If Not ModelPaciente.CPF Is Nothing AndAlso ModelPaciente.CPF.Trim() <> "" AndAlso IsInsert Then
                    ' Only inserts are checked for a duplicate CPF. The first search uses the CPF
                    ' reduced to digits; when that finds nothing, a second search uses the
                    ' FormataCPF form, so a match is found whichever of the two forms the guia
                    ' table holds.
                    Dim sqlBuscaPacienteByCpf = "select top 3 guia.CPF, guia.CODPACIENTE, paciente.nome, paciente.AnoNascimento, paciente.MesDiaNascimento from guia join paciente on paciente.codpaciente=guia.codpaciente where guia.cpf='@cpf'"
                    Dim dtPAcienteExistente As New DataTable
                    Dim sqlBusca As String = sqlBuscaPacienteByCpf.Replace("@cpf", utilGeral.getSomenteNumerosFromString(ModelPaciente.CPF))

                    dtPAcienteExistente = dalGenerics.getDataTableFromSQL(sqlBusca)

                    If Not dtPAcienteExistente Is Nothing AndAlso dtPAcienteExistente.Rows.Count <= 0 Then
                        sqlBusca = sqlBuscaPacienteByCpf.Replace("@cpf", If(utilGeral.FormataCPF(ModelPaciente.CPF), "").Replace("'", "''"))
                        dtPAcienteExistente = dalGenerics.getDataTableFromSQL(sqlBusca)
                    End If

                    ' Any row found under either form blocks the insert, so no second patient is
                    ' created with the same CPF.
                    If Not dtPAcienteExistente Is Nothing AndAlso dtPAcienteExistente.Rows.Count > 0 Then
                        LastEventHadError = True
                        LastEventDescription = "Já existe um cadastro de InfoPaciente com este número de CPF."
                        MsgRetorno = LastEventDescription
                        Return False
                    End If
                End If

                ' This local ORM object hides the shared field of the same name; everything below
                ' works on the local one.
                Dim ormPaciente As New ClasseORMPacientes
                Erro = String.Empty
                ' An update loads the stored record first, so fields that getORMPacienteFromModel
                ' sets only on insert keep their stored values.
                If Not IsInsert Then
                    If Not dbPaciente.GetById(ormPaciente, CLng(ModelPaciente.CodPaciente)) Then
                        LastEventDescription = "Não consegui obter dados paciente para update."
                        LastEventHadError = True
                        Return False
                    End If
                End If
                ' On insert this also picks the new patient code and stores it in
                ' ormPaciente.CodPaciente before anything is written.
                If Not getORMPacienteFromModel(ModelPaciente, iCodMedico, CodUsuario, ormPaciente, IsInsert, Erro) Then
                    LastEventDescription = Erro
                    LastEventHadError = True
                    MsgRetorno = LastEventDescription
                    Return False
                End If

                If IsInsert Then
                    If Not dbPaciente.Insert(ormPaciente) Then
                        LastEventHadError = True
                        LastEventDescription = "Erro ao inserir o paciene: " & dbPaciente.LastError
                        MsgRetorno = LastEventDescription
                        Return False
                    End If
                    ' The code was chosen before the insert, so the same value is sent back to the
                    ' caller and used for the guia and observation records.
                    iCodPacienteRetorno = ormPaciente.CodPaciente
                Else
                    iCodPacienteRetorno = ormPaciente.CodPaciente
                    If Not dbPaciente.Update(ormPaciente) Then
                        LastEventHadError = True
                        LastEventDescription = "Erro ao fazer update do paciene: " & dbPaciente.LastError
                        MsgRetorno = LastEventDescription
                        Return False
                    End If
                End If
                ' ormGuiaPaci is built from the JSON; on update the stored guia record is loaded
                ' into ormGuiaPaciJaGravada and only the non-blank new values are copied onto it.
                Dim ormGuiaPaci As New ClasseORMInfoPaciente
                Dim ormGuiaPaciJaGravada As New ClasseORMInfoPaciente
                Erro = String.Empty
                ' From here on, failures only leave a warning in LastEventDescription; they do not
                ' change the True result or the code returned in MsgRetorno.
                If Not getORMInfoPacienteFromModel(ModelPaciente, ormPaciente.CodPaciente, iCodMedico, CodUsuario, ormGuiaPaci, IsInsert, Erro) Then
                    LastEventDescription = "erro;Talvez nem todos os dados tenham sido salvos, por favor, confira o cadastro do paciente."
                Else
                    If IsInsert Then
                        If Not dbGuia.Insert(ormGuiaPaci) Then
                            LastEventDescription = "erro;Talvez nem todos os dados tenham sido salvos, por favor, confira o cadastro do paciente."
                        End If
                    Else
                        ' The guia record is read with the same code as the patient, which is how
                        ' the two tables are linked.
                        If Not dbGuia.GetById(ormGuiaPaciJaGravada, CLng(ModelPaciente.CodPaciente)) Then
                            LastEventDescription = "erro;Talvez nem todos os dados tenham sido salvos, por favor, confira o cadastro do paciente."
                        Else

                            ' Each field is copied only when it is non-blank and is trimmed first,
                            ' so a blank value in the JSON never erases a value already stored; a
                            ' field cannot be cleared through this path.
                            Try
                                'Só Atualiza o que possui valor.
                                If Not ormGuiaPaci.CPF Is Nothing AndAlso ormGuiaPaci.CPF.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.CPF = ormGuiaPaci.CPF.Trim()
                                End If
                                If Not ormGuiaPaci.Matricula Is Nothing AndAlso ormGuiaPaci.Matricula.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.Matricula = ormGuiaPaci.Matricula.Trim()
                                End If
                                If Not ormGuiaPaci.Validade Is Nothing AndAlso ormGuiaPaci.Validade.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.Validade = ormGuiaPaci.Validade.Trim()
                                End If
                                If Not ormGuiaPaci.Documento Is Nothing AndAlso ormGuiaPaci.Documento.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.Documento = ormGuiaPaci.Documento.Trim()
                                End If
                                If Not ormGuiaPaci.EMail Is Nothing AndAlso ormGuiaPaci.EMail.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.EMail = ormGuiaPaci.EMail.Trim()
                                End If
                                If Not ormGuiaPaci.ProfissaoPai Is Nothing AndAlso ormGuiaPaci.ProfissaoPai.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.ProfissaoPai = ormGuiaPaci.ProfissaoPai.Trim()
                                End If
                                If Not ormGuiaPaci.ProfissaoMae Is Nothing AndAlso ormGuiaPaci.ProfissaoMae.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.ProfissaoMae = ormGuiaPaci.ProfissaoMae.Trim()
                                End If
                                If Not ormGuiaPaci.PaiPaciente Is Nothing AndAlso ormGuiaPaci.PaiPaciente.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.PaiPaciente = ormGuiaPaci.PaiPaciente.Trim()
                                End If
                                If Not ormGuiaPaci.MaePaciente Is Nothing AndAlso ormGuiaPaci.MaePaciente.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.MaePaciente = ormGuiaPaci.MaePaciente.Trim()
                                End If
                                If Not ormGuiaPaci.NomeSocial Is Nothing AndAlso ormGuiaPaci.NomeSocial.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.NomeSocial = ormGuiaPaci.NomeSocial.Trim()
                                End If
                                If Not ormGuiaPaci.FoneAdicional2 Is Nothing AndAlso ormGuiaPaci.FoneAdicional2.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.FoneAdicional2 = ormGuiaPaci.FoneAdicional2.Trim()
                                End If
                                If Not ormGuiaPaci.TipoFoneAdicional2 Is Nothing AndAlso ormGuiaPaci.TipoFoneAdicional2.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.TipoFoneAdicional2 = ormGuiaPaci.TipoFoneAdicional2.Trim()
                                End If
                                If Not ormGuiaPaci.ZAPFone1 Is Nothing AndAlso ormGuiaPaci.ZAPFone1.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.ZAPFone1 = ormGuiaPaci.ZAPFone1.Trim()
                                End If
                                If Not ormGuiaPaci.ZAPFone2 Is Nothing AndAlso ormGuiaPaci.ZAPFone2.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.ZAPFone2 = ormGuiaPaci.ZAPFone2.Trim()
                                End If
                                If Not ormGuiaPaci.ZAPFone3 Is Nothing AndAlso ormGuiaPaci.ZAPFone3.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.ZAPFone3 = ormGuiaPaci.ZAPFone3.Trim()
                                End If
                                If Not ormGuiaPaci.OperadoraFone1 Is Nothing AndAlso ormGuiaPaci.OperadoraFone1.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.OperadoraFone1 = ormGuiaPaci.OperadoraFone1.Trim()
                                End If
                                If Not ormGuiaPaci.OperadoraFone2 Is Nothing AndAlso ormGuiaPaci.OperadoraFone2.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.OperadoraFone2 = ormGuiaPaci.OperadoraFone2.Trim()
                                End If
                                If Not ormGuiaPaci.OperadoraFone3 Is Nothing AndAlso ormGuiaPaci.OperadoraFone3.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.OperadoraFone3 = ormGuiaPaci.OperadoraFone3.Trim()
                                End If
                                If Not ormGuiaPaci.FoneSMS Is Nothing AndAlso ormGuiaPaci.FoneSMS.Trim.Length > 0 Then
                                    ormGuiaPaciJaGravada.FoneSMS = ormGuiaPaci.FoneSMS.Trim()
                                End If

                                ' The merged record is written back with its stored values kept
                                ' for every field the JSON left blank.
                                If Not dbGuia.Update(ormGuiaPaciJaGravada) Then
                                    LastEventDescription = "erro;Talvez nem todos os dados tenham sido salvos, por favor, confira o cadastro do paciente."
                                End If
                            Catch ex As Exception
                                LastEventDescription = "erro;Talvez nem todos os dados tenham sido salvos, por favor, confira o cadastro do paciente."

                            End Try

                        End If

                    End If
                End If
                ' The observation record is looked up by the patient code; on update the loaded
                ' record is overwritten with the new text, and on insert the freshly built record
                ' is inserted.
                Dim ormodtObs As New ClasseORMObsPaciente
                Erro = String.Empty
                If Not dbObs.GetById(ormodtObs, CLng(ormPaciente.CodPaciente)) Then
                    LastEventDescription = "erro;Talvez nem todos os dados tenham sido salvos, por favor, confira o cadastro do paciente."
                End If
                If Not getORMObservacoesPacienteFromModel(ModelPaciente, ormPaciente.CodPaciente, iCodMedico, CodUsuario, ormodtObs, IsInsert, Erro) Then
                    LastEventDescription = "erro;Talvez nem todos os dados tenham sido salvos, por favor, confira o cadastro do paciente."
                Else
                    If IsInsert Then
                        If Not dbObs.Insert(ormodtObs) Then
                            LastEventDescription = "erro;Talvez nem todos os dados tenham sido salvos, por favor, confira o cadastro do paciente."
                        End If
                    Else
                        If Not dbObs.Update(ormodtObs) Then
                            LastEventDescription = "erro;Talvez nem todos os dados tenham sido salvos, por favor, confira o cadastro do paciente."
                        End If
                    End If
                End If

                ' Reaching this point means the main patient record was saved; the code goes back
                ' to the caller even if one of the warnings above was set.
                MsgRetorno = iCodPacienteRetorno.ToString()
                Return True

            Catch ex As Exception
                MsgRetorno = "Erro: " & ex.Message
                Return False
            Finally
                ' Runs on success, on failure and on exceptions alike, so the tables are closed
                ' however the method ends.
                FechaArquivos()

            End Try

        End Function

        ''' <summary>
        ''' Fills the observation record with the patient code and the JSON's observation text; the
        ''' doctor, user and insert arguments are not used here.
        ''' </summary>
        Private Shared Function getORMObservacoesPacienteFromModel(modelPaciente As mdlPacienteInsertUpdate, CodPaciente As Integer, iCodMedico As Short, Usuario As String, ByRef ormObsPaci As ClasseORMObsPaciente, isInsert As Boolean, Erro As String) As Boolean
            Try
                ormObsPaci.CodPaciente = CodPaciente
                ormObsPaci.Observacao = modelPaciente.Observacoes

                Return True

            Catch ex As Exception
                Dim msg As String = ex.Message
                Erro = "Erro ao montar obj InfoPaciente : " & ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Copies the contact, document and parent fields from the JSON into the guia record keyed
        ''' by the saved patient code. Values are copied as they are, untrimmed; the update path
        ''' trims them when merging.
        ''' </summary>
        Private Shared Function getORMInfoPacienteFromModel(modelPaciente As mdlPacienteInsertUpdate, CodPaciente As Integer, iCodMedico As Short, Usuario As String, ByRef ormInfoPaciente As ClasseORMInfoPaciente, isInsert As Boolean, Erro As String) As Boolean

            Try

                ormInfoPaciente.CodPaciente = CodPaciente
                ormInfoPaciente.EMail = modelPaciente.Email 'mailPaciente new
                ormInfoPaciente.Matricula = modelPaciente.Matricula 'matriculaPaciente new
                ormInfoPaciente.CPF = modelPaciente.CPF 'cpfPaciente new
                ormInfoPaciente.Documento = modelPaciente.RG 'documentoPaciente new
                ormInfoPaciente.PaiPaciente = modelPaciente.PaiPaciente 'paiPaciente new
                ormInfoPaciente.ProfissaoPai = modelPaciente.PaiProfissao 'profissaoPai new
                ormInfoPaciente.MaePaciente = modelPaciente.MaePaciente 'maePaciente new
                ormInfoPaciente.ProfissaoMae = modelPaciente.MaeProfissao 'profissaoMae new
                ormInfoPaciente.FoneSMS = modelPaciente.FoneSMS
                ormInfoPaciente.OperadoraFone1 = modelPaciente.FonePrincipalOperadora
                ormInfoPaciente.ZAPFone1 = modelPaciente.FonePrincipalZap
                ' Phone 2 and its details live only in the guia record, while phone 3's number and
                ' type go to the patient record and its operator and zap fields come here.
                ormInfoPaciente.FoneAdicional2 = modelPaciente.Fone2
                ormInfoPaciente.OperadoraFone2 = modelPaciente.Fone2Operadora
                ormInfoPaciente.TipoFoneAdicional2 = modelPaciente.Fone2Tipo
                ormInfoPaciente.ZAPFone2 = modelPaciente.Fone2Zap
                ormInfoPaciente.OperadoraFone3 = modelPaciente.Fone3Operadora
                ormInfoPaciente.ZAPFone3 = modelPaciente.Fone3Zap

                Return True

            Catch ex As Exception
                Dim msg As String = ex.Message
                Erro = "Erro ao montar obj InfoPaciente : " & ex.Message
                Return False
            End Try


        End Function

        ''' <summary>
        ''' Maps the JSON onto the patient record, uppercasing the free-text fields, and on insert
        ''' also chooses the new patient code. Every ToUpper or Replace call throws when its JSON
        ''' field is Nothing; the exception is caught below and its message is returned through
        ''' Erro, so all of those fields must be present.
        ''' </summary>
        Private Shared Function getORMPacienteFromModel(modelPaciente As mdlPacienteInsertUpdate, iCodMedico As Short, Usuario As String, ByRef ormPaciente As ClasseORMPacientes, isInsert As Boolean, ByRef Erro As String) As Boolean
            Try
                ' The birth date is read as day/month/year. For "05/03/1980" the year gives
                ' "1980", and month then day, each padded to two digits, give "0305".
                Dim AnoSTR As String = utilData.getAnoFromData(modelPaciente.DtNascimento, eFormatoDataString.DiaMesAno).ToString()
                Dim MesDiaSTR As String = utilData.getMesFromData(modelPaciente.DtNascimento, eFormatoDataString.DiaMesAno).ToString("00") & utilData.getDiaFromData(modelPaciente.DtNascimento, eFormatoDataString.DiaMesAno).ToString("00")
                ormPaciente.Nome = modelPaciente.Nome.ToUpper
                ormPaciente.DtNascimento = modelPaciente.DtNascimento 'dataNascimento new
                ormPaciente.AnoNascimento = AnoSTR
                ormPaciente.MesDiaNascimento = MesDiaSTR
                ormPaciente.Sexo = modelPaciente.Sexo
                ormPaciente.Cor = modelPaciente.Cor
                ormPaciente.EstadoCivil = modelPaciente.EstadoCivil
                ormPaciente.Profissao = modelPaciente.Profissao.ToUpper  'profissao new
                ormPaciente.Naturalidade = modelPaciente.Naturalidade.ToUpper 'naturalidade new
                ormPaciente.Endereco = modelPaciente.Endereco.ToUpper
                ormPaciente.Cidade = modelPaciente.Cidade.ToUpper
                ormPaciente.Estado = modelPaciente.UF.ToUpper
                ormPaciente.CEP = modelPaciente.CEP 'CEP new
                ormPaciente.Fone = modelPaciente.FonePrincipal.Replace(" ", "")
                ormPaciente.TipoFone = modelPaciente.FonePrincipalTipo
                ormPaciente.FoneAdicional = modelPaciente.Fone3
                ormPaciente.TipoFoneAdicional = modelPaciente.Fone3Tipo
                ormPaciente.Pai = modelPaciente.PaiNome.ToUpper   'Pai new
                ormPaciente.Mae = modelPaciente.MaeNome.ToUpper   'Mae new
                ormPaciente.Conjuge = modelPaciente.ConjugeNome.ToUpper  'Conjugue new
                ormPaciente.ProfConjuge = modelPaciente.ConjugeProfiss.ToUpper   'Profissao do Conjuge new
                ormPaciente.Procedencia = modelPaciente.Procedencia.ToUpper  'Como nos conheceu... 
                ormPaciente.Medico = modelPaciente.Indicacao.ToUpper
                ' The caller's doctor becomes the patient's doctor; the first doctor is set on insert
                ' only, so an update keeps the stored one.
                ormPaciente.CodMedico = iCodMedico
                If isInsert Then ormPaciente.CodigoPrimeiroMedico = iCodMedico
                ormPaciente.NomeUsrMedico = Usuario.ToUpper
                ' CShort throws when the insurance code does not fit in a Short; the catch turns
                ' that into an Erro message.
                ormPaciente.CodConvenio = CShort(modelPaciente.CodConvenio)
                ' The phonetic key is built from the uppercased name and saved with the record, so
                ' it is rebuilt on every update as well as on insert.
                ormPaciente.NomeFonetico = getNomeFonetico(modelPaciente.Nome.ToUpper)
                ormPaciente.Naturalidade = modelPaciente.Naturalidade.ToUpper
                ' DtEntrada, the date of registration, is set to today on insert; an update keeps the stored one.
                If isInsert Then ormPaciente.DtEntrada = Now.ToString("dd/MM/yyyy")
                ' The observation flag is "S" when the trimmed observations are not empty and "N"
                ' otherwise.
                ormPaciente.TemObs = IIf(modelPaciente.Observacoes.Trim.Length > 0, "S", "N")

                ' A new code is the highest stored CodPaciente plus one, stepped past any code
                ' that already has a "<code>.$$$" file in DADOS\TEMP. If the last code is 120 and
                ' only 121.$$$ exists, the new code is 122.
                If isInsert Then
                    Dim sql As String = "select top 1 CodPaciente from PACIENTE order by CodPaciente desc"
                    Dim ultPaciente As DataTable = dalGenerics.getDataTableFromSQL(sql)
                    Dim CodNovoPaciente As Integer

                    ' An empty PACIENTE table or a Nothing result is reported as Erro 456; a last
                    ' code that does not parse is reported as Erro 457.
                    If Not ultPaciente Is Nothing AndAlso ultPaciente.Rows.Count > 0 Then
                        Dim iCodLastPaci = 0
                        Dim UltimoBTR As Boolean = False
                        CodNovoPaciente = iCodLastPaci
                        If Int32.TryParse(ultPaciente.Rows(0)("CodPaciente").ToString().Trim(), iCodLastPaci) Then

                            ' The loop runs until it reaches a code with no matching file, so a
                            ' run of used codes is skipped one at a time.
                            While Not UltimoBTR
                                CodNovoPaciente = iCodLastPaci + 1
                                If Not File.Exists(Globals.DiretorioSistema & "\DADOS\TEMP\" & CodNovoPaciente.ToString() & ".$$$") Then
                                    UltimoBTR = True
                                Else
                                    iCodLastPaci = CodNovoPaciente
                                End If
                            End While
                        Else
                            Erro = "Não foi possível acessar o banco de dados no momento. 'Erro 457'"
                            Return False
                        End If
                    Else
                        Erro = "Não foi possível acessar o banco de dados no momento. 'Erro 456'"
                        Return False
                    End If
                    ' Setting the code here, before the insert, is what lets the caller key the
                    ' guia and observation records by it.
                    ormPaciente.CodPaciente = CodNovoPaciente  'Esta variável deve indicar o codigo do novo paciente, logo no insert, para que seja  repassado para outras tabelas que dependem do codigo do paciente.
                End If

                Return True

            Catch ex As Exception
                Dim msg As String = ex.Message
                Erro = "Erro ao montar paciente para Insert/Update : " & ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Removes every occurrence of a substring. The search starts again from the beginning
        ''' after each removal, so text joined up by a removal is checked again; an empty substring
        ''' returns the text unchanged.
        ''' </summary>
        Private Shared Function EliminaString(Texto As String, Caracter As String) As String
            Dim D As Integer
            If Caracter <> "" Then
                D = InStr(Texto, Caracter)
                Do While D > 0
                    Texto = Left(Texto, D - 1) & Mid(Texto, D + Len(Caracter))
                    D = InStr(Texto, Caracter)
                Loop
            End If

            Return Texto

        End Function

        ''' <summary>
        ''' Builds a phonetic search key from a name. It drops joining words, strips the listed
        ''' punctuation, turns TH into T and CH into X, collapses repeated letters, drops H, swaps
        ''' the letters listed in one table for the letter at the same position in the other, and
        ''' cuts a trailing S. For a name such as MATHEUS this gives MATEUS, then MATEU once the
        ''' final S is cut.
        ''' </summary>
        Private Shared Function getNomeFonetico(VStr As String) As String
            If VStr = "" Then
                Return ""
            Else

                Dim P As Integer
                VStr = UCase(VStr)
                ' Each joining word is removed together with its two spaces, so "MARIA DA SILVA"
                ' becomes "MARIASILVA". When two joining words share a space, "A DA DO B" becomes
                ' "ADO B" and the second one is no longer matched; a joining word at the very
                ' start or end has no space on one side and is kept.
                VStr = EliminaString(VStr, " DO ")
                VStr = EliminaString(VStr, " DA ")
                VStr = EliminaString(VStr, " DE ")
                VStr = EliminaString(VStr, " E ")
                VStr = EliminaString(VStr, " NO ")
                VStr = EliminaString(VStr, " NA ")

                ' After the punctuation is stripped the text is checked again for empty, because a
                ' name made only of those characters leaves nothing behind.
                VStr = UString.EliminaCaracter(VStr, " .,()_-%$#@'&^!~`|\=")

                If VStr = "" Then
                    Return ""
                Else
                    'É O VStr que é retornado
                    VStr = SubstituiTexto(VStr, "TH", "T")
                    ' Both replacements run before H is removed, so the H in TH and CH is turned
                    ' into a letter instead of being dropped.
                    VStr = SubstituiTexto(VStr, "CH", "X")
                    P = 1

                    ' P does not move forward after a removal, so runs of three or more collapse
                    ' too: "AAA" gives "AA" and then "A". Repeated digits are kept.
                    Do While P < Len(VStr)
                        If Mid(VStr, P, 1) = Mid(VStr, P + 1, 1) And Not IsNumeric(Mid(VStr, P, 1)) Then
                            VStr = Left(VStr, P) & Mid(VStr, P + 2)
                        Else
                            P = P + 1
                        End If
                    Loop

                    ' A key made of a lone "H" is kept, so that name does not end up as an empty
                    ' key.
                    If VStr <> "H" Then
                        VStr = EliminaCaracterUnico(VStr, "H")
                    End If

                    ' The two strings are read by position: a character found at some position in
                    ' the second string is replaced with the character at the same position in the
                    ' first. Both strings have the same length.
                    Dim vCaracteresValidos As String
                    vCaracteresValidos = "AEIOUAOOEASUIVSISACM"

                    Dim vCaracter As String
                    Dim vPosicao As Integer
                    ' Characters are replaced in place one at a time with the Mid statement, so
                    ' the length of the key does not change in this step.
                    For P = 1 To Len(VStr)
                        vCaracter = Mid(VStr, P, 1)
                        vPosicao = InStr("ÁÉÍÓÚÃÕÔÊÀÇÜYWZYXÂKN", vCaracter)
                        If vPosicao > 0 Then
                            Mid(VStr, P, 1) = Mid(vCaracteresValidos, vPosicao, 1)
                        End If
                    Next
                    ' A trailing S is cut only when something would be left, so "S" alone stays
                    ' "S".
                    If UString.Right(VStr, 1) = "S" And Len(VStr) > 1 Then
                        VStr = Left(VStr, Len(VStr) - 1)
                    End If

                    Return VStr

                End If


            End If

        End Function

        ''' <summary>
        ''' Removes every occurrence of a character. Only one character is cut at each match, so
        ''' Caracter is expected to be a single character.
        ''' </summary>
        Public Shared Function EliminaCaracterUnico(VStr As String, Caracter As String) As String
            Dim D As Integer
            Dim Novo As String
            Novo = VStr
            D = InStr(Novo, Caracter)
            Do While D > 0
                Novo = Left(Novo, D - 1) & Mid(Novo, D + 1)
                D = InStr(Novo, Caracter)
            Loop

            Return Novo

        End Function

        ''' <summary>
        ''' Replaces every occurrence of Antes with Depois, ignoring case because of
        ''' CompareMethod.Text.
        ''' </summary>
        Public Shared Function SubstituiTexto(Texto As String, Antes As String, Depois As String) As String
            Dim D As Long
            D = InStr(1, Texto, Antes, CompareMethod.Text)
            Do While D > 0
                Texto = Left(Texto, D - 1) & Depois & Mid(Texto, D + Len(Antes))
                ' The next search starts just after the inserted text, so a replacement is never
                ' scanned again; "CHCH" with CH to X gives "XCH" and then "XX".
                D = InStr(D + Len(Depois), Texto, Antes, CompareMethod.Text)
            Loop
            Return Texto

        End Function

        ''' <summary>
        ''' Opens the patient, insurance, observation and guia tables from the data folder, setting
        ''' the shared database path before each one. The first Init that fails returns False right
        ''' away, and the tables already opened stay open until the caller's FechaArquivos closes
        ''' them.
        ''' </summary>
        Private Shared Function AbreArquivos() As Boolean
            dbPaciente = New ClasseDataAccess
            ClasseDataAccess.DataBasePath = DiretorioDadosPublico

            If Not dbPaciente.Init(enumTabelasDoctors.Paciente, ClasseDataAccess.enumDataBaseType.Doctors, Nothing) Then
                Return False
            End If
            dbPaciente.AlwaysGetBtrievePosition = True

            dbConvenio = New ClasseDataAccess
            ClasseDataAccess.DataBasePath = DiretorioDadosPublico
            If Not dbConvenio.Init(enumTabelasDoctors.Convenio, ClasseDataAccess.enumDataBaseType.Doctors, Nothing) Then
                Return False
            End If
            dbConvenio.AlwaysGetBtrievePosition = True

            dbObs = New ClasseDataAccess
            ClasseDataAccess.DataBasePath = DiretorioDadosPublico
            If Not dbObs.Init(enumTabelasDoctors.ObsPaciente, ClasseDataAccess.enumDataBaseType.Doctors, Nothing) Then
                Return False
            End If
            dbObs.AlwaysGetBtrievePosition = True

            dbGuia = New ClasseDataAccess
            ClasseDataAccess.DataBasePath = DiretorioDadosPublico
            If Not dbGuia.Init(enumTabelasDoctors.Paciente_Guia, ClasseDataAccess.enumDataBaseType.Doctors, Nothing) Then
                Return False
            End If
            dbGuia.AlwaysGetBtrievePosition = True
            Return True
        End Function
        ''' <summary>
        ''' Closes each table only when its handle and table exist and the table is open, so it can
        ''' be called after AbreArquivos failed partway or was never called.
        ''' </summary>
        Private Shared Sub FechaArquivos()
            If Not dbPaciente Is Nothing Then
                If Not dbPaciente.Table Is Nothing Then
                    If dbPaciente.Table.IsOpen() Then
                        dbPaciente.Table.Close()
                    End If
                End If
            End If

            If Not dbConvenio Is Nothing Then
                If Not dbConvenio.Table Is Nothing Then
                    If dbConvenio.Table.IsOpen() Then
                        dbConvenio.Table.Close()
                    End If
                End If
            End If

            If Not dbObs Is Nothing Then
                If Not dbObs.Table Is Nothing Then
                    If dbObs.Table.IsOpen() Then
                        dbObs.Table.Close()
                    End If
                End If
            End If

            If Not dbGuia Is Nothing Then
                If Not dbGuia.Table Is Nothing Then
                    If dbGuia.Table.IsOpen() Then
                        dbGuia.Table.Close()
                    End If
                End If
            End If

        End Sub
#End Region
    End Class
End Namespace
