Imports System.IO
Imports System.Collections.Specialized
Imports PribeVio
Imports ZenleTro

''' <summary>
''' Builds and refreshes in-memory tables registered on a shared connection, so that queries can
''' read users, doctors, configuration, schedules, patient history lists, history images, active
''' stations and server status as if they were stored tables. MontarTabelasEmMemoria must run first.
''' It stores the connection, the system directory, the INI paths and the configuration object in
''' module fields that every other method reads, then creates each table's columns and registers the
''' table under a fixed name. Each Atualizar method later looks its table up by that name, clears
''' the rows and calls the matching loader to refill it from text files, INI files, the server-info
''' reader or queries on the same connection. ListaGruposUsuarios is filled while users load and is
''' read by the schedule loader, so users must be loaded before schedules. Most refresh paths
''' swallow exceptions, leaving a table partly filled or empty instead of failing the caller.
''' </summary>
Module MemoryTableDoctors

    ' --------- MEMORY TABLES -----------------------------------------------------
    ' Tabelas em Memória (MemoryTable no Btrieve) com informações do Doctors para evitar erros na reorganização das tabelas
    Const cTipoClienteDorreVex As Integer = 1
    Const cTipoClienteGeral As Integer = 2
    Const cTipoClienteRevenda As Integer = 3
    Const cTipoClienteDeglustacao As Integer = 4

    Const cTipoDorreVexClinica As Integer = 1
    ''' <summary>
    ''' Compared with Cliente.TipoDorreVex in both history loaders. When they match, a record is
    ''' kept only if its doctor's user code appears in Cliente.ListaUsuarios.
    ''' </summary>
    Const cTipoDorreVexUsuarios As Integer = 2

    ''' <summary>
    ''' Set once in MontarTabelasEmMemoria. Every memory table is registered on it and looked up
    ''' again by name on refresh, and the history and doctor loaders also run their USUARIO and
    ''' Historico queries through it.
    ''' </summary>
    Private cn As BtrvConnection
    Private DiretorioSistema As String
    ''' <summary>
    ''' Resolved in MontarTabelasEmMemoria. Its "Medicos" section, keyed by user code, supplies each
    ''' user's doctor data. Keyed by schedule name, the same section decides whether a schedule has
    ''' a doctor and which INI holds its settings.
    ''' </summary>
    Private INIMedicos As String
    Private AgendasINI As String ' Diretorio\DADOS\AGENDAS.INI
    ''' <summary>
    ''' Kept by reference from startup. The doctor and history loaders call CarregarConfiguracao on
    ''' it before reading the sharing flags, so those flags reflect DOCTORS.CFG at refresh time,
    ''' while AtualizarTabelaConfiguracoes uses whatever values the object already holds.
    ''' </summary>
    Private mvarCfgDoctors As ConfiguracaoDoctors
    ''' <summary>
    ''' Never assigned in this module. While it is Nothing, the history loaders treat the session as
    ''' local: ListaMedicosVisiveis stays empty and the per-user visibility check is skipped.
    ''' </summary>
    Friend Cliente As DorreVex.ServicosDoctors.ClasseCliente

    ''' <summary>
    ''' Maps a lower-cased user code to the group header under which it appeared in USUARIOS.INF. It
    ''' is cleared and rebuilt on every users load, and the first group wins when a code repeats.
    ''' CarregaListaAgendas reads it to find a schedule owner's group.
    ''' </summary>
    Dim ListaGruposUsuarios As New Dictionary(Of String, String)

    ''' <summary>
    ''' Must be called once before any Atualizar method, because those methods only find tables by
    ''' name on cn. mvarCfgDoctors is assigned before MontarTabelaConfiguracoes runs because
    ''' CarregaConfiguracoes checks that field, not its argument. Users are built first so
    ''' ListaGruposUsuarios is ready for the schedules.
    ''' </summary>
    Sub MontarTabelasEmMemoria(Connection As BtrvConnection, ByVal DirSistema As String, CfgDoctors As ConfiguracaoDoctors)
        Dim x As String

        cn = Connection
        DiretorioSistema = DirSistema
        AgendasINI = DiretorioSistema & "\dados\agendas.ini"
        Try
            ' Dir returns an empty string when nothing matches, so DADOS\MEDICOS.INI is preferred
            ' when it exists. Otherwise, or if Dir throws on a bad path, DOCTORS.INI in the system
            ' root is used.
            x = FileSystem.Dir(DiretorioSistema & "\DADOS\MEDICOS.INI")
            If x <> "" Then
                INIMedicos = DiretorioSistema & "\DADOS\MEDICOS.INI"
            Else
                INIMedicos = DiretorioSistema & "\DOCTORS.INI"
            End If
        Catch
            INIMedicos = DiretorioSistema & "\DOCTORS.INI"
        End Try

        mvarCfgDoctors = CfgDoctors

        ' The order is required: MontarTabelaUsuarios fills ListaGruposUsuarios, which
        ' MontarTabelaListaAgendas needs for its group fallback. MontarTabelaMedicos registers an
        ' empty table that only AtualizarTabelaMedicos fills. An exception from USUARIOS.INF
        ' loading is not caught here and reaches the caller before any later table is registered.
        MontarTabelaUsuarios()
        MontarTabelaMedicos()
        MontarTabelaConfiguracoes(CfgDoctors)
        MontarTabelaListaAgendas()
        MontarTabelaListaHistoricosPaciente()
        MontarTabelaListaImagensHistoricoPaciente()
        MontarTabelaEstacoesAtivas()
        MontarTabelaSistema()
    End Sub

    ''' <summary>
    ''' String columns get a MaxLength, and DataColumn rejects longer values with an exception. In
    ''' CarregaUsuarios that exception is caught per line, so an over-long field drops that one user
    ''' and logs the failure. CarregarMedicos copies these rows by position into MEDICO, so this
    ''' column order must stay aligned with MontarTabelaMedicos.
    ''' </summary>
    Private Sub MontarTabelaUsuarios()
        Dim Table As New CALROLIAMemoryTable

        CriarColunaTabela(Table, "Codigo", Type.GetType("System.String"), 8)
        CriarColunaTabela(Table, "Grupo", Type.GetType("System.String"), 20)
        CriarColunaTabela(Table, "Nome", Type.GetType("System.String"), 50)
        CriarColunaTabela(Table, "Senha", Type.GetType("System.String"), 30)
        CriarColunaTabela(Table, "Administrador", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "Medico", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "CodMedico", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "Especialidade", Type.GetType("System.String"), 50)
        CriarColunaTabela(Table, "CRM", Type.GetType("System.String"), 100)
        CriarColunaTabela(Table, "Sexo", Type.GetType("System.String"), 1)
        CriarColunaTabela(Table, "CodEspecialidade", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "Ativo", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "DataAlteracaoSenha", Type.GetType("System.DateTime"))
        CriarColunaTabela(Table, "PermissaoLogin", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "PermissaoAcessoRemoto", Type.GetType("System.Boolean"))

        CriarColunaTabela(Table, "Permissoes", Type.GetType("System.String"))

        CriarColunaTabela(Table, "CompartilhaMedicamentos", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "CompartilhaBiblioteca", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "CompartilhaTelefones", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "CompartilhaProcedimentos", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "CompartilhaCID", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "CompartilhaElementosHistorico", Type.GetType("System.Boolean"))

        CriarColunaTabela(Table, "ListaFormatoHistorico", Type.GetType("System.String"), 2000)
        CriarColunaTabela(Table, "ListaFormatoClinica", Type.GetType("System.String"), 2000)

        ' Uses the same index names and numbers as the MEDICO table, so lookups by Codigo or
        ' CodMedico are declared the same way on both tables.
        Table.AddIndex("Codigo", 0, "Codigo")
        Table.AddIndex("CodMedico", 1, "CodMedico")

        ' Rows are loaded before the table is registered on the connection. A failure to open
        ' USUARIOS.INF therefore propagates and leaves USUARIO unregistered.
        CarregaUsuarios(Table)

        cn.AddMemoryTable("USUARIO", Table)
    End Sub


    ''' <summary>
    ''' Called at the start of CarregarMedicos and of both history loaders, so their USUARIO queries
    ''' see the current contents of USUARIOS.INF. All exceptions are swallowed, so after a failure
    ''' the table keeps whatever rows were added before it.
    ''' </summary>
    Public Sub AtualizarTabelaUsuarios()
        Dim Table As DataTable = Nothing

        Try
            Table = TryCast(cn.Tables("USUARIO"), DataTable)

            If Table IsNot Nothing Then
                Table.Rows.Clear()

                Try
                    CarregaUsuarios(Table)
                Catch
                End Try
            End If

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Merges four sources into one row per user: share.inf for sharing flags per doctor code,
    ''' USUARIOS.INF for user lines grouped under bracketed headers, DADOS\&lt;group&gt;.ctl for
    ''' group permissions, and the Medicos section of INIMedicos for doctor data. It also rebuilds
    ''' ListaGruposUsuarios.
    ''' </summary>
    Private Sub CarregaUsuarios(ByVal Table As DataTable)
        Dim vcampos() As String
        Dim linha As String
        Dim grupo As String
        Dim dr As DataRow
        Dim resultado As String

        Dim pus As StreamReader = Nothing
        Dim permissoes As StreamReader = Nothing
        Dim infoshare As StreamReader = Nothing

        Dim Codmed As String = ""
        Dim dataalt As Date
        Dim ListaPermissoesGrupo As New Dictionary(Of String, String)
        Dim ListaPermissoes As String = ""
        Dim Linha1 As String
        Dim Linha2 As String = ""
        Dim Valores() As String
        Dim LinhasSharePorMedico As New Hashtable

        grupo = ""

        ListaGruposUsuarios.Clear()

        Try
            ' Each non-empty share.inf line is stored whole, keyed by its trimmed first comma
            ' field. Hashtable.Add throws on a repeated key, which jumps to the handler, logs the
            ' error and ends reading there, so only lines before the repeat are indexed. A missing
            ' file leaves the table empty.
            infoshare = New StreamReader(DiretorioSistema & "\share.inf")
            Do While Not infoshare.EndOfStream
                Linha2 = infoshare.ReadLine
                If Linha2 <> "" Then
                    Valores = Linha2.Split(","c)
                    LinhasSharePorMedico.Add(Valores(0).Trim, Linha2)
                End If
            Loop
        Catch ex As Exception
            utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "MemoryTableDoctors.vb", "CarregaUsuarios", "", "Erro ao durante criação de Hashtable lendo arquivo share.INF", "", ex.Message, "")
        Finally
            If infoshare IsNot Nothing Then infoshare.Close()
        End Try

        Try
            ' If the file cannot be opened the constructor throws, the inner Try is skipped, and
            ' the outer handler rethrows. AtualizarTabelaUsuarios swallows that exception, while
            ' the MontarTabelaUsuarios path lets it reach MontarTabelasEmMemoria.
            pus = New StreamReader(DiretorioSistema & "\USUARIOS.INF")

            Try
                Do While Not pus.EndOfStream
                    Try
                        linha = pus.ReadLine

                        If linha <> "" Then
                            ' Every non-empty line passes through UString.Crypt with a fixed key
                            ' before parsing. A result starting with "[" is a group header, and
                            ' anything else is a user line. Users that appear before the first
                            ' header get an empty group and therefore no permissions.
                            linha = UString.Crypt(linha, "PASSWORD")
                            If linha.Substring(0, 1) <> "[" Then
                                ' Expected field order: 0 code, 1 password, 2 doctor flag, 3
                                ' administrator flag, then optionally 4 active, 5 password-change
                                ' date, 6 login permission, 7 remote-access permission. A line
                                ' with fewer than four fields throws on indexing and the per-line
                                ' handler logs it and skips that user.
                                vcampos = Split(linha, ",")
                                dr = Table.NewRow
                                ' The sharing flags default to False and are overwritten only when
                                ' share.inf has a line for this user's doctor code.
                                dr("CompartilhaMedicamentos") = False
                                dr("CompartilhaBiblioteca") = False
                                dr("CompartilhaTelefones") = False
                                dr("CompartilhaProcedimentos") = False
                                dr("CompartilhaCID") = False
                                dr("CompartilhaElementosHistorico") = False

                                dr("Codigo") = UString.ULCase(vcampos(0).Trim)
                                dr("Senha") = vcampos(1).Trim
                                Codmed = UString.ULCase(grupo.Trim)
                                dr("Grupo") = Codmed

                                ListaPermissoes = ""
                                If Codmed <> "" Then
                                    'Criar Lista de Grupos de Usuários
                                    If Not ListaGruposUsuarios.TryGetValue(dr("Codigo"), resultado) Then
                                        ListaGruposUsuarios.Add(dr("Codigo"), Codmed)
                                    End If

                                    'Lista de Permissões do Grupo
                                    If Not ListaPermissoesGrupo.TryGetValue(Codmed, ListaPermissoes) Then
                                        If My.Computer.FileSystem.FileExists(DiretorioSistema & "\DADOS\" & Codmed & ".ctl") Then
                                            Try
                                                permissoes = New StreamReader(DiretorioSistema & "\DADOS\" & Codmed & ".ctl")

                                                Try
                                                    Do While Not permissoes.EndOfStream
                                                        Linha1 = permissoes.ReadLine
                                                        If Linha1 <> "" Then
                                                            ListaPermissoes &= UString.Crypt(Linha1, "PASSWORD") & "<CR>"
                                                        End If
                                                    Loop
                                                Catch ex As Exception
                                                    Dim err As String = ex.Message
                                                    Debug.Print(err)
                                                    utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "MemoryTableDoctors.vb", "CarregaUsuarios", "", "Erro ao montar parte das permissoes do usuario " & UString.ULCase(vcampos(0).Trim), "", ex.Message, "")
                                                End Try
                                            Catch ex As Exception
                                                Dim err As String = ex.Message
                                                Debug.Print(err)
                                                utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "MemoryTableDoctors.vb", "CarregaUsuarios", "", "Erro ao tentar ler as permissoes do usuario " & UString.ULCase(vcampos(0).Trim), "", ex.Message, "")
                                            Finally
                                                If permissoes IsNot Nothing Then permissoes.Close()
                                            End Try
                                        End If

                                        ListaPermissoesGrupo.Add(Codmed, ListaPermissoes)
                                    End If
                                End If

                                ' ListaPermissoes was reset to empty above, so users without a
                                ' group store an empty string, not another user's permissions.
                                dr("Permissoes") = ListaPermissoes

                                ' Any value other than "0" counts as True here. For example, "1"
                                ' and "-1" both mark the user as a doctor.
                                dr("Medico") = IIf(vcampos(2).Trim = "0", False, True)
                                dr("Administrador") = IIf(vcampos(3).Trim = "0", False, True)

                                ' Once field 4 is present, field 5 is read as well, so such lines
                                ' must carry both. Otherwise the index throws and the line is
                                ' skipped. For the active flag only "-1" means inactive; "0" and
                                ' "1" both leave the user active. Short lines get active, both
                                ' permissions allowed, and Date.MinValue.
                                If vcampos.GetUpperBound(0) >= 4 Then
                                    dr("Ativo") = IIf(vcampos(4).Trim = "-1", False, True)
                                    ' TryParse follows the current culture. An unparseable or
                                    ' empty date stores Date.MinValue instead of failing the line.
                                    If DateTime.TryParse(vcampos(5), dataalt) Then
                                        dr("DataAlteracaoSenha") = dataalt
                                    Else
                                        dr("DataAlteracaoSenha") = Date.MinValue
                                    End If
                                    If vcampos.GetUpperBound(0) >= 6 Then
                                        dr("PermissaoLogin") = IIf(vcampos(6).Trim = "0", False, True)
                                        dr("PermissaoAcessoRemoto") = IIf(vcampos(7).Trim = "0", False, True)
                                    Else
                                        dr("PermissaoLogin") = True
                                        dr("PermissaoAcessoRemoto") = True
                                    End If
                                Else
                                    dr("Ativo") = True
                                    dr("DataAlteracaoSenha") = Date.MinValue
                                    dr("PermissaoLogin") = True
                                    dr("PermissaoAcessoRemoto") = True
                                End If

                                ' The lower-cased code is used as the key in the Medicos section.
                                ' The value is a comma list: name, doctor code, CRM, sex,
                                ' specialty, specialty code. Colunas is the upper bound, so
                                ' "Ana,12" gives 1 and fills only Nome and CodMedico, leaving the
                                ' later columns DBNull. A value with no comma throws at field 1
                                ' and skips the user.
                                resultado = UIni.INIRead(INIMedicos, "Medicos", dr("Codigo"), "")

                                If resultado <> "" Then
                                    Dim vcampos1() As String
                                    Dim Colunas As Integer
                                    vcampos1 = resultado.Split(","c)
                                    Colunas = vcampos1.GetUpperBound(0)
                                    dr("Nome") = vcampos1(0).Trim
                                    ' Val reads the leading number and ignores the rest, so "12a"
                                    ' becomes 12. A blank field stores 0.
                                    If vcampos1(1).Trim <> "" Then dr("CodMedico") = Val(vcampos1(1).Trim) Else dr("CodMedico") = 0
                                    If Not Colunas < 2 Then dr("CRM") = vcampos1(2).Trim
                                    If Not Colunas < 3 Then
                                        ' Only the first character of the sex field is kept. A
                                        ' present but blank field defaults to "M", while a missing
                                        ' field leaves the column DBNull.
                                        If vcampos1(3).Trim <> "" Then dr("Sexo") = vcampos1(3).Trim.Substring(0, 1) Else dr("Sexo") = "M"
                                    End If
                                    ' The specialty is truncated to 50 characters to match the
                                    ' column's MaxLength, so a long specialty does not throw and
                                    ' drop the user.
                                    If Not Colunas < 4 Then dr("Especialidade") = UString.TruncaString(vcampos1(4).Trim, 50)
                                    If Not Colunas < 5 Then
                                        If vcampos1(5).Trim <> "" Then dr("CodEspecialidade") = Val(vcampos1(5).Trim) Else dr("CodEspecialidade") = 0
                                    End If

                                    Try
                                        ' The share.inf key is matched against CodMedico as text,
                                        ' so doctor code 12 looks for a line starting "12,". A
                                        ' missing key yields Nothing, which VB compares as equal
                                        ' to "", so the flags stay False. Errors in this block are
                                        ' swallowed and do not drop the row.
                                        Linha2 = LinhasSharePorMedico.Item(dr("CodMedico").ToString.Trim)

                                        If Linha2 <> "" Then
                                            Valores = Linha2.Split(","c)
                                            ' Fields 1 to 6 of the share line map in order to
                                            ' medicines, library, phones, procedures, CID and
                                            ' history elements, and only "0" means not shared. A
                                            ' share line with fewer than seven fields throws here,
                                            ' leaves the later flags False and also skips the two
                                            ' format lists below.
                                            dr("CompartilhaMedicamentos") = IIf(Valores(1).Trim = "0", False, True)
                                            dr("CompartilhaBiblioteca") = IIf(Valores(2).Trim = "0", False, True)
                                            dr("CompartilhaTelefones") = IIf(Valores(3).Trim = "0", False, True)
                                            dr("CompartilhaProcedimentos") = IIf(Valores(4).Trim = "0", False, True)
                                            dr("CompartilhaCID") = IIf(Valores(5).Trim = "0", False, True)
                                            dr("CompartilhaElementosHistorico") = IIf(Valores(6).Trim = "0", False, True)

                                        End If

                                        ' Both format lists come from the same helper, called with
                                        ' the negation of CompartilhaElementosHistorico, the
                                        ' doctor code and the upper-cased user code. The last
                                        ' argument is False for the history list and True for the
                                        ' clinic list.
                                        dr("ListaFormatoHistorico") = utilArquivos.GetListaFormatosHistorico(Not dr("CompartilhaElementosHistorico"), dr("Codmedico"), dr("Codigo").ToString.ToUpper, False)
                                        dr("ListaFormatoClinica") = utilArquivos.GetListaFormatosHistorico(Not dr("CompartilhaElementosHistorico"), dr("CodMedico"), dr("Codigo").ToString.ToUpper, True)

                                    Catch ex As Exception
                                        Dim err As String = ex.Message
                                        Debug.Print(err)
                                    Finally
                                    End Try

                                Else
                                    ' A user without a Medicos entry still gets a row, with blank
                                    ' doctor data, doctor code 0, all sharing flags False and both
                                    ' format lists DBNull.
                                    dr("Nome") = ""
                                    dr("CodMedico") = 0
                                    dr("CRM") = ""
                                    dr("Sexo") = ""
                                    dr("Especialidade") = ""
                                    dr("CodEspecialidade") = 0
                                End If

                                Table.Rows.Add(dr)
                            Else
                                ' Only brackets at the ends are stripped, so "[recep]" becomes
                                ' group "recep". The group applies to every following user line
                                ' until the next header.
                                grupo = linha.Trim(New Char() {"["c, "]"c})
                            End If
                        End If
                    Catch ex As Exception
                        utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "MemoryTableDoctors.vb", "CarregaUsuarios", "", "Erro ao percorrer linha do USUARIOS.INF", "", ex.Message, "")
                    End Try
                Loop
            Catch ex As Exception
                utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "MemoryTableDoctors.vb", "CarregaUsuarios", "", "Erro ao abrir arquivo USUARIOS.INF", "", ex.Message, "")
            Finally
                pus.Close()
            End Try
        Catch ex As Exception
            ' The original exception text, including its stack, becomes the message of the new
            ' exception, because only a string is passed on.
            Throw New Exception(ex.ToString)
        Finally
            If pus IsNot Nothing Then
                pus.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uses the USUARIO columns in the same order, with CBOCodigo and CBODescricao appended. The
    ''' table is registered empty. CarregarMedicos fills it by copying USUARIO rows by position,
    ''' which leaves the two CBO columns without values.
    ''' </summary>
    Private Sub MontarTabelaMedicos()
        Dim Table As New CALROLIAMemoryTable

        CriarColunaTabela(Table, "Codigo", Type.GetType("System.String"), 8)
        CriarColunaTabela(Table, "Grupo", Type.GetType("System.String"), 20)
        CriarColunaTabela(Table, "Nome", Type.GetType("System.String"), 50)
        CriarColunaTabela(Table, "Senha", Type.GetType("System.String"), 30)
        CriarColunaTabela(Table, "Administrador", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "Medico", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "CodMedico", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "Especialidade", Type.GetType("System.String"), 50)
        CriarColunaTabela(Table, "CRM", Type.GetType("System.String"), 30)
        CriarColunaTabela(Table, "Sexo", Type.GetType("System.String"), 1)
        CriarColunaTabela(Table, "CodEspecialidade", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "Ativo", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "DataAlteracaoSenha", Type.GetType("System.DateTime"))
        CriarColunaTabela(Table, "PermissaoLogin", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "PermissaoAcessoRemoto", Type.GetType("System.Boolean"))

        CriarColunaTabela(Table, "Permissoes", Type.GetType("System.String"))

        CriarColunaTabela(Table, "CompartilhaMedicamentos", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "CompartilhaBiblioteca", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "CompartilhaTelefones", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "CompartilhaProcedimentos", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "CompartilhaCID", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "CompartilhaElementosHistorico", Type.GetType("System.Boolean"))

        CriarColunaTabela(Table, "ListaFormatoHistorico", Type.GetType("System.String"), 2000)
        CriarColunaTabela(Table, "ListaFormatoClinica", Type.GetType("System.String"), 2000)

        CriarColunaTabela(Table, "CBOCodigo", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "CBODescricao", Type.GetType("System.String"), 50)

        Table.AddIndex("Codigo", 0, "Codigo")
        Table.AddIndex("CodMedico", 1, "CodMedico")

        cn.AddMemoryTable("MEDICO", Table)
    End Sub

    ''' <summary>
    ''' Clears MEDICO and refills it for the given user. Every exception, including a failed query
    ''' that leaves no result table, is swallowed, so the table may end up empty.
    ''' </summary>
    Public Sub AtualizarTabelaMedicos(Usuario As String)
        Dim Table As DataTable = Nothing

        Try
            Table = TryCast(cn.Tables("MEDICO"), DataTable)

            If Table IsNot Nothing Then
                Table.Rows.Clear()

                Try

                    CarregarMedicos(Table, Usuario)
                Catch
                End Try

            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Reloads DOCTORS.CFG and refreshes USUARIO, then selects the rows marked as doctors. If the
    ''' given user is one of them, is not an administrator, and Compartilhar is 0, only that user's
    ''' row is copied. In every other case, including an empty user, all doctor rows are copied.
    ''' </summary>
    Private Sub CarregarMedicos(mt As CALROLIAMemoryTable, Usuario As String)
        Dim strSql As String
        Dim DAM As BtrvDataAdapter
        Dim DataSet As New DataSet

        Usuario = UString.ULCase(Usuario)

        mvarCfgDoctors.CarregarConfiguracao(DiretorioSistema & "\DOCTORS.CFG")

        ' Caso seja atualizada a tabela de usuários durante a execução do Monitor, para evitar travamento e que linhas
        ' sejam perdidas na leitura, por estar o arquivo aberto para uso pelo Doctors, executa possível atualização da
        ' tabela em Memória
        '
        AtualizarTabelaUsuarios()

        ' ------------------------- Carregamento de Médicos
        '
        strSql = "select * from usuario where medico<>0"
        DAM = New BtrvDataAdapter(strSql, cn)
        Try
            ' A failed Fill leaves the DataSet without tables, so the Tables(0) access below
            ' throws and the caller's handler ends the refresh with MEDICO empty.
            DAM.Fill(DataSet)
        Catch
        End Try
        Dim DRUser As DataRow
        Dim Administrador As Boolean = False
        Dim Medico As Boolean = False

        Dim Codmed As String

        'Pegar flag de medico admin e depois se é compartilhada consulta
        For count1 As Integer = 0 To DataSet.Tables(0).Rows.Count - 1
            If Usuario <> "" Then
                DRUser = DataSet.Tables(0).Rows(count1)
                Codmed = DRUser("Codigo")

                If Codmed = Usuario Then
                    ' These values are only set once the row matching the user is found. A user
                    ' absent from the doctor query, for example a non-doctor, keeps the defaults
                    ' and gets the full list.
                    Administrador = DRUser("Administrador")
                    Medico = DRUser("Medico")

                    ' Caso seja médico administrador não é executada a varredura para carregar os médicos
                    '
                    If Not Administrador And Medico And mvarCfgDoctors.Configuracao.Compartilhar = 0 Then
                        ' Cria automaticamente as linhas da tabela em memória a partir das linhas da tabela USUARIO
                        '
                        mt.Rows.Add(DataSet.Tables(0).Rows(count1).ItemArray)
                        ' Leaving here is what limits the table to the single row. Without it, the
                        ' loop below would add every doctor after the user's own row.
                        Exit Sub
                    End If
                End If
            End If
        Next

        ' Cria automaticamente as linhas da tabela em memória a partir das linhas da tabela USUARIO
        '
        For count As Integer = 0 To DataSet.Tables(0).Rows.Count - 1 Step 1
            mt.Rows.Add(DataSet.Tables(0).Rows(count).ItemArray)
        Next

    End Sub

    ' Montar a Tabela CONFIGURACAO
    ' Deve ser carregada com as informações de configuração do Doctors que possam ser sujeitas a alterações
    ' durante a execução do serviço
    '
    Private Sub MontarTabelaConfiguracoes(CfgDoctors As ConfiguracaoDoctors)
        Dim Table As New CALROLIAMemoryTable

        ' Colunas da tabela
        CriarColunaTabela(Table, "Codigo", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "Atributo", Type.GetType("System.String"), 40)
        CriarColunaTabela(Table, "Valor", Type.GetType("System.String"), 50)

        ' Relies on mvarCfgDoctors already being set, because CarregaConfiguracoes checks that
        ' field. If its NomeSistema is Nothing, the table is registered with no rows.
        CarregaConfiguracoes(Table, CfgDoctors)

        cn.AddMemoryTable("CONFIGURACAO", Table)
    End Sub

    ''' <summary>
    ''' Does not reload DOCTORS.CFG. It republishes the values the shared configuration object holds
    ''' now. When NomeSistema is Nothing the existing rows are kept, because Rows.Clear is skipped.
    ''' </summary>
    Public Sub AtualizarTabelaConfiguracoes()
        Dim Table As DataTable = Nothing

        Try
            Table = cn.Tables("CONFIGURACAO")
        Catch
        End Try

        If Table IsNot Nothing Then
            If mvarCfgDoctors.Configuracao.NomeSistema IsNot Nothing Then

                Table.Rows.Clear()
                Try
                    CarregaConfiguracoes(Table, mvarCfgDoctors)
                Catch
                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes six fixed rows with codes 1 to 6. Each sharing or permission row stores the text "-1"
    ''' or "0". For the three "Nao" flags the sense is inverted: NaoCompartilharHistoricos = -1
    ''' gives "0", while 0 or 1 gives "-1". Compartilhar is copied as "-1" only when it equals -1.
    ''' </summary>
    Private Sub CarregaConfiguracoes(table As DataTable, CfgDoctors As ConfiguracaoDoctors)
        Dim dr As DataRow

        If mvarCfgDoctors.Configuracao.NomeSistema Is Nothing Then
            Exit Sub
        End If

        dr = table.NewRow
        dr("Codigo") = 1
        dr("Atributo") = "COMPARTILHAHISTORICO"
        dr("Valor") = IIf(CfgDoctors.Configuracao.NaoCompartilharHistoricos = -1, "0", "-1")
        table.Rows.Add(dr)

        dr = table.NewRow
        dr("Codigo") = 2
        dr("Atributo") = "COMPARTILHAFICHA"
        dr("Valor") = IIf(CfgDoctors.Configuracao.Compartilhar = -1, "-1", "0")
        table.Rows.Add(dr)

        dr = table.NewRow
        dr("Codigo") = 3
        dr("Atributo") = "PERMISSAO_MEDICO_VER_ESPERA_TODOS"
        dr("Valor") = IIf(CfgDoctors.Configuracao.NaoPermitirEsperaTodos = -1, "0", "-1")
        table.Rows.Add(dr)

        dr = table.NewRow
        dr("Codigo") = 4
        dr("Atributo") = "L1REGISTRO"
        ' Both registration strings are trimmed, and each must fit the 50-character Valor column.
        ' Otherwise Rows.Add throws, and the refresh handler leaves only the rows added before it.
        dr("Valor") = CfgDoctors.Configuracao.L1Registro.Trim
        table.Rows.Add(dr)

        dr = table.NewRow
        dr("Codigo") = 5
        dr("Atributo") = "L2REGISTRO"
        dr("Valor") = CfgDoctors.Configuracao.L2Registro.Trim
        table.Rows.Add(dr)

        dr = table.NewRow
        dr("Codigo") = 6
        dr("Atributo") = "PERMISSAO_MEDICO_VER_RELATORIOS_TODOS"
        dr("Valor") = IIf(CfgDoctors.Configuracao.NaoPermitirRelatorioTodos = -1, "0", "-1")
        table.Rows.Add(dr)

    End Sub

    ' Montar a Tabela ListaAgendas
    ' Deve ser carregada com as informações de configuração das agendas que possam ser sujeitas a alterações
    ' durante a execução do serviço
    '
    Private Sub MontarTabelaListaAgendas()
        Dim Table As New CALROLIAMemoryTable

        CriarColunaTabela(Table, "NomeAgenda", Type.GetType("System.String"), 30)
        CriarColunaTabela(Table, "Dono", Type.GetType("System.String"), 100)
        CriarColunaTabela(Table, "DiasTrabalho", Type.GetType("System.String"), 30)
        CriarColunaTabela(Table, "GrupoDono", Type.GetType("System.String"), 30)
        CriarColunaTabela(Table, "IntervaloManha", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "IntervaloNoite", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "IntervaloTarde", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "PossuiMedico", Type.GetType("System.String"), 1)
        CriarColunaTabela(Table, "Domingo", Type.GetType("System.String"), 80)
        CriarColunaTabela(Table, "Segunda", Type.GetType("System.String"), 80)
        CriarColunaTabela(Table, "Terca", Type.GetType("System.String"), 80)
        CriarColunaTabela(Table, "Quarta", Type.GetType("System.String"), 80)
        CriarColunaTabela(Table, "Quinta", Type.GetType("System.String"), 80)
        CriarColunaTabela(Table, "Sexta", Type.GetType("System.String"), 80)
        CriarColunaTabela(Table, "Sabado", Type.GetType("System.String"), 80)
        CriarColunaTabela(Table, "InicioManha", Type.GetType("System.String"), 10)
        CriarColunaTabela(Table, "FimManha", Type.GetType("System.String"), 10)
        CriarColunaTabela(Table, "InicioTarde", Type.GetType("System.String"), 10)
        CriarColunaTabela(Table, "FimTarde", Type.GetType("System.String"), 10)
        CriarColunaTabela(Table, "InicioNoite", Type.GetType("System.String"), 10)
        CriarColunaTabela(Table, "FimNoite", Type.GetType("System.String"), 10)
        CriarColunaTabela(Table, "NomeAgendaCompleto", Type.GetType("System.String"), 60)
        CriarColunaTabela(Table, "GrupoDonoAgenda", Type.GetType("System.String"), 40)
        CriarColunaTabela(Table, "AgendaParticular", Type.GetType("System.String"), 5)
        CriarColunaTabela(Table, "MostraAgendaEncaixe", Type.GetType("System.String"), 5)
        CriarColunaTabela(Table, "RepetirHSegunda", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "RepetirHTerca", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "RepetirHQuarta", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "RepetirHQuinta", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "RepetirHSexta", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "RepetirHSabado", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "RepetirHDomingo", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "DescrMedico", Type.GetType("System.String"))
        CriarColunaTabela(Table, "EspecialidadeAgenda", Type.GetType("System.String"))
        CriarColunaTabela(Table, "AgendaOnline", Type.GetType("System.Int32"))

        CriarColunaTabela(Table, "EnviarSMSConfirmacaoAgendamento", Type.GetType("System.String"))
        CriarColunaTabela(Table, "EnviarWPPConfirmacaoAgendamento", Type.GetType("System.String"))
        CriarColunaTabela(Table, "EnviarPesquisaAgendamento", Type.GetType("System.String"))

        ' Schedules are indexed by upper-cased name, which CarregaListaAgendas derives from each
        ' .MED file name.
        Table.AddIndex("NomeAgenda", 0, "NomeAgenda")

        CarregaListaAgendas(Table)

        cn.AddMemoryTable("LISTAAGENDA", Table)
    End Sub

    ''' <summary>
    ''' Exceptions from the loader are swallowed after Rows.Clear, so a failure can leave the list
    ''' empty. The loader also has its own catch that ends the scan at the first failing file.
    ''' </summary>
    Public Sub AtualizarTabelaListaAgendas()
        Dim Table As DataTable = Nothing
        Try
            Table = TryCast(cn.Tables("LISTAAGENDA"), DataTable)
        Catch
        End Try


        If Table IsNot Nothing Then
            Table.Rows.Clear()

            Try
                CarregaListaAgendas(Table)
            Catch

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Walks DADOS\*.MED with the VB Dir enumerator, which keeps its state between calls. Any other
    ''' Dir call made during the loop would redirect it. Each file adds one row, built from the
    ''' schedule's INI, AGENDAS.INI for the messaging flags, and ListaGruposUsuarios. Any exception
    ''' ends the scan and keeps the rows added so far.
    ''' </summary>
    Private Sub CarregaListaAgendas(ByVal Table As DataTable)
        Dim Linha As DataRow
        Dim sArquivo As String
        Dim INIAgenda As String
        Dim seccao As String
        Dim Grupo As String = ""
        Dim usuariosagenda As String
        Dim pos As Integer
        Dim MedicoDaAgenda As String
        Dim partes2() As String = Nothing
        Dim sms As Integer
        Dim wpp As Integer
        Dim pesquisa As Integer
        Try
            sArquivo = FileSystem.Dir(DiretorioSistema & "\DADOS\*.MED")

            Do While sArquivo <> ""
                Linha = Table.NewRow
                ' The name ends at the first dot, so "SILVA.MED" becomes "SILVA" and "A.B.MED"
                ' becomes "A".
                pos = sArquivo.IndexOf(".")
                Dim nomeagenda As String
                If pos <> -1 Then
                    nomeagenda = sArquivo.Substring(0, pos).ToUpper
                Else
                    nomeagenda = sArquivo.ToUpper
                End If
                Linha("NomeAgenda") = nomeagenda

                ' Registers the .MED file as table AGENDA_<name> on the connection the first time
                ' the schedule is seen, so it can be queried. Later refreshes skip names that are
                ' already registered.
                If Not cn.TableInfo.ContainsKey("AGENDA_" & nomeagenda) Then
                    cn.TableInfo.Add("AGENDA_" & nomeagenda, New BtrieveTableInfo(DiretorioSistema & "\DADOS\" & sArquivo.ToUpper, DoctorsOffice.Util.TabelasDoctors.AgendaMedica()))
                End If
                ' A Medicos entry for the schedule name means the schedule belongs to a doctor.
                ' Its settings are then read from <system dir>\<NAME>.INI, section Agenda.
                ' Otherwise they come from DADOS\AGENDAS.INI, in a section named after the
                ' schedule.
                MedicoDaAgenda = UIni.INIRead(INIMedicos, "Medicos", nomeagenda, "")
                'Agendas Sem Medicos Associados
                If MedicoDaAgenda <> "" Then
                    INIAgenda = DiretorioSistema & "\" & nomeagenda & ".INI"
                    seccao = "Agenda"
                Else
                    INIAgenda = DiretorioSistema & "\DADOS\AGENDAS.INI"
                    seccao = nomeagenda
                End If
                usuariosagenda = UIni.INIRead(INIAgenda, seccao, "DonoAgenda", "")
                Linha("Dono") = UString.GetNumCharsFromString(usuariosagenda, 99)
                Linha("DiasTrabalho") = UIni.INIRead(INIAgenda, seccao, "DiasDeTrabalho", "Seg,Ter,Qua,Qui,Sex,Sáb")
                Grupo = UIni.INIRead(INIAgenda, seccao, "GrupoDonoAgenda", "")
                Dim informacoespessoais As String
                Dim Descricao As String
                Dim Especialidade As String
                informacoespessoais = UIni.INIRead(INIAgenda, seccao, "InfoAgenda", "")

                ' InfoAgenda holds description and specialty separated by "|", so "Dra
                ' Ana|Cardiologia" splits into those two parts and anything after a second "|" is
                ' ignored. Without a "|", both values stay empty.
                If informacoespessoais.Contains("|") Then
                    partes2 = informacoespessoais.Split("|"c)
                    Descricao = partes2(0)
                    Especialidade = partes2(1)
                Else
                    Descricao = ""
                    Especialidade = ""
                End If

                ' When the INI gives no owner group, the owner code is lower-cased and looked up
                ' in ListaGruposUsuarios. An owner not found there gets an empty group. GrupoDono
                ' stores the group lower-cased, while GrupoDonoAgenda keeps it as read.
                If Grupo = "" Then
                    If Not ListaGruposUsuarios.TryGetValue(UString.ULCase(Linha("Dono").ToString()), Grupo) Then
                        Grupo = ""
                    End If
                End If
                If Grupo IsNot Nothing Then
                    Linha("GrupoDono") = UString.ULCase(Grupo)
                Else
                    Linha("GrupoDono") = ""
                End If

                ' Val takes the leading number, so "20min" gives 20 and text without a number
                ' gives 0. Missing keys default to 30-minute intervals.
                Linha("IntervaloManha") = Val(UIni.INIRead(INIAgenda, seccao, "Intervalo", "30"))
                Linha("IntervaloNoite") = Val(UIni.INIRead(INIAgenda, seccao, "IntervaloNoite", "30"))
                Linha("IntervaloTarde") = Val(UIni.INIRead(INIAgenda, seccao, "IntervaloTarde", "30"))
                Linha("PossuiMedico") = IIf(MedicoDaAgenda <> "", "S", "N")
                Linha("Domingo") = UIni.INIRead(INIAgenda, seccao, "Domingo", "")
                Linha("Segunda") = UIni.INIRead(INIAgenda, seccao, "Segunda", "")
                ' The INI keys use the accented day names Terça and Sábado, while the column names
                ' are unaccented.
                Linha("Terca") = UIni.INIRead(INIAgenda, seccao, "Terça", "")
                Linha("Quarta") = UIni.INIRead(INIAgenda, seccao, "Quarta", "")
                Linha("Quinta") = UIni.INIRead(INIAgenda, seccao, "Quinta", "")
                Linha("Sexta") = UIni.INIRead(INIAgenda, seccao, "Sexta", "")
                Linha("Sabado") = UIni.INIRead(INIAgenda, seccao, "Sábado", "")
                ' Missing morning and afternoon limits default to 8–12 and 14–18. Evening limits
                ' default to empty, which leaves no evening period configured.
                Linha("InicioManha") = UIni.INIRead(INIAgenda, seccao, "InicioManha", "8")
                Linha("FimManha") = UIni.INIRead(INIAgenda, seccao, "FimManha", "12")
                Linha("InicioTarde") = UIni.INIRead(INIAgenda, seccao, "InicioTarde", "14")
                Linha("FimTarde") = UIni.INIRead(INIAgenda, seccao, "FimTarde", "18")
                Linha("InicioNoite") = UIni.INIRead(INIAgenda, seccao, "InicioNoite", "")
                Linha("FimNoite") = UIni.INIRead(INIAgenda, seccao, "FimNoite", "")
                Linha("NomeAgendaCompleto") = ""
                Linha("GrupoDonoAgenda") = Grupo
                Linha("AgendaParticular") = UIni.INIRead(INIAgenda, seccao, "AgendaParticular", "0")
                Linha("MostraAgendaEncaixe") = UIni.INIRead(INIAgenda, seccao, "MostraAgendaEncaixes", "0")
                Linha("RepetirHSegunda") = Val(UIni.INIRead(INIAgenda, seccao, "RepetirHSegunda", "0"))
                Linha("RepetirHTerca") = Val(UIni.INIRead(INIAgenda, seccao, "RepetirHTerca", "0"))
                Linha("RepetirHQuarta") = Val(UIni.INIRead(INIAgenda, seccao, "RepetirHQuarta", "0"))
                Linha("RepetirHQuinta") = Val(UIni.INIRead(INIAgenda, seccao, "RepetirHQuinta", "0"))
                Linha("RepetirHSexta") = Val(UIni.INIRead(INIAgenda, seccao, "RepetirHSexta", "0"))
                Linha("RepetirHSabado") = Val(UIni.INIRead(INIAgenda, seccao, "RepetirHSabado", "0"))
                Linha("RepetirHDomingo") = Val(UIni.INIRead(INIAgenda, seccao, "RepetirHDomingo", "0"))
                Linha("DescrMedico") = Descricao
                Linha("EspecialidadeAgenda") = Especialidade
                Linha("AgendaOnline") = Val(UIni.INIRead(INIAgenda, seccao, "PermiteAgendamentoOnLine", "0").Trim)
                ' The messaging flags always come from the shared agendas.ini, in a section named
                ' after the schedule, whether or not the schedule has a doctor. Any nonzero number
                ' becomes "S": "-1" gives "S", and a missing key gives "N".
                sms = CInt(Val(UIni.INIRead(AgendasINI, nomeagenda, "SMSEnviarConfirmacaoAgendamento", "0").Trim()))
                Linha("EnviarSMSConfirmacaoAgendamento") = IIf(sms = 0, "N", "S")
                wpp = CInt(Val(UIni.INIRead(AgendasINI, nomeagenda, "WPPEnviarConfirmacaoAgendamento", "0").Trim()))
                Linha("EnviarWPPConfirmacaoAgendamento") = IIf(wpp = 0, "N", "S")
                pesquisa = CInt(Val(UIni.INIRead(AgendasINI, nomeagenda, "PESQUISAEnviarPesquisaAgendamento", "0").Trim()))
                Linha("EnviarPesquisaAgendamento") = IIf(pesquisa = 0, "N", "S")

                Table.Rows.Add(Linha)

                ' Calling Dir with no arguments returns the next match of the earlier pattern and
                ' returns an empty string when there are no more, which ends the loop.
                sArquivo = FileSystem.Dir()
            Loop

        Catch ex As Exception
            Dim err As String = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Registered with columns only. Rows are produced per request by
    ''' AtualizarTabelaListaHistoricosPaciente, one row per grouped history entry.
    ''' </summary>
    Private Sub MontarTabelaListaHistoricosPaciente()
        Dim Table As New CALROLIAMemoryTable


        CriarColunaTabela(Table, "DataConsulta", Type.GetType("System.DateTime"))
        CriarColunaTabela(Table, "Formato", Type.GetType("System.String"), 30)
        CriarColunaTabela(Table, "Medico", Type.GetType("System.String"), 30)
        CriarColunaTabela(Table, "PosicaoHistoricoDia", Type.GetType("System.String"), 10)
        CriarColunaTabela(Table, "Imagens", Type.GetType("System.String"))
        CriarColunaTabela(Table, "Alteravel", Type.GetType("System.String"), 1)

        cn.AddMemoryTable("LISTAHISTORICOSPACIENTE", Table)
    End Sub

    ''' <summary>
    ''' Clears the rows, and when the table's FieldCount is not 5 it recreates all columns. The
    ''' recreated sixth column is named Alterar, the name the loader writes to. Every exception from
    ''' the loader is swallowed, so a failed load leaves the table empty or partly filled.
    ''' </summary>
    Public Sub AtualizarTabelaListaHistoricosPaciente(CodPaciente As String, Usuario As String, Where As String, Optional FiltrarFormato As String = "", Optional FiltrarAtributo As String = "", Optional FiltrarValor As String = "", Optional IncluirAtributosAdicionais As String = "")
        Dim Table As CALROLIAMemoryTable = Nothing
        Try
            Table = cn.Tables("LISTAHISTORICOSPACIENTE")
        Catch

        End Try
        If Table IsNot Nothing Then
            Table.Rows.Clear()
            ' Checa se tabela tem o formato correto
            If Table.FieldCount <> 5 Then
                Table.Columns.Clear()

                CriarColunaTabela(Table, "DataConsulta", Type.GetType("System.DateTime"))
                CriarColunaTabela(Table, "Formato", Type.GetType("System.String"), 30)
                CriarColunaTabela(Table, "Medico", Type.GetType("System.String"), 30)
                CriarColunaTabela(Table, "PosicaoHistoricoDia", Type.GetType("System.String"), 10)
                CriarColunaTabela(Table, "Imagens", Type.GetType("System.String"))
                CriarColunaTabela(Table, "Alterar", Type.GetType("System.String"), 1)
            End If

            Try
                CarregarTabelaListaHistoricosPaciente(Table, CodPaciente, Usuario, Where, FiltrarFormato, FiltrarAtributo, FiltrarValor, IncluirAtributosAdicionais)
            Catch

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads Historico records, sorts them by date and position, and drops the records the user may
    ''' not see. Consecutive records with the same date and position are merged into one output row
    ''' holding the format, doctor, image list, an editable flag and optional extra attribute
    ''' values. The format, value and attribute filters are applied to each merged group as a whole.
    ''' </summary>
    Public Sub CarregarTabelaListaHistoricosPaciente(mt As CALROLIAMemoryTable, CodPaciente As String, Usuario As String, Where As String, Optional FiltrarFormato As String = "", Optional FiltrarAtributo As String = "", Optional FiltrarValor As String = "", Optional IncluirAtributosAdicionais As String = "")
        Dim strSql As String
        Dim DAM As BtrvDataAdapter
        Dim DataSet As New DataSet

        mvarCfgDoctors.CarregarConfiguracao(DiretorioSistema & "\DOCTORS.CFG")

        If Where = "" Then
            ' With no Where, every record of the patient is read, with CodPaciente inserted as a
            ' bare number. A caller-supplied Where is appended verbatim, so it must start with
            ' WHERE itself.
            strSql = "SELECT DataConsulta,Atributo,CodMedico,PosicaoHistoricoDia,Observacao,Historico FROM Historico WHERE CodPaciente=" & CodPaciente
        Else
            strSql = "SELECT DataConsulta,Atributo,CodMedico,PosicaoHistoricoDia,Observacao,Historico FROM Historico " & Where
        End If

        DAM = New BtrvDataAdapter(strSql, cn)

        Try
            ' A failed Fill leaves the DataSet with no tables. The Tables.Count check below then
            ' skips all processing and the table stays empty.
            DAM.Fill(DataSet)
        Catch ex As Exception
            ' Por enquanto não gera erro, apenas retorna um Dataset vazio
        End Try

        If DataSet IsNot Nothing AndAlso DataSet.Tables.Count > 0 Then
            Dim ds As New DataSet
            Dim dr As DataRow
            Dim PosOpStr As Integer
            Dim CellText As String
            Dim ImagensHistorico As String
            Dim Temp As String
            Dim AskPass As String = ""
            Dim i As Integer
            Dim AddStr As String = ""
            Dim Post As Byte
            Dim Medico As Boolean
            Dim Admin As Boolean
            Dim Entra As Boolean
            Dim Sigla As String
            Dim DataAnt As Date
            Dim DataHist As Date = Nothing
            Dim PosicaoAnt As Byte = 0
            Dim MedicoAnt As String = ""
            Dim FormatoAnt As String = ""
            Dim Alteracao As String = ""
            Dim Posicao As Integer
            Dim UsuarioEncontrado As Boolean, ValorEncontrado As Boolean
            Dim codmed As Integer
            Dim CodMedicoUsuario As Integer
            Dim CodigoMedico As String = ""
            Dim GrupoUsuario As String = ""
            Dim GrupoMedico As String = ""
            Dim CodMedicosVisiveis As New Dictionary(Of Integer, String) 'CodigoMedico e Codigo Usuario
            Dim CodigosMedicosVisiveis As New Dictionary(Of String, Short)
            Dim GruposMedicosVisiveis As New Dictionary(Of Integer, String) 'Codigo do Medico e Grupo
            Dim ListaPermitida As New ArrayList
            Dim VetorAtributosAdicionais As StringDictionary = New StringDictionary
            Dim vetoratr() As String = Nothing

            Dim ListaPermissoesUsuario As String = ""
            Dim dtPermissoes As DataTable = New DataTable

            If FiltrarFormato <> "" Then
                ' Entries are upper-cased but not trimmed, so "A,B" matches formats A and B, while
                ' "A, B" looks for " B".
                ListaPermitida.AddRange(FiltrarFormato.ToUpper.Split(","c))
            End If

            ' Each entry becomes a string column named exactly as given, and a lookup key with
            ' trailing colons removed. "Peso:,Altura" gives columns "Peso:" and "Altura" with keys
            ' "Peso" and "Altura". StringDictionary keys ignore case.
            If IncluirAtributosAdicionais <> "" Then
                vetoratr = IncluirAtributosAdicionais.Split(","c)
                For i = 0 To vetoratr.Length - 1
                    VetorAtributosAdicionais.Add(vetoratr(i).TrimEnd(":"c), "")
                    ' Cria as mesmas colunas no MemoryTable
                    Dim dtC As New DataColumn(vetoratr(i), Type.GetType("System.String"))
                    mt.Columns.Add(dtC)

                Next
            End If

            Usuario = UString.ULCase(Usuario)

            AtualizarTabelaUsuarios()
            ' Refreshes USUARIO first, then reads the user's Permissoes string through a separate
            ' data-access call, with quotes doubled inside the literal. That string is later
            ' passed to HistoricoPodeAlterar. An unknown user leaves it empty.
            dtPermissoes = CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select * from USUARIO where Codigo='" & Usuario.Replace("'", "''") & "'")
            If dtPermissoes IsNot Nothing AndAlso dtPermissoes.Rows.Count > 0 Then
                ListaPermissoesUsuario = dtPermissoes.Rows(0)("Permissoes").ToString.Trim
            End If

            ' ------------------------- Carregamento de Médicos dentro dos Médicos Permitidos
            '                         --- (Apenas para clientes do tipo DorreVex)
            strSql = "select * from usuario where medico<>0"
            ' Only rows marked as doctors are read. A user who is not a doctor is never matched
            ' below, keeps Medico False, and therefore passes the visibility test for every
            ' record.
            DAM = New BtrvDataAdapter(strSql, cn)
            Try
                DAM.Fill(ds)
            Catch

            End Try
            Admin = False
            Medico = False
            GrupoUsuario = ""
            CodMedicoUsuario = 0

            Dim ListaMedicosVisiveis As String
            ' The list is wrapped in commas so matching is by whole entry: "ana,bob" becomes
            ' ",ANA,BOB,". A search for ",ANA," then succeeds while ",AN," fails. An empty list
            ' stays "", which matches nothing.
            If Cliente IsNot Nothing Then
                If Cliente.ListaUsuarios <> "" Then
                    ListaMedicosVisiveis = "," & Cliente.ListaUsuarios.ToUpper & ","
                Else
                    ListaMedicosVisiveis = ""
                End If
            Else
                ' Local
                ListaMedicosVisiveis = ""
            End If


            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                Try
                    For count1 As Integer = 0 To ds.Tables(0).Rows.Count - 1
                        Dim row As DataRow = ds.Tables(0).Rows(count1)

                        Dim CodigoUsuario As String = row("Codigo")

                        If CodigoUsuario = Usuario Then
                            Admin = row("Administrador")
                            Medico = row("Medico")
                            GrupoUsuario = row("Grupo")
                            CodMedicoUsuario = row("CodMedico")
                        End If

                        ' Preencher vetor com Codigo do USUARIO = Medico com Codigo do MEDICO
                        If row("CodMedico") IsNot Nothing AndAlso Not IsDBNull(row("CodMedico")) Then
                            codmed = row("CodMedico")
                            'Vetores com Numero do Medico, CodUsuário e Grupos Pertences
                            If Not CodMedicosVisiveis.ContainsKey(codmed) Then
                                Try
                                    CodMedicosVisiveis.Add(codmed, CodigoUsuario)
                                    CodigosMedicosVisiveis.Add(CodigoUsuario, codmed)
                                    GruposMedicosVisiveis.Add(codmed, row("Grupo"))
                                Catch

                                End Try
                            End If
                        End If
                    Next
                Catch

                End Try
            End If

            CellText = ""
            UsuarioEncontrado = False
            ValorEncontrado = False
            ' Sorting by date and then position makes all records of one history entry adjacent.
            ' The grouping below depends on this order.
            Dim vari As DataView = New DataView(DataSet.Tables(0), "", "[DataConsulta],[PosicaoHistoricoDia]", DataViewRowState.CurrentRows)

            For cont As Integer = 0 To vari.Count - 1
                If vari(cont)("CodMedico") IsNot Nothing AndAlso Not IsDBNull(vari(cont)("CodMedico")) Then
                    codmed = vari(cont)("CodMedico")
                Else
                    codmed = 0
                End If

                If Not GruposMedicosVisiveis.TryGetValue(codmed, GrupoMedico) Then
                    GrupoMedico = ""
                End If

                If codmed <> 0 Then
                    ' A doctor code with no matching user falls back to the number as text, so 37
                    ' becomes "37". Records without a doctor get an empty code.
                    If Not CodMedicosVisiveis.TryGetValue(codmed, CodigoMedico) Then
                        CodigoMedico = codmed.ToString
                    End If
                Else
                    CodigoMedico = ""
                End If

                Entra = False
                ' A record is visible if the user is not a doctor, sharing is 0, sharing is 1 and
                ' the record's group equals the user's, the record has no doctor or is the user's
                ' own, or the user is an administrator. Example: with sharing -1, a non-admin
                ' doctor sees only their own records and records with no doctor.
                If Not (mvarCfgDoctors.Configuracao.NaoCompartilharHistoricos <> 0 AndAlso
                       (mvarCfgDoctors.Configuracao.NaoCompartilharHistoricos <> 1 OrElse GrupoMedico <> GrupoUsuario) AndAlso
                       (codmed <> CodMedicoUsuario AndAlso Not Admin AndAlso codmed <> 0)) OrElse Not Medico Then

                    Entra = True
                    ' For this client type a record must also belong to a listed user. With an
                    ' empty ListaUsuarios nothing passes, and records with no doctor look for ",,"
                    ' and are also dropped.
                    If Cliente IsNot Nothing AndAlso Cliente.TipoDorreVex = cTipoDorreVexUsuarios Then
                        If ListaMedicosVisiveis.IndexOf("," & CodigoMedico.ToUpper & ",") = -1 Then
                            Entra = False
                        End If
                    End If
                End If

                If Not Entra Then
                    Continue For
                End If

                ' A record without a usable date inherits the date of the group in progress, so it
                ' joins that group instead of starting a new one.
                If vari(cont)("DataConsulta") IsNot Nothing AndAlso Not IsDBNull(vari(cont)("DataConsulta")) Then
                    Try
                        DataHist = vari(cont)("DataConsulta")
                    Catch
                        DataHist = DataAnt
                    End Try
                Else
                    DataHist = DataAnt
                End If
                ' The position is stored in a Byte, so stored positions must lie between 0 and
                ' 255. A larger value throws, and the caller's handler ends the whole load.
                Post = vari(cont)("PosicaoHistoricoDia")
                Temp = vari(cont)("Atributo").ToString.Trim
                Sigla = vari(cont)("Observacao").ToString.Trim

                ' The first visible record seeds the previous-group trackers. DataAnt compares
                ' against the default date, and a position of 0 is replaced by the next record's
                ' position, so a leading 0 never forces a split.
                If DataAnt = Nothing Then

                    DataAnt = DataHist
                End If
                If PosicaoAnt = 0 Then
                    PosicaoAnt = Post
                End If

                If MedicoAnt = "" Then
                    MedicoAnt = CodigoMedico
                End If

                ' A group ends when the date changes, or when the position changes and both
                ' positions are nonzero. Records (d,1),(d,1),(d,2) give two groups. Records
                ' (d,0),(d,2) stay one group, because the 0 was replaced by 2 on the second
                ' record.
                If DataHist <> DataAnt OrElse (PosicaoAnt <> Post AndAlso Post <> 0 AndAlso PosicaoAnt <> 0) Then
                    Entra = True

                    ' The group is emitted only if its format is in the allowed list, the searched
                    ' value occurred in it, and the searched attribute occurred in it. Each check
                    ' applies only when its filter is set.
                    If FiltrarFormato <> "" AndAlso Not ListaPermitida.Contains(FormatoAnt.ToUpper) Then
                        Entra = False
                    ElseIf FiltrarValor <> "" AndAlso Not ValorEncontrado Then
                        Entra = False
                    ElseIf FiltrarAtributo <> "" AndAlso Not UsuarioEncontrado Then
                        Entra = False
                    End If

                    If Entra Then
                        ' The row describes the group that just ended, so it uses the saved
                        ' previous values. The current record becomes the first member of the next
                        ' group.
                        dr = mt.NewRow
                        dr("DataConsulta") = DataAnt
                        dr("Formato") = FormatoAnt
                        dr("Medico") = MedicoAnt
                        dr("PosicaoHistoricoDia") = PosicaoAnt
                        dr("Imagens") = CellText

                        ' Alteracao holds the Observacao of the last record of the ended group. An
                        ' "H" there makes the row not editable. Otherwise HistoricoPodeAlterar
                        ' decides from the date, doctor, user and permissions.
                        If Alteracao.ToUpper = "H" Then
                            dr("Alterar") = "N"
                        Else
                            dr("Alterar") = IIf(cmdHandlers.cmdHistorico.HistoricoPodeAlterar(DataAnt, MedicoAnt, CodMedicoUsuario, Medico, Usuario, ListaPermissoesUsuario), "S", "N")
                        End If

                        If IncluirAtributosAdicionais <> "" Then
                            For j As Integer = 0 To vetoratr.Length - 1
                                dr(vetoratr(j)) = VetorAtributosAdicionais(vetoratr(j).TrimEnd(":"c))

                            Next
                        End If


                        mt.Rows.Add(dr)

                    End If
                    ' Starts the new group from the current record. The format, image text and
                    ' filter matches are reset so nothing carries over from the previous group.
                    DataAnt = DataHist
                    PosicaoAnt = Post
                    MedicoAnt = CodigoMedico
                    FormatoAnt = ""
                    AddStr = ""
                    CellText = ""
                    UsuarioEncontrado = False
                    ValorEncontrado = False
                    If IncluirAtributosAdicionais <> "" Then
                        For j As Integer = 0 To vetoratr.Length - 1
                            ' --- todas as linhas possuem o mesmo formato e mesmos atributos
                            ' --- o que muda são apenas os valores destes atributos
                            VetorAtributosAdicionais(vetoratr(j).TrimEnd(":"c)) = ""

                        Next
                    End If
                End If
                Alteracao = Sigla

                ' An attribute starting with "@" names the format. The text after "@", cut after
                ' the first "|" if present, becomes the group's format only if none is set yet.
                ' "@12|Consulta" gives "Consulta", and later "@" attributes in the same group are
                ' ignored.
                If Temp <> "" AndAlso Temp.Length > 1 AndAlso Temp.Substring(0, 1) = "@" Then
                    AddStr = Temp.TrimStart("@"c)
                    Posicao = AddStr.IndexOf("|")
                    If Posicao <> -1 Then
                        AddStr = AddStr.Substring(Posicao + 1)
                    End If
                    If FormatoAnt = "" Then
                        FormatoAnt = AddStr
                        AddStr = ""
                    End If
                End If
                If UsuarioEncontrado = False Then
                    ' The attribute filter needs an exact, case-sensitive match with the trimmed
                    ' attribute name. The value filter below searches the Historico text as a
                    ' substring, ignoring case.
                    If FiltrarAtributo <> "" AndAlso Temp = FiltrarAtributo Then
                        UsuarioEncontrado = True
                    End If
                End If

                If ValorEncontrado = False Then
                    If FiltrarValor <> "" AndAlso vari(cont)("Historico").ToString.Trim.IndexOf(FiltrarValor, StringComparison.OrdinalIgnoreCase) <> -1 Then
                        ValorEncontrado = True
                    End If
                End If

                If IncluirAtributosAdicionais <> "" Then
                    ' An extra attribute's value is the record's trimmed Historico text. If the
                    ' attribute appears twice in a group, the later record overwrites the earlier
                    ' value.
                    If VetorAtributosAdicionais.ContainsKey(Temp.TrimEnd(":"c)) Then
                        VetorAtributosAdicionais(Temp.TrimEnd(":"c)) = vari(cont)("Historico").ToString.Trim
                    End If
                End If


                ' An "I" anywhere in Observacao, in either case, marks an image record. Runs of
                ' three or more "%" are reduced to "%%" by repeated replacement, so
                ' "Foto%%%%a.jpg" becomes "Foto%%a.jpg". The text after the first "%%", here
                ' "a.jpg", is appended to the group's image list with commas between entries.
                If Sigla.IndexOf("I", StringComparison.OrdinalIgnoreCase) <> -1 Then
                    AskPass = vari(cont)("Historico").ToString.Trim
                    If AskPass.Contains("%%%") Then
                        Do
                            If AskPass.Contains("%%%") Then
                                AskPass = AskPass.Replace("%%%", "%%")
                            Else
                                Exit Do
                            End If
                        Loop
                    End If

                    PosOpStr = AskPass.IndexOf("%%")
                    If PosOpStr <> -1 Then
                        If AskPass.Length > 2 Then
                            ImagensHistorico = AskPass.Substring(PosOpStr + 2)
                            ImagensHistorico = UString.SubstituiSeparadorAspas(ImagensHistorico, " ", ",")
                            If ImagensHistorico.Trim <> "" Then
                                CellText = CellText & IIf(CellText <> "", ",", "") & ImagensHistorico
                            End If
                        End If
                    End If
                End If
            Next
            ' The loop only emits a group when the next one starts, so the last group is written
            ' here. DataHist is still the default date when no record was visible, and then
            ' nothing is added. This row takes its doctor and position from the last record
            ' processed.
            If DataHist <> Nothing Then
                Entra = True
                If FiltrarFormato <> "" AndAlso Not ListaPermitida.Contains(FormatoAnt.ToUpper) Then
                    Entra = False
                ElseIf FiltrarValor <> "" AndAlso Not ValorEncontrado Then
                    Entra = False
                ElseIf FiltrarAtributo <> "" AndAlso Not UsuarioEncontrado Then
                    Entra = False
                End If

                If Entra Then
                    dr = mt.NewRow
                    dr("DataConsulta") = DataHist
                    dr("Formato") = FormatoAnt
                    dr("Medico") = CodigoMedico
                    dr("PosicaoHistoricoDia") = Post
                    dr("Imagens") = CellText
                    If Alteracao.ToUpper = "H" Then
                        dr("Alterar") = "N"
                    Else
                        dr("Alterar") = IIf(cmdHandlers.cmdHistorico.HistoricoPodeAlterar(DataHist, CodigoMedico, CodMedicoUsuario, Medico, Usuario, ListaPermissoesUsuario), "S", "N")
                    End If

                    If IncluirAtributosAdicionais <> "" Then
                        For j As Integer = 0 To vetoratr.Length - 1
                            ' --- todas as linhas possuem o mesmo formato e mesmos atributos
                            ' --- o que muda são apenas os valores destes atributos
                            dr(vetoratr(j)) = VetorAtributosAdicionais(vetoratr(j).TrimEnd(":"c))

                        Next
                    End If
                    mt.Rows.Add(dr)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Registered empty. AtualizarTabelaListaImagensHistoricoPaciente fills it with one row per
    ''' image file, with its size and last write time.
    ''' </summary>
    Private Sub MontarTabelaListaImagensHistoricoPaciente()
        Dim Table As New CALROLIAMemoryTable

        CriarColunaTabela(Table, "CodPaciente", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "DataConsulta", Type.GetType("System.DateTime"))
        CriarColunaTabela(Table, "Formato", Type.GetType("System.String"), 30)
        CriarColunaTabela(Table, "Medico", Type.GetType("System.String"), 30)
        CriarColunaTabela(Table, "PosicaoHistoricoDia", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "Atributo", Type.GetType("System.String"), 30)
        CriarColunaTabela(Table, "Arquivo", Type.GetType("System.String"), 256)
        CriarColunaTabela(Table, "Tamanho", Type.GetType("System.Int32"))
        CriarColunaTabela(Table, "DataHoraAlteracao", Type.GetType("System.DateTime"))

        cn.AddMemoryTable("IMAGENSHISTORICO", Table)
    End Sub


    ''' <summary>
    ''' Clears the rows and reloads them using the caller's Where clause. Any loader exception is
    ''' swallowed, leaving only the rows added before the failure.
    ''' </summary>
    Public Sub AtualizarTabelaListaImagensHistoricoPaciente(Where As String, Usuario As String)
        Dim Table As DataTable = Nothing
        Try
            Table = cn.Tables("IMAGENSHISTORICO")
        Catch

        End Try

        If Table IsNot Nothing Then
            Table.Rows.Clear()
            Try
                CarregarTabelaListaImagensHistoricoPaciente(Table, Where, Usuario)
            Catch ex As Exception
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Uses the same query source and visibility rules as the history list, but does not group.
    ''' Every image file named in a visible record flagged "I" becomes its own row. The Where text
    ''' is appended verbatim, so it must include WHERE or be empty to read every record.
    ''' </summary>
    Private Sub CarregarTabelaListaImagensHistoricoPaciente(mt As CALROLIAMemoryTable, Where As String, Usuario As String)
        Dim strSql As String
        Dim DAM As BtrvDataAdapter
        Dim DataSet As New DataSet

        mvarCfgDoctors.CarregarConfiguracao(DiretorioSistema & "\DOCTORS.CFG")

        ' This query also selects CodPaciente, because rows from several patients can be returned
        ' and each image row records its patient.
        strSql = "SELECT CodPaciente,DataConsulta,Atributo,CodMedico,PosicaoHistoricoDia,Observacao,Historico FROM Historico " & Where

        DAM = New BtrvDataAdapter(strSql, cn)

        Try
            DAM.Fill(DataSet)
        Catch ex As Exception

        End Try

        If DataSet IsNot Nothing AndAlso DataSet.Tables.Count > 0 Then
            Dim ds As New DataSet
            Dim dr As DataRow
            Dim CellText As String
            Dim Temp As String
            Dim AskPass As String = ""
            Dim AddStr As String = ""
            Dim Post As Byte
            Dim Medico As Boolean
            Dim Admin As Boolean
            Dim DataHist As Date = Nothing
            Dim CodPaciente As Integer = 0
            Dim Alteracao As String
            Dim Posicao As Integer

            Dim codmed As Integer
            Dim CodMedicoUsuario As Integer
            Dim CodigoMedico As String = ""
            Dim GrupoUsuario As String = ""
            Dim GrupoMedico As String = ""
            Dim VetorMedicos As New Dictionary(Of Integer, String)
            Dim VetorCodigos As New Dictionary(Of String, Short)
            Dim GruposMedicos As New Dictionary(Of Integer, String)
            Dim jj As Integer
            Dim FileInfoArq As FileInfo

            Usuario = UString.ULCase(Usuario)
            AtualizarTabelaUsuarios()

            ' ------------------------- Carregamento de Médicos dentro dos Médicos Permitidos
            '                         --- (Apenas para clientes do tipo DorreVex)
            strSql = "select * from usuario where medico<>0"
            DAM = New BtrvDataAdapter(strSql, cn)
            Try
                DAM.Fill(ds)
            Catch

            End Try
            Dim Entra1 As Boolean
            Admin = False
            Medico = False
            GrupoUsuario = ""
            CodMedicoUsuario = 0

            Dim ListaMedicosVisiveis As String
            If Cliente IsNot Nothing Then
                If Cliente.ListaUsuarios <> "" Then
                    ListaMedicosVisiveis = "," & Cliente.ListaUsuarios.ToUpper & ","
                Else
                    ListaMedicosVisiveis = ""
                End If
            Else
                ' Local
                ListaMedicosVisiveis = ""
            End If

            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                Try
                    For count1 As Integer = 0 To ds.Tables(0).Rows.Count - 1
                        Dim row As DataRow = ds.Tables(0).Rows(count1)

                        Dim CodigoUsuario As String = row("Codigo")

                        If CodigoUsuario = Usuario Then
                            Admin = row("Administrador")
                            Medico = row("Medico")
                            GrupoUsuario = row("Grupo")
                            CodMedicoUsuario = row("CodMedico")
                        End If

                        ' Preencher vetor com Codigo do USUARIO = Medico com Codigo do MEDICO
                        If row("CodMedico") IsNot Nothing AndAlso Not IsDBNull(row("CodMedico")) Then
                            codmed = row("CodMedico")
                            If Not VetorMedicos.ContainsKey(codmed) Then
                                Try
                                    VetorMedicos.Add(codmed, CodigoUsuario)
                                    VetorCodigos.Add(CodigoUsuario, codmed)
                                    GruposMedicos.Add(codmed, row("Grupo"))
                                Catch

                                End Try
                            End If
                        End If
                    Next
                Catch

                End Try
            End If

            CellText = ""
            Dim vari As DataView = New DataView(DataSet.Tables(0), "", "[DataConsulta],[PosicaoHistoricoDia]", DataViewRowState.CurrentRows)

            For cont As Integer = 0 To vari.Count - 1
                If vari(cont)("CodMedico") IsNot Nothing AndAlso Not IsDBNull(vari(cont)("CodMedico")) Then
                    codmed = vari(cont)("CodMedico")
                Else
                    codmed = 0
                End If

                If Not GruposMedicos.TryGetValue(codmed, GrupoMedico) Then
                    GrupoMedico = ""
                End If

                If codmed <> 0 Then
                    If Not VetorMedicos.TryGetValue(codmed, CodigoMedico) Then
                        CodigoMedico = codmed.ToString
                    End If
                Else
                    CodigoMedico = ""
                End If

                Entra1 = False
                If Not (mvarCfgDoctors.Configuracao.NaoCompartilharHistoricos <> 0 AndAlso
                       (mvarCfgDoctors.Configuracao.NaoCompartilharHistoricos <> 1 OrElse GrupoMedico <> GrupoUsuario) AndAlso
                       (codmed <> CodMedicoUsuario AndAlso Not Admin AndAlso codmed <> 0)) OrElse Not Medico Then

                    Entra1 = True
                    If Cliente IsNot Nothing AndAlso Cliente.TipoDorreVex = cTipoDorreVexUsuarios Then
                        If ListaMedicosVisiveis.IndexOf("," & CodigoMedico.ToUpper & ",") = -1 Then
                            Entra1 = False
                        End If
                    End If
                End If

                If Not Entra1 Then
                    Continue For
                End If

                If vari(cont)("DataConsulta") IsNot Nothing AndAlso Not IsDBNull(vari(cont)("DataConsulta")) Then
                    Try
                        DataHist = vari(cont)("DataConsulta")
                    Catch
                        ' Here a missing or unreadable date stores the default date instead of
                        ' inheriting the previous record's date as the history list does.
                        DataHist = Nothing
                    End Try
                Else
                    DataHist = Nothing
                End If

                ' The implicit conversion requires CodPaciente to be present. A DBNull value
                ' throws and ends the whole load through the caller's handler.
                CodPaciente = vari(cont)("CodPaciente")
                Post = vari(cont)("PosicaoHistoricoDia")
                Temp = vari(cont)("Atributo").ToString.Trim
                Alteracao = vari(cont)("Observacao").ToString.Trim

                ' AddStr is not reset between records, so an image record whose attribute does not
                ' start with "@" gets the last format seen earlier in sort order.
                If Temp <> "" AndAlso Temp.Length > 1 AndAlso Temp.Substring(0, 1) = "@" Then
                    AddStr = Temp.TrimStart("@"c)
                    Posicao = AddStr.IndexOf("|")
                    If Posicao <> -1 Then
                        AddStr = AddStr.Substring(Posicao + 1)
                    End If
                End If

                If Alteracao.IndexOf("I", StringComparison.OrdinalIgnoreCase) <> -1 Then

                    AskPass = vari(cont)("Historico").ToString.Trim
                    ' This path does not reduce "%%%" runs. Everything after the first "%%" is the
                    ' file list, which is split on commas after the separator substitution.
                    Posicao = AskPass.IndexOf("%%")
                    If Posicao <> -1 Then
                        If AskPass.Length > 2 Then
                            CellText = AskPass.Substring(Posicao + 2)
                            CellText = UString.SubstituiSeparadorAspas(CellText, " ", ",")
                            Dim ArquivosImg() As String = CellText.Split(","c)

                            For jj = 0 To ArquivosImg.Length - 1
                                dr = mt.NewRow()
                                dr("CodPaciente") = CodPaciente
                                dr("DataConsulta") = DataHist
                                dr("Formato") = AddStr
                                dr("Medico") = CodigoMedico
                                dr("PosicaoHistoricoDia") = Post
                                dr("Atributo") = Temp
                                dr("Arquivo") = ArquivosImg(jj)
                                Try
                                    ' A bare file name is resolved under DADOS\IMAGENS, and any
                                    ' name with a backslash is used as a path. If the file is
                                    ' missing, reading FileInfo.Length throws, so the row stores
                                    ' size 0 and Date.MinValue and is still added.
                                    If ArquivosImg(jj).IndexOf("\") = -1 Then
                                        FileInfoArq = My.Computer.FileSystem.GetFileInfo(DiretorioSistema & "\DADOS\IMAGENS\" & ArquivosImg(jj))
                                    Else
                                        FileInfoArq = My.Computer.FileSystem.GetFileInfo(ArquivosImg(jj))
                                    End If
                                    dr("Tamanho") = FileInfoArq.Length
                                    dr("DataHoraAlteracao") = FileInfoArq.LastWriteTime
                                Catch
                                    dr("Tamanho") = 0
                                    dr("DataHoraAlteracao") = Date.MinValue
                                End Try

                                mt.Rows.Add(dr)
                            Next
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub MontarTabelaEstacoesAtivas()
        Dim Table As New CALROLIAMemoryTable

        CriarColunaTabela(Table, "Usuario", Type.GetType("System.String"), 8)
        CriarColunaTabela(Table, "Grupo", Type.GetType("System.String"), 30)
        CriarColunaTabela(Table, "Estacao", Type.GetType("System.String"), 30)
        CriarColunaTabela(Table, "Consultorio", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "HoraInicio", Type.GetType("System.String"), 5)

        cn.AddMemoryTable("ESTACAO", Table)
    End Sub

    ''' <summary>
    ''' Unlike the other refreshes there is no handler here. Errors from cn.Tables or from reading
    ''' server info propagate to the caller after the rows have been cleared.
    ''' </summary>
    Public Sub AtualizarTabelaEstacoesAtivas()
        Dim Table As DataTable = cn.Tables("ESTACAO")

        If Table IsNot Nothing Then
            Table.Rows.Clear()
            CarregaTabelaEstacoesAtivas(Table)
        End If
    End Sub

    ''' <summary>
    ''' Rows are added only when ObtemInfoDOCSERV reports success. The loop scans slots 0 to 99 of
    ''' VetEstacoes and adds a row for each slot whose EmUso is nonzero. User and group are
    ''' lower-cased and the station name is upper-cased.
    ''' </summary>
    Private Sub CarregaTabelaEstacoesAtivas(ByVal Table As CALROLIAMemoryTable)
        Dim dr As DataRow

        If DocServ.ObtemInfoDOCSERV(DiretorioSistema) Then
            For i As Integer = 0 To 99

                If DocServ.InfoServidor.VetEstacoes(i).EmUso <> 0 Then
                    dr = Table.NewRow

                    dr("Usuario") = UString.ULCase(DocServ.InfoServidor.VetEstacoes(i).Usuario.Trim)
                    dr("Grupo") = UString.ULCase(DocServ.InfoServidor.VetEstacoes(i).GrupoUsuario.Trim)
                    dr("Estacao") = DocServ.InfoServidor.VetEstacoes(i).Estacao.Trim.ToUpper
                    dr("Consultorio") = (DocServ.InfoServidor.VetEstacoes(i).Consultorio <> 0)
                    dr("HoraInicio") = DocServ.InfoServidor.VetEstacoes(i).HoraInicio.Trim

                    Table.Rows.Add(dr)
                End If

            Next
        End If
    End Sub

    Private Sub MontarTabelaSistema()
        Dim Table As New CALROLIAMemoryTable

        CriarColunaTabela(Table, "DataHoraServidor", Type.GetType("System.DateTime"))
        CriarColunaTabela(Table, "NS", Type.GetType("System.String"), 15)
        CriarColunaTabela(Table, "Versao", Type.GetType("System.String"), 20)
        CriarColunaTabela(Table, "EstacoesAtivas", Type.GetType("System.Int16"))
        CriarColunaTabela(Table, "Licencas", Type.GetType("System.Int16"))
        CriarColunaTabela(Table, "BackupEmAndamento", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "CorrecaoEmAndamento", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "VersaoRevenda", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "LoginBloqueado", Type.GetType("System.Boolean"))
        CriarColunaTabela(Table, "DataUltimoBackup", Type.GetType("System.String"), 10)
        CriarColunaTabela(Table, "HoraUltimoBackup", Type.GetType("System.String"), 10)
        CriarColunaTabela(Table, "UsrUltimoBackup", Type.GetType("System.String"), 10)
        CriarColunaTabela(Table, "ErroUltimoBackup", Type.GetType("System.String"), 100)

        cn.AddMemoryTable("SISTEMA", Table)
    End Sub

    ''' <summary>
    ''' Like the stations refresh, this has no handler, so failures propagate to the caller after
    ''' the previous row has been removed.
    ''' </summary>
    Public Sub AtualizarTabelaSistema()
        Dim Table As DataTable = cn.Tables("SISTEMA")

        If Table IsNot Nothing Then
            Table.Rows.Clear()
            CarregaTabelaSistema(Table)
        End If
    End Sub

    ''' <summary>
    ''' Produces at most one row, and none when ObtemInfoDOCSERV returns False. The server's date
    ''' and time strings are joined with a space and parsed. If parsing fails, DataHoraServidor is
    ''' Date.MinValue.
    ''' </summary>
    Private Sub CarregaTabelaSistema(ByVal Table As CALROLIAMemoryTable)
        Dim r As DataRow
        Dim dt As DateTime
        Dim linha As String
        Dim partes() As String

        If DocServ.ObtemInfoDOCSERV(DiretorioSistema) Then
            r = Table.NewRow

            If DateTime.TryParse(DocServ.InfoServidor.DataHoje & " " & DocServ.InfoServidor.Hora, dt) Then
                r("DataHoraServidor") = dt
            Else
                r("DataHoraServidor") = Date.MinValue
            End If

            r("NS") = DocServ.InfoServidor.NS.Trim
            r("Versao") = DocServ.InfoServidor.Versao
            r("EstacoesAtivas") = DocServ.InfoServidor.EstacoesAtivas
            r("Licencas") = DocServ.InfoServidor.MaxStations

            ' The numeric fields become True when nonzero. CorrecaoEmAndamento and VersaoRevenda
            ' become True only for exactly "S".
            r("BackupEmAndamento") = (DocServ.InfoServidor.BackupEmAndamento <> 0)
            r("CorrecaoEmAndamento") = DocServ.InfoServidor.CorrecaoEmAndamento = "S"
            r("VersaoRevenda") = DocServ.InfoServidor.VersaoRevenda = "S"

            r("LoginBloqueado") = (DocServ.InfoServidor.NaoPermitirNovosLogins <> 0)

            ' UltimoBackup is read from DOCTORS.INI in the system root, never from INIMedicos, as
            ' "date,time,user". Missing trailing parts become empty. A part longer than its
            ' 10-character column throws, and the handler then blanks all four backup fields.
            linha = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Backup", "UltimoBackup", "")

            If linha = "" Then
                r("DataUltimoBackup") = ""
                r("HoraUltimoBackup") = ""
                r("UsrUltimoBackup") = ""
                r("ErroUltimoBackup") = ""
            Else
                Try
                    partes = linha.Split(","c)

                    r("DataUltimoBackup") = IIf(partes.Length >= 1, partes(0), "")
                    r("HoraUltimoBackup") = IIf(partes.Length >= 2, partes(1), "")
                    r("UsrUltimoBackup") = IIf(partes.Length >= 3, partes(2), "")

                    linha = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Backup", "ErroUltimoBackup", "")
                    ' Error text longer than 100 characters is cut to its first 99 before it is
                    ' stored in the 100-character column.
                    If linha.Length > 100 Then linha = linha.Substring(0, 99)
                    r("ErroUltimoBackup") = linha
                Catch
                    r("DataUltimoBackup") = ""
                    r("HoraUltimoBackup") = ""
                    r("UsrUltimoBackup") = ""
                    r("ErroUltimoBackup") = ""
                End Try
            End If

            Table.Rows.Add(r)
        End If
    End Sub

    ''' <summary>
    ''' Registers the table under the file name itself, so each INI file becomes a queryable table
    ''' with Grupo, Item and Valor. Unlike the fixed tables, it is registered before loading, so it
    ''' exists even when the file cannot be read.
    ''' </summary>
    Public Sub MontarTabelaArquivoINI(NomeArquivo As String)
        Dim Table As New CALROLIAMemoryTable

        CriarColunaTabela(Table, "Grupo", Type.GetType("System.String"), 30)
        CriarColunaTabela(Table, "Item", Type.GetType("System.String"), 30)
        CriarColunaTabela(Table, "Valor", Type.GetType("System.String"))

        cn.AddMemoryTable(NomeArquivo, Table)

        CarregarTabelaArquivoINI(Table, NomeArquivo)
    End Sub

    ''' <summary>
    ''' Splits the text on line feeds only, so a trailing carriage return remains on each line.
    ''' Section names still come out clean: "[Backup]" plus CR trims to length 8, and Substring(1,
    ''' 6) gives "Backup". Lines before the first section, and after an empty "[]", are ignored.
    ''' </summary>
    Public Sub CarregarTabelaArquivoINI(Table As CALROLIAMemoryTable, NomeArquivo As String)
        Dim texto As String
        Dim partes() As String
        Dim grupo As String = ""
        Dim item As String
        Dim valor As String
        Dim pos As Integer
        Dim r As DataRow

        Table.Rows.Clear()

        Try
            texto = My.Computer.FileSystem.ReadAllText(DiretorioSistema & "\" & NomeArquivo)
            partes = texto.Split(Chr(10))

            For contador As Integer = 0 To partes.Length - 1
                If partes(contador).Length > 0 AndAlso partes(contador)(0) = "["c Then
                    grupo = partes(contador).Substring(1, partes(contador).Trim.Length - 2)
                ElseIf grupo <> "" Then
                    ' The line is cut at the first "=", so "a=b=c" gives item "a" and value "b=c".
                    ' An item longer than 30 characters throws, and the silent handler then stops
                    ' loading the rest of the file.
                    pos = partes(contador).IndexOf("="c)
                    If pos <> -1 Then
                        item = partes(contador).Substring(0, pos).Trim
                        valor = partes(contador).Substring(pos + 1).Trim

                        r = Table.NewRow
                        r("Grupo") = grupo
                        r("Item") = item
                        r("Valor") = valor
                        Table.Rows.Add(r)
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Tamanho -1 leaves MaxLength at the DataColumn default, with no length limit. Any other value
    ''' makes assignments of longer strings throw, which is why the loaders truncate some fields
    ''' before storing them.
    ''' </summary>
    Private Sub CriarColunaTabela(Table As DataTable, Nome As String, Tipo As Type, Optional Tamanho As Integer = -1)
        Dim dm As New DataColumn

        dm.ColumnName = Nome
        dm.DataType = Tipo

        If Tamanho <> -1 Then dm.MaxLength = Tamanho

        Table.Columns.Add(dm)
    End Sub

End Module
