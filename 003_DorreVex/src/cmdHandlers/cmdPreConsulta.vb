Imports DorreVex.ServicosDoctors
Imports System
Imports System.Text
Imports System.Data
Imports System.Text.RegularExpressions
Imports DorreVex.CALROLIA


Namespace cmdHandlers
    ''' <summary>
    ''' Every member is Shared, so all callers in the process share the counters, the cached tables,
    ''' the data-access objects and the LastEvent fields; the LastEvent fields reflect whichever
    ''' task last wrote them.
    ''' </summary>
    Public Class cmdPreConsulta

        ''' <summary>
        ''' Counts the generated input placeholders inside the grid being converted;
        ''' TransformaGridHistoricoHTML resets it to 0 for each grid, and
        ''' RetiraCaracteresInvalidosCelula adds 1 for each empty data cell.
        ''' </summary>
        Private Shared InputCounter As Integer '@cc e TH || SUBSTITUIR TH POR @CC - INICIO: 1; FIM: 2
        ''' <summary>
        ''' Numbers the grids of one format. MontaFormatoAsDataTable resets it to 0, and
        ''' TransformaGridHistoricoHTML adds 1 for each grid with more than one line. The value goes
        ''' into the table id and into every placeholder name.
        ''' </summary>
        Private Shared TableCounter As Integer 'Etiqueta_1_@CC_@LL_@CC -- passa a ser Etiqueta_1_@CC

        ''' <summary>
        ''' Cleared at the start of ExecutaTarefaDorreVex and set by the handlers when they reject
        ''' or fail a request, so a caller can read why the last task failed.
        ''' </summary>
        Public Shared LastEventDescription As String
        Public Shared LastEventHadError As Boolean

        Public Shared MsgParaDiario As String
        Public Shared AnotarDiario As Boolean

        ''' <summary>
        ''' Declared WithEvents so that the CreateNewObject handlers at the end of the class tell
        ''' each data-access object which ORM type to build for the records it reads. The Abre...
        ''' functions create or replace these instances.
        ''' </summary>
        Private Shared WithEvents dbPreConsulta As DoctorsOffice.Util.ClasseDataAccess
        Private Shared WithEvents dbAtributo As DoctorsOffice.Util.ClasseDataAccess
        Private Shared WithEvents dbTipoAtendimento As DoctorsOffice.Util.ClasseDataAccess

        ''' <summary>
        ''' Field initializers run once, when the type is first used, so later changes to
        ''' Principal.DiretorioSistema are not seen here. The DADOS subfolder holds the public INI
        ''' files and data tables.
        ''' </summary>
        Private Shared DiretorioSistema As String = Principal.DiretorioSistema
        Private Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"

        ''' <summary>
        ''' A single command bound to Principal.Cn, created at type initialization and handed to
        ''' dbAgendaMedica when that object is first built, so every agenda query reuses it.
        ''' </summary>
        Private Shared cmd As Global.PribeVio.BtrvCommand = New Global.PribeVio.BtrvCommand("", Principal.Cn)
        Private Shared dbAgendaMedica As DorreVex.CALROLIA.DAL.dalAgendaMedica
        ''' <summary>
        ''' Cache of the doctors table. VerificaListaMedicos fills it lazily, and the lookup helpers
        ''' and GetCodMedicoByNomeUsuario read it.
        ''' </summary>
        Public Shared dtGeralMedicos As DataTable

        ''' <summary>
        ''' Starts as an empty table, so the first ObtemDescricaoTipoAtendimento call loads it from
        ''' the database.
        ''' </summary>
        Private Shared dtGeralTiposAtendimento As New DataTable

        ''' <summary>
        ''' Routes a task by Tarefa.Comando and splits Tarefa.Parametros on ';' for the handler. The
        ''' insert replies in plain text as "sucesso;msg" or "erro;msg", and the other three
        ''' commands reply with UTF-8 JSON built by their handlers. An unhandled exception replies
        ''' "erro|" plus the message. An unlisted command reaches Case Else, and the function ends
        ''' without a Return, which gives Nothing.
        ''' </summary>
        Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As ClasseTarefa) As Byte()
            ' Reset per task so that an error left by a previous task is not reported with this
            ' one.
            LastEventDescription = ""
            LastEventHadError = False
            MsgParaDiario = ""

            Dim vetSplitDescricao() As String
            Dim Descricao As String = ""

            Try
                Select Case Tarefa.Comando
                    Case "BUSCA_PRECONSULTA"
                        ' Expected field order: date;patient code;doctor code, as read by
                        ' BuscaPreConsulta.
                        vetSplitDescricao = Tarefa.Parametros.Split(";")
                        Return BuscaPreConsulta(vetSplitDescricao, Descricao)
                    Case "INSERT_NEW_PRECONSULTA"
                        Dim DelimitadorParametros As String = ";"
                        Descricao = ""
                        ' Because the split is on ';', the JSON list passed in the fourth field
                        ' must not contain ';' itself, or it would be cut across several fields.
                        vetSplitDescricao = Tarefa.Parametros.Split(DelimitadorParametros)
                        ' Descricao comes back ByRef with the success or error text, which is sent
                        ' after the prefix.
                        If InsertNewPreConsulta(vetSplitDescricao, Descricao) Then
                            Return System.Text.Encoding.UTF8.GetBytes("sucesso;" & Descricao)
                        Else
                            LastEventDescription = Descricao
                            LastEventHadError = True
                            Return System.Text.Encoding.UTF8.GetBytes("erro;" & Descricao)
                        End If
                    Case "GET_FORMATO_PRECONSULTA_AGENDAMENTO_PACIENTE"
                        Dim Msg As String = ""
                        ' Fields: agenda name;patient code;appointment code;date. The handler
                        ' already puts any error text into the JSON it returns.
                        vetSplitDescricao = Tarefa.Parametros.Split(";")
                        Return GetFormatoPreConsultaAgendamento(vetSplitDescricao, Msg)
                    Case "GET_CAB_PRECONSULTAS_AGENDAMENTO_DISPONIVEL"
                        Dim erro As String = ""
                        vetSplitDescricao = Tarefa.Parametros.Split(";")
                        Return GetCabPreConsultasDisponiveisAgendamento(vetSplitDescricao, erro)
                    Case Else

                End Select
            Catch ex As Exception
                ' Uses '|' as the separator, unlike the ';' of the insert replies, so callers must
                ' handle both shapes.
                Dim erro As String = "erro|" & ex.Message
                Return System.Text.Encoding.UTF8.GetBytes(erro)
            End Try

        End Function

        ''' <summary>
        ''' Reads the PermissaoAreaPacientePreConsulta key from DADOS\areapaciente.ini, in the
        ''' section named by the upper-cased agenda. The default "0" applies when the key is
        ''' missing. Any value other than exactly "0", for example "1" or "S", returns True; an
        ''' exception returns False.
        ''' </summary>
        Public Shared Function AgendaUsaPreConsulta(ByVal nomeAgenda As String) As Boolean
            Dim Arquivo As String = ""
            Dim Secao As String = ""
            Dim Atributo As String = "PermissaoAreaPacientePreConsulta"

            Try
                Arquivo = DiretorioDadosPublico & "\areapaciente.ini"
                Secao = nomeAgenda.ToUpper
                Dim usaPreCons As String = ""
                usaPreCons = Global.ZenleTro.UIni.INIRead(Arquivo, Secao, Atributo, "0")
                If usaPreCons = "0" Then
                    Return False 'Esta agenda não usa pré-consulta
                Else
                    Return True 'Permissão para esta agenda
                End If
            Catch ex As Exception

            End Try

            'se cair aqui algum erro ocorreu, então a agenda não usa pre-consulta
            Return False

        End Function

        ''' <summary>
        ''' Returns the name of the agenda's fixed pre-consultation format, without ".con" (callers
        ''' append it), or "" when none is set or an error occurs. Where the setting is read depends
        ''' on whether the agenda name is also a doctor user code.
        ''' </summary>
        Public Shared Function ObtemFormatoFixoAgenda(ByVal nomeAgenda As String) As String
            Try
                Dim Arquivo As String = ""
                Dim Secao As String = ""
                Dim Atributo As String = "FormatoPreConsulta"

                Dim formatoFixo As String = ""
                ' A doctor's own agenda keeps its settings in <system dir>\<NAME>.ini under the
                ' section "Agenda". Shared agendas use DADOS\agendas.ini, with one section per
                ' upper-cased agenda name.
                If IsUsuarioMedico(nomeAgenda) Then
                    Arquivo = DiretorioSistema & "\" & nomeAgenda.ToUpper & ".ini"
                    Secao = "Agenda"
                Else
                    Arquivo = DiretorioDadosPublico & "\agendas.ini"
                    Secao = nomeAgenda.ToUpper
                End If
                formatoFixo = Global.ZenleTro.UIni.INIRead(Arquivo, Secao, Atributo, "")

                Return formatoFixo

            Catch ex As Exception

            End Try

            Return ""

        End Function

        ''' <summary>
        ''' Encodes a value for transport: a line feed becomes &lt;LF&gt;, a carriage return
        ''' &lt;CR&gt; and '|' becomes &lt;PI&gt;, while NUL and Chr(1) are dropped. Example: "a|b"
        ''' &amp; vbCrLf gives "a&lt;PI&gt;b&lt;CR&gt;&lt;LF&gt;". The markers contain no CR, LF or
        ''' '|', so a later replacement never touches an earlier one.
        ''' </summary>
        Private Shared Function SubstituiCaracteresInvalidosXML(ByVal s As String) As String
            'removendo os itens invalidos de xml
            Dim Retorno As String = s
            'Preciso fazer isso para ele nao retirar do XML do retorno
            Retorno = Retorno.Replace(vbLf, "<LF>")
            Retorno = Retorno.Replace(vbCr, "<CR>")
            Retorno = Retorno.Replace("|", "<PI>")
            Retorno = Retorno.Replace(vbNullChar, "")
            Retorno = Retorno.Replace(Chr(1), "")
            Return Retorno
        End Function

        ''' <summary>
        ''' The agenda name is concatenated into the table name AGENDA_&lt;name&gt;, so it must be
        ''' one or more word characters (letters, digits, underscore). Unlike $, \z also rejects a
        ''' trailing newline. "CLINICA_2" passes, while "CLINICA 2" and "" fail, and Nothing returns
        ''' False before the regex runs.
        ''' </summary>
        Private Shared Function NomeAgendaValidoParaTabela(ByVal nomeAgenda As String) As Boolean
            Return nomeAgenda IsNot Nothing AndAlso Regex.IsMatch(nomeAgenda, "^\w+\z")
        End Function

        ''' <summary>
        ''' Matches the name against the Codigo column of the doctors cache, ignoring case but
        ''' without trimming (GetCodMedicoByNomeUsuario also trims). Returns False when the cache
        ''' cannot be loaded. Calling this first also fills dtGeralMedicos for the lookups that
        ''' follow.
        ''' </summary>
        Private Shared Function IsUsuarioMedico(ByVal usuario As String) As Boolean
            If VerificaListaMedicos() Then
                If dtGeralMedicos Is Nothing OrElse dtGeralMedicos.Rows.Count = 0 Then Return False
                For Each R In dtGeralMedicos.Rows
                    If R("Codigo").ToString.ToUpper = usuario.ToUpper Then Return True
                Next
            End If
            Return False
        End Function

        ''' <summary>
        ''' Same match as IsUsuarioMedico, but returns the Nome column of the first matching row, or
        ''' "" when no row matches or the list is unavailable.
        ''' </summary>
        Private Shared Function NomeUsuarioMedico(ByVal usuario As String) As String
            If VerificaListaMedicos() Then
                If dtGeralMedicos Is Nothing OrElse dtGeralMedicos.Rows.Count = 0 Then Return ""
                For Each R In dtGeralMedicos.Rows
                    If R("Codigo").ToString.ToUpper = usuario.ToUpper Then Return R("Nome")
                Next
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Returns the CodMedico of the first row whose Codigo equals Usuario, ignoring case and
        ''' surrounding spaces. It gives -1 when the table is Nothing, when no row matches, when the
        ''' first match's CodMedico is not numeric, or when anything throws. Later rows are not
        ''' examined once a match is found.
        ''' </summary>
        Public Shared Function GetCodMedicoByNomeUsuario(ByVal Usuario As String, ByRef dtmedicos As DataTable) As Integer
            Try
                If dtmedicos IsNot Nothing Then
                    For Each R As DataRow In dtmedicos.Rows
                        If Usuario.ToUpper.Trim = R("Codigo").ToString.ToUpper.Trim Then
                            If IsNumeric(R("CodMedico").ToString.Trim) Then
                                Return Convert.ToInt32(R("CodMedico").ToString.Trim)
                            Else
                                Return -1
                            End If
                        End If
                    Next
                    Return -1
                Else
                    Return -1
                End If
            Catch ex As Exception
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Loads the doctors cache in up to three steps: keep the cache if it has rows, otherwise
        ''' read the in-memory table, otherwise ask MemoryTableDoctors to refresh and read again.
        ''' Returns False only when every step leaves the table empty or an exception was logged.
        ''' True means dtGeralMedicos has at least one row.
        ''' </summary>
        Private Shared Function VerificaListaMedicos() As Boolean
            Try
                If dtGeralMedicos Is Nothing OrElse dtGeralMedicos.Rows.Count <= 0 Then
                    dtGeralMedicos = CALROLIA.DAL.dalMemoryTables.getTodosMedicos()
                    If dtGeralMedicos Is Nothing OrElse dtGeralMedicos.Rows.Count <= 0 Then
                        MemoryTableDoctors.AtualizarTabelaMedicos("")
                        dtGeralMedicos = CALROLIA.DAL.dalMemoryTables.getTodosMedicos()
                        If dtGeralMedicos Is Nothing OrElse dtGeralMedicos.Rows.Count <= 0 Then
                            Return False
                        End If
                    End If
                End If
            Catch ex As Exception
                utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "cmdEnvioWPPS.vb", "VerificaListaMedicos", "", "Erro ao obter usuarios meicos", "", ex.Message, "")
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Looks up the DESCRICAO of a TIPOATENDIMENTO code by an exact, case-sensitive string
        ''' match and returns "" for an unknown code. The whole table is read once and cached; if
        ''' the table came back empty, it is queried again on each call.
        ''' </summary>
        Public Shared Function ObtemDescricaoTipoAtendimento(ByVal Tipo As String) As String
            If dtGeralTiposAtendimento Is Nothing OrElse dtGeralTiposAtendimento.Rows.Count <= 0 Then
                dtGeralTiposAtendimento = CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select * from TipoAtendimento")
            End If

            For Each d As DataRow In dtGeralTiposAtendimento.Rows
                If d("TIPOATENDIMENTO").ToString = Tipo Then
                    Return d("DESCRICAO").ToString
                End If
            Next

            Return ""
        End Function

        ''' <summary>
        ''' For a doctor's own agenda, returns that doctor's name. Otherwise takes the first user
        ''' code in the agenda's DonoAgenda list in DADOS\agendas.ini, so "USR1,USR2" yields the
        ''' name for USR1. Unlike ObtemFormatoFixoAgenda, the section name is passed without
        ''' upper-casing. An empty owner list or a failure gives "".
        ''' </summary>
        Public Shared Function ObtemNomeProfissionalAgenda(ByVal nomeAgenda As String) As String
            Try
                If IsUsuarioMedico(nomeAgenda) Then
                    Return NomeUsuarioMedico(nomeAgenda)
                Else
                    Dim Usuarios As String = ""
                    Usuarios = Global.ZenleTro.UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", nomeAgenda, "DonoAgenda", "")
                    If Usuarios <> "" Then
                        Dim usuariosSplit As String() = Usuarios.Split(",")
                        Usuarios = usuariosSplit(0)
                    End If
                    Return NomeUsuarioMedico(Usuarios)
                End If
            Catch ex As Exception
            End Try

            'caso chegue aqui alguma coisa deu errado, retorno em branco
            Return ""
        End Function

        ''' <summary>
        ''' Same path as ObtemNomeProfissionalAgenda, but returns the numeric doctor code, or -1
        ''' when no owner or code can be resolved. IsUsuarioMedico runs first and loads
        ''' dtGeralMedicos, which GetCodMedicoByNomeUsuario then searches.
        ''' </summary>
        Public Shared Function ObtemCodigoProfissionalAgenda(ByVal nomeAgenda As String) As Integer
            Try
                If IsUsuarioMedico(nomeAgenda) Then
                    'retorna o codigo do proprio usuario, já que ele é um medico
                    Return GetCodMedicoByNomeUsuario(nomeAgenda, dtGeralMedicos)
                Else
                    'verifica qual é o dono desta agenda e retorna o codigo do profissional relacionado
                    Dim Usuarios As String = ""
                    Usuarios = Global.ZenleTro.UIni.INIRead(DiretorioDadosPublico & "\agendas.ini", nomeAgenda, "DonoAgenda", "")
                    If Usuarios <> "" Then
                        Dim usuariosSplit As String() = Usuarios.Split(",")
                        Usuarios = usuariosSplit(0)
                    End If
                    Return GetCodMedicoByNomeUsuario(Usuarios, dtGeralMedicos)
                End If
            Catch ex As Exception
            End Try

            'caso chegue aqui alguma coisa deu errado, retorno -1
            Return -1
        End Function

        ''' <summary>
        ''' Produces the display text of one cell. An empty data cell, or one holding just "&lt; ",
        ''' becomes a numbered input placeholder: with TableCounter 2 and InputCounter 0, it returns
        ''' "INPUT_2_01" and leaves InputCounter at 1. Header cells (IsTH) never get placeholders,
        ''' so an empty header stays "". The markers &lt;, &gt;, ^ and * are then stripped, so
        ''' "*^Total" becomes "Total".
        ''' </summary>
        Private Shared Function RetiraCaracteresInvalidosCelula(ByVal Valor As String, ByVal Centralizar As Boolean, Optional ByVal IsTH As Boolean = False) As String
            Dim Soma As String = IIf(IsTH = False, "INPUT_" & TableCounter.ToString & "_" & "@CC", "")

            If (Valor = "" Or Valor = "< ") AndAlso IsTH = False Then
                InputCounter += 1
                Valor = Soma.Replace("@CC", InputCounter.ToString("00"))
            End If

            Dim s As String = Valor
            s = s.Replace("<", "").Replace(">", "").Replace("^", "").Replace("*", "")
            If Valor <> "" AndAlso Valor(0) <> "<" AndAlso (Valor(0) = "^" Or Centralizar) Then
                s = s
            End If
            Return s
        End Function

        Public Shared Function TransformaGridHistoricoHTML(ByVal Texto As String, ByVal Atributo As String, ByRef HtmlFinal As String, ByRef OriginalComInputs As String) As Boolean

            Dim Conteudo() As String
            Dim vetLinha() As String
            Dim i As Integer
            Dim j As Integer

            Dim usaColMerge As Boolean = False
            Dim usaLinhaMerge As Boolean = False

            Dim usaLinhaCabecalho As Boolean
            Dim usaLinhaMergeAno As Integer
            Dim maxLinhasMerge As Integer

            Dim linhaAtual As Integer
            Dim maxLinhas As Integer

            Dim vetCentralizadoEsq() As Boolean
            Dim vetCentralizadoTit() As Boolean

            Dim ValorCelula As String = ""

            Dim IdTabela As String = System.Text.RegularExpressions.Regex.Replace(Atributo, "[^a-zA-Z0-9]", "")

            HtmlFinal = ""
            OriginalComInputs = ""

            ' Placeholder numbering restarts for each grid, while TableCounter keeps the names
            ' distinct across the grids of one format.
            InputCounter = 0

            Try
                Dim TextoOriginal As String = Texto

                ' Incoming grids encode '|' as <PI> and line breaks as <G>; decoding both lets the
                ' splits below work on the real separators.
                Texto = Texto.Replace("<PI>", "|").Replace("<G>", vbCr)

                Conteudo = Texto.Split(vbCr)

                'faz alguma coisa somente se tiver mais do que apenas a primeira linha... poupar recurso!
                If Conteudo.Length > 1 Then

                    ' A grid with only its control line skips this whole block: TableCounter is
                    ' not advanced, and both outputs stay "".
                    TableCounter += 1

                    ' The control line is copied back in encoded form, so the receiver can rebuild
                    ' the same grid.
                    OriginalComInputs &= Conteudo(0).Replace("|", "<PI>")

                    usaLinhaCabecalho = IIf(Conteudo(0).IndexOf("-") = -1, False, True)
                    usaColMerge = IIf(Conteudo(0).IndexOf("+") = -1, False, True)

                    'Faz o tratamento para merge de linhas ...
                    'Faz a contagem das linhas que farao o merge
                    usaLinhaMergeAno = -1
                    maxLinhasMerge = 0

                    ' The first data line starting with '*' ends the spanning block. Its index
                    ' minus 1, minus one more when a header line exists, becomes the rowspan.
                    ' Example: control line, header, two rows, then "*..." at index 4 gives
                    ' usaLinhaMergeAno 3 and maxLinhasMerge 2.
                    For i = 1 To Conteudo.Length - 1
                        If Conteudo(i) <> "" AndAlso Conteudo(i)(0) = "*" Then
                            usaLinhaMergeAno = i
                            Exit For
                        End If
                    Next

                    If usaLinhaMergeAno <> -1 Then
                        'depois sera decrementada a quantidade de linhas de ano a ser visualizada
                        usaLinhaMergeAno -= 1
                        maxLinhasMerge = usaLinhaMergeAno
                        If usaLinhaCabecalho = True Then maxLinhasMerge -= 1
                    End If

                    vetLinha = Conteudo(0).Split("|")

                    ' ReDim with Length gives one slot more than the control line has columns. A
                    ' data line with still more columns raises an index error, which the Catch
                    ' below turns into False.
                    ReDim vetCentralizadoEsq(vetLinha.Length)
                    ReDim vetCentralizadoTit(vetLinha.Length)

                    'Determina se a coluna deve ser centralizada ou alinhada a esquerda ....
                    For i = 0 To vetLinha.Length - 1
                        If vetLinha(i) <> "" AndAlso vetLinha(i)(0) = "*" Then
                            vetCentralizadoEsq(i) = True
                        Else
                            vetCentralizadoEsq(i) = False
                        End If
                        If (vetLinha(i) <> "") AndAlso vetLinha(i).IndexOf("^") <> -1 Then
                            vetCentralizadoTit(i) = True
                        Else
                            vetCentralizadoTit(i) = False
                        End If
                    Next

                    maxLinhas = Conteudo.Length - 1

                    ' The id uses TableCounter, so two grids in one format get tbGridCalrolia1 and
                    ' tbGridCalrolia2.
                    HtmlFinal &= "<table id='tbGridCalrolia" & TableCounter.ToString & "' style='border:none;' CellSpacing='1' Class='table table-bordered table-condensed table-responsive TabelaDoctors TabelaGridDoctors'>"

                    For linhaAtual = 1 To maxLinhas

                        ' Each data line is preceded by <CRLF> in the encoded copy.
                        ' InsertNewPreConsulta turns <CRLF> and <PI> back into line breaks and '|'
                        ' for grid lines.
                        OriginalComInputs &= "<CRLF>"

                        Dim usaMergeLinha As Boolean
                        ' A data line starting with '*' is a merged line: its first non-header
                        ' cell spans the remaining columns and ends the line.
                        If (Conteudo(0) <> "") AndAlso Conteudo(linhaAtual) <> "" AndAlso Conteudo(linhaAtual)(0) = "*" Then usaMergeLinha = True Else usaMergeLinha = False

                        vetLinha = Conteudo(linhaAtual).Split("|")

                        HtmlFinal &= "<tr>"
                        For colAtual = 0 To vetLinha.Length - 1

                            ' Header cells come from the header line (when '-' is set) or from
                            ' column 0 (when '+' is set). In a merged line, the header cell gets a
                            ' '*' prefix in the encoded copy, so the line stays marked.
                            If (usaLinhaCabecalho And linhaAtual = 1) Or (usaColMerge And colAtual = 0) Then
                                HtmlFinal &= "<th class='active'>"
                                ValorCelula = RetiraCaracteresInvalidosCelula(vetLinha(colAtual), vetCentralizadoTit(colAtual), True)
                                HtmlFinal &= ValorCelula
                                OriginalComInputs &= IIf(usaMergeLinha = True, "*" & ValorCelula.Trim, ValorCelula.Trim)
                                HtmlFinal &= "</th>"
                            Else

                                If usaMergeLinha = True Then
                                    ' The colspan is the column count minus one, with column 0
                                    ' taken as the header cell. The inner loop pads the encoded
                                    ' copy with one <PI> per remaining column, so every line keeps
                                    ' the same field count. Example: with 4 columns and the merge
                                    ' at column 1, colspan is 3 and jj runs 1 to 2, adding two
                                    ' <PI>.
                                    HtmlFinal &= "<td colspan='" & (vetLinha.Length - 1).ToString & "'>"
                                    ValorCelula = RetiraCaracteresInvalidosCelula(vetLinha(colAtual), vetCentralizadoTit(colAtual), False)
                                    HtmlFinal &= ValorCelula
                                    OriginalComInputs &= ValorCelula.Trim
                                    For jj As Integer = colAtual To vetLinha.Length - 2 'come do atual até uma casa antes do fim, pois a ultima não precisa de separador, pois eh o fim da linha
                                        OriginalComInputs &= "<PI>"
                                    Next
                                    HtmlFinal &= "</td>"
                                    Exit For
                                ElseIf vetCentralizadoEsq(colAtual) = True Then
                                    If ((usaLinhaMergeAno <> -1 And (usaLinhaCabecalho = True And linhaAtual = 2)) Or (usaLinhaCabecalho = False And linhaAtual = 1)) Then
                                        'linhas merge faz
                                        If usaLinhaMergeAno <> -1 Then
                                            HtmlFinal &= "<td rowspan='" & maxLinhasMerge.ToString & "'>"
                                        Else
                                            ' Without a merged line, the span covers all data
                                            ' lines, and the encoded copy marks the spanning cell
                                            ' with a '*' prefix.
                                            OriginalComInputs &= "*"
                                            HtmlFinal &= "<td rowspan='" & (Conteudo.Length - 1).ToString & "'>"
                                        End If
                                        ValorCelula = RetiraCaracteresInvalidosCelula(vetLinha(colAtual), vetCentralizadoTit(colAtual), False)
                                        HtmlFinal &= ValorCelula
                                        OriginalComInputs &= ValorCelula.Trim
                                        HtmlFinal &= "</td>"
                                    End If
                                Else
                                    HtmlFinal &= "<td>"
                                    ValorCelula = RetiraCaracteresInvalidosCelula(vetLinha(colAtual), vetCentralizadoTit(colAtual), False)
                                    HtmlFinal &= ValorCelula
                                    OriginalComInputs &= ValorCelula.Trim
                                    HtmlFinal &= "</td>"
                                End If

                            End If

                            ' '<PI>' separates the fields of the encoded copy and is never written
                            ' after the last column.
                            If colAtual <> vetLinha.Length - 1 Then
                                OriginalComInputs &= "<PI>"
                            End If

                        Next
                        HtmlFinal &= "</tr>"

                    Next

                    HtmlFinal &= "</table>"

                    ' The prefix "Inputs=<table>.<count>;" tells the receiver how many
                    ' placeholders this grid got. Example: for a format's first grid with control
                    ' line "-+|x|y", header "H|A|B" and row "r1||v", the result is
                    ' "Inputs=1.1;-+<PI>x<PI>y<CRLF>H<PI>A<PI>B<CRLF>r1<PI>INPUT_1_01<PI>v".
                    OriginalComInputs = "Inputs=" & TableCounter.ToString & "." & InputCounter.ToString & ";" & OriginalComInputs

                End If

                Return True

            Catch ex As Exception
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Parses a format file into a table with the columns Tipo, Atributo, Texto and Extra, one
        ''' row per line. Lines are split on Environment.NewLine and then on tabs: field 0 is the
        ''' type, field 1 the attribute and field 2 the text. Lines with fewer than two fields are
        ''' skipped. For grid lines (Tipo contains "G&gt;&gt;" in any case) with ConvertGridTo 1,
        ''' Texto becomes the HTML table and Extra the encoded copy.
        ''' </summary>
        Private Shared Function MontaFormatoAsDataTable(ByVal TextoFormato As String, ByRef dt As DataTable, ByRef erro As String, Optional ByVal ConvertGridTo As Integer = 1) As Boolean
            Dim Tipo As String = ""
            Dim Atributo As String = ""
            Dim Texto As String = ""
            Dim Extra As String = ""
            Dim IsGrid As Boolean = False

            dt = New DataTable
            ' Resets grid numbering, so the tables of each format start at 1.
            TableCounter = 0

            Try

                dt.Clear()
                dt.Columns.Add(New DataColumn("Tipo", Type.GetType("System.String")))
                dt.Columns.Add(New DataColumn("Atributo", Type.GetType("System.String")))
                dt.Columns.Add(New DataColumn("Texto", Type.GetType("System.String")))
                dt.Columns.Add(New DataColumn("Extra", Type.GetType("System.String")))

                ' Blank entries are removed here, and whitespace-only lines are skipped below.
                ' ExisteAtributoCheckNoFormato rejoins its lines with vbCrLf, which matches this
                ' split on Windows.
                For Each Linha As String In TextoFormato.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
                    If Linha.Trim = "" Then Continue For

                    IsGrid = False
                    Tipo = ""
                    Atributo = ""
                    Texto = ""
                    Extra = ""

                    Dim Splited As String() = Linha.Split(vbTab)
                    ' A line without at least one tab has no attribute and produces no row.
                    If UBound(Splited) < 1 Then Continue For

                    Tipo = Splited(0).Trim
                    IsGrid = IIf(Tipo.ToUpper.Contains("G>>") = True, True, False)

                    Atributo = Splited(1).Trim

                    Dim dr As DataRow = dt.NewRow
                    dr("Tipo") = Tipo
                    dr("Atributo") = Atributo
                    dr("Texto") = ""
                    dr("Extra") = ""

                    If UBound(Splited) >= 2 Then

                        Texto = Splited(2).Trim

                        ' TransformaGridHistoricoHTML writes into Texto and Extra through ByRef. A
                        ' grid with only its control line leaves Texto as "".
                        If IsGrid = True AndAlso ConvertGridTo > 0 Then
                            Dim TextoAux As String = Texto
                            Select Case ConvertGridTo
                                Case 1 'HTML
                                    TransformaGridHistoricoHTML(TextoAux, Atributo, Texto, Extra)
                            End Select

                        End If

                        dr("Texto") = Texto
                        dr("Extra") = Extra

                    End If

                    dt.Rows.Add(dr)

                Next

                Return True

            Catch ex As Exception
                erro = ex.Message
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Reads an agenda's .con format file and returns it parsed by MontaFormatoAsDataTable, or
        ''' Nothing with msgErro set. CodMedico stays 0 unless the agenda name is a doctor user. The
        ''' private directory is used only for a doctor's own agenda with a fixed format. When the
        ''' file read fails, the text it returned is passed back as the error message.
        ''' </summary>
        Private Shared Function ObtemTextoFormatoPreConsultaAgendamento(ByVal nomeAgenda As String, ByVal nomeFormato As String, ByVal usaFormatoFixo As Boolean, ByRef msgErro As String) As DataTable
            Dim DiretorioPrivado As Boolean = False
            Dim EhMedico As Boolean = False
            Dim CodMedico As Integer = 0

            Dim textoArquivo As String = ""

            Try
                If IsUsuarioMedico(nomeAgenda) Then
                    EhMedico = True
                    CodMedico = GetCodMedicoByNomeUsuario(nomeAgenda, dtGeralMedicos)
                End If

                If EhMedico AndAlso usaFormatoFixo Then
                    DiretorioPrivado = True
                Else
                    DiretorioPrivado = False
                End If

                If utilArquivos.GetTextoFormatoHistoricoFromFile(CodMedico, nomeAgenda, nomeFormato, 0, DiretorioPrivado, "", textoArquivo) Then

                    'verificando se tem campo Check e deve transformar o formato usado em campo html
                    Dim ArquivoTratado As String = ExisteAtributoCheckNoFormato(DiretorioPrivado, nomeAgenda, textoArquivo)

                    Dim textoFormato As String = ""
                    ' ExisteAtributoCheckNoFormato returns "" when the attribute table cannot be
                    ' opened or an error occurs; the raw file text is used then.
                    If ArquivoTratado <> "" Then
                        textoFormato = ArquivoTratado
                    Else
                        textoFormato = textoArquivo
                    End If

                    Dim dtFormato As New DataTable
                    If MontaFormatoAsDataTable(textoFormato, dtFormato, msgErro) = False Then
                        Return Nothing
                    Else
                        If dtFormato Is Nothing Then
                            msgErro = "Não foi possível montar DataTable a partir do arquivo de formato. CodErro: 444"
                            Return Nothing
                        End If
                        Return dtFormato
                    End If
                Else
                    msgErro = textoArquivo
                    Return Nothing
                End If
            Catch ex As Exception
                msgErro = ex.Message
            End Try

            Return Nothing

        End Function

        ''' <summary>
        ''' Rewrites a format text so that each line whose attribute is registered with TipoAtributo
        ''' 3 is prefixed with "CHK". Example: "G&gt;&gt;" &amp; vbTab &amp; "PA" &amp; vbTab &amp;
        ''' "..." becomes "CHKG&gt;&gt;..." when PA has that type, and it still counts as a grid,
        ''' because its Tipo still contains "G&gt;&gt;". Blank lines are dropped and the rest is
        ''' rejoined with vbCrLf. Returns "" if the table cannot be opened or anything throws.
        ''' </summary>
        Private Shared Function ExisteAtributoCheckNoFormato(ByVal DiretorioPrivado As Boolean, ByVal Usuario As String, ByVal TextoArquivo As String) As String
            Try

                Dim atributoCheck As String = ""
                Dim Diretorio As String = ""
                Dim TextoRetorno As String = ""
                ' The private attribute table lives in a folder named after the user under DADOS.
                Diretorio = IIf(DiretorioPrivado = True, Globals.DiretorioSistema & "\DADOS\" & Usuario & "\", Globals.DiretorioSistema & "\DADOS\")

                If AbreArquivoAtributo(DiretorioPrivado, Diretorio) Then

                    For Each Linha As String In TextoArquivo.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
                        If Linha.Trim = "" Then Continue For

                        atributoCheck = ""

                        Dim Splited As String() = Linha.Split(vbTab)
                        If UBound(Splited) >= 1 Then

                            atributoCheck = Splited(1).Trim

                            If atributoCheck <> "" Then
                                Dim oAtributo As New DoctorsOffice.Util.Orms.ClasseORMAtributo
                                ' Quotes in the name are doubled before it goes into the filter
                                ' literal, so O'X becomes O''X.
                                If dbAtributo.GetByFilter(oAtributo, True, 0, "*", "NOMEATRIBUTO='" & Replace(atributoCheck, "'", "''") & "'", "", -1) Then
                                    If oAtributo IsNot Nothing Then
                                        If oAtributo.TipoAtributo = 3 Then
                                            Dim atrCheck As String = ""
                                            atrCheck = "CHK" & Linha
                                            Linha = atrCheck
                                        End If
                                    End If
                                End If
                            End If

                        End If

                        TextoRetorno &= Linha & vbCrLf

                    Next

                    FechaArquivoAtributo()
                End If

                Return TextoRetorno
            Catch ex As Exception
            End Try

            Return ""
        End Function

        Public Shared Function PreConsultaRespondida(ByVal CodigoMedico As Integer, ByVal CodigoPaciente As Integer, ByVal dataPreConsulta As String, ByVal nomeFormato As String) As Boolean
            Dim atributo As String, dataInvertida As String
            Dim colPreConsulta As Collection

            Try
                If AbreArquivoPreConsulta() = False Then Return False

                atributo = ""
                dataInvertida = ""

                atributo = "@" & nomeFormato.Replace(".con", "")
                dataInvertida = Global.ZenleTro.UString.DataInvertida(dataPreConsulta)

                colPreConsulta = New Collection

                If dbPreConsulta.GetByFilter(colPreConsulta, True, 0, "*", "CODPACIENTE=" & CodigoPaciente.ToString & " AND " & "DATACONSULTA='" & Replace(dataInvertida, "'", "''") & "'", "CODMEDICO=" & CodigoMedico.ToString, -1) Then
                    If colPreConsulta.Count > 0 Then
                        Dim oPreConsulta As DoctorsOffice.Util.Orms.ClasseORMPreConsulta
                        For Each oPreConsulta In colPreConsulta
                            ' Only an exact attribute match counts; any one matching row is
                            ' enough.
                            If oPreConsulta.Atributo = atributo Then
                                Return True
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception

            Finally
                FechaArquivoPreConsulta()
            End Try

            Return False
        End Function

        ''' <summary>
        ''' Returns the FormatoPreConsulta of the TipoAtendimento row with this code, or "" for an
        ''' empty code, a missing row or an error. AbreArquivoTipoAtendimento reuses the object
        ''' while it still has a table.
        ''' </summary>
        Public Shared Function ObterFormatoPreConsultaTipoAtendimento(ByVal TipoAtendimento As String) As String
            Try
                If TipoAtendimento = "" Then Return ""
                If Not AbreArquivoTipoAtendimento() Then Return ""

                Dim oTipAtend As New DoctorsOffice.Util.Orms.ClasseORMTipoAtendimento

                If dbTipoAtendimento.GetByFilter(oTipAtend, True, 0, "*", "TIPOATENDIMENTO='" & Replace(TipoAtendimento, "'", "''") & "'", "", -1) Then
                    If oTipAtend IsNot Nothing Then
                        Return oTipAtend.FormatoPreConsulta
                    End If
                End If
            Catch ex As Exception
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Builds, for an agenda and a patient, the pre-consultation headings the patient can
        ''' answer. By the code, the fields are agenda;patient code;appointment code;date. A
        ''' non-empty appointment code other than "0" selects the booking by CODAGENDAMENTO and
        ''' makes the date optional; otherwise date and patient select it. Each rejected input gets
        ''' a 400 JSON reply, and a result gets 200. If no booking row is found, the function
        ''' returns Nothing.
        ''' </summary>
        Public Shared Function GetCabPreConsultasDisponiveisAgendamento(ByVal params() As String, ByRef msgErro As String) As Byte()
            Dim NomeAgenda As String = ""
            Dim Data As String = ""

            Dim CodPaciente As String = ""
            Dim CodPacienteInt As Integer = 0

            Dim CodAgendamento As String = ""
            Dim CodAgendamentoInt As Integer = 0

            Dim AgendaUsaCodAgendamento As Boolean = False

            Try
                '[NOME DA AGENDA] ; [CODIGO DO PACIENTE] ; [DATAS LIVRES INICIAIS] ; [DATAS LIVRES FINAIS]
                If params.Length < 4 Then
                    LastEventDescription = "Quantidade de parametros incorreto"
                    LastEventHadError = True
                    Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Quantidade de parametros incorreto")))
                End If

                'pegando o parametro com o nome da agenda
                NomeAgenda = params(0)?.ToString.ToUpper

                'Se existir valor para o codigo do paciente, tenta transforma para Integer 
                'Se não conseguir tranforma, deixa codPaciente = 0, ou seja, não soube qual codigo do paciente 
                CodPaciente = params(1)
                ' The patient code must parse as an Int32 even on the appointment-code path,
                ' because it is also passed to PreConsultaRespondida.
                If Int32.TryParse(CodPaciente, CodPacienteInt) = False Then
                    LastEventDescription = "Codigo de paciente incorreto"
                    LastEventHadError = True
                    Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Codigo de paciente incorreto")))
                Else

                End If

                If NomeAgenda = "" Then
                    LastEventDescription = "Nome da agenda vazio"
                    LastEventHadError = True
                    Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Nome da agenda vazio")))
                End If

                'Aqui faz a verificacao do cod agendamento
                CodAgendamento = params(2)

                ' "" and "0" both mean that no appointment code was given.
                If CodAgendamento <> "" AndAlso CodAgendamento <> "0" Then
                    If Not Int32.TryParse(CodAgendamento, CodAgendamentoInt) Then
                        LastEventDescription = "Problema para converter o codigo de agendamento"
                        LastEventHadError = True
                        Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Problema para converter o codigo de agendamento")))
                    Else
                        AgendaUsaCodAgendamento = True
                    End If
                End If
                'Se usa cod de agendamento não verificaremos mais se existe data, verificaremos apenas o cod agendamento

                Data = params(3)
                If Data = "" AndAlso AgendaUsaCodAgendamento = False Then
                    LastEventDescription = "Não informada data"
                    LastEventHadError = True
                    Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Não informada data")))
                Else

                End If

                ' Only a non-empty date is normalized, before it is used in the SQL text and
                ' stored in the reply.
                If Data <> "" Then
                    Data = Global.ZenleTro.UString.DataNormal(Data)
                End If

                'verificar se a agenda é usada com o cadastro de pre consulta 
                If AgendaUsaPreConsulta(NomeAgenda) = False Then
                    LastEventDescription = "Agenda não usa pré-consulta"
                    LastEventHadError = True
                    Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Agenda não usa pré-consulta")))
                End If

                'Como a agenda usa pre consulta verifica-se na tabela da agenda, se existe agendamento para o dia 
                'em questão para o pacientes em questão, tendo como base apenas o codAgendamento! (Se usarmos essa funcionalidade)
                If Not NomeAgendaValidoParaTabela(NomeAgenda) Then
                    LastEventDescription = "Nome da agenda inválido"
                    LastEventHadError = True
                    Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Nome da agenda inválido")))
                End If

                Dim SQLAgenda As String = ""

                'Verificando se o Cod de Agendamento é usado
                If AgendaUsaCodAgendamento Then
                    ' CodAgendamento reaches this point only after Int32.TryParse accepted it.
                    SQLAgenda = "select * from AGENDA_" & NomeAgenda.ToUpper & " where CODAGENDAMENTO=" & CodAgendamento
                Else
                    'consultando o agendamento
                    SQLAgenda = "select * from AGENDA_" & NomeAgenda.ToUpper & " where DATA='" & Replace(Data, "'", "''") & "' AND CODPACIENTE=" & CodPaciente
                End If

                ' Created once on the shared cmd and reused by later calls.
                If dbAgendaMedica Is Nothing Then
                    dbAgendaMedica = New CALROLIA.DAL.dalAgendaMedica(cmd)
                Else
                    'usando a mesma conexão 
                End If

                'consultando dados no banco para a agenda passada 
                Dim dtAgenda As DataTable = dbAgendaMedica.dbSelectToDataTable(SQLAgenda)
                Dim codPacienteAgenda As String = ""

                'verificando se tem codigo de paciente retornado da consulta para atribuição da variavel codPacienteAgenda
                Dim codPacienteAgendaInt As Integer = 0
                If dtAgenda IsNot Nothing AndAlso dtAgenda.Rows.Count > 0 Then
                    ' Only the first booking row's CODPACIENTE decides whether the patient has a
                    ' record; an empty value produces the 400 "no record" reply.
                    codPacienteAgenda = dtAgenda.Rows(0)("CODPACIENTE")?.ToString
                    If codPacienteAgenda <> "" Then

                        Dim dtRetorno As New DataTable
                        dtRetorno.Columns.Add("NomeAgenda", GetType(String))
                        dtRetorno.Columns.Add("NomeMedico", GetType(String))
                        dtRetorno.Columns.Add("TipoAtendimento", GetType(String))
                        dtRetorno.Columns.Add("DescricaoTipoAtendimento", GetType(String))
                        dtRetorno.Columns.Add("Data", GetType(String))
                        dtRetorno.Columns.Add("CodigoAgendamento", GetType(String))
                        dtRetorno.Columns.Add("Formato", GetType(String))
                        dtRetorno.Columns.Add("FormatoFixo", GetType(String))
                        dtRetorno.Columns.Add("Respondida", GetType(String))
                        dtRetorno.Columns.Add("CodPaciente", GetType(String))
                        dtRetorno.Columns.Add("CodMedico", GetType(String))

                        Dim NomeMedico As String = ""
                        NomeMedico = ObtemNomeProfissionalAgenda(NomeAgenda)

                        'Aqui começamos a preencher o datatable de retorno de acordo com a leitura de formato da agenda ou por tipo de atendimento...
                        'Verifica se tem formato fixo para a agenda, se sim, as consultas acontecem a partir do formato fixo 
                        Dim FormatoFixo As String = ""
                        FormatoFixo = ObtemFormatoFixoAgenda(NomeAgenda)

                        Dim preconsRespondida As Boolean = False

                        ' With a fixed format, a single row is produced for the booking, whatever
                        ' its types. Without one, each booking row yields a row whose formats come
                        ' from its attendance types.
                        If FormatoFixo <> "" Then

                            ' PreConsultaRespondida receives the name without ".con" here and with
                            ' ".con" in the per-type branch. It strips ".con" itself, so both
                            ' branches look up the same attribute.
                            preconsRespondida = PreConsultaRespondida(ObtemCodigoProfissionalAgenda(NomeAgenda), CodPacienteInt, Data, FormatoFixo)

                            Dim oAgendaMedica As New CALROLIA.Model.mdlAgendaMedica(dtAgenda.Rows(0))
                            Dim Tipo As String = ""

                            If oAgendaMedica IsNot Nothing Then
                                ' Tipo holds '/'-separated attendance codes. "1/3" becomes the
                                ' description of 1, then ';', then the description of 3, then ';'.
                                Dim vetTipo() As String = oAgendaMedica.Tipo.Split("/"c)
                                For Each t As String In vetTipo
                                    Tipo &= ObtemDescricaoTipoAtendimento(t.Trim) & ";"
                                Next
                            End If

                            FormatoFixo = FormatoFixo & ".con"

                            Dim drFmt As DataRow = dtRetorno.NewRow
                            drFmt("NomeAgenda") = NomeAgenda
                            drFmt("NomeMedico") = NomeMedico
                            drFmt("TipoAtendimento") = oAgendaMedica.Tipo
                            drFmt("DescricaoTipoAtendimento") = Tipo
                            drFmt("Data") = Data
                            ' Fixed-format rows carry no appointment code.
                            drFmt("CodigoAgendamento") = ""
                            drFmt("Formato") = FormatoFixo.Replace(".con", "")
                            ' Boolean values assigned to these String columns are stored as "True"
                            ' or "False".
                            drFmt("FormatoFixo") = True
                            drFmt("Respondida") = preconsRespondida
                            drFmt("CodPaciente") = codPacienteAgenda
                            drFmt("CodMedico") = ObtemCodigoProfissionalAgenda(NomeAgenda).ToString
                            dtRetorno.Rows.Add(drFmt)
                            drFmt = Nothing

                        Else

                            For Each rowAgenda As DataRow In dtAgenda.Rows
                                'Cria o obj de agenda com base no datarow da agenda pesquisada
                                Dim oAgenda As New CALROLIA.Model.mdlAgendaMedica(rowAgenda)

                                If oAgenda IsNot Nothing Then
                                    'Pega a propriedade Tipo do objeto oAgenda e separa pelo caracter "/"
                                    Dim vetTipoAgenda() As String = oAgenda.Tipo.Split("/"c)

                                    'geral
                                    Dim drFmt As DataRow = dtRetorno.NewRow
                                    drFmt("NomeAgenda") = NomeAgenda
                                    drFmt("NomeMedico") = NomeMedico
                                    drFmt("TipoAtendimento") = oAgenda.Tipo
                                    drFmt("Data") = Data
                                    drFmt("CodigoAgendamento") = oAgenda.CodAgendamento.ToString
                                    drFmt("FormatoFixo") = False
                                    drFmt("CodPaciente") = codPacienteAgenda
                                    drFmt("CodMedico") = ObtemCodigoProfissionalAgenda(NomeAgenda).ToString

                                    ' Each attendance type appends its description plus a space,
                                    ' and its format name plus a comma. So types "1/2", where only
                                    ' type 1 has format FMT, give Formato "FMT,,". Respondida is
                                    ' overwritten for each type and keeps the answer for the last
                                    ' one.
                                    For Each atend As String In vetTipoAgenda

                                        'Faz a obtencao da string com nome do formato de acordo com o TipoAtendimento
                                        'Caso não tenha tratamento para o TipoAtendimento, não atribui nada ao Formato 
                                        FormatoFixo = ObterFormatoPreConsultaTipoAtendimento(atend.Trim)
                                        If FormatoFixo <> "" Then
                                            FormatoFixo = FormatoFixo & ".con"
                                        End If

                                        ' A type without a configured format passes "", which
                                        ' searches for the attribute "@".
                                        preconsRespondida = PreConsultaRespondida(ObtemCodigoProfissionalAgenda(NomeAgenda), CodPacienteInt, Data, FormatoFixo)

                                        drFmt("DescricaoTipoAtendimento") += ObtemDescricaoTipoAtendimento(atend.Trim) & " "
                                        drFmt("Formato") += FormatoFixo.Replace(".con", "") & ","
                                        drFmt("Respondida") = preconsRespondida
                                    Next

                                    dtRetorno.Rows.Add(drFmt)
                                    drFmt = Nothing
                                End If
                            Next
                        End If

                        ' The table is serialized to a JSON string first, and that string becomes
                        ' the third field of RetornoComum, so the client must decode the data
                        ' field a second time.
                        Dim stringJason As String = Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String, String)(200, "success.", Newtonsoft.Json.JsonConvert.SerializeObject(dtRetorno)))

                        Return System.Text.Encoding.UTF8.GetBytes(stringJason)

                    Else
                        Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Paciente agendado não possui ficha")))
                    End If
                End If

            Catch ex As Exception
                LastEventDescription = ex.Message
                LastEventHadError = True
                Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: " & ex.Message)))
            End Try

            Return Nothing

        End Function

        ''' <summary>
        ''' Returns the parsed format tables a patient must fill for a booking, as a JSON dictionary
        ''' from format name (without ".con") to the table built by MontaFormatoAsDataTable. A fixed
        ''' agenda format yields one entry, and a failure to read it gives a 400. Otherwise the
        ''' booking is found as in GetCabPreConsultasDisponiveisAgendamento, and each type with a
        ''' configured format adds an entry; formats that fail to load are skipped. The fields are
        ''' in the same order.
        ''' </summary>
        Public Shared Function GetFormatoPreConsultaAgendamento(ByVal params() As String, ByRef msgErro As String) As Byte()
            Dim NomeAgenda As String = ""
            Dim Data As String = ""

            Dim CodPaciente As String = ""
            Dim CodPacienteInt As Integer = 0

            Dim CodAgendamento As String = ""
            Dim CodAgendamentoInt As Integer = 0

            Dim AgendaUsaCodAgendamento As Boolean = False

            Try
                If params.Length < 4 Then
                    LastEventDescription = "Quantidade de parametros incorreto"
                    LastEventHadError = True
                    Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Quantidade de parametros incorreto")))
                Else
                    ' The name is not upper-cased here; ToUpper is applied where it becomes part
                    ' of the table name.
                    NomeAgenda = params(0)

                    'Se exitir valor para o codigo do paciente, tenta transforma para Integer 
                    'Se não conseguir tranforma, deixa codPaciente = 0, ou seja, não soube qual codigo do paciente 
                    CodPaciente = params(1)
                    If Int32.TryParse(CodPaciente, CodPacienteInt) = False Then
                        LastEventDescription = "Codigo de paciente incorreto"
                        LastEventHadError = True
                        Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Codigo de paciente incorreto")))
                    End If

                    If NomeAgenda = "" Then
                        LastEventDescription = "Nome da agenda vazio"
                        LastEventHadError = True
                        Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Nome da agenda vazio")))
                    End If

                    'Aqui faz a verificacao do cod agendamento
                    CodAgendamento = params(2)

                    If CodAgendamento <> "" AndAlso CodAgendamento <> "0" Then
                        If Not Int32.TryParse(CodAgendamento, CodAgendamentoInt) Then
                            LastEventDescription = "Problema para converter o codigo de agendamento"
                            LastEventHadError = True
                            Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Problema para converter o codigo de agendamento")))
                        Else
                            'Conseguiu converter o Codigo de Agendamento de String para Int32
                            AgendaUsaCodAgendamento = True
                        End If
                    End If
                    'Se usa cod de agendamento não verificaremos mais se existe data, verificaremos apenas o cod agendamento

                    Data = params(3)
                    If Data = "" AndAlso AgendaUsaCodAgendamento = False Then
                        LastEventDescription = "Não informada data"
                        LastEventHadError = True
                        Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Não informada data")))
                    Else

                    End If
                End If

                'verificar se a agenda é usada com o cadastro de pre consulta 
                If AgendaUsaPreConsulta(NomeAgenda) = False Then
                    LastEventDescription = "Agenda não usa pré-consulta"
                    LastEventHadError = True
                    Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Agenda não usa pré-consulta")))
                End If

                Dim FormatoFixo As String = ""
                'Cria estrutura de dicionario para armazenar o formato seguido do datatable com o formato lido 
                Dim dictFormato As New Dictionary(Of String, DataTable)
                FormatoFixo = ObtemFormatoFixoAgenda(NomeAgenda)

                If FormatoFixo <> "" Then

                    FormatoFixo = FormatoFixo & ".con"
                    ' Passing True lets a doctor's own agenda read its fixed format from the
                    ' private directory.
                    Dim dtFormato As DataTable = ObtemTextoFormatoPreConsultaAgendamento(NomeAgenda, FormatoFixo, True, msgErro)

                    If dtFormato Is Nothing Then
                        LastEventDescription = "Problema para obter formato pré-consulta - " & msgErro
                        LastEventHadError = True
                        Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Problema para obter formato pré-consulta - " & msgErro)))
                    End If

                    ' Stored without ".con" to match the Formato values sent by
                    ' GetCabPreConsultasDisponiveisAgendamento.
                    dictFormato.Add(FormatoFixo.Replace(".con", ""), dtFormato)

                Else
                    'se não tem formato fixo, faremos a leitura dos formatos de preconsulta realizados para o paciente 
                    'na data indicada/atual (yyyyMMdd)

                    'Como a agenda usa pre consulta verifica-se na tabela da agenda, se existe agendamento para o dia 
                    'em questão para o pacientes em questão, tendo como base apenas o codAgendamento! (Se usarmos essa funcionalidade)
                    If Not NomeAgendaValidoParaTabela(NomeAgenda) Then
                        LastEventDescription = "Nome da agenda inválido"
                        LastEventHadError = True
                        Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Nome da agenda inválido")))
                    End If

                    Dim SQLAgenda As String = ""

                    'Verificando se o Cod de Agendamento é usado
                    If AgendaUsaCodAgendamento Then
                        SQLAgenda = "select * from AGENDA_" & NomeAgenda.ToUpper & " where CODAGENDAMENTO=" & CodAgendamento
                    Else
                        'consultando o agendamento
                        SQLAgenda = "select * from AGENDA_" & NomeAgenda.ToUpper & " where DATA='" & Replace(Data, "'", "''") & "' AND CODPACIENTE=" & CodPaciente
                    End If

                    If dbAgendaMedica Is Nothing Then
                        dbAgendaMedica = New CALROLIA.DAL.dalAgendaMedica(cmd)
                    Else
                        'usando a mesma conexão 
                    End If

                    'consultando dados no banco para a agenda passada 
                    Dim dtAgenda As DataTable = dbAgendaMedica.dbSelectToDataTable(SQLAgenda)

                    If dtAgenda IsNot Nothing AndAlso dtAgenda.Rows.Count > 0 Then

                        ' Only the first booking row is used; each of its '/'-separated types may
                        ' map to a format.
                        Dim oAgenda As New CALROLIA.Model.mdlAgendaMedica(dtAgenda.Rows(0))

                        If oAgenda IsNot Nothing Then

                            Dim vetTipoAgenda() As String = oAgenda.Tipo.Split("/"c)

                            For Each t As String In vetTipoAgenda

                                FormatoFixo = ObterFormatoPreConsultaTipoAtendimento(t.Trim)

                                'faz a leitura do arquivo .con 
                                If FormatoFixo <> "" Then

                                    FormatoFixo = FormatoFixo & ".con"
                                    Dim dtFormato As DataTable = ObtemTextoFormatoPreConsultaAgendamento(NomeAgenda, FormatoFixo, False, msgErro)

                                    If dtFormato IsNot Nothing Then
                                        ' Unlike Add, the indexer overwrites when two types share
                                        ' a format, so a shared format gives a single entry and no
                                        ' exception.
                                        dictFormato(FormatoFixo.Replace(".con", "")) = dtFormato
                                    End If

                                    dtFormato = Nothing

                                End If

                            Next

                        End If
                    End If

                End If

                ' Serialized twice, as in the heading builder. When no booking or no format is
                ' found, the empty dictionary is still sent with 200.
                Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String, String)(200, "success.", Newtonsoft.Json.JsonConvert.SerializeObject(dictFormato))))

            Catch ex As Exception
                LastEventDescription = "Error - " & ex.Message
                LastEventHadError = True
                Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Error - " & ex.Message)))
            End Try

        End Function

        ''' <summary>
        ''' Lists a patient's stored pre-consultation lines for a date, optionally for one doctor,
        ''' each with the professional's name and user added. Fields: date;patient code;doctor code.
        ''' Validation errors return 400 and set only msgErro. A failed table open, and any
        ''' exception, falls through to the final 500 reply.
        ''' </summary>
        Public Shared Function BuscaPreConsulta(ByVal vetParametros() As String, ByRef msgErro As String) As Byte()
            Dim colPreConsulta As New Collection
            Dim CodPaciente As Integer
            Dim CodMedico As Integer
            Dim Data As Date
            Dim SQLWhere As String
            Dim WhereMedico As String

            Try

                '%SETBUSCAPRECONSULTA;[DATA];[CODPACIENTE];[CODMEDICO]
                If vetParametros.Length < 3 Then
                    LastEventDescription = "Quantidade de parametros incorreto"
                    LastEventHadError = True
                    Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Quantidade de parametros incorreto")))
                Else

                    CodPaciente = 0
                    CodMedico = 0

                    If Not DoctorsOffice.Util.Utils.utilGeral.getDataNormalParse(vetParametros(0), Data) Then
                        msgErro = "Data da Pre Consulta não informada ou inválida"
                        Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Data da Pre Consulta não informada ou inválida")))
                    End If

                    ' The patient code must be a positive integer; zero and negative values are
                    ' rejected.
                    If Not Int32.TryParse(vetParametros(1), CodPaciente) OrElse Not CodPaciente > 0 Then
                        msgErro = "Codigo do paciente não informado ou inválido"
                        Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: Codigo do paciente não informado ou inválido")))
                    End If

                    ' A missing or non-numeric doctor code means no doctor filter is applied.
                    If Not Int32.TryParse(vetParametros(2), CodMedico) Then
                        CodMedico = 0
                    End If

                    ' Dates are compared as yyyyMMdd text, the form InsertNewPreConsulta writes.
                    SQLWhere = "CODPACIENTE = " & CodPaciente.ToString & " AND DATACONSULTA='" & Data.ToString("yyyyMMdd") & "'"

                    WhereMedico = ""
                    If CodMedico > 0 Then
                        WhereMedico = "CODMEDICO = " & CodMedico.ToString
                    End If

                    If AbreArquivoPreConsulta() = False Then
                        LastEventDescription = "Não foi possível acessar o banco de dados no momento."
                        LastEventHadError = True
                        msgErro = LastEventDescription
                    Else
                        Try
                        If dbPreConsulta.GetByFilter(colPreConsulta, True, 0, "*", SQLWhere, WhereMedico, 0) Then
                            If colPreConsulta.Count > 0 Then
                                Dim oPreConsulta As DoctorsOffice.Util.Orms.ClasseORMPreConsulta
                                oPreConsulta = New DoctorsOffice.Util.Orms.ClasseORMPreConsulta
                                Dim dt As New DataTable

                                'criar a tabela
                                Dim vetNomeColunas() As String = oPreConsulta.ObtemMembros(-1)
                                For Each Coluna As String In vetNomeColunas
                                    dt.Columns.Add(Coluna)
                                Next

                                'como serão usadas colunas de retorno que não estão no orm ClasseORMPreConsulta será usado...
                                dt.Columns.Add("NOMEPROFISSIONAL")
                                dt.Columns.Add("USUARIO")

                                Dim by As Short = 0

                                ' A separate command on Principal.Cn serves the professional
                                ' lookup. The whole professional list is loaded once and searched
                                ' by CodProfissional for each line.
                                Dim BtrvCmd As New Global.PribeVio.BtrvCommand("", Principal.Cn)
                                Dim dalProfissional As New CALROLIA.DAL.dalProfissional(BtrvCmd)

                                Dim listaMedicos As List(Of CALROLIA.Model.mdlProfissional)
                                listaMedicos = dalProfissional.dbGetAll

                                Dim moMedico As CALROLIA.Model.mdlProfissional

                                'substituindo linha da preconsulta por uma com informaçẽos complementares extraidas da estrutura de preconsulta, sendo as principais delas;
                                'NOMEPROFISSIONAL
                                'USUARIO 
                                For Each oPreConsulta In colPreConsulta
                                    If by <> oPreConsulta.CodMedico Then moMedico = listaMedicos.Find(Function(X) X.CodProfissional = oPreConsulta.CodMedico)
                                    Dim dr As DataRow = dt.NewRow
                                    dr("CodPaciente") = oPreConsulta.CodPaciente
                                    dr("DataConsulta") = oPreConsulta.DataConsulta
                                    dr("Atributo") = oPreConsulta.Atributo
                                    dr("Observacao") = oPreConsulta.Observacao
                                    dr("PosLinha") = oPreConsulta.PosLinha
                                    dr("PosicaoPreConsultaDia") = oPreConsulta.PosicaoPreConsultaDia
                                    dr("CodMedico") = oPreConsulta.CodMedico
                                    dr("CodLinhaPreCons") = oPreConsulta.CodLinhaPreCons
                                    dr("CodPreConsDia") = oPreConsulta.CodPreConsDia
                                    dr("PreCons") = oPreConsulta.PreCons
                                    ' When no professional matches, the two extra columns stay
                                    ' empty.
                                    If moMedico IsNot Nothing Then
                                        dr("NOMEPROFISSIONAL") = moMedico.NomeProfissional
                                        dr("USUARIO") = moMedico.Usuario
                                    Else
                                        'não causa nada, o retorno do NomeProfissional e Usuario vai conter em branco "" 
                                    End If
                                    dt.Rows.Add(dr)
                                Next

                                Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String, String)(200, "success.", Newtonsoft.Json.JsonConvert.SerializeObject(dt))))

                            Else
                                ' No stored lines is still a success, with an empty table.
                                Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String, String)(200, "success.", Newtonsoft.Json.JsonConvert.SerializeObject(New DataTable))))
                            End If
                        Else
                            msgErro = dbPreConsulta.LastErrorDescription
                            Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(400, "Erro: " & msgErro)))
                        End If

                        Finally
                            ' Closes the pre-consultation table on every path out of this block,
                            ' including returns and exceptions.
                            FechaArquivoPreConsulta()
                        End Try
                    End If

                End If
            Catch ex As Exception
                LastEventDescription = "Erro: " & ex.Message
                LastEventHadError = True
                msgErro = LastEventDescription
            End Try

            Return System.Text.Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(New RetornoComum(Of Integer, String)(500, "Erro: " & msgErro)))

        End Function

        ''' <summary>
        ''' Validates and stores a new pre-consultation. Fields: doctor code;patient code;date;JSON
        ''' list of mdlPreConsulta lines, with at least five fields present. The doctor code must be
        ''' non-zero and pass isMedicoPermitidoInsertHistorico, the patient code must be non-zero,
        ''' the date must parse and the list must not be empty. Each line becomes a
        ''' ClasseORMPreConsulta saved by SalvarLinhasPreConsulta; False comes back with a message
        ''' in msgRetorno.
        ''' </summary>
        Private Shared Function InsertNewPreConsulta(ByVal vetParametros() As String, ByRef msgRetorno As String) As Boolean
            Dim CodigoMedico As Integer = 0
            Dim CodigoPaciente As Integer = 0
            Dim dataPrecons As DateTime
            Dim LinhasPreCons As New List(Of CALROLIA.Model.mdlPreConsulta) 'DE ACORDO COM A QUANTIDADE DE LINHAS NA FICHA PARA O DIA DE HOJE
            Dim LinhasPreConsBtrv As New List(Of DoctorsOffice.Util.Orms.ClasseORMPreConsulta) 'DE ACORSO COM A QUANTIDADE DE LINHAS QUE EXISTEM HOJE
            Dim dtPreCons As DataTable
            Dim sql As String = ""

            Try
                If vetParametros.Length < 5 Then
                    msgRetorno = "Quantidade de parâmetros incorreta"
                    Return False 'Quantidade de parâmetros incorreta
                End If

                'vetorParametros(0) = (CODMEDICO) Codigo do Médico
                'vetorParametros(1) = (CODPACIENTE) Codigo do Paciente
                'vetorParametros(2) = (DATACONSULTA) Data da Pre Consulta
                'vetorParametros(3) = LinhasPreCons vindo de XML e Passado para json 

                'PASSO 1 - VERIFICAR SE O CODIGO MEDICO É VÁLIDO E EXISTE 
                Dim strCodMedico As String = vetParametros(0)
                Dim CodMedicoAux As Integer = 0

                If Int32.TryParse(strCodMedico, CodMedicoAux) = False Then
                    msgRetorno = "Codigo Médico inválido"
                    Return False
                End If

                If CodMedicoAux = 0 Then
                    msgRetorno = "Codigo Médico inválido ou não informado"
                    Return False
                End If

                If Not isMedicoPermitidoInsertHistorico(CodMedicoAux) Then
                    msgRetorno = "Este usuário não tem permissão para Inserir Históricos"
                    Return False
                Else
                    'Usuario é Medico e Tem permissão!... 
                    CodigoMedico = CodMedicoAux
                End If

                'PASSO 2 - VERIFICAR SE O CODIGO PACIENTE É VÁLIDO E EXISTE 
                Dim codpacientestr As String = vetParametros(1).Trim

                If Int32.TryParse(codpacientestr, CodigoPaciente) = False Then
                    'Erro, não foi possível converter de string para integer
                    msgRetorno = "Codigo Paciente inválido ou não informado"
                    Return False
                End If

                If CodigoPaciente = 0 Then
                    'Erro, o codigo do pacient não foi informado
                    msgRetorno = "Codigo Paciente inválido ou não informado"
                    Return False
                End If

                'PASSO 3 - VERIFICAR SE A DATA INFORMADA É VÁLIDA 
                If Not DoctorsOffice.Util.Utils.utilGeral.getDataNormalParse(vetParametros(2), dataPrecons) Then
                    msgRetorno = "Data da Pre Consulta não informada ou inválida"
                    Return False
                End If

                ' Malformed JSON throws here and ends in the general catch as "erro geral: ...".
                LinhasPreCons = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of CALROLIA.Model.mdlPreConsulta))(vetParametros(3))

                If LinhasPreCons Is Nothing OrElse LinhasPreCons.Count <= 0 Then
                    msgRetorno = "Quantidade de linhas de histórico insuficiente"
                    Return False
                End If

                'PASSO 6 - Verifica se existe historico para hoje no pixel ... 
                'No caso é obtida a coluna preconsdia para as linhas já inseridas incorrendo em alguma suposição de 
                'quais não foram inseridas ...

                'Obtem o codigo da pre consulta vigente para o dia e o paciente ...
                Dim sqlInicioPreConsDia As String = "SELECT " &
                    "CodPaciente,DataConsulta,Atributo,Observacao,PosLinha," &
                    "PosicaoPreConsultaDia,CodLinhaPreCons,CodPreConsDia " &
                    "FROM PRECONSULTA WHERE " &
                    "CODPACIENTE=@CODPACIENTE AND " &
                    "DATACONSULTA='@DATACONSULTA'"

                'Copiado de RegistrarNovoHistoricoCliente
                dtPreCons = CALROLIA.DAL.dalGenerics.getDataTableFromSQL(sqlInicioPreConsDia.Replace("@CODPACIENTE", codpacientestr).Replace("@DATACONSULTA", dataPrecons.ToString("yyyyMMdd")))

                ' Holds the highest CodPreConsDia already stored for this patient and date among
                ' lines whose Atributo contains "@". New pre-consultations are numbered after it,
                ' and it stays 0 when none exist.
                Dim PreConsDia As Integer = 0

                If dtPreCons IsNot Nothing AndAlso dtPreCons.Rows.Count > 0 Then

                    For Each drEx As DataRow In dtPreCons.Rows
                        Dim pcd As Integer = 0
                        ' The stored date is accepted in dd/MM/yyyy, yyyy/MM/dd or yyyyMMdd text
                        ' form. A non-numeric CodPreConsDia throws and ends in the general error.
                        If drEx("Atributo").ToString.Contains("@") Then 'é uma linha que tem codigo pre consulta
                            'Verifica se é da data pesquisada, caso não seja, apenas passa...
                            If drEx("CodPaciente").ToString = CodigoPaciente.ToString AndAlso
                                (drEx("DataConsulta").ToString.Contains(dataPrecons.ToString("dd/MM/yyyy")) Or
                                 drEx("DataConsulta").ToString.Contains(dataPrecons.ToString("yyyy/MM/dd")) Or
                                 drEx("DataConsulta").ToString.Contains(dataPrecons.ToString("yyyyMMdd"))) Then

                                pcd = Convert.ToInt32(drEx("CodPreConsDia").ToString)

                                If pcd > PreConsDia Then PreConsDia = pcd

                            Else
                                'Não são da data informada ...
                            End If
                        Else
                            'A linha é uma linha de histórico normal! não entendeu a logica.... Existe uma linha de historico em uma pre cons já existente!
                            'Conclusão: teremos linhas inseridas sem pre consulta

                        End If
                    Next

                End If

                Dim pos As Integer = 0
                'Cada historico inserido fica atributo a pre consulta dia de hoje...

                For Each PreConsObj As CALROLIA.Model.mdlPreConsulta In LinhasPreCons
                    ' Each line whose attribute contains "@" starts a new pre-consultation and
                    ' raises the counter, and the lines after it share its number. Example: with a
                    ' stored maximum of 2 and new attributes "@A","X","Y","@B","Z", the lines get
                    ' 3,3,3,4,4; lines before the first "@" keep 2.
                    If PreConsObj.ATRIBUTO.Contains("@") Then PreConsDia += 1

                    'Aqui faremos a "marmelada" para garantir que salvamos todo o historico juntos de acordo com o dia e o médico ... 
                    'criar um orm para os dados da pre consulta 
                    Dim drpreCons As New DoctorsOffice.Util.Orms.ClasseORMPreConsulta

                    drpreCons.Atributo = PreConsObj.ATRIBUTO
                    ' Chr(pos+1), read back by Convert.ToByte(Char), gives the character code, so
                    ' the first line gets 1, the second 2, and so on, in list order.
                    drpreCons.CodLinhaPreCons = Convert.ToByte(Chr(pos + 1)) 'pos se inicia no zero, soma um e cola caracter
                    drpreCons.CodMedico = CodigoMedico
                    drpreCons.CodPaciente = CodigoPaciente
                    ' Convert.ToByte throws for a counter above 255, which ends in the general
                    ' error.
                    drpreCons.CodPreConsDia = Convert.ToByte(PreConsDia.ToString)
                    drpreCons.DataConsulta = dataPrecons.ToString("yyyyMMdd")
                    drpreCons.Observacao = PreConsObj.OBSERVACAO
                    ' Grid lines ("G") arrive in the encoded form built by
                    ' TransformaGridHistoricoHTML; <CRLF> and <PI> are turned back into vbCr and
                    ' '|' before storing.
                    If PreConsObj.OBSERVACAO?.ToString.ToUpper.Trim = "G" Then
                        Dim h As String = PreConsObj.PRECONS
                        h = h.Replace("<CRLF>", vbCr).Replace("<PI>", "|")
                        PreConsObj.PRECONS = h
                    End If
                    ' A Nothing text is stored as "".
                    drpreCons.PreCons = IIf(PreConsObj.PRECONS IsNot Nothing, PreConsObj.PRECONS, "")

                    LinhasPreConsBtrv.Add(drpreCons)
                    pos += 1
                Next

                If LinhasPreConsBtrv.Count > 0 Then
                    Return SalvarLinhasPreConsulta(LinhasPreConsBtrv, msgRetorno)
                Else
                    msgRetorno = "Linhas de salvamento estavam vazias ou incorretas. 'Erro DorreVex - 456'"
                    Return False
                End If

            Catch ex As Exception
                msgRetorno = "erro geral: " & ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Opens the table, inserts the lines in list order and closes the table in Finally. A
        ''' failed insert is only printed to the debug output and the loop continues, so the other
        ''' lines stay stored. Returns True only when every line was inserted. On an exception,
        ''' msgErro gets the full ex.ToString().
        ''' </summary>
        Private Shared Function SalvarLinhasPreConsulta(ByVal Lista As List(Of DoctorsOffice.Util.Orms.ClasseORMPreConsulta), ByRef msgErro As String) As Boolean
            Dim NumeroLinhasOrigem As Integer
            Dim NumeroLinhasSalvas As Integer

            NumeroLinhasOrigem = Lista.Count
            NumeroLinhasSalvas = 0

            Try

                If AbreArquivoPreConsulta() = False Then
                    LastEventDescription = "Não foi possível acessar o banco de dados no momento. 'Erro DorreVex 458'"
                    LastEventHadError = True
                    msgErro = LastEventDescription
                    Return False
                End If

                For Each LinhaPreCons As DoctorsOffice.Util.Orms.ClasseORMPreConsulta In Lista
                    If dbPreConsulta.Insert(LinhaPreCons) = True Then
                        NumeroLinhasSalvas += 1
                    Else
                        System.Diagnostics.Debug.Print(dbPreConsulta.LastErrorDescription)
                    End If
                Next

                If NumeroLinhasSalvas = NumeroLinhasOrigem Then
                    'Tudo OK
                    msgErro = "Pre consulta salva com sucesso."
                    Return True
                Else
                    msgErro = "Desculpe, nem todas as linhas podem ter sido salvas."
                    Return False
                End If

            Catch ex As Exception
                LastEventDescription = ex.Message
                LastEventHadError = True
                msgErro = ex.ToString()
                Return False
            Finally
                FechaArquivoPreConsulta()
            End Try


        End Function

        ''' <summary>
        ''' Searches the in-memory doctors table by CodMedico (compared late-bound) and, only when
        ''' no row there set achouMedico, the users table. achouMedico is set only together with
        ''' Resultado, so a matching row that does not set it lets the search continue. Any
        ''' exception returns False.
        ''' </summary>
        Private Shared Function isMedicoPermitidoInsertHistorico(ByVal codMedico As Integer) As Boolean

            Dim Resultado As Boolean = False
            Dim achouMedico As Boolean = False

            Try

                Dim dtTodosMedicos As DataTable = CALROLIA.DAL.dalMemoryTables.getTodosMedicos
                Dim dtTodosUsuarios As DataTable = CALROLIA.DAL.dalMemoryTables.getTodosUsuarios

                Dim Permissoes As String
                ''Pacientes.Historico.Incluir

                'mudar para consulta na tabela em memória 
                For Each rMed As DataRow In dtTodosMedicos.Rows
                    If rMed("CodMedico") = codMedico Then
                        Permissoes = rMed("Permissoes").ToString.Trim
                        If Not Permissoes.Contains("Pacientes.Historico.Incluir") Then
                            Resultado = True
                            achouMedico = True
                        End If
                        If achouMedico Then Exit For
                    End If
                Next

                If Not achouMedico Then
                    For Each rUsuario As DataRow In dtTodosUsuarios.Rows
                        If rUsuario("CodMedico") = codMedico Then
                            Dim novaPermissao As String = rUsuario("Permissoes").ToString.Trim
                            If Not novaPermissao.Contains("Pacientes.Historico.Incluir") Then
                                Resultado = True
                                achouMedico = True
                            End If
                            If achouMedico Then Exit For
                        End If
                    Next
                End If

                Return Resultado

            Catch ex As Exception
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Reuses the existing data-access object while it has a table, and otherwise creates one.
        ''' DataBasePath is a Shared setting of ClasseDataAccess and must point to DADOS before
        ''' Init. The table is then opened in normal mode if it is not already open.
        ''' </summary>
        Public Shared Function AbreArquivoTipoAtendimento()
            If (dbTipoAtendimento Is Nothing) OrElse (dbTipoAtendimento.Table Is Nothing) Then dbTipoAtendimento = New DoctorsOffice.Util.ClasseDataAccess

            DoctorsOffice.Util.ClasseDataAccess.DataBasePath = DiretorioDadosPublico
            If Not dbTipoAtendimento.Init(DoctorsOffice.Util.TabelasDoctors.enumTabelasDoctors.TipoAtendimento, DoctorsOffice.Util.ClasseDataAccess.enumDataBaseType.DBM4D, Nothing) Then Return False

            If (dbTipoAtendimento IsNot Nothing) AndAlso (Not dbTipoAtendimento.Table.IsOpen) Then dbTipoAtendimento.Table.Open("", Global.PribeVio.BtrvTable.eOpenMode.Normal)

            Return True
        End Function

        ''' <summary>
        ''' Always builds a new object. The private variant sets DataBasePrivatePath and initializes
        ''' as DBMSQLServer; the public variant sets DataBasePath and initializes as DBM4D. In both,
        ''' the path is assigned before Init.
        ''' </summary>
        Public Shared Function AbreArquivoAtributo(ByVal IsPrivate As Boolean, ByVal Diretorio As String) As Boolean
            dbAtributo = New DoctorsOffice.Util.ClasseDataAccess
            If IsPrivate Then
                DoctorsOffice.Util.ClasseDataAccess.DataBasePrivatePath = Diretorio
                If Not dbAtributo.Init(DoctorsOffice.Util.TabelasDoctors.enumTabelasDoctors.Atributo, DoctorsOffice.Util.ClasseDataAccess.enumDataBaseType.DBMSQLServer, Nothing) Then Return False
            Else
                DoctorsOffice.Util.ClasseDataAccess.DataBasePath = Diretorio
                If Not dbAtributo.Init(DoctorsOffice.Util.TabelasDoctors.enumTabelasDoctors.Atributo, DoctorsOffice.Util.ClasseDataAccess.enumDataBaseType.DBM4D, Nothing) Then Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Errors on close are swallowed, so callers can call this without checking state.
        ''' </summary>
        Public Shared Sub FechaArquivoTipoAtendimento()
            Try
                If (dbTipoAtendimento IsNot Nothing) AndAlso (dbTipoAtendimento.Table IsNot Nothing) Then dbTipoAtendimento.CloseTable()
            Catch ex As Exception
            End Try
        End Sub

        Public Shared Sub FechaArquivoAtributo()
            Try
                If (dbAtributo IsNot Nothing) Then If (dbAtributo.Table IsNot Nothing) Then dbAtributo.CloseTable()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Creates a new object on each call; every caller pairs this with FechaArquivoPreConsulta,
        ''' in a Finally block in the shown code.
        ''' </summary>
        Public Shared Function AbreArquivoPreConsulta() As Boolean
            dbPreConsulta = New DoctorsOffice.Util.ClasseDataAccess

            DoctorsOffice.Util.ClasseDataAccess.DataBasePath = DiretorioDadosPublico

            If Not dbPreConsulta.Init(DoctorsOffice.Util.TabelasDoctors.enumTabelasDoctors.PreConsulta, DoctorsOffice.Util.ClasseDataAccess.enumDataBaseType.DBM4D, Nothing) Then Return False

            ' AlwaysGetBtrievePosition is switched on for each open of this table.
            dbPreConsulta.AlwaysGetBtrievePosition = True
            Return True
        End Function

        Public Shared Sub FechaArquivoPreConsulta()
            Try
                If (dbPreConsulta IsNot Nothing) Then
                    If (dbPreConsulta.Table IsNot Nothing) Then
                        dbPreConsulta.CloseTable()
                    End If
                End If
            Catch ex As Exception
                Dim msg As String = ex.Message
            End Try
        End Sub

        ''' <summary>
        ''' Runs when the data-access object needs a new record object, for example while
        ''' GetByFilter fills a collection; each table gets its own ORM type.
        ''' </summary>
        Private Shared Sub dbPreConsulta_CreateNewObject(ByRef Obj As Object) Handles dbPreConsulta.CreateNewObject
            Obj = New DoctorsOffice.Util.Orms.ClasseORMPreConsulta
        End Sub

        Private Shared Sub dbAtributo_CreateNewObject(ByRef Obj As Object) Handles dbAtributo.CreateNewObject
            Obj = New DoctorsOffice.Util.Orms.ClasseORMAtributo
        End Sub

        Private Shared Sub dbTipoAtendimento_CreateNewObject(ByRef Obj As Object) Handles dbTipoAtendimento.CreateNewObject
            Obj = New DoctorsOffice.Util.Orms.ClasseORMTipoAtendimento
        End Sub
    End Class
End Namespace
