Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Utils
Imports DoctorsOffice.Util.Orms
Imports DoctorsOffice.Util.Models
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions
Imports System.Drawing
Imports System.Web
Imports System.IO.Directory

Namespace cmdHandlers
    ''' <summary>
    ''' Every member is Shared, so one copy of the table accessors, the grid counters and the
    ''' LastEvent status fields serves every call. ExecutaTarefaDorreVex picks a routine by command
    ''' text and turns its outcome into UTF-8 reply bytes. Each routine opens the table it needs,
    ''' works on it and closes it again before returning. The status fields therefore describe only
    ''' the most recent call, and each open routine replaces the previous accessor object.
    ''' </summary>
    Public Class cmdHistorico

        ''' <summary>
        ''' Read from Principal when the class is first used. The history and pre-consultation paths
        ''' below are built on it, while the attribute and format paths use Globals.DiretorioSistema
        ''' instead.
        ''' </summary>
        Shared DiretorioSistema As String = Principal.DiretorioSistema
        ''' <summary>
        ''' The public data folder. It is handed to ClasseDataAccess.DataBasePath right before the
        ''' HISTORICO and PRECONSULTA tables are opened.
        ''' </summary>
        Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"
        ''' <summary>
        ''' Declared WithEvents so that the Handles clauses at the end of the class stay attached
        ''' every time AbreArquivos assigns a new accessor. The same holds for the pre-consultation
        ''' and attribute accessors below.
        ''' </summary>
        Shared WithEvents dbHistorico As ClasseDataAccess
        Shared WithEvents dbPreConsulta As ClasseDataAccess
        Shared WithEvents dbAtributo As ClasseDataAccess
        ''' <summary>
        ''' Counts the blank grid cells that RetiraCaracteresInvalidosCelula turns into INPUT
        ''' placeholders. It is reset at the start of each grid conversion, so numbering restarts at
        ''' 01 for every table.
        ''' </summary>
        Shared InputCounter As Integer
        ''' <summary>
        ''' Number of the current grid table. MontaFormatoAsDataTable sets it to 0, and each grid
        ''' with more than one row raises it by one. The first table of a format therefore gets the
        ''' id tbGridCalrolia1 and placeholders INPUT_1_nn.
        ''' </summary>
        Shared TableCounter As Integer
        ''' <summary>
        ''' Status of the last operation, read by callers after a call. ExecutaTarefaDorreVex clears
        ''' it and LastEventHadError at the start of each task, and the routines below set both when
        ''' something fails.
        ''' </summary>
        Public Shared LastEventDescription As String
        Public Shared LastEventHadError As Boolean
        Public Shared MsgParaDiario As String
        Public Shared AnotarDiario As Boolean

        ''' <summary>
        ''' Runs one remote task and returns the reply as UTF-8 bytes. Parameters arrive as one
        ''' ';'-separated string whose layout depends on the command. Most replies start with
        ''' "sucesso;" or "erro;". The format text, the attachment JSON and the formatted history
        ''' are returned as their routines produce them. An exception escaping a branch becomes
        ''' "erro|" followed by its message.
        ''' </summary>
        Public Shared Function ExecutaTarefaDorreVex(Tarefa As ServicosDoctors.ClasseTarefa) As Byte()
            LastEventDescription = ""
            LastEventHadError = False
            MsgParaDiario = ""
            Dim vetParams() As String
            Dim msgRetorno As String = ""
            Dim DataConvertida As Date
            Try
                Select Case Tarefa.Comando
                    Case "UPDATE"
                        vetParams = Tarefa.Parametros.Split({";"c}, 5)
                        Dim DataVerify As String
                        DataVerify = vetParams(0).Trim

                        ' A date containing '/' or '-', or longer than eight characters, goes
                        ' through DataInvertida first. An eight-character value such as 20210127
                        ' is passed to getDataNormalParse unchanged.
                        If DataVerify.Contains("/") Or DataVerify.Contains("-") Or DataVerify.Length > 8 Then
                            DataVerify = Global.ZenleTro.UString.DataInvertida(vetParams(0).Trim)
                        End If

                        If vetParams.Length = 5 Then
                            If Not utilGeral.getDataNormalParse(DataVerify, DataConvertida) Then
                                LastEventDescription = "Erro na conversão da data do histórico"
                                LastEventHadError = True
                                Return System.Text.Encoding.UTF8.GetBytes("erro|" & LastEventDescription)
                            End If
                            ' Parts one to three are strings passed to Integer parameters, so VB
                            ' converts them at the call. A non-numeric part throws before the
                            ' method runs, and the outer Catch answers with "erro|" and the
                            ' exception message.
                            If UpdateHistoricoUmaLinha(vetParams(1), DataConvertida, vetParams(2), vetParams(3), vetParams(4), msgRetorno) Then
                                Return System.Text.Encoding.UTF8.GetBytes("sucesso;Historico alterado com sucesso")
                            Else
                                Return System.Text.Encoding.UTF8.GetBytes("erro;" & msgRetorno)
                            End If
                        End If

                    Case "ANEXAR_IMAGEM_HISTORICO"
                        ' Every part is kept, in the order AnexaImagemHistorico reads them. The
                        ' Base64 image text contains no ';', so it stays in a single part.
                        vetParams = Tarefa.Parametros.Split(";")
                        msgRetorno = ""
                        If AnexaImagemHistorico(vetParams, msgRetorno) Then
                            LastEventDescription = ""
                            LastEventHadError = False
                            Return System.Text.Encoding.UTF8.GetBytes("sucesso;Imagem salva com sucesso")
                        Else
                            LastEventDescription = msgRetorno
                            LastEventHadError = True
                            Return System.Text.Encoding.UTF8.GetBytes("erro;" & msgRetorno)
                        End If

                    Case "INSERT_NEW_HISTORICO"
                        Dim separador As String = ";"
                        msgRetorno = ""
                        ' Splits on every ';'. InsertNewHistorico later rejoins the parts that
                        ' belong to its JSON list, so a ';' inside the list survives.
                        vetParams = Tarefa.Parametros.Split(separador)
                        If InsertNewHistorico(vetParams, msgRetorno) Then
                            Return System.Text.Encoding.UTF8.GetBytes("sucesso;" & msgRetorno)
                        Else
                            LastEventDescription = msgRetorno
                            LastEventHadError = True
                            Return System.Text.Encoding.UTF8.GetBytes("erro;" & msgRetorno)
                        End If

                    Case "INSERT_NEW_PRECONSULTA"
                        Dim separador As String = ";"
                        msgRetorno = ""
                        ' Limited to seven parts, so the JSON list in the seventh part keeps any
                        ' ';' it contains.
                        vetParams = Tarefa.Parametros.Split(separador.ToCharArray, 7)
                        If InsertNewPreConsulta(vetParams, msgRetorno) Then
                            Return System.Text.Encoding.UTF8.GetBytes("sucesso;" & msgRetorno)
                        Else
                            LastEventDescription = msgRetorno
                            LastEventHadError = True
                            Return System.Text.Encoding.UTF8.GetBytes("erro;" & msgRetorno)
                        End If

                    Case "OBTER_TEXTO_FORMATO_HISTORICO"
                        vetParams = Tarefa.Parametros.Split(";")
                        msgRetorno = ""
                        ' On success, msgRetorno holds the format itself, sent without a "sucesso"
                        ' prefix. Depending on the type parameter it is the raw file text, the
                        ' pipe-separated table text or JSON.
                        If ObtemFormatoHistorico(vetParams, msgRetorno) Then
                            Return System.Text.Encoding.UTF8.GetBytes(msgRetorno)
                        Else
                            LastEventDescription = msgRetorno
                            LastEventHadError = True
                            Return GeraErroRetorno(msgRetorno)
                        End If

                    Case "LISTAR_FORMATOS_HISTORICO"
                        vetParams = Tarefa.Parametros.Split(";")
                        msgRetorno = ""
                    Case "OBTER_ANEXO_HISTORICO"
                        Dim VetorRetorno() As Byte = Nothing
                        ' On success the reply is the JSON of the attachment model. On failure it
                        ' is the bare LastEventDescription with no "erro" prefix. That text is
                        ' empty when no matching row or file was found, because it was cleared at
                        ' the start of the task.
                        If GetAnexoHistorico(Tarefa.Parametros, VetorRetorno) Then
                            Return VetorRetorno
                        Else
                            Return System.Text.Encoding.UTF8.GetBytes(LastEventDescription)
                        End If

                    Case "OBTER_HISTORICOFORMATADO_COMPOSICOES_EX"
                        Dim vetorRetorno() As Byte
                        msgRetorno = ""
                        vetParams = Tarefa.Parametros.Split(";")
                        ' Nothing means there was no data or an error occurred. The reply then
                        ' carries msgRetorno, which most of those paths leave empty.
                        vetorRetorno = ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEX(vetParams, msgRetorno)
                        If vetorRetorno IsNot Nothing Then
                            Return vetorRetorno
                        Else
                            Return System.Text.Encoding.UTF8.GetBytes(msgRetorno)
                        End If

                    Case Else

                End Select
            Catch ex As Exception
                ' Uses '|' after "erro", whereas the failure replies of the branches use ';'.
                Dim msgErroGeral As String = "erro|" & ex.Message
                Return System.Text.Encoding.UTF8.GetBytes(msgErroGeral)
            End Try
        End Function

        ''' <summary>
        ''' Finds the history line for a patient, date, attribute and day position. When its
        ''' Observacao contains "A", it loads the file named in its text from DADOS\ANEXOS.
        ''' Parameters are patient;date;day position;attribute. On success, the ByRef array holds
        ''' UTF-8 JSON of mdlAnexoHistorico, with TipoAnexo 1 for PDF, 2 for TXT and 3 for RTF.
        ''' Otherwise the result is False and the array is Nothing or untouched.
        ''' </summary>
        Public Shared Function GetAnexoHistorico(params As String, ByRef mdlAnexoHistorico() As Byte) As Boolean
            Dim dataString As String = ""
            Dim vetParams() As String = params.Split(";")
            ' Convert.ToInt32 throws on an empty or non-numeric value. The exception reaches
            ' ExecutaTarefaDorreVex, which replies "erro|" with its message; a value of zero is
            ' rejected just below with its own message.
            Dim codPaciente As Integer = Convert.ToInt32(vetParams(0).Trim)
            Dim objAnexoHistorico As New DoctorsOffice.Util.Models.mdlAnexoHistorico
            If codPaciente = 0 Then
                LastEventDescription = "Código de paciente inválido: " & codPaciente.ToString
                LastEventHadError = True
                GetAnexoHistorico = False
                Exit Function
            End If
            Dim charHCD As String = If(vetParams.Length >= 2, vetParams(1).Trim, "")

            If charHCD = "" Then
                LastEventDescription = "Data de histórico inválida: " & charHCD
                LastEventHadError = True
                GetAnexoHistorico = False
                Exit Function
            End If

            ' A missing third part gives "", which Convert.ToInt32 rejects with an exception
            ' rather than with the PosDia message.
            Dim charPosDia As String = If(vetParams.Length >= 3, vetParams(2).Trim, "")
            Dim PosDia As Integer = Convert.ToInt32(charPosDia)
            If PosDia = 0 Then
                LastEventDescription = "PosHistdia inválido: " & PosDia.ToString
                LastEventHadError = True
                GetAnexoHistorico = False
                Exit Function
            End If

            Dim charatributoHCD As String = If(vetParams.Length >= 4, vetParams(3).Trim, "")
            If charatributoHCD = "" Then
                LastEventDescription = "Atributo Historico inválido: " & charatributoHCD.ToString
                LastEventHadError = True
                GetAnexoHistorico = False
                Exit Function
            End If

            ' Same date rule as the UPDATE command: text with a separator, or longer than eight
            ' characters, goes through DataInvertida before parsing.
            If charHCD.Contains("/") Or charHCD.Contains("-") Or charHCD.Length > 8 Then
                dataString = Global.ZenleTro.UString.DataInvertida(charHCD)
            Else
                dataString = charHCD
            End If

            Dim dateHCD As Date
            If Not utilGeral.getDataNormalParse(dataString, dateHCD) Then
                Debug.Print("Erro na conversao de data invertida para date")
                LastEventDescription = "Erro na conversao de data invertida para datetime"
                LastEventHadError = True
                GetAnexoHistorico = False
                Exit Function
            End If

            ' DATACONSULTA is compared as dd/MM/yyyy text, the form in which InsertNewHistorico
            ' writes HISTORICO rows. Quotes in the attribute are doubled, and the patient code and
            ' position are numbers.
            Dim SQL As String = "SELECT Observacao,Historico FROM HISTORICO WHERE " &
                                    "CODPACIENTE=" & codPaciente.ToString &
                                    " AND DATACONSULTA='" & dateHCD.ToString("dd/MM/yyyy") & "'" &
                                    " AND ATRIBUTO='" & charatributoHCD.Replace("'", "''") & "'" &
                                    " AND PosicaoHistoricoDia='" & PosDia.ToString & "'"
            Dim dt As DataTable = CALROLIA.DAL.dalGenerics.getDataTableFromSQL(SQL)
            'verifica a existencia de linhas neste data table
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' Rows are tried in turn. The first one whose Observacao contains "A" and whose
                ' file exists of a handled type produces the result and ends the function.
                For Each row As DataRow In dt.Rows
                    If row("Observacao").ToString().Contains("A") Then
                        Dim historicoCampo = ""
                        Dim arquivoNome = ""
                        historicoCampo = row("Historico").ToString
                        ' Runs of "%%%" are folded until only "%%" separators remain, so the split
                        ' below finds the file name at index 2. For "Laudo%%%exame.pdf" this gives
                        ' "Laudo%%exame.pdf", which splits on '%' into Laudo, an empty part and
                        ' exame.pdf.
                        While historicoCampo.Contains("%%%")
                            historicoCampo = historicoCampo.Replace("%%%", "%%")
                        End While
                        Try
                            ' Without a "%%" there is no index 2. The exception is only printed,
                            ' arquivoNome stays empty, and the row is skipped.
                            arquivoNome = historicoCampo.Split("%")(2)
                            ' A plain file name gets the separator that the folder below ends without
                            If arquivoNome <> "" AndAlso Not arquivoNome.StartsWith("\") Then arquivoNome = "\" & arquivoNome
                        Catch ex As Exception
                            Debug.Print(ex.Message)
                        End Try
                        ' The name is joined to the ANEXOS folder and passed to
                        ' utilArquivos.CaminhoDentroDe together with that folder. Only a True
                        ' result lets the file be read.
                        If arquivoNome <> "" AndAlso utilArquivos.CaminhoDentroDe(DiretorioSistema & "\DADOS\ANEXOS", DiretorioSistema & "\DADOS\ANEXOS" & arquivoNome) Then
                            ' The type is chosen by the first of .pdf, .txt or .rtf found anywhere
                            ' in the name, tested in that order; names with none of them are
                            ' skipped. A listed file that does not exist also moves the search on
                            ' to the next row.
                            If arquivoNome.Contains(".pdf") Then
                                Dim caminhoArquivo As String = ""
                                caminhoArquivo = DiretorioSistema & "\DADOS\ANEXOS" & arquivoNome
                                If File.Exists(caminhoArquivo) Then
                                    objAnexoHistorico.TipoAnexo = 1
                                    objAnexoHistorico.ArquivoAnexo = File.ReadAllBytes(caminhoArquivo)
                                    If objAnexoHistorico.ArquivoAnexo IsNot Nothing Then
                                        ' The limit is 10,000,000 bytes of raw file. A larger file
                                        ' stops the search with a warning instead of trying later
                                        ' rows.
                                        If objAnexoHistorico.ArquivoAnexo.Length <= 10000000 Then
                                            ' Json.NET writes the byte arrays of the model as
                                            ' Base64 text, and the resulting JSON string is
                                            ' encoded again as UTF-8 for the reply.
                                            mdlAnexoHistorico = System.Text.Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(objAnexoHistorico))
                                            Return True
                                        Else
                                            LastEventDescription = "AVISO: Arquivo muito grande, tamanho maximo suportado 10mb."
                                            LastEventHadError = True
                                            Return False
                                        End If
                                    Else
                                        Return False
                                    End If
                                End If
                            ElseIf arquivoNome.Contains(".txt") Then
                                Dim caminhoArquivo As String = ""
                                caminhoArquivo = DiretorioSistema & "\DADOS\ANEXOS" & arquivoNome
                                If File.Exists(caminhoArquivo) Then
                                    objAnexoHistorico.TipoAnexo = 2
                                    ' Text files carry their content twice: read as text and
                                    ' re-encoded as UTF-8 in TextoAnexo, and as the raw file bytes
                                    ' in ArquivoAnexo.
                                    objAnexoHistorico.TextoAnexo = System.Text.Encoding.UTF8.GetBytes(File.ReadAllText(caminhoArquivo))
                                    objAnexoHistorico.ArquivoAnexo = File.ReadAllBytes(caminhoArquivo)
                                    If objAnexoHistorico.ArquivoAnexo IsNot Nothing Then
                                        If objAnexoHistorico.ArquivoAnexo.Length <= 10000000 Then
                                            mdlAnexoHistorico = System.Text.Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(objAnexoHistorico))
                                            Return True
                                        Else
                                            LastEventDescription = "AVISO: Arquivo muito grande, tamanho maximo suportado 10mb."
                                            LastEventHadError = True
                                            Return False
                                        End If
                                    Else
                                        Return False
                                    End If
                                End If
                            ElseIf arquivoNome.Contains(".rtf") Then
                                Dim caminhoArquivo As String = ""
                                caminhoArquivo = DiretorioSistema & "\DADOS\ANEXOS" & arquivoNome
                                If File.Exists(caminhoArquivo) Then
                                    ' The RTF content is loaded into frmTxConverter and read back
                                    ' as HTML bytes for TextoAnexo. ArquivoAnexo keeps the
                                    ' original RTF bytes.
                                    Dim txconverter As New frmTxConverter
                                    Dim arquivoTexto As String = ""
                                    arquivoTexto = File.ReadAllText(caminhoArquivo)
                                    txconverter.SetValorRTF(arquivoTexto)
                                    Dim html As Byte() = txconverter.GetValorFromTX(frmTxConverter.EnumTipoTexto.eHTML)
                                    objAnexoHistorico.TipoAnexo = 3
                                    objAnexoHistorico.TextoAnexo = html
                                    objAnexoHistorico.ArquivoAnexo = File.ReadAllBytes(caminhoArquivo)
                                    If objAnexoHistorico.ArquivoAnexo IsNot Nothing Then
                                        If objAnexoHistorico.ArquivoAnexo.Length <= 10000000 Then
                                            mdlAnexoHistorico = System.Text.Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(objAnexoHistorico))
                                            Return True
                                        Else
                                            LastEventDescription = "AVISO: Arquivo muito grande, tamanho maximo suportado 10mb."
                                            LastEventHadError = True
                                            Return False
                                        End If
                                    Else
                                        Return False
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Else
                ' No row exists for the given keys. The result is Nothing and LastEventDescription
                ' stays as it was, so the dispatcher may send an empty reply.
                mdlAnexoHistorico = Nothing
                GetAnexoHistorico = False
                Exit Function
            End If
            ' Reached when rows existed but none had an "A" observation together with an existing
            ' file of a handled type.
            mdlAnexoHistorico = Nothing
            GetAnexoHistorico = False
            Exit Function
        End Function

        ''' <summary>
        ''' Writes a DataTable as text. The first line has one name,type,length entry per column,
        ''' separated by '|', with a MaxLength of -1 written as 0. One '|'-separated line per row
        ''' follows, and every line ends in LF. For the format table the first line is
        ''' Tipo,String,0|Atributo,String,0|Texto,String,0|Extra,String,0. Cell values are written
        ''' with ToString as they are.
        ''' </summary>
        Public Shared Function ConvertFormatoDeDataTableParaString(dt As DataTable, ByRef msgRetorno As String) As Boolean
            Dim sbFinal As New System.Text.StringBuilder
            Dim w(dt.Columns.Count - 1) As Integer
            Dim ColNome = ""
            Dim ColConteudo = ""
            Dim ColTipo = ""
            Dim Coltamanho = ""
            Dim ColTamanhoInteger = 0
            Dim ColTamanhoBoolean As Boolean = False
            Try
                For a = 0 To dt.Columns.Count - 1
                    ColNome = dt.Columns(a).ColumnName
                    sbFinal.Append(ColNome)
                    sbFinal.Append(",")

                    ColTipo = dt.Columns(a).DataType.Name
                    sbFinal.Append(ColTipo & ",")

                    ColTamanhoInteger = dt.Columns(a).MaxLength
                    sbFinal.Append(IIf(ColTamanhoInteger = -1, "0", ColTamanhoInteger.ToString))

                    If a <> dt.Columns.Count - 1 Then
                        sbFinal.Append(Chr(124))
                    End If
                Next
                ' A single LF closes the header line; the rows follow in table order.
                sbFinal.Append(Chr(10))
                For Each dr As DataRow In dt.Rows
                    For c = 0 To dt.Columns.Count - 1
                        ColConteudo = dr(c).ToString
                        sbFinal.Append(ColConteudo)
                        If c <> dt.Columns.Count - 1 Then
                            sbFinal.Append(Chr(124))
                        End If
                    Next
                    sbFinal.Append(Chr(10))
                Next
            Catch ex As Exception
                msgRetorno = ex.Message
                Return False
            End Try
            msgRetorno = sbFinal.ToString
            Return True
        End Function

        ''' <summary>
        ''' Replaces the characters that would break the pipe-and-LF layout with markers and drops
        ''' Chr(0) and Chr(1). LF is replaced before CR, so "a|b" followed by CR LF becomes
        ''' a&lt;PI&gt;b&lt;CR&gt;&lt;LF&gt;.
        ''' </summary>
        Private Shared Function SubstituiCaracteresInvalidosXML(s As String) As String
            Dim valor = s
            valor = valor.Replace(Chr(10), "<LF>")
            valor = valor.Replace(Chr(13), "<CR>")
            valor = valor.Replace(Chr(124), "<PI>")
            valor = valor.Replace(Chr(0), "")
            valor = valor.Replace(Chr(1), "")
            Return valor
        End Function

        ''' <summary>
        ''' Serializes the whole table with Json.NET, which writes a DataTable as an array of row
        ''' objects keyed by column name. On failure msgRetorno gets the exception message followed
        ''' by code 445.
        ''' </summary>
        Private Shared Function ConvertFormatoDeDataTableParaJson(ByVal FormatoAsDataTable As DataTable, ByRef msgRetorno As String) As Boolean
            Try
                msgRetorno = JsonConvert.SerializeObject(FormatoAsDataTable)
                Return True
            Catch ex As Exception
                msgRetorno = ex.Message & ". Erro: 445"
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Returns the format text with "CHK" put in front of each line whose attribute is of
        ''' TipoAtributo 3. The attribute is the second tab-separated field, looked up in the table
        ''' of the user's folder or of the shared DADOS folder. Lines are rejoined with vbNewLine
        ''' after empty ones are dropped. An empty string comes back when the attribute table cannot
        ''' be opened or anything throws, and the caller then keeps the unmarked text.
        ''' </summary>
        Private Shared Function ExisteAtributoCheckNoFormato(ByVal DiretorioPrivado As Boolean, ByVal Usuario As String, ByVal TextoArquivo As String) As String
            Try
                Dim DescAtributo = ""
                Dim DiretorioAtributos As String = ""
                Dim ormAtr As ClasseORMAtributo
                Dim TextoAjustado As String = ""
                ' Private formats read attributes from DADOS\<user>\; shared ones read them from
                ' DADOS\.
                DiretorioAtributos = IIf(DiretorioPrivado, Globals.DiretorioSistema & "\DADOS\" & Usuario & "\", Globals.DiretorioSistema & "\DADOS\")
                'ABRE MANUALMENTE O ARQUIVO DE ATRIBUTOS
                If AbreArquivoAtributo(DiretorioPrivado, DiretorioAtributos) Then
                    Dim vetLinhas() As String = TextoArquivo.Split(New String() {System.Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
                    For Each linha In vetLinhas
                        If linha.Trim = "" Then Continue For
                        DescAtributo = ""
                        Dim vetLinhaAtributo As String() = linha.Split(Convert.ToChar(9))
                        ' Lines with a single field have no attribute; they are copied unchanged.
                        If Not UBound(vetLinhaAtributo) < 1 Then
                            DescAtributo = vetLinhaAtributo(1).Trim
                            If DescAtributo <> "" Then
                                ormAtr = New ClasseORMAtributo
                                If dbAtributo.GetByFilter(ormAtr, True, 0L, "*", "NOMEATRIBUTO='" & DescAtributo.Replace("'", "''") & "'", "", -1) Then
                                    If ormAtr IsNot Nothing Then
                                        ' Prefixing the whole line changes its first tab field.
                                        ' The line T<tab>Febre becomes CHKT<tab>Febre, and
                                        ' MontaFormatoAsDataTable then reads its Tipo as "CHKT".
                                        If ormAtr.TipoAtributo = 3 Then
                                            linha = "CHK" & linha
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        TextoAjustado &= linha & vbNewLine
                    Next
                    FechaArquivoAtributo()
                End If
                Return TextoAjustado
            Catch ex As Exception

            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Turns format text into a table of four string columns: Tipo, Atributo, Texto and Extra.
        ''' Each line with at least two tab-separated fields becomes one row; lines with fewer
        ''' fields are skipped. When Tipo contains G&gt;&gt; in any case and ConvertGridTo is 1, the
        ''' third field is treated as a grid. Texto then becomes its HTML table and Extra the
        ''' marked-up grid text from TransformaGridHistoricoHTML.
        ''' </summary>
        Private Shared Function MontaFormatoAsDataTable(TextoFormato As String, ByRef dt As DataTable, ByRef erro As String, Optional ByVal ConvertGridTo As Integer = 1) As Boolean

            Dim Tipo = ""
            Dim Atributo = ""
            Dim Texto As String = ""
            Dim Extra As String = ""
            Dim IsGrid As Boolean = False
            dt = New DataTable
            ' Restarting the count here makes grid table ids and placeholders number from 1 within
            ' each format.
            TableCounter = 0

            Try
                dt.Clear()

                Dim colTipo As New DataColumn("Tipo", System.Type.GetType("System.String"))
                Dim colAtributo As New DataColumn("Atributo", System.Type.GetType("System.String"))
                Dim colTexto As New DataColumn("Texto", System.Type.GetType("System.String"))
                Dim colExtra As New DataColumn("Extra", System.Type.GetType("System.String"))
                dt.Columns.Add(colTipo)
                dt.Columns.Add(colAtributo)
                dt.Columns.Add(colTexto)
                dt.Columns.Add(colExtra)

                Dim rowTmp As DataRow

                ' Lines are split only on Environment.NewLine, and blank or whitespace-only lines
                ' are skipped.
                Dim vetLinhas() As String = TextoFormato.Split(New String() {System.Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
                For Each linha In vetLinhas
                    If linha.Trim = "" Then Continue For
                    IsGrid = False
                    Tipo = ""
                    Atributo = ""
                    Texto = ""
                    Extra = ""
                    Dim vetLinhaFormato As String() = linha.Split(Convert.ToChar(9))
                    If UBound(vetLinhaFormato) < 1 Then Continue For
                    Tipo = vetLinhaFormato(0).Trim
                    ' Only the G>> marker decides, wherever it appears in Tipo.
                    IsGrid = IIf(Tipo.ToUpper.Contains("G>>"), True, False)
                    Atributo = vetLinhaFormato(1).Trim
                    rowTmp = dt.NewRow

                    rowTmp.Item("Tipo") = Tipo
                    rowTmp.Item("Atributo") = Atributo
                    rowTmp.Item("Texto") = ""
                    rowTmp.Item("Extra") = ""
                    If UBound(vetLinhaFormato) >= 2 Then
                        Texto = vetLinhaFormato(2).Trim

                        If IsGrid AndAlso ConvertGridTo > 0 Then
                            Select Case ConvertGridTo
                                Case 1
                                    ' Texto goes in by value and comes back through the ByRef
                                    ' HtmlFinal. Clearing HtmlFinal at the start of the callee
                                    ' therefore does not change the text it reads.
                                    TransformaGridHistoricoHTML(Texto, Atributo, Texto, Extra)
                            End Select

                        End If

                        rowTmp.Item("Texto") = Texto
                        rowTmp.Item("Extra") = Extra
                    End If
                    dt.Rows.Add(rowTmp)
                Next
            Catch ex As Exception
                erro = ex.Message
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Converts a grid into an HTML table and rebuilds the grid text with placeholders. Cells
        ''' are split on '|' (written &lt;PI&gt;), and &lt;G&gt; marks rows. Row 0 is a control row:
        ''' a '-' makes data row 1 a header row, and a '+' makes column 0 a header column. In each
        ''' control cell, a leading '*' makes the column span rows and a '^' marks it centred. A
        ''' data row starting with '*' becomes a single spanning cell. False is returned only on an
        ''' exception.
        ''' </summary>
        Public Shared Function TransformaGridHistoricoHTML(Texto As String, Atributo As String, ByRef HtmlFinal As String, ByRef OriginalComInputs As String) As Boolean
            Dim TextoOriginal As String = ""
            Dim RowsFinal() As String, ColsFinal() As String
            Dim i As Integer, j As Integer
            'bool usado para descobrir se a primeira coluna eh um cabecalho
            Dim FirstColHTH As Boolean = False
            Dim FirstRowHTH As Boolean = False
            'esta variavel verifica se o Item esta no inicio de um campo, indicando que esta coluna so pode ter 1 item
            Dim FirstItem As Boolean
            Dim FirstItemPosition As Integer
            Dim SpT As Integer
            Dim RowSpanMax As Integer
            Dim aTH() As Boolean, aCP() As Boolean
            Dim AtributoCelula As String = ""
            Dim NomeAtributoSimplificado As String = ""
            NomeAtributoSimplificado = Regex.Replace(Atributo, "[^a-zA-Z0-9]", "")

            HtmlFinal = ""
            OriginalComInputs = ""
            InputCounter = 0

            Try
                TextoOriginal = Texto
                Texto = Texto.Replace("<PI>", "|")
                ' <G> markers become carriage returns before the text is split into rows.
                Texto = Texto.Replace("<G>", vbCr)
                RowsFinal = Texto.Split(vbCrLf)

                ' With a single row there is no data below the control row, so both outputs stay
                ' empty and TableCounter is not raised.
                If RowsFinal.Length > 1 Then
                    TableCounter += 1

                    ' The control row starts the rebuilt text, with its pipes turned back into
                    ' <PI>.
                    OriginalComInputs &= RowsFinal(0).Replace("|", "<PI>")

                    ' Both markers are searched anywhere in the control row, so a '-' or '+' in
                    ' any cell sets the flag.
                    FirstRowHTH = Not (RowsFinal(0).IndexOf("-") = -1)
                    FirstColHTH = Not (RowsFinal(0).IndexOf("+") = -1)

                    FirstItemPosition = -1
                    SpT = 0

                    ' Finds the first data row that starts with '*'; that row ends the span of the
                    ' '*' columns. An empty data row has no character 0, so it throws here and the
                    ' method returns False.
                    For i = 1 To RowsFinal.Length - 1
                        If RowsFinal(i)(0) = "*" Then
                            FirstItemPosition = i
                            Exit For
                        End If
                    Next

                    ' RowSpanMax is the number of ordinary data rows before the '*' row. Example:
                    ' control -|*, header A|B, rows x|y and z|w, then *obs. The '*' row has index
                    ' 4, so FirstItemPosition becomes 3, and after subtracting the header row
                    ' RowSpanMax is 2, covering x|y and z|w.
                    If FirstItemPosition <> -1 Then
                        FirstItemPosition = FirstItemPosition - 1
                        RowSpanMax = FirstItemPosition

                        If FirstRowHTH Then
                            RowSpanMax = RowSpanMax - 1
                        End If

                    End If

                    ColsFinal = RowsFinal(0).Split(Chr(124))

                    ' The column flags come from the control row alone, so every data row is read
                    ' against the control row's column numbering.
                    ReDim aTH(ColsFinal.Length)
                    ReDim aCP(ColsFinal.Length)

                    ' In each control cell, a leading '*' marks a column whose first data cell
                    ' spans rows. A '^' anywhere in the cell marks the column centred, and that
                    ' flag reaches the cell routine as Centralizar.
                    For j = 0 To ColsFinal.Length - 1
                        'descobre se a coluna eh heard
                        If ColsFinal(j) <> "" AndAlso ColsFinal(j)(0) = "*" Then
                            aTH(j) = True
                        Else
                            aTH(j) = False
                        End If

                        'separa numero de colunas e retira as colunas que foram unidas
                        'se ignorar as colunas tem que marcar o item para saber em qual coluna comeca o Item real
                        '(Pois na composicao quando o historico eh anotado, isso eh feito para indicar que posicao deu o erro)
                        If ColsFinal(j) <> "" AndAlso ColsFinal(j).IndexOf("^") <> -1 Then
                            aCP(j) = True
                        Else
                            aCP(j) = False
                        End If
                    Next
                    ' The id carries TableCounter, so several grids produced in one sequence get
                    ' distinct ids.
                    HtmlFinal &= "<table id='tbGridCalrolia" & TableCounter.ToString & "' style='border:none;' CellSpacing='1' Class='table table-bordered table-condensed table-responsive TabelaDoctors TabelaGridDoctors'>"
                    For i = 1 To RowsFinal.Length - 1
                        ' Every data row in the rebuilt text starts with <CRLF>, so rows are
                        ' joined by that marker rather than by real line breaks.
                        OriginalComInputs &= "<CRLF>"
                        'descobre se a linha eh heard
                        If RowsFinal(0) <> "" AndAlso RowsFinal(i)(0) = "*" Then
                            FirstItem = True
                        Else
                            FirstItem = False
                        End If

                        ColsFinal = RowsFinal(i).Split(Chr(124))

                        HtmlFinal &= "<tr>"

                        For j = 0 To ColsFinal.Length - 1
                            'coluna de primeira LINHA ou COLUNA será Cabeçalho.
                            If (FirstRowHTH And i = 1) Or (FirstColHTH And j = 0) Then
                                HtmlFinal &= "<th class='active'>"
                                AtributoCelula = RetiraCaracteresInvalidosCelula(ColsFinal(j), aCP(j), True)
                                HtmlFinal &= AtributoCelula
                                OriginalComInputs += IIf(FirstItem, "*" & AtributoCelula.Trim, AtributoCelula.Trim)
                                HtmlFinal &= "</th>"
                            Else
                                ' A row starting with '*' is written as one td spanning the row's
                                ' cell count minus one, and the rest of its cells are dropped. To
                                ' keep the rebuilt row as wide as the original, one <PI> is added
                                ' for each cell from this one to the second-to-last. A row of
                                ' three cells handled at j = 0 therefore becomes text<PI><PI>.
                                If FirstItem Then
                                    HtmlFinal &= "<td colspan='" & (ColsFinal.Length - 1).ToString & "'>"
                                    AtributoCelula = RetiraCaracteresInvalidosCelula(ColsFinal(j), aCP(j), False)
                                    HtmlFinal &= AtributoCelula
                                    OriginalComInputs &= AtributoCelula.Trim
                                    For lh As Integer = j To ColsFinal.Length - 2
                                        OriginalComInputs &= "<PI>"
                                    Next
                                    HtmlFinal &= "</td>"
                                    Exit For
                                ElseIf aTH(j) Then
                                    If (FirstItemPosition <> -1 And (FirstRowHTH And i = 2)) Or (FirstRowHTH = False And i = 1) Then
                                        If FirstItemPosition <> -1 Then
                                            HtmlFinal &= "<td rowspan='" & RowSpanMax.ToString & "'>"
                                        Else
                                            OriginalComInputs &= "*"
                                            HtmlFinal &= "<td rowspan='" & (RowsFinal.Length - 1).ToString & "'>"
                                        End If

                                        AtributoCelula = RetiraCaracteresInvalidosCelula(ColsFinal(j), aCP(j), False)
                                        HtmlFinal &= AtributoCelula
                                        OriginalComInputs &= AtributoCelula.Trim
                                        HtmlFinal &= "</td>"
                                    End If
                                Else
                                    HtmlFinal &= "<td>"
                                    AtributoCelula = RetiraCaracteresInvalidosCelula(ColsFinal(j), aCP(j), False)
                                    HtmlFinal &= AtributoCelula
                                    OriginalComInputs &= AtributoCelula.Trim
                                    HtmlFinal &= "</td>"
                                End If
                            End If

                            ' Separators go only between cells, so a row of n cells gets n - 1
                            ' <PI> markers.
                            If j <> (ColsFinal.Length - 1) Then
                                OriginalComInputs &= "<PI>"
                            End If

                        Next
                        HtmlFinal &= "</tr>"
                    Next
                    HtmlFinal &= "</table>"

                    ' The prefix records the table number and how many placeholders were created:
                    ' the first grid of a format with two blank cells gives Inputs=1.2; in front.
                    OriginalComInputs = "Inputs=" & TableCounter.ToString & "." & InputCounter.ToString & ";" & OriginalComInputs
                End If
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Does the same conversion as TransformaGridHistoricoHTML, but its cells go through
        ''' RetiraCaracteresInvalidosCelula_EX. Blank cells stay blank instead of becoming INPUT
        ''' placeholders, so InputCounter stays 0 and the prefix reads Inputs=n.0;. Centred cells
        ''' are wrapped in center tags.
        ''' </summary>
        Public Shared Function TransformaGridHistoricoHTML_EX(Texto As String, Atributo As String, ByRef HtmlFinal As String, ByRef OriginalComInputs As String) As Boolean
            Dim TextoOriginal As String = ""
            Dim RowsFinal() As String, ColsFinal() As String
            Dim i As Integer, j As Integer
            'bool usado para descobrir se a primeira coluna eh um cabecalho
            Dim FirstColHTH As Boolean = False
            Dim FirstRowHTH As Boolean = False
            'esta variavel verifica se o Item esta no inicio de um campo, indicando que esta coluna so pode ter 1 item
            Dim FirstItem As Boolean
            Dim FirstItemPosition As Integer
            Dim SpT As Integer
            Dim RowSpanMax As Integer
            Dim aTH() As Boolean, aCP() As Boolean
            Dim AtributoCelula As String = ""
            Dim NomeAtributoSimplificado As String = ""
            NomeAtributoSimplificado = Regex.Replace(Atributo, "[^a-zA-Z0-9]", "")

            HtmlFinal = ""
            OriginalComInputs = ""
            InputCounter = 0

            Try
                TextoOriginal = Texto
                Texto = Texto.Replace("<PI>", "|")
                Texto = Texto.Replace("<G>", vbCr)
                RowsFinal = Texto.Split(vbCrLf)

                If RowsFinal.Length > 1 Then
                    TableCounter += 1

                    OriginalComInputs &= RowsFinal(0).Replace("|", "<PI>")

                    FirstRowHTH = Not (RowsFinal(0).IndexOf("-") = -1)
                    FirstColHTH = Not (RowsFinal(0).IndexOf("+") = -1)

                    FirstItemPosition = -1
                    SpT = 0

                    For i = 1 To RowsFinal.Length - 1
                        If RowsFinal(i)(0) = "*" Then
                            FirstItemPosition = i
                            Exit For
                        End If
                    Next

                    If FirstItemPosition <> -1 Then
                        FirstItemPosition = FirstItemPosition - 1
                        RowSpanMax = FirstItemPosition

                        If FirstRowHTH Then
                            RowSpanMax = RowSpanMax - 1
                        End If

                    End If

                    ColsFinal = RowsFinal(0).Split(Chr(124))

                    ReDim aTH(ColsFinal.Length)
                    ReDim aCP(ColsFinal.Length)

                    For j = 0 To ColsFinal.Length - 1
                        'descobre se a coluna eh heard
                        If ColsFinal(j) <> "" AndAlso ColsFinal(j)(0) = "*" Then
                            aTH(j) = True
                        Else
                            aTH(j) = False
                        End If

                        'separa numero de colunas e retira as colunas que foram unidas
                        'se ignorar as colunas tem que marcar o item para saber em qual coluna comeca o Item real
                        '(Pois na composicao quando o historico eh anotado, isso eh feito para indicar que posicao deu o erro)
                        If ColsFinal(j) <> "" AndAlso ColsFinal(j).IndexOf("^") <> -1 Then
                            aCP(j) = True
                        Else
                            aCP(j) = False
                        End If
                    Next
                    HtmlFinal &= "<table id='tbGridCalrolia" & TableCounter.ToString & "' style='border:none;' CellSpacing='1' Class='table table-bordered table-condensed table-responsive TabelaDoctors TabelaGridDoctors'>"
                    For i = 1 To RowsFinal.Length - 1
                        OriginalComInputs &= "<CRLF>"
                        'descobre se a linha eh heard
                        If RowsFinal(0) <> "" AndAlso RowsFinal(i)(0) = "*" Then
                            FirstItem = True
                        Else
                            FirstItem = False
                        End If

                        ColsFinal = RowsFinal(i).Split(Chr(124))

                        HtmlFinal &= "<tr>"

                        For j = 0 To ColsFinal.Length - 1
                            'coluna de primeira LINHA ou COLUNA será Cabeçalho.
                            If (FirstRowHTH And i = 1) Or (FirstColHTH And j = 0) Then
                                HtmlFinal &= "<th class='active'>"
                                ' Header cells here are never given placeholders; they are centred
                                ' only when their text starts with '^' or their column is marked.
                                AtributoCelula = RetiraCaracteresInvalidosCelula_EX(ColsFinal(j), aCP(j), True)
                                HtmlFinal &= AtributoCelula
                                OriginalComInputs += IIf(FirstItem, "*" & AtributoCelula.Trim, AtributoCelula.Trim)
                                HtmlFinal &= "</th>"
                            Else
                                If FirstItem Then
                                    HtmlFinal &= "<td colspan='" & (ColsFinal.Length - 1).ToString & "'>"
                                    AtributoCelula = RetiraCaracteresInvalidosCelula_EX(ColsFinal(j), aCP(j), False)
                                    HtmlFinal &= AtributoCelula
                                    OriginalComInputs &= AtributoCelula.Trim
                                    For lh As Integer = j To ColsFinal.Length - 2
                                        OriginalComInputs &= "<PI>"
                                    Next
                                    HtmlFinal &= "</td>"
                                    Exit For
                                ElseIf aTH(j) Then
                                    If (FirstItemPosition <> -1 And (FirstRowHTH And i = 2)) Or (FirstRowHTH = False And i = 1) Then
                                        If FirstItemPosition <> -1 Then
                                            HtmlFinal &= "<td rowspan='" & RowSpanMax.ToString & "'>"
                                        Else
                                            OriginalComInputs &= "*"
                                            HtmlFinal &= "<td rowspan='" & (RowsFinal.Length - 1).ToString & "'>"
                                        End If

                                        AtributoCelula = RetiraCaracteresInvalidosCelula_EX(ColsFinal(j), aCP(j), False)
                                        HtmlFinal &= AtributoCelula
                                        OriginalComInputs &= AtributoCelula.Trim
                                        HtmlFinal &= "</td>"
                                    End If
                                Else
                                    HtmlFinal &= "<td>"
                                    AtributoCelula = RetiraCaracteresInvalidosCelula_EX(ColsFinal(j), aCP(j), False)
                                    HtmlFinal &= AtributoCelula
                                    OriginalComInputs &= AtributoCelula.Trim
                                    HtmlFinal &= "</td>"
                                End If
                            End If

                            If j <> (ColsFinal.Length - 1) Then
                                OriginalComInputs &= "<PI>"
                            End If

                        Next
                        HtmlFinal &= "</tr>"
                    Next
                    HtmlFinal &= "</table>"

                    OriginalComInputs = "Inputs=" & TableCounter.ToString & "." & InputCounter.ToString & ";" & OriginalComInputs
                End If
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Removes the marker characters &lt;, &gt;, ^ and * from a cell. It wraps the result in
        ''' center tags when the raw value starts with '^', or when the column is centred and the
        ''' value does not start with '&lt;'. "^Total" gives &lt;center&gt;Total&lt;/center&gt;,
        ''' while "&lt;x" in a centred column gives plain x. An empty value is returned empty.
        ''' </summary>
        Private Shared Function RetiraCaracteresInvalidosCelula_EX(Valor As String, Centralizar As Boolean, Optional IsTH As Boolean = False) As String
            Dim tmp = Valor
            tmp = tmp.Replace("<", "")
            tmp = tmp.Replace(">", "")
            tmp = tmp.Replace("^", "")
            tmp = tmp.Replace("*", "")
            If Valor <> "" AndAlso Valor(0) <> "<" AndAlso (Valor(0) = "^" Or Centralizar) Then
                tmp = "<center>" & tmp & "</center>"
            End If
            Return tmp
        End Function

        ''' <summary>
        ''' Strips the same marker characters as the _EX version but adds no center tags. A
        ''' non-header cell that is empty or exactly "&lt; " is first replaced by
        ''' INPUT_&lt;table&gt;_&lt;count&gt;. The count is taken after raising InputCounter and
        ''' padded to two digits, so the third blank cell of table 2 becomes INPUT_2_03.
        ''' </summary>
        Private Shared Function RetiraCaracteresInvalidosCelula(Valor As String, Centralizar As Boolean, Optional IsTH As Boolean = False) As String
            Dim AtributoSimples As String = IIf(IsTH = False, "INPUT_" & TableCounter.ToString & "_@CC", "")

            If (Valor = "" Or Valor = "< ") AndAlso IsTH = False Then
                InputCounter += 1
                Valor = (AtributoSimples.Replace("@CC", InputCounter.ToString("00")))
            End If

            Dim tmp = Valor
            tmp = tmp.Replace("<", "")
            tmp = tmp.Replace(">", "")
            tmp = tmp.Replace("^", "")
            tmp = tmp.Replace("*", "")
            If Valor <> "" AndAlso Valor(0) <> "<" AndAlso (Valor(0) = "^" Or Centralizar) Then
                tmp = tmp
            End If
            Return tmp
        End Function

        ''' <summary>
        ''' Edits one stored history line, identified by patient, date, day position and line
        ''' position. The new text is appended to the line, or replaces it for a check attribute.
        ''' Any "%%" attachment tail is kept at the end. True means the row was found and updated,
        ''' and MsgErro then holds a "sucesso|" text; otherwise it holds an error text.
        ''' </summary>
        Public Shared Function UpdateHistoricoUmaLinha(CodPaciente As Integer, DataHistorico As Date, NumHistorico As Integer, PosLinha As Integer, TextoHistorico As String, ByRef MsgErro As String) As Boolean
            Dim lstHist As Collection = New Collection
            Dim mdl As New ClasseORMHistorico
            Dim TemCheck As Boolean
            Dim Pos As Integer
            Dim Sufixo As String = ""

            Try
                'se conseguiu abrir o arquivo de historico
                If Not AbreArquivos() Then
                    FechaArquivos()
                    LastEventHadError = True
                    LastEventDescription = "erro;Não foi possível acessar o banco de dados no momento"
                    MsgErro = LastEventDescription
                    Return False
                End If

                'monta o filtro
                Dim Filtro As String = ""
                ' The date is written as dd/MM/yyyy to match how InsertNewHistorico stores
                ' DATACONSULTA. All rows of that day are fetched, and the two positions are
                ' matched in the loop below.
                Filtro = "CODPACIENTE=" & CodPaciente.ToString
                Filtro &= " AND DATACONSULTA='" & DataHistorico.ToString("dd/MM/yyyy") & "'"

                'tenta obter os registros
                If dbHistorico.GetByFilter(lstHist, True, 0, "*", Filtro, "", 0) Then
                    Dim encontrei As Boolean = False
                    'varre a colecao retornada
                    For Each _mdlAlvo As ClasseORMHistorico In lstHist
                        If _mdlAlvo.PosicaoHistoricoDia = NumHistorico AndAlso _mdlAlvo.PosicaoAtributoHistorico = PosLinha Then
                            mdl = _mdlAlvo
                            encontrei = True
                            Exit For
                        End If
                    Next

                    If encontrei Then
                        ' The check-attribute lookup goes through the doctor of the stored line.
                        ' The private or shared attribute table is therefore chosen by that
                        ' doctor's CompartilhaElementosHistorico setting.
                        TemCheck = VerificaTipoAtributoCheck(mdl.Atributo, "", mdl.CodMedico.ToString)
                        'separa o final do historico (apos %%) do texto
                        Pos = mdl.Historico.IndexOf("%%")
                        ' The tail from the first "%%" onwards holds attachment names and is put
                        ' back after the edit. For example, "PA 12x8%%foto.jpg" plus the new text
                        ' "FC 80" becomes "PA 12x8", CR LF, "FC 80%%foto.jpg". A check attribute
                        ' gives "FC 80%%foto.jpg". A stored text of just "%%" is left whole,
                        ' because the length test needs more than two characters.
                        If Pos <> -1 AndAlso mdl.Historico.Length > 2 Then
                            Sufixo = mdl.Historico.Substring(Pos)
                            mdl.Historico = mdl.Historico.Substring(0, Pos)
                        End If
                        'se o atributo nao for check, acrescenta o texto nesta LINHA
                        If Not TemCheck Then
                            ' A blank existing text gets no leading line break, so the first
                            ' addition starts the line.
                            If mdl.Historico.Trim.Length > 0 Then mdl.Historico &= vbCrLf
                            mdl.Historico &= TextoHistorico
                            'Se for atributo check, substitui o texto da linha
                        ElseIf TemCheck Then
                            mdl.Historico = TextoHistorico
                        End If

                        'devolve o final do historico
                        If Pos <> -1 AndAlso Sufixo <> "" Then
                            mdl.Historico &= Sufixo
                        End If
                        'atualiza o banco de dados
                        If dbHistorico.Update(mdl) Then
                            MsgErro = "sucesso|registro alterado com sucesso"
                            Return True
                        Else
                            MsgErro = dbHistorico.LastErrorDescription
                            Return False
                        End If
                    Else
                        MsgErro = "erro;Não foi possível encontrar o histórico a atualizar"
                        LastEventDescription = MsgErro
                        LastEventHadError = True
                        Return False
                    End If
                Else
                    LastEventHadError = True
                    LastEventDescription = dbHistorico.LastErrorDescription
                    FechaArquivos()
                    Return False
                End If
            Catch ex As Exception
                LastEventHadError = True
                LastEventDescription = "erro;Não foi possível acessar o banco de dados no momento"
                MsgErro = LastEventDescription
                FechaArquivos()
                Return False
            Finally
                ' FechaArquivos runs here on every path, including those that already closed the
                ' table; its own Try absorbs any error from the repeated close.
                FechaArquivos()
            End Try
        End Function

        ''' <summary>
        ''' Saves a Base64 image as a JPG under DADOS\IMAGENS and records it on one history line.
        ''' The file name is appended to the "%%" tail and Observacao is set to "i". The
        ''' ';'-separated parameters are patient, date, doctor, attribute, day position, line
        ''' position, extension and Base64 image, plus an optional ninth part. True is returned only
        ''' when both the file save and the table update succeed.
        ''' </summary>
        Public Shared Function AnexaImagemHistorico(vetParams() As String, ByRef msgErro As String) As Boolean
            Dim _filtro As String = "DATACONSULTA='@DATA@' AND CODPACIENTE=@CODPAC@ AND ATRIBUTO='@ATRIBUTO@'"
            Dim _ordem As String = ""
            Dim colHistorico As New Collection
            Dim _ormHistoricoModel As ClasseORMHistorico
            Dim ormHistoricoPreUpdate As ClasseORMHistorico
            Dim Filtro As String = ""
            Dim strcodPaciente As String = ""
            Dim strdataConsulta As String = ""
            Dim strCodMedico As String = ""
            Dim strAtributo As String = ""
            Dim strPosicaoHistoricoDia As String = ""
            Dim strPosicaoAtributoHistorico As String = ""
            Dim strExtensao As String = ""
            Dim strImagemBase64 As String = ""
            Dim dtaDataConsulta As Date
            Dim extensoesSuportadas As String()
            Dim imagem As Image
            Dim imagemSaved As Boolean = False
            Dim imagemUpdated As Boolean = False

            Try
                If Not AbreArquivos() Then
                    FechaArquivos()
                    LastEventHadError = True
                    LastEventDescription = "Não foi possível acessar o banco de dados no momento"
                    msgErro = LastEventDescription
                    Return False
                End If
                If vetParams.Length > 0 Then strcodPaciente = vetParams(0).Trim
                If vetParams.Length > 1 Then strdataConsulta = vetParams(1).Trim
                If vetParams.Length > 2 Then strCodMedico = vetParams(2).Trim
                If vetParams.Length > 3 Then strAtributo = vetParams(3).Trim
                If vetParams.Length > 4 Then strPosicaoHistoricoDia = vetParams(4).Trim
                If vetParams.Length > 5 Then strPosicaoAtributoHistorico = vetParams(5).Trim
                If vetParams.Length > 6 Then strExtensao = vetParams(6).Trim
                If vetParams.Length > 7 Then strImagemBase64 = vetParams(7).Trim
                ' A ninth part replaces the attribute given in the fourth.
                If vetParams.Length > 8 Then strAtributo = vetParams(8).Trim

                'if data is invalid...abort
                If Not utilGeral.getDataNormalParse(strdataConsulta, dtaDataConsulta) Then
                    LastEventDescription = "Não foi possível interpretar a DATA do histórico informada"
                    LastEventHadError = True
                    msgErro = LastEventDescription
                    Return False
                End If

                Dim codPacienteNum As Integer
                ' The patient code must parse as an Integer; it is used as a number in the filter
                ' and as text for the file name.
                If Not Integer.TryParse(strcodPaciente, codPacienteNum) Then
                    LastEventDescription = "Código de paciente inválido"
                    LastEventHadError = True
                    msgErro = LastEventDescription
                    Return False
                End If

                ' The image is decoded before the history lookup, so a bad image fails without any
                ' row being read or written.
                imagem = utilImagens.GetImageFromBase64String(strImagemBase64)
                If imagem Is Nothing Then
                    LastEventHadError = True
                    LastEventDescription = "Não foi possível fazer a conversão da imagem recebida"
                    msgErro = LastEventDescription
                    Return False
                End If

                ' The placeholders in the filter template are replaced one by one. The date goes
                ' in as dd/MM/yyyy, and quotes in the attribute are doubled.
                Filtro = _filtro
                Filtro = Filtro.Replace("@DATA@", dtaDataConsulta.ToString("dd/MM/yyyy"))
                Filtro = Filtro.Replace("@CODPAC@", codPacienteNum.ToString)
                Filtro = Filtro.Replace("@ATRIBUTO@", strAtributo.Replace("'", "''"))

                _ordem = ""

                'tenta obter os registros por filtro
                If dbHistorico.GetByFilter(colHistorico, True, 0, "*", Filtro, _ordem, 2) Then
                    ' One file name is reserved before the loop, with extension jpg.
                    ' ObtemNomeArquivoImagem numbers it from the patient code against the files
                    ' already in DADOS\IMAGENS.
                    Dim newFileName = ObtemNomeArquivoImagem(strcodPaciente, "jpg", "")
                    For Each _ormHistorico As ClasseORMHistorico In colHistorico
                        ' The positions arrive as strings, and VB converts them for the comparison
                        ' with the numeric fields; an empty or non-numeric value throws and is
                        ' reported through the Catch. When no row matches, the loop ends with
                        ' imagemUpdated False and msgErro unchanged.
                        If _ormHistorico.PosicaoHistoricoDia = strPosicaoHistoricoDia AndAlso _ormHistorico.PosicaoAtributoHistorico = strPosicaoAtributoHistorico Then
                            'save to disk
                            If utilImagens.SaveImageToDisk(imagem, newFileName, Globals.DiretorioSistema & "\DADOS\IMAGENS", False, utilImagens.EnumTipoImagem.eJPG) Then
                                imagemSaved = True
                                Dim historicoModificado As String = _ormHistorico.Historico
                                ' The first image starts the "%%" tail, and later ones are added
                                ' after a space. "Raio X" becomes "Raio X%%<name1>", and a second
                                ' image then gives "Raio X%%<name1> <name2>".
                                If Not historicoModificado.Trim.Contains("%%") Then
                                    historicoModificado &= "%%" & newFileName
                                Else
                                    historicoModificado &= " " & newFileName
                                End If
                                _ormHistorico.Historico = historicoModificado
                                _ormHistorico.Observacao = "i"
                                ormHistoricoPreUpdate = _ormHistorico
                                'save to database
                                If dbHistorico.Update(ormHistoricoPreUpdate) Then
                                    imagemUpdated = True
                                Else 'erro salvando no database
                                    LastEventDescription = "Erro ao fazer update no Histórico"
                                    LastEventHadError = True
                                    msgErro = LastEventDescription
                                    imagemUpdated = False
                                End If
                            Else
                                'erro copiando o arquivo
                                LastEventDescription = "Não foi possível salvar a imagem no sistema."
                                LastEventHadError = True
                                msgErro = LastEventDescription
                                imagemUpdated = False
                            End If
                            Exit For
                        End If
                    Next
                    Return imagemUpdated
                Else
                    LastEventHadError = True
                    LastEventDescription = dbHistorico.LastErrorDescription
                    msgErro = LastEventDescription
                    FechaArquivos()
                    Return False
                End If
            Catch ex As Exception
                LastEventHadError = True
                LastEventDescription = "erro:" & dbHistorico.LastErrorDescription & " " & ex.Message
                msgErro = LastEventDescription
                FechaArquivos()
                Return False
            Finally
                FechaArquivos()
            End Try
        End Function

        ''' <summary>
        ''' Fetches all history rows of a patient's day and passes back, through ormResult, the one
        ''' with the given day and line positions. True means the query ran, even when no row
        ''' matched. ormResult is then left as the caller passed it, so callers need to check it.
        ''' </summary>
        Public Shared Function getHistoricoUmaLinha(CodPaciente As Integer, DataHistorico As Date, PosDia As Integer, PosLinha As Integer, ByRef ormResult As ClasseORMHistorico, Optional ByRef msgErro As String = "") As Boolean
            Try
                If Not AbreArquivos() Then
                    FechaArquivos()
                    LastEventHadError = True
                    LastEventDescription = "erro;Não foi possível acessar o banco de dados no momento"
                    msgErro = LastEventDescription
                    Return False
                End If
                Dim lstHist As New Collection
                Dim Filtro As String = ""

                Filtro = "CODPACIENTE=" & CodPaciente.ToString
                Filtro &= " AND DATACONSULTA='" & DataHistorico.ToString("dd/MM/yyyy") & "'"
                Dim coleMdlhist As New Collection
                If dbHistorico.GetByFilter(coleMdlhist, True, 0, "*", Filtro, "", 0) Then
                    For Each _ormHist As ClasseORMHistorico In coleMdlhist
                        If _ormHist.PosicaoHistoricoDia = PosDia AndAlso _ormHist.PosicaoAtributoHistorico = PosLinha Then
                            ormResult = _ormHist
                            Exit For
                        End If
                    Next
                    Return True
                Else
                    LastEventHadError = True
                    LastEventDescription = dbHistorico.LastErrorDescription
                    msgErro = LastEventDescription

                    FechaArquivos()
                    Return False
                End If
            Catch ex As Exception
                LastEventDescription = ex.Message
                LastEventHadError = True
                msgErro = ex.ToString
                FechaArquivos()
                Return False
            Finally
                FechaArquivos()
            End Try
        End Function

        ''' <summary>
        ''' Opens the history table, updates the given object with dbHistorico.Update and closes the
        ''' table in Finally. msgErro receives a "sucesso|" text or the accessor's last error
        ''' description.
        ''' </summary>
        Public Shared Function UpdateHistoricoViaORM(orm As ClasseORMHistorico, Optional ByRef msgErro As String = "") As Boolean
            Try
                If Not AbreArquivos() Then
                    FechaArquivos()
                    LastEventHadError = True
                    LastEventDescription = "erro;Não foi possível acessar o banco de dados no momento"
                    msgErro = LastEventDescription
                    Return False
                End If

                If dbHistorico.Update(orm) Then
                    msgErro = "sucesso|registro alterado com sucesso"
                    Return True
                Else
                    msgErro = dbHistorico.LastErrorDescription
                    Return False
                End If

            Catch ex As Exception
                LastEventDescription = ex.Message
                LastEventHadError = True
                msgErro = ex.ToString
                FechaArquivos()
                Return False
            Finally
                FechaArquivos()
            End Try
        End Function

        Public Shared Function UpdatePreConsultaViaORM(orm As ClasseORMHistorico, Optional ByVal msgErro As String = "") As Boolean
            Try

            Catch ex As Exception

            End Try
        End Function

        ''' <summary>
        ''' Decodes the Base64 text and writes the bytes as a JPG into a fixed folder, under a name
        ''' that ObtemNomeArquivoImagem chooses for that folder.
        ''' </summary>
        Public Shared Function Teste01Imagem(ImageBase64String As String, codPaciente As Integer)
            'reconstroi a imagem
            Dim diretorioParaGravar As String = "C:\Temp\imagens\TesteLoad"
            Dim vetBytesImagem() As Byte = Convert.FromBase64String(ImageBase64String)
            Dim img As Image = utilImagens.GetImageFromByteArray(vetBytesImagem)
            Dim extensao As String = utilImagens.GetExtensaoFromImage(img)
            Dim NomeArquivo As String = ObtemNomeArquivoImagem(codPaciente, "jpg", "C:\Temp\imagens\TesteLoad")
            'save to disk
            utilImagens.SaveImageToDisk(vetBytesImagem, NomeArquivo, diretorioParaGravar, False, utilImagens.EnumTipoImagem.eJPG)
        End Function

        ''' <summary>
        ''' Chooses a free image file name for a patient, probing names with Dir until one does not
        ''' exist or the 999th is reached. Codes of up to six digits are padded to six and followed
        ''' by a two-digit counter: patient 123 gives 00012301, then 00012302, growing to three
        ''' digits past 99. Longer codes use -001, -002, and code 0 uses an eight-digit counter,
        ''' 00000001. Any exception gives "".
        ''' </summary>
        Public Shared Function ObtemNomeArquivoImagem(CodPaciente As Integer, Extensao As String, Optional Diretorio As String = "") As String
            Dim NomeArquivo As String
            Dim ContArquivo As Integer
            Dim ExistsItem As String

            If Diretorio = "" Then
                Diretorio = Globals.DiretorioSistema & "\DADOS\IMAGENS"
            End If

            Try
                If CodPaciente <> 0 Then
                    If CodPaciente.ToString.Length <= 6 Then
                        NomeArquivo = Diretorio & "\" & CodPaciente.ToString.PadLeft(6, "0"c) & "01." & Extensao
                    Else
                        NomeArquivo = Diretorio & "\" & CodPaciente.ToString & "-001." & Extensao
                    End If
                Else
                    NomeArquivo = Diretorio & "\00000001." & Extensao
                End If

                ContArquivo = 1
                ' Dir returns an empty string when no file matches the name, which ends the
                ' probing.
                ExistsItem = Dir(NomeArquivo, FileAttribute.Normal)
                While ExistsItem <> "" And ContArquivo < 999
                    ContArquivo += 1

                    If CodPaciente <> 0 Then
                        If CodPaciente.ToString.Length <= 6 Then
                            NomeArquivo = Diretorio & "\" & CodPaciente.ToString.PadLeft(6, "0"c) & ContArquivo.ToString.PadLeft(2, "0"c) & "." & Extensao
                        Else
                            NomeArquivo = Diretorio & "\" & CodPaciente.ToString & "-" & ContArquivo.ToString.PadLeft(3, "0"c) & "." & Extensao
                        End If
                    Else
                        NomeArquivo = Diretorio & "\" & ContArquivo.ToString.PadLeft(8, "0"c) & "." & Extensao
                    End If

                    ExistsItem = Dir(NomeArquivo, FileAttribute.Normal)
                End While

                ' The full path is passed to StrCRight with '\', and that result is what callers
                ' receive and pass on as the file name.
                Return Global.ZenleTro.UString.StrCRight(NomeArquivo, "\")
            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Wraps a message in the "erro;" reply form used by the task branches.
        ''' </summary>
        Private Shared Function GeraErroRetorno(msgErro As String) As Byte()
            Dim valor As String = "erro;" & msgErro
            Return System.Text.Encoding.UTF8.GetBytes(valor)
        End Function

        ''' <summary>
        ''' Decides whether the current user may change a history entry. The checks run in this
        ''' order: the user is a doctor, the Globals edition and subscription flags are set, there
        ''' is no global block, and neither of two permission strings is present. Policy code 0 then
        ''' allows the change at once; otherwise the same-day and owner-only settings may each deny
        ''' it. The Boolean results are converted to the String return type, so callers get "True"
        ''' or "False".
        ''' </summary>
        Public Shared Function HistoricoPodeAlterar(DataHistorico As String, CodMedicoNoHistorico As String, CodMedicoAcessando As Integer, IsUserMedico As Boolean, NomeUserAcessando As String, PermissoesUsuario As String) As String
            If Not IsUserMedico Then Return False
            If Not Globals.IsDoctors2019() Then Return False
            If Not Globals.IsClienteAssinante Then Return False
            If Not IsUserMedico Then Return False
            If Globals.HistoricoAlterarBloqueadoGeral Then Return False
            ' Holding either permission text denies the change, whatever the policy settings.
            If PermissoesUsuario.Contains("Pacientes.Historico.DorviNex: apenas acrescentar dados") Or PermissoesUsuario.Contains("Pacientes.Historico.Alterar") Then Return False
            If Globals.HistoricoPoliticaDeAlteracoesCodigo = 0 Then Return True
            If Globals.HistoricoAlterarSomenteHistoricoMesmoDia Then
                If Not IsHistoricoDeHoje(DataHistorico) Then Return False
            End If
            If Globals.HistoricoAlterarSomenteDonoDoHistorico Then
                ' The owner test compares the accessing user's name, trimmed and upper-cased, with
                ' the CodMedicoNoHistorico text, so both arguments need to be the same kind of
                ' value.
                If Not NomeUserAcessando.ToUpper.Trim = CodMedicoNoHistorico.ToUpper.Trim Then Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Finds the row whose Codigo equals CodUsuario, ignoring case and surrounding spaces, and
        ''' returns its CodMedico as an Integer. -1 covers every failure: no table, no match, a
        ''' non-numeric CodMedico or an exception. The table is only read.
        ''' </summary>
        Public Shared Function GetCodMedicoByNomeUsuario(CodUsuario As String, ByRef dtmedicos As DataTable) As Integer
            Try
                If dtmedicos IsNot Nothing Then
                    For Each dr As DataRow In dtmedicos.Rows
                        If CodUsuario.ToUpper.Trim = dr("Codigo").ToString.ToUpper.Trim Then
                            Return If(IsNumeric(dr("CodMedico").ToString.Trim), Convert.ToInt32(dr("CodMedico").ToString.Trim), -1)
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
        ''' Compares the DataInvertida result for the given date with today's date as yyyyMMdd text.
        ''' The entry counts as today's only when the two strings are equal, and any exception
        ''' counts as not today.
        ''' </summary>
        Private Shared Function IsHistoricoDeHoje(DataConsulta As String) As Boolean
            Try
                Dim dataFormatada As String = Global.ZenleTro.UString.DataInvertida(DataConsulta)
                Dim dataComparacao As String = Now.ToString("yyyyMMdd")
                If dataFormatada = dataComparacao Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function TestaBuscaPreConsulta() As Collection
            Dim _pesquisaPreConsulta = New Collection
            Dim FiltroPre As String = "CODPACIENTE=16317 AND DATACONSULTA='20210127'"
            Dim OrderPre As String = "PosicaoPreConsultaDia='1'"

            If dbPreConsulta.GetByFilter(_pesquisaPreConsulta, True, 0, "*", FiltroPre, OrderPre, 0) Then
                Dim x = "success"
            Else
                Dim y = dbPreConsulta.LastErrorDescription
            End If

            Return _pesquisaPreConsulta
        End Function

        ''' <summary>
        ''' Inserts a new pre-consultation for a patient and date, as a division after the highest
        ''' one already stored that day. Part 0 is the doctor, part 1 the patient, part 2 the date,
        ''' part 3 the format name, part 5 the division and part 6 a JSON list of mdlHistoricoItem.
        ''' Each item becomes one PRECONSULTA row numbered from 1, and SalvarLinhasPreConsulta
        ''' writes them all.
        ''' </summary>
        Private Shared Function InsertNewPreConsulta(vetParametros() As String, ByRef msgRetorno As String) As Boolean
            Dim CodPaciente As Integer = 0
            Dim CodMedico01 As Integer = 0
            Dim DivisaPreConsultaString As String = ""
            Dim DivisaPreConsulta As Integer = 0
            Dim DataPre As Date
            Dim Formato As String = ""
            Dim Expandida As Boolean = False
            Dim Expandido As String = ""
            Dim ListaObtida As New List(Of mdlHistoricoItem)
            Dim ListaLinhas As New List(Of ClasseORMPreConsulta)
            Dim mdlPreConsulta As ClasseORMPreConsulta
            Dim PosicaoPreConsultaDia As Integer = 1
            Dim OldDivisaoLinha As Integer = 0
            Dim converted As Boolean

            Try
                ' Seven parts are needed because the split stops at seven, which leaves the JSON
                ' whole in the last part.
                If vetParametros.Length < 7 Then
                    msgRetorno = "Quantidade de parâmetros incorreta"
                    Return False
                End If

                Dim StrMedico01 As String = vetParametros(0)
                converted = Integer.TryParse(StrMedico01, CodMedico01)
                If Not converted Then
                    msgRetorno = "Codigo Médico inválido"
                    Return False
                Else
                    If CodMedico01 = 0 Then
                        msgRetorno = "Codigo Médico inválido ou não informado"
                        Return False
                    End If
                End If
                ' The doctor must pass isMedicoPermitidoInsertHistorico before the patient, date
                ' and list are read.
                If Not isMedicoPermitidoInsertHistorico(CodMedico01) Then
                    msgRetorno = "Este usuário não tem permissão para Inserir Históricos"
                    Return False
                End If

                Dim StrDivisao As String = vetParametros(5).Trim
                converted = Integer.TryParse(StrDivisao, DivisaPreConsulta)
                ' The division must parse to a non-zero integer, or the insert stops here.
                If Not converted OrElse DivisaPreConsulta = 0 Then
                    msgRetorno = "Codigo PosPreConsultaDia não informado ou inválido"
                    Return False
                End If

                Dim CodPaciStr = vetParametros(1).Trim
                converted = Integer.TryParse(CodPaciStr, CodPaciente)
                If Not converted Then
                    msgRetorno = "Codigo Paciente inválido ou não informado"
                    Return False
                Else
                    If CodPaciente = 0 Then
                        msgRetorno = "Codigo Paciente inválido ou não informado"
                        Return False
                    End If
                End If

                If Not utilGeral.getDataNormalParse(vetParametros(2), DataPre) Then
                    msgRetorno = "Data da Pre Consulta não informada ou inválida"
                    Return False
                End If

                Dim CodPrefixo As String
                CodPrefixo = vetParametros(3).Trim
                If CodPrefixo.Length = 0 Then
                    msgRetorno = "Parâmetro Nome do Formato de Pre Consulta inválido"
                    Return False
                End If

                Expandida = False
                'SE FOR NECESSARIO CONVERTER O FORMATO DE ENTRADA, AQUI SERA O LUGAR
                ListaObtida = JsonConvert.DeserializeObject(Of List(Of mdlHistoricoItem))(vetParametros(6))
                ' A null or empty list stops the insert before any query is made.
                If ListaObtida Is Nothing OrElse Not ListaObtida.Count > 0 Then
                    msgRetorno = "Quantidade de linhas de histórico insuficiente"
                    Return False
                End If

                Dim SQL As String = "SELECT CodPaciente,DataConsulta,Atributo,Observacao,PosLinha,PosicaoPreConsultaDia,CodLinhaPreCons,CodPreConsDia FROM PRECONSULTA WHERE CODPACIENTE=@CODPACIENTE AND DATACONSULTA='@DATACONSULTA'"
                SQL = SQL.Replace("@CODPACIENTE", CodPaciente.ToString)
                ' PRECONSULTA dates are written as yyyyMMdd, while HISTORICO uses dd/MM/yyyy.
                SQL = SQL.Replace("@DATACONSULTA", DataPre.ToString("yyyyMMdd"))
                Dim dt As DataTable = CALROLIA.DAL.dalGenerics.getDataTableFromSQL(SQL)
                Dim CodPreConsultaDia As Integer
                'verifica a existencia de linhas neste data table
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    ' Only rows with '@' in the attribute count. DataConsulta is matched in three
                    ' forms, so rows stored as dd/MM/yyyy, yyyy/MM/dd or yyyyMMdd text all take
                    ' part in the maximum.
                    For Each row As DataRow In dt.Rows
                        'verifica se eh uma linha de CHK. (uma linha de CHK nao salva @ no inicio de atributo)
                        If Not row("Atributo").ToString.Contains("@") Then Continue For
                        'ja filtrei o paciente no select;
                        'testa se esta linha eh do Paciente que esta salvando e tambem eh da consulta sendo salva agora
                        If row("CodPaciente").ToString = CodPaciente.ToString AndAlso (row("DataConsulta").ToString.Contains(DataPre.ToString("dd/MM/yyyy")) Or row("DataConsulta").ToString.Contains(DataPre.ToString("yyyy/MM/dd")) Or row("DataConsulta").ToString.Contains(DataPre.ToString("yyyyMMdd"))) Then
                            'se achou allguma linha que se encaixa
                            'vou gravar a PreConsulta com a divisao seguinte
                            'obtenho a maior divisao existente
                            CodPreConsultaDia = Convert.ToInt32(row("CodPreConsDia").ToString)
                            If CodPreConsultaDia > OldDivisaoLinha Then OldDivisaoLinha = CodPreConsultaDia
                        End If
                    Next
                End If
                ' The new division is the highest found plus one, or 1 when none was found; stored
                ' divisions 1 and 2 make this insert division 3.
                If OldDivisaoLinha = 0 Then
                    OldDivisaoLinha = 1
                Else
                    OldDivisaoLinha += 1
                End If
                Dim counter As Integer = 0
                For Each itemHistorico As mdlHistoricoItem In ListaObtida
                    mdlPreConsulta = New ClasseORMPreConsulta
                    mdlPreConsulta.Atributo = itemHistorico.Atributo
                    ' Convert.ToByte of the character Chr(n) yields n, so lines are numbered 1, 2,
                    ' 3 in list order. Counts too large for a byte make the conversion throw,
                    ' which ends in the general error reply.
                    mdlPreConsulta.CodLinhaPreCons = Convert.ToByte(Chr(counter + 1))
                    counter += 1
                    mdlPreConsulta.CodMedico = CodMedico01
                    mdlPreConsulta.CodPaciente = CodPaciente
                    mdlPreConsulta.CodPreConsDia = Convert.ToByte(OldDivisaoLinha.ToString)
                    mdlPreConsulta.DataConsulta = DataPre.ToString("yyyyMMdd")
                    mdlPreConsulta.Observacao = itemHistorico.Obs
                    ' Grid items arrive with <CRLF> between rows and <PI> between cells. They are
                    ' stored with a carriage return and '|' instead, the form that
                    ' TransformaGridHistoricoHTML splits again.
                    If itemHistorico.Obs.ToString.ToUpper.Trim = "G" Then
                        Dim HistGrade As String = itemHistorico.Historico
                        HistGrade = HistGrade.Replace("<CRLF>", vbCr)
                        HistGrade = HistGrade.Replace("<PI>", "|")
                        itemHistorico.Historico = HistGrade
                    End If
                    mdlPreConsulta.PreCons = itemHistorico.Historico
                    ListaLinhas.Add(mdlPreConsulta)
                Next
                If ListaLinhas.Count > 0 Then
                    Return SalvarLinhasPreConsulta(ListaLinhas, msgRetorno)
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
        ''' Inserts a new history entry for a patient and date, at the day position after those
        ''' already stored. The parameters are doctor, patient, date, format name and expand flag,
        ''' followed by the JSON list of mdlHistoricoItem; the doctor must pass
        ''' isMedicoPermitidoInsertHistorico. Items with blank attributes are skipped, and the rest
        ''' become HISTORICO rows that share one PosicaoHistoricoDia. SalvarLinhasHistorico writes
        ''' them.
        ''' </summary>
        Private Shared Function InsertNewHistorico(vetParametros() As String, ByRef msgRetorno As String) As Boolean
            Dim CodMedico As Integer = 0
            Dim CodPaciente As Integer = 0
            Dim DataHistorico As Date
            Dim Formato As String = ""
            Dim Expandida As Boolean = False
            Dim Expandido As String = If(vetParametros.Length > 6, vetParametros(6), "")
            Dim ListaObtida As New List(Of mdlHistoricoItem)
            Dim ListaLinhas As New List(Of ClasseORMHistorico)
            Dim mdlHistorico As ClasseORMHistorico
            Dim PosicaoHistoricoDia As Integer = 1
            Dim OldDivisaoLinha As Integer = 0
            Dim converted As Boolean
            Try
                ' At least seven parts are required, because the JSON rejoined below runs from
                ' part 5 up to, but not including, the last part.
                If vetParametros.Length < 7 Then
                    msgRetorno = "Quantidade de parâmetros incorreta"
                    Return False
                End If

                Dim StrMedico As String = vetParametros(0)
                converted = Integer.TryParse(StrMedico, CodMedico)
                If Not converted Then
                    msgRetorno = "Codigo Médico inválido"
                    Return False
                Else
                    If CodMedico = 0 Then
                        msgRetorno = "Codigo Médico inválido ou não informado"
                        Return False
                    End If
                End If
                If Not isMedicoPermitidoInsertHistorico(CodMedico) Then
                    msgRetorno = "Este usuário não tem permissão para Inserir Históricos"
                    Return False
                End If

                Dim CodPaciStr = vetParametros(1).Trim
                converted = Integer.TryParse(CodPaciStr, CodPaciente)
                If Not converted Then
                    msgRetorno = "Codigo Paciente inválido ou não informado"
                    Return False
                Else
                    If CodPaciente = 0 Then
                        msgRetorno = "Codigo Paciente inválido ou não informado"
                        Return False
                    End If
                End If

                ' The date is parsed as sent, without the DataInvertida step that the UPDATE
                ' command uses.
                If Not utilGeral.getDataNormalParse(vetParametros(2), DataHistorico) Then
                    msgRetorno = "Data do histórico não informada ou inválida"
                    Return False
                End If

                Dim CodPrefixo As String
                CodPrefixo = vetParametros(3).Trim
                If CodPrefixo.Length = 0 Then
                    msgRetorno = "Parâmetro Nome do Formato inválido"
                    Return False
                End If

                ' Only the text "true", in any case, sets Expandida.
                Dim ExpandStr = vetParametros(4).ToString.ToLower.Trim
                Expandida = IIf(ExpandStr = "true", True, False)
                'SE FOR NECESSARIO CONVERTER O FORMATO DE ENTRADA, AQUI SERA O LUGAR
                ' The lines' JSON may hold a ';': it is all between the fifth ';' and the last
                ListaObtida = JsonConvert.DeserializeObject(Of List(Of mdlHistoricoItem))(String.Join(";", vetParametros, 5, vetParametros.Length - 6))
                ' With eight parts, parts 5 and 6 are rejoined with ';', which restores one ';'
                ' inside the JSON; with seven, part 5 alone is the JSON. A null or empty list
                ' stops the insert.
                If ListaObtida Is Nothing OrElse Not ListaObtida.Count > 0 Then
                    msgRetorno = "Quantidade de linhas de histórico insuficiente"
                    Return False
                End If

                ' Reads the day's rows to find the highest PosicaoHistoricoDia. The date is
                ' compared as dd/MM/yyyy text, the same form used when the new rows are written
                ' below.
                Dim SQL As String = "SELECT CodPaciente,DataConsulta,Atributo,Observacao,PosicaoAtributo,CodigoHistorico,CodMedico,PosicaoAtributoHistorico,PosicaoHistoricodia FROM HISTORICO WHERE CODPACIENTE=" & CodPaciente.ToString & " AND DATACONSULTA='" & DataHistorico.ToString("dd/MM/yyyy") & "'"
                Dim dt As DataTable = CALROLIA.DAL.dalGenerics.getDataTableFromSQL(SQL)
                Dim CodHistorico As Integer
                'verifica a existencia de linhas neste data table
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows
                        'verifica se eh uma linha de CHK. (uma linha de CHK nao salva @ no inicio de atributo)
                        If Not row("Atributo").ToString.Contains("@") Then Continue For
                        'ja filtrei o paciente no select;
                        'testa se esta linha eh do Paciente que esta salvando e tambem eh da consulta sendo salva agora
                        If row("CodPaciente").ToString = CodPaciente.ToString AndAlso (row("DataConsulta").ToString.Contains(DataHistorico.ToString("dd/MM/yyyy")) Or row("DataConsulta").ToString.Contains(DataHistorico.ToString("yyyy/MM/dd"))) Then
                            'se achou allguma linha que se encaixa
                            'vou gravar o historico com a divisao seguinte
                            'obtenho a maior divisao existente
                            CodHistorico = Convert.ToInt32(row("PosicaoHistoricoDia"))
                            If CodHistorico > OldDivisaoLinha Then OldDivisaoLinha = CodHistorico
                        End If
                    Next
                End If
                ' The next day position is the highest existing one plus one, or 1 when there is
                ' none; a day with entries 1 and 2 gets 3 for every line of this insert.
                If OldDivisaoLinha = 0 Then
                    OldDivisaoLinha = 1
                Else
                    OldDivisaoLinha += 1
                End If
                Dim counter As Integer = 0
                For Each itemHistorico As mdlHistoricoItem In ListaObtida
                    If itemHistorico.Atributo.Trim = "" Then Continue For
                    itemHistorico.DataHistorico = DataHistorico.ToString("yyyyMMdd")
                    ' Item codes above zero are kept; zero or negative doctor and patient codes
                    ' fall back to the task's parameters.
                    If itemHistorico.CodMedico <= 0 Then itemHistorico.CodMedico = CodMedico
                    If itemHistorico.CodPaciente <= 0 Then itemHistorico.CodPaciente = CodPaciente
                    ' Items without a line position get the running counter, and an item with its
                    ' own position moves the counter past it. Positions 0, 0, 5, 0 become 1, 2, 5,
                    ' 7: after 5 the counter is set to 6, and the next automatic number is 6 + 1.
                    If itemHistorico.PosLinha = 0 Then
                        itemHistorico.PosLinha = counter + 1
                        counter += 1
                    Else
                        counter = itemHistorico.PosLinha + 1
                    End If

                    ' Grid rows are stored with real row breaks and '|' separators, the same way
                    ' as in InsertNewPreConsulta.
                    If itemHistorico.Obs.ToString.ToUpper.Trim = "G" Then
                        Dim HistGrade As String = itemHistorico.Historico
                        HistGrade = HistGrade.Replace("<CRLF>", vbCr)
                        HistGrade = HistGrade.Replace("<PI>", "|")
                        itemHistorico.Historico = HistGrade
                    End If
                    mdlHistorico = New ClasseORMHistorico
                    mdlHistorico.Atributo = itemHistorico.Atributo
                    mdlHistorico.CodMedico = itemHistorico.CodMedico
                    mdlHistorico.CodPaciente = itemHistorico.CodPaciente
                    mdlHistorico.DataConsulta = DataHistorico.ToString("dd/MM/yyyy")
                    mdlHistorico.Observacao = itemHistorico.Obs
                    ' Convert.ToByte limits the line position to 0–255; a larger value throws and
                    ' ends in the general error reply.
                    mdlHistorico.PosicaoAtributoHistorico = Convert.ToByte(itemHistorico.PosLinha)
                    mdlHistorico.Historico = itemHistorico.Historico
                    ' Chr followed by Convert.ToByte gives back the same number, so every line of
                    ' this insert shares day position OldDivisaoLinha.
                    mdlHistorico.PosicaoHistoricoDia = Convert.ToByte(Chr(OldDivisaoLinha))
                    'salva o historico no banco de dados
                    ListaLinhas.Add(mdlHistorico)
                Next
                If ListaLinhas.Count > 0 Then
                    Return SalvarLinhasHistorico(ListaLinhas, CodPaciente, DataHistorico, msgRetorno)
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
        ''' Opens PRECONSULTA, inserts each row and counts the successes. Failed inserts are only
        ''' printed to the debug output, and earlier inserts stay in place. A partial save therefore
        ''' returns False with a generic message while some rows are already written. The table is
        ''' closed in Finally on every path.
        ''' </summary>
        Private Shared Function SalvarLinhasPreConsulta(Lista As List(Of ClasseORMPreConsulta), ByRef msgErro As String) As Boolean
            Dim Count As Integer = Lista.Count
            Dim CountLancado As Integer = 0
            Try
                If Not AbreArquivoPreConsulta() Then
                    LastEventDescription = "Não foi possível acessar o banco de dados no momento. 'Erro DorreVex 458'"
                    LastEventHadError = True
                    msgErro = LastEventDescription
                    Return False
                End If

                For Each item In Lista
                    If dbPreConsulta.Insert(item) Then
                        CountLancado += 1
                    Else
                        Debug.Print(dbPreConsulta.LastErrorDescription)
                    End If
                Next
                If CountLancado = Count Then
                    msgErro = "Pre consulta salva com sucesso."
                    Return True
                Else
                    msgErro = "Desculpe, nem todas as linhas podem ter sido salvas."
                    Return False
                End If

            Catch ex As Exception
                LastEventDescription = ex.Message
                LastEventHadError = True
                msgErro = ex.ToString
                Return False
            Finally
                FechaArquivoPreConsulta()
            End Try
        End Function

        ''' <summary>
        ''' Follows the same pattern as SalvarLinhasPreConsulta for HISTORICO rows. Each insert is
        ''' attempted, failures go to the debug output, and True requires every row to be inserted.
        ''' FechaArquivos runs in Finally on every path.
        ''' </summary>
        Private Shared Function SalvarLinhasHistorico(Lista As List(Of ClasseORMHistorico), CodPaciente As Integer, DataHistorico As Date, ByRef msgErro As String) As Boolean
            Dim Count As Integer = Lista.Count
            Dim CountLancado As Integer = 0
            Dim Lstfiltro As New Collection
            Try
                'se conseguiu abrir o arquivo de historico
                If Not AbreArquivos() Then
                    LastEventHadError = True
                    LastEventDescription = "Não foi possível acessar o banco de dados no momento. 'Erro DorreVex 457'"
                    msgErro = LastEventDescription
                    Return False
                End If

                For Each item In Lista
                    If dbHistorico.Insert(item) Then
                        CountLancado += 1
                    Else
                        Debug.Print(dbHistorico.LastErrorDescription)
                    End If
                Next
                If CountLancado = Count Then
                    msgErro = "Historico salvo com sucesso. Atualize a página do paciente para visualizar."
                    Return True
                Else
                    msgErro = "Desculpe, nem todas as linhas de histórico podem ter sido salvas. Por favor, confira o histórico na ficha do seu paciente."
                    Return False
                End If

            Catch ex As Exception
                LastEventDescription = ex.Message
                LastEventHadError = True
                msgErro = ex.ToString
                Return False
            Finally
                FechaArquivos()
            End Try
        End Function

        ''' <summary>
        ''' Loads a history format for a doctor and returns it in msgRetorno. Parts 0, 1, 2 and 4
        ''' and the type from part 3 go to utilArquivos.GetTextoFormatoHistoricoFromFile, which
        ''' leaves the text in msgRetorno. Type 5 returns that text unchanged. Other types mark
        ''' check attributes, build the four-column table, and return JSON for type 4 or the pipe
        ''' text of ConvertFormatoDeDataTableParaString otherwise.
        ''' </summary>
        Private Shared Function ObtemFormatoHistorico(vetParametros() As String, ByRef msgRetorno As String) As Boolean
            Dim CodMedico As Integer = 0
            Dim Tipo As Integer = 0
            Dim myTodosUsuarios As DataTable
            Dim tmpPrivate As Boolean = False
            If UBound(vetParametros) < 4 Then
                msgRetorno = "Quantidade de parâmetros inválido"
                Return False
            End If

            ' A non-numeric type leaves Tipo at 0, which takes the pipe-text path.
            Integer.TryParse(vetParametros(3), Tipo)

            If Integer.TryParse(vetParametros(0), CodMedico) Then
                myTodosUsuarios = CALROLIA.DAL.dalMemoryTables.getTodosUsuarios
                If myTodosUsuarios Is Nothing OrElse Not myTodosUsuarios.Rows.Count > 0 Then
                    msgRetorno = "Não foi possível encontrar cadastro deste usuário '" & vetParametros(1) & "'"
                    Return False
                Else
                    ' A user whose row is not found keeps tmpPrivate False, so the shared DADOS
                    ' files are used.
                    For Each row As DataRow In myTodosUsuarios.Rows
                        If row("CODIGO").ToString.ToUpper = vetParametros(1).ToUpper Then
                            tmpPrivate = Not row("CompartilhaElementosHistorico")
                            Exit For
                        End If
                    Next
                    If utilArquivos.GetTextoFormatoHistoricoFromFile(vetParametros(0).Trim, vetParametros(1), vetParametros(2), Tipo, tmpPrivate, vetParametros(4), msgRetorno) Then
                        If Tipo = 5 Then Return True
                        ' Check marking reads the loaded text from msgRetorno before that variable
                        ' is reset below. An empty result means the attribute table could not be
                        ' opened or there were no lines, and the unmarked text is used instead.
                        Dim AtributoCheck = ExisteAtributoCheckNoFormato(tmpPrivate, vetParametros(1), msgRetorno)
                        Dim arquivoFormato = ""
                        If AtributoCheck <> "" Then
                            arquivoFormato = AtributoCheck
                        Else
                            arquivoFormato = msgRetorno
                        End If
                        'transforma o formato para datatable
                        Dim dtFormatoLocal As New DataTable

                        ' On failure, MontaFormatoAsDataTable leaves its exception message in
                        ' msgRetorno.
                        If Not MontaFormatoAsDataTable(arquivoFormato, dtFormatoLocal, msgRetorno) Then
                            Return False
                        Else
                            If dtFormatoLocal Is Nothing Then
                                msgRetorno = "Não foi possível montar DataTable a partir do arquivo de formato. CodErro: 444"
                                Return False
                            End If
                            If Tipo = 4 Then
                                msgRetorno = ""
                                Return IIf(ConvertFormatoDeDataTableParaJson(dtFormatoLocal, msgRetorno), True, False)
                            Else
                                msgRetorno = ""
                                Return IIf(ConvertFormatoDeDataTableParaString(dtFormatoLocal, msgRetorno), True, False)
                            End If
                        End If
                    Else
                        Return False
                    End If
                End If
            Else
                msgRetorno = "Código médico inválido"
                Return False
            End If
        End Function

        ''' <summary>
        ''' Builds the formatted history reply for a patient: one header line, then one line per
        ''' stored history row, ordered by day position and then line position. Fields are separated
        ''' by '|' and lines by LF. Parameters are user, patient, date, day position and line
        ''' position; with fewer than five, all stay empty and the patient parse fails. Nothing is
        ''' returned for an unparsable patient or day position, no rows, a missing user table or an
        ''' exception.
        ''' </summary>
        Public Shared Function ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEX(vetParametros() As String, ByRef msgRetorno As String) As Byte()
            Dim stringSQL As String
            Dim dt As New DataTable
            Dim UsuarioPrivado As Boolean
            Dim mdlAtributo As New ClasseORMAtributo
            Dim tmpOrig As String = ""
            Dim tmpChk As String = ""
            Dim strUsuario As String = ""
            Dim strCodPaciente As String = ""
            Dim strData As String = ""
            Dim strPosDia As String = ""
            Dim strPosLinha As String = ""
            Dim strSimplificado As String = ""
            Try
                If Not vetParametros.Length < 5 Then
                    strUsuario = vetParametros(0)
                    strCodPaciente = vetParametros(1)
                    strData = vetParametros(2)
                    strPosDia = vetParametros(3)
                    strPosLinha = vetParametros(4)
                End If
            Catch ex As Exception

            End Try

            Dim codPacienteNum As Integer
            Dim posDiaNum As Integer = 0
            If Not Integer.TryParse(strCodPaciente, codPacienteNum) Then Return Nothing
            ' An empty day position is allowed and counts as 0, which leaves the day out of the
            ' filter.
            If strPosDia <> "" AndAlso Not Integer.TryParse(strPosDia, posDiaNum) Then Return Nothing

            ' The filter narrows from patient alone, to patient and date, to patient, date and day
            ' position. The date text goes into the query as given, with quotes doubled, so it has
            ' to match how DataConsulta is stored.
            If strData <> "" And posDiaNum <> 0 Then
                stringSQL = "SELECT DataConsulta, Observacao, Atributo, CodMedico, PosicaoHistoricoDia, PosicaoAtributoHistorico, Historico" & " FROM Historico" & " WHERE CodPaciente=" & codPacienteNum.ToString & " AND DataConsulta='" & strData.Replace("'", "''") & "'" &
                            " AND PosicaoHistoricoDia=" & posDiaNum.ToString
            ElseIf strData <> "" Then
                stringSQL = "SELECT DataConsulta, Observacao, Atributo, CodMedico, PosicaoHistoricoDia, PosicaoAtributoHistorico, Historico" & " FROM Historico" & " WHERE CodPaciente=" & codPacienteNum.ToString & " AND DataConsulta='" & strData.Replace("'", "''") & "'"

            Else
                stringSQL = "SELECT DataConsulta, Observacao, Atributo, CodMedico, PosicaoHistoricoDia, PosicaoAtributoHistorico, Historico" & " FROM Historico" & " WHERE CodPaciente=" & codPacienteNum.ToString
            End If

            Try
                dt = CALROLIA.DAL.dalGenerics.getDataTableFromSQL(stringSQL)

                ' Rows.Count is used as the condition, so any non-zero count passes.
                If dt IsNot Nothing AndAlso dt.Rows.Count Then
                    Dim ds = New DataSet()
                    ds.Tables.Add(dt)
                    If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                        Dim strPosDiaLinha As String
                        Dim strPosAtributoLinha As String
                        Dim sBuilder As New System.Text.StringBuilder()
                        Dim objResultado As New ServicosDoctors.ClasseResultado
                        Dim strOBSNaoEhCHK As String = ""
                        Dim intMaiorPos As Integer
                        Dim strObs As String
                        Dim strAtributo As String
                        Dim strHistorico As String
                        Dim intEspaco As Integer
                        Dim strEspacoHistorico As String
                        Dim strExpandedPreview As String = ""

                        'ordena pela posicao do historico no dia e pela posicao do atributo
                        Dim Data As DataView = New DataView(ds.Tables(0), "", "PosicaoHistoricoDia,PosicaoAtributoHistorico", DataViewRowState.CurrentRows)
                        'primeiramente escreve o cabeçalho do formato
                        sBuilder.Append("Observacao|Atributo|Anexos|Historico|PosicaoHistoricoDia|PosicaoAtributoHistorico")
                        sBuilder.Append(Chr(10))
                        'verifica se o historico pertence a usuario com compartilhamento de atributos
                        Try
                            Dim dtUsuarios As DataTable = CALROLIA.DAL.dalMemoryTables.getTodosUsuarios
                            If dtUsuarios Is Nothing OrElse Not dtUsuarios.Rows.Count > 0 Then
                                msgRetorno = "Não foi possível encontrar cadastro deste usuário '" & vetParametros(1) & "'"
                                Return Nothing
                            Else
                                For Each row As DataRow In dtUsuarios.Rows
                                    If row("CODIGO").ToString.ToUpper = strUsuario.ToUpper Then
                                        UsuarioPrivado = Not row("CompartilhaElementosHistorico")
                                        Exit For
                                    End If
                                Next
                            End If
                        Catch ex As Exception

                        End Try


                        ' The attribute table is opened from the user's folder when the user does
                        ' not share history elements, and from DADOS otherwise. It stays open for
                        ' the whole loop and is closed after it.
                        If UsuarioPrivado Then
                            'abre o arquivo de atributos (na forma brasileira)
                            AbreArquivoAtributo(UsuarioPrivado, Globals.DiretorioSistema & "\DADOS\" & strUsuario)
                        Else
                            'abre o arquivo de atributos (na forma brasileira)
                            AbreArquivoAtributo(UsuarioPrivado, Globals.DiretorioSistema & "\DADOS\")
                        End If
                        'percorre as linha da consulta e escreve o texto no StringBuilder
                        For I As Integer = 0 To Data.Count - 1
                            ' Values are read from the sorted view, so the output follows
                            ' PosicaoHistoricoDia and then PosicaoAtributoHistorico.
                            strPosDiaLinha = Data(I)("PosicaoHistoricoDia")
                            strPosAtributoLinha = Data(I)("PosicaoAtributoHistorico")
                            strAtributo = Data(I)("Atributo")
                            ' Attributes starting with '@' are left out of the reply; a
                            ' one-character attribute is never skipped.
                            If strAtributo <> "" AndAlso strAtributo.Length > 1 Then
                                If strAtributo.Substring(0, 1) = "@" Then
                                    Continue For
                                End If
                            End If
                            ' A '#' suffix is cut off and replaced by as many leading spaces as it
                            ' had characters, so "Peso#2" becomes "  Peso" with two spaces.
                            intEspaco = strAtributo.IndexOf("#")
                            If intEspaco <> -1 And strAtributo.Length > 1 Then
                                strEspacoHistorico = strAtributo.Substring(intEspaco)
                                strAtributo = New String(" ", strEspacoHistorico.Length) & strAtributo.Substring(0, intEspaco)
                            End If
                            strExpandedPreview = ""
                            strObs = Data(I)("Observacao")
                            strHistorico = Data(I)("Historico")

                            'verifica o tipo de atributo (Check)
                            If dbAtributo IsNot Nothing Then
                                ' The lookup uses the name without its '#' suffix and spaces. A
                                ' TipoAtributo of 3 puts "CHK" in place of the stored observation.
                                If dbAtributo.GetByFilter(mdlAtributo, True, 0, "*", "NOMEATRIBUTO='" & strAtributo.Trim.TrimEnd().TrimStart().Replace("'", "''") & "'", "", -1) Then
                                    If mdlAtributo IsNot Nothing Then
                                        If mdlAtributo.TipoAtributo = 3 Then
                                            strObs = "CHK"
                                        End If
                                    End If
                                End If
                            End If

                            If strHistorico.Trim <> "" Then 'a linha possui historico
                                ' Grid rows are converted to HTML only when the requested line
                                ' position is "0" or "1". For other values the grid text is sent
                                ' as stored, with its breaks and pipes escaped below. This path
                                ' does not reset TableCounter, so table ids continue from earlier
                                ' conversions.
                                If strObs.IndexOf("G") <> -1 Then
                                    If strPosLinha = "0" Or strPosLinha = "1" Then
                                        tmpOrig = strHistorico
                                        TransformaGridHistoricoHTML_EX(tmpOrig, strAtributo, strHistorico, strSimplificado)
                                    End If
                                Else
                                    'se houve comentarios
                                    If strHistorico.Contains("%%%") Then
                                        Do
                                            strHistorico = strHistorico.Replace("%%%", "%%")
                                        Loop While strHistorico.Contains("%%%")
                                    End If
                                    ' Everything after the first "%%" goes to the Anexos field
                                    ' after passing through SubstituiSeparadorAspas with ' ' and
                                    ' ','. The text before it stays as the history: for
                                    ' "Tosse%%a.jpg b.jpg", the history is "Tosse" and "a.jpg
                                    ' b.jpg" is the text handed on for Anexos.
                                    intMaiorPos = strHistorico.IndexOf("%%")
                                    If intMaiorPos <> -1 AndAlso strHistorico.Length > 2 Then
                                        strExpandedPreview = strHistorico.Substring(intMaiorPos + 2)

                                        strExpandedPreview = Global.ZenleTro.UString.SubstituiSeparadorAspas(strExpandedPreview, " ", ",")

                                        strHistorico = strHistorico.Substring(0, intMaiorPos)
                                    End If
                                End If
                            End If
                            ' Line breaks and pipes in the history are replaced by markers, so
                            ' each row stays on one line with its six '|' fields; "a|b" followed
                            ' by CR LF becomes a<PI>b<CR><LF>.
                            strHistorico = strHistorico.Replace(vbCrLf, "<CR><LF>")
                            strHistorico = strHistorico.Replace(vbLf, "<LF>")
                            strHistorico = strHistorico.Replace(vbCr, "<CR>")
                            strHistorico = strHistorico.Replace("|", "<PI>")
                            sBuilder.Append(strObs & Chr(124) & strAtributo & Chr(124) & strExpandedPreview & Chr(124) & strHistorico & Chr(124) & strPosDiaLinha & Chr(124) & strPosAtributoLinha)
                            sBuilder.Append(Chr(10))
                        Next

                        Try
                            ' The attribute table is closed after the loop, and errors from
                            ' closing are ignored.
                            FechaArquivoAtributo()
                        Catch ex As Exception
                        End Try

                        Return System.Text.Encoding.UTF8.GetBytes(sBuilder.ToString)
                    End If
                Else
                    Return Nothing
                End If
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns True when the attribute has TipoAtributo 3 in the attribute table chosen for the
        ''' user. When Usuario is given, the doctor is found by CODIGO; otherwise by CodMedico,
        ''' whose CODIGO then names the private folder. Without a match the shared DADOS table is
        ''' used, and an empty doctors table returns False at once.
        ''' </summary>
        Private Shared Function VerificaTipoAtributoCheck(Atributo As String, Usuario As String, CodUsuario As String) As Boolean
            Dim UsuarioPrivado As Boolean
            Dim mdlAtributo As New ClasseORMAtributo
            Dim dtTodosM As DataTable
            Try
                dtTodosM = CALROLIA.DAL.dalMemoryTables.getTodosMedicos
                If dtTodosM Is Nothing OrElse Not dtTodosM.Rows.Count > 0 Then Return False
                If Usuario <> "" Then
                    For Each row As DataRow In dtTodosM.Rows
                        If row("CODIGO").ToString.ToUpper = Usuario.ToUpper Then
                            UsuarioPrivado = Not row("CompartilhaElementosHistorico")
                            Exit For
                        End If
                    Next
                Else
                    If CodUsuario <> "" Then
                        For Each row As DataRow In dtTodosM.Rows
                            ' CodMedico is compared with CodUsuario as text, upper-cased on the
                            ' table side only, so the code has to be passed exactly as the table
                            ' prints it.
                            If row("CodMedico").ToString.ToUpper = CodUsuario Then
                                UsuarioPrivado = Not row("CompartilhaElementosHistorico")
                                If UsuarioPrivado Then
                                    Usuario = row("CODIGO").ToString.ToUpper
                                End If
                                Exit For
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception

            End Try

            If UsuarioPrivado Then
                'abre o arquivo de atributos (na forma brasileira)
                AbreArquivoAtributo(UsuarioPrivado, Globals.DiretorioSistema & "\DADOS\" & Usuario)
            Else
                'abre o arquivo de atributos (na forma brasileira)
                AbreArquivoAtributo(UsuarioPrivado, Globals.DiretorioSistema & "\DADOS")
            End If

            If dbAtributo IsNot Nothing Then
                If dbAtributo.GetByFilter(mdlAtributo, True, 0, "*", "NOMEATRIBUTO='" & Atributo.Trim.TrimEnd().TrimStart().Replace("'", "''") & "'", "", -1) Then
                    If mdlAtributo IsNot Nothing Then
                        If mdlAtributo.TipoAtributo = 3 Then
                            Return True
                        End If
                    End If
                End If
            End If

            Try
                FechaArquivoAtributo()
            Catch ex As Exception

            End Try
            Return False
        End Function

        ''' <summary>
        ''' Grants insert permission when a row with this CodMedico, searched first in the doctors
        ''' table and then in the users table, has PermissaoAcessoRemoto set and a Permissoes text
        ''' without "Pacientes.Historico.Incluir". A matching row that fails the test does not end
        ''' the search, so later rows with the same code are still tried. Any exception, such as a
        ''' missing table, gives False.
        ''' </summary>
        Private Shared Function isMedicoPermitidoInsertHistorico(codMedico As Integer) As Boolean
            Try
                Dim haveAuthorization As Boolean = False
                Dim foundUser As Boolean = False
                Dim dtMedicosData As DataTable = CALROLIA.DAL.dalMemoryTables.getTodosMedicos
                Dim dtUsuariosData As DataTable = CALROLIA.DAL.dalMemoryTables.getTodosUsuarios
                For Each row As DataRow In dtMedicosData.Rows
                    If row("CodMedico") = codMedico Then
                        Dim permAcesR As Boolean = row("PermissaoAcessoRemoto")
                        Dim permissoes As String = row("Permissoes").ToString.Trim
                        If permAcesR Then
                            If Not permissoes.Contains("Pacientes.Historico.Incluir") Then
                                haveAuthorization = True
                                foundUser = True
                            End If
                        End If
                        If foundUser Then Exit For
                    End If
                Next
                If Not foundUser Then
                    For Each row As DataRow In dtUsuariosData.Rows
                        If row("CodMedico") = codMedico Then
                            Dim permAcesR As Boolean = row("PermissaoAcessoRemoto")
                            Dim permissoes As String = row("Permissoes").ToString.Trim
                            If permAcesR Then
                                If Not permissoes.Contains("Pacientes.Historico.Incluir") Then
                                    haveAuthorization = True
                                    foundUser = True
                                End If
                            End If
                            If foundUser Then Exit For
                        End If
                    Next
                End If
                Return haveAuthorization
            Catch ex As Exception
                Return False
            End Try
        End Function

        '###############
        'rotina para abrir o arquivo de Atributo
        '###############
        Public Shared Function AbreArquivoAtributo(IsPrivate As Boolean, Diretorio As String) As Boolean
            ' Each call replaces the shared dbAtributo with a new accessor. A private table sets
            ' the static DataBasePrivatePath and is initialized with the dbHistorico database
            ' type. A shared table sets the static DataBasePath, which AbreArquivos and
            ' AbreArquivoPreConsulta also write, so the last open decides that path.
            dbAtributo = New ClasseDataAccess
            If IsPrivate Then
                ClasseDataAccess.DataBasePrivatePath = Diretorio
                If Not dbAtributo.Init(TabelasDoctors.enumTabelasDoctors.Atributos, ClasseDataAccess.enumDataBaseType.dbHistorico, Nothing) Then
                    Return False
                End If
            Else
                ClasseDataAccess.DataBasePath = Diretorio
                If Not dbAtributo.Init(TabelasDoctors.enumTabelasDoctors.Atributos) Then
                    Return False
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' Closes the attribute table when one is open. Errors are swallowed, so callers can use it
        ''' freely in cleanup.
        ''' </summary>
        Public Shared Sub FechaArquivoAtributo()
            Try
                If dbAtributo IsNot Nothing Then
                    If dbAtributo.Table IsNot Nothing Then
                        dbAtributo.CloseTable()
                    End If
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' DataBasePath is a Shared setting of ClasseDataAccess that AbreArquivoAtributo may have
        ''' changed, so it is set to the public DADOS folder again right before Init.
        ''' </summary>
        Public Shared Function AbreArquivoPreConsulta() As Boolean
            dbPreConsulta = New ClasseDataAccess
            ClasseDataAccess.DataBasePath = DiretorioDadosPublico
            If Not dbPreConsulta.Init(TabelasDoctors.enumTabelasDoctors.PreConsulta) Then
                Return False
            Else
                dbPreConsulta.AlwaysGetBtrievePosition = True
                Return True
            End If
        End Function

        Public Shared Sub FechaArquivoPreConsulta()
            Try
                If dbPreConsulta IsNot Nothing Then
                    If dbPreConsulta.Table IsNot Nothing Then
                        dbPreConsulta.CloseTable()
                    End If
                End If
            Catch ex As Exception
                Dim msg = ex.Message
            End Try
        End Sub

        ''' <summary>
        ''' Opens HISTORICO into a fresh dbHistorico and sets the same public path first. Callers
        ''' close it with FechaArquivos, both on failure paths and in Finally.
        ''' </summary>
        Private Shared Function AbreArquivos() As Boolean
            dbHistorico = New ClasseDataAccess
            ClasseDataAccess.DataBasePath = DiretorioDadosPublico
            If Not dbHistorico.Init(TabelasDoctors.enumTabelasDoctors.Historico) Then
                Return False
            Else
                dbHistorico.AlwaysGetBtrievePosition = True
                Return True
            End If
        End Function

        ''' <summary>
        ''' The Try swallows any error from CloseTable, so the routines above can call this on a
        ''' failure path and again in Finally.
        ''' </summary>
        Private Shared Sub FechaArquivos()
            Try
                If dbHistorico IsNot Nothing Then
                    dbHistorico.CloseTable()
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Answers the accessor's CreateNewObject event with a new ClasseORMHistorico, the type
        ''' that the history routines cast fetched records to.
        ''' </summary>
        Private Shared Sub dbHistorico_CreateNewObject(ByRef Obj As Object) Handles dbHistorico.CreateNewObject
            Obj = New ClasseORMHistorico
        End Sub

        ''' <summary>
        ''' Supplies ClasseORMPreConsulta objects for the pre-consultation accessor in the same way.
        ''' </summary>
        Private Shared Sub dbPreConsulta_CreateNewObject(ByRef Obj As Object) Handles dbPreConsulta.CreateNewObject
            Obj = New ClasseORMPreConsulta
        End Sub

        ''' <summary>
        ''' Supplies ClasseORMAtributo objects for the attribute accessor in the same way.
        ''' </summary>
        Private Shared Sub dbAtributo_CreateNewObject(ByRef Obj As Object) Handles dbAtributo.CreateNewObject
            Obj = New ClasseORMAtributo
        End Sub
    End Class
End Namespace
