Imports DoctorsOffice.Classes
Imports DorreVex.CALROLIA.DAL
Imports DoctorsOffice.Util
Imports System.IO
Imports DoctorsOffice.Util.Orms
Imports Newtonsoft.Json
Imports DoctorsOffice.Util.Models

Namespace cmdHandlers
''' <summary>
''' Serves prescription-related requests. ExecutaTarefaDorreVex is the shared entry point: it picks
''' a command and returns the result as bytes. Reads of the medication tables reopen dbRemedios and
''' dbInfoRemedios first, through AbreArquivos or AbreArquivosPastaPessoal. The status fields and
''' table handles are Shared, so every caller of the class sees the same values.
''' </summary>
Public Class cmdReceita
    ''' <summary>
    ''' Each error text written here starts with "erro; ". ExecutaTarefaDorreVex and the getters
    ''' reset these three fields before their work, so they only describe the most recent call.
    ''' </summary>
    Public Shared LastEventDescription As String
    Public Shared LastErrorCode As Integer
    Public Shared LastEventHadError As Boolean

    ''' <summary>
    ''' The dispatcher compares these constants as text against params(0). For GET_ALL_MEDICAMENTOS,
    ''' "2" selects a DataSet and "0" selects JSON.
    ''' </summary>
    Const cRetornoString = 0
    Const cRetornoByteArray = 1
    Const cRetornoDataSet = 2

    ''' <summary>
    ''' The left outer join keeps medications that have no INFOMEDICAMENTO row; their
    ''' Infomedicamento columns come back as DBNull. A medication with several info rows appears
    ''' once per info row.
    ''' </summary>
    Const sqlTodosMedicamentos = "select Medicamentos.CodMedicamento, Medicamentos.NomeMedicamento, Medicamentos.TipoMedicamento, Medicamentos.NomeComercial1, Medicamentos.NomeComercial2, Medicamentos.NomeComercial3, Medicamentos.TipoUso, Medicamentos.DoseKG, Medicamentos.Outros, Medicamentos.UsarReceituarioEspecial, Infomedicamento.Tipo, Infomedicamento.Descricao, Medicamentos.Descricao from Medicamentos left outer join INFOMEDICAMENTO on Medicamentos.CodMedicamento=Infomedicamento.codmedicamento order by Medicamentos.NomeMedicamento"

    Const sqlMedicamentosByCod = "select Medicamentos.CodMedicamento, Medicamentos.NomeMedicamento, Medicamentos.TipoMedicamento, Medicamentos.NomeComercial1, Medicamentos.NomeComercial2, Medicamentos.NomeComercial3, Medicamentos.TipoUso, Medicamentos.DoseKG, Medicamentos.Outros, Medicamentos.UsarReceituarioEspecial, Infomedicamento.Tipo, Infomedicamento.Descricao, Medicamentos.Descricao from Medicamentos left outer join INFOMEDICAMENTO on Medicamentos.CodMedicamento=Infomedicamento.codmedicamento where Medicamentos.CodMedicamento=@CodMedicamento order by Medicamentos.NomeMedicamento"

    ''' <summary>
    ''' WithEvents links these handles to the CreateNewObject handlers at the end of the class.
    ''' Assigning a new instance to the field rewires the handlers to that instance.
    ''' </summary>
    Public Shared WithEvents dbRemedios As ClasseDataAccess
    Public Shared WithEvents dbInfoRemedios As ClasseDataAccess
    ''' <summary>
    ''' colRemedios is replaced with a new collection on every getAllMedicamentosCol call, and that
    ''' collection is what the method returns.
    ''' </summary>
    Shared colRemedios As Collection
    Shared colInfoRemedios As Collection
    Shared ormRemedio As ClasseORMMedicamentos
    Shared ormInfoMed As ClasseORMInfoMed
    ''' <summary>
    ''' These shared initializers run once, when the class is first used. A later change to
    ''' Principal.DiretorioSistema is not picked up, and DiretorioDadosPublico stays the system
    ''' directory plus "\DADOS".
    ''' </summary>
    Shared DiretorioSistema As String = Principal.DiretorioSistema
    Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"

    ''' <summary>
    ''' Parametros is split on ";". For example, "0;ana;12" gives params ("0","ana","12"). An
    ''' unknown command, or an unmatched selector in GET_ALL_MEDICAMENTOS, leaves Resultado as
    ''' Nothing, and Nothing is returned. Any exception is turned into UTF-8 error text with code
    ''' 8000.
    ''' </summary>
    Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As ServicosDoctors.ClasseTarefa) As Byte()
        Dim Resultado As Byte()
        LastEventDescription = String.Empty
        LastEventHadError = False
        LastErrorCode = 0

        ' Comando gets a value before the Try so that the Catch message always has text to show.
        ' Inside the Try it is replaced with the real command name.
        Dim Comando As String = "'"
        Dim params() As String = Tarefa.Parametros.Split(";")

        Try
            Comando = Tarefa.Comando
            Select Case Tarefa.Comando
                Case "GET_ALL_MEDICAMENTOS"
                    ' The JSON branch hands the whole params array to getAllMedicamentosJson. That
                    ' method reads the user from params(1) and the user code from params(2).
                    If params(0) = cRetornoDataSet.ToString Then
                        Dim dt As DataSet = getAllMedicamentosDt()
                        Resultado = utilWebService.ConvertDataSetToByteArray(dt)
                    ElseIf params(0) = cRetornoString.ToString Then
                        Resultado = System.Text.Encoding.UTF8.GetBytes((getAllMedicamentosJson(params)))
                    End If
                ' GET_MEDICAMENTO expects "code;user;usercode" and returns the JSON for one
                ' medication.
                Case "GET_MEDICAMENTO"
                    Resultado = System.Text.Encoding.UTF8.GetBytes(getRemedio(params))
                ' No UTF-8 encoding is applied here, because getCabecalhoOuRodapeReceita already
                ' returns bytes, which may be text or an image.
                Case "GET_CABECALHO_RODAPE"
                    Resultado = getCabecalhoOuRodapeReceita(params)
                Case "GET_TIPO_LISTA_REMEDIO"
                    Resultado = System.Text.Encoding.UTF8.GetBytes(ObtemTipoListaRemedioPortal(params(0)))
                Case "SET_TIPO_LISTA_REMEDIO"
                    ' SET_TIPO_LISTA_REMEDIO expects "user;value".
                    Resultado = System.Text.Encoding.UTF8.GetBytes(DefineTipoListaRemedioPortal(params(0), params(1)))
                Case "GET_CONFIG_RECEITA"
                    Resultado = System.Text.Encoding.UTF8.GetBytes(Get_Config_Receita(params(0)))
                Case "GET_RCE"
                    ' GET_RCE expects "user;patientcode", and the patient code must parse as
                    ' Int32.
                    Resultado = System.Text.Encoding.UTF8.GetBytes(GetRCE(params(0), params(1)))
            End Select
        Catch ex As Exception
            ' When Parametros has fewer pieces than a command reads, an IndexOutOfRangeException
            ' is raised and handled here like any other failure.
            LastEventHadError = True
            LastEventDescription = "erro; Exception no comando " & Comando & ". " & ex.Message
            LastErrorCode = 8000
            Resultado = System.Text.Encoding.UTF8.GetBytes(LastEventDescription)
        End Try

        Return Resultado
    End Function

    ''' <summary>
    ''' Reads seven RECEITA keys from &lt;usuario&gt;.INI in the system directory, joins them with
    ''' ";" in fixed order, then adds "Municipio=" plus the EMPRESA/Municipio value from
    ''' DOCTORS.INI. If every key is empty, the text is ";;;;;;;Municipio=".
    ''' </summary>
    Public Shared Function Get_Config_Receita(ByVal usuario As String) As String
        Dim Result As String = ""

        Result = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", "RECEITA", "Centraliza-Rodape", "")
        Result = Result & ";" & Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", "RECEITA", "Centraliza-Cabecalho", "")
        Result = Result & ";" & Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", "RECEITA", "ImprimeData", "")
        Result = Result & ";" & Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", "RECEITA", "ImprimeMedico", "")
        Result = Result & ";" & Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", "RECEITA", "ImprimeCabecalho", "")
        Result = Result & ";" & Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", "RECEITA", "ImprimeRodape", "")
        Result = Result & ";" & Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", "RECEITA", "NumeraItens", "")
        Result = Result & ";Municipio=" & Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "EMPRESA", "Municipio", "")

        ' The "Municipio=" suffix is added unconditionally above, so Result is non-empty here. The
        ' current local date and time are appended in the current culture's format.
        If (Result <> Nothing) And (Result <> "") Then
            Result = Result & ";DataLocal=" & Now().ToString
            Return Result
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Reads RCE1.RTF from DADOS, replaces its macros for the user and patient, converts it to an
    ''' HTML fragment, then does the same for RCE2.RTF if that file is non-empty. The two fragments
    ''' are joined with "§§". An empty RCE1 returns "" without reading RCE2. Failures set the error
    ''' flags and return the "erro; " text.
    ''' </summary>
    Public Shared Function GetRCE(ByVal Usuario As String, ByVal CodigoPaciente As String) As String
        Dim Rce1 As String = ""
        Dim Rce2 As String = ""
        Dim RceEquivalencia As String = ""

        Try
            Rce1 = My.Computer.FileSystem.ReadAllText(DiretorioSistema & "\DADOS\RCE1.RTF")

            If (Rce1 <> "") Then
                ' One macro helper serves both templates. Convert.ToInt32 throws on a non-numeric
                ' patient code, and the Catch below handles it.
                Dim mTXMacro As New utilMacros(Usuario, Convert.ToInt32(CodigoPaciente))

                Rce1 = mTXMacro.SubstituiMacrosComuns(Rce1, 0, 0, 0)

                Dim mTx As New frmTxConverter
                mTx.SetValorRTF(Rce1)
                Dim bytesRce As Byte() = mTx.GetValorFromTX(frmTxConverter.EnumTipoTexto.eHTML)
                Rce1 = System.Text.Encoding.UTF8.GetString(bytesRce)
                ' InStr is 1-based, so this removes everything before "<body" plus the "<" itself.
                ' For example, if "<body" starts at 0-based index 50, InStr returns 51 and 51
                ' characters are removed, leaving text that begins with "body".
                Rce1 = Rce1.Remove(0, InStr(Rce1, "<body"))
                ' "body" now sits at position 1, so the removal starts at index 0. It removes as
                ' many characters as the 1-based position of the first carriage return, which
                ' drops the rest of the tag line up to and including that CR.
                Rce1 = Rce1.Remove(InStr(Rce1, "body") - 1, InStr(Rce1, vbCr))
                ' Removing the closing tags leaves only body content, ready to be embedded in the
                ' caller's page.
                Rce1 = Rce1.Replace("</body>", "")
                Rce1 = Rce1.Replace("</html>", "")

                Rce2 = My.Computer.FileSystem.ReadAllText(DiretorioSistema & "\DADOS\RCE2.RTF")

                If (Rce2 <> "") Then
                    Rce2 = mTXMacro.SubstituiMacrosComuns(Rce2, 0, 0, 0)

                    Dim mTxRce2 As New frmTxConverter
                    mTxRce2.SetValorRTF(Rce2)
                    bytesRce = mTxRce2.GetValorFromTX(frmTxConverter.EnumTipoTexto.eHTML)
                    Rce2 = System.Text.Encoding.UTF8.GetString(bytesRce)
                    Rce2 = Rce2.Remove(0, InStr(Rce2, "<body"))
                    Rce2 = Rce2.Remove(InStr(Rce2, "body") - 1, InStr(Rce2, vbCr))
                    Rce2 = Rce2.Replace("</body>", "")
                    Rce2 = Rce2.Replace("</html>", "")
                End If

                ' When RCE2 is empty, the result ends with "§§" and nothing after it.
                RceEquivalencia = (Rce1) & "§§" & (Rce2)

                Return RceEquivalencia
            End If
        Catch ex As Exception
            LastEventHadError = True
            LastEventDescription = "erro; " & ex.Message
            Return LastEventDescription
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' params(0) is the doctor name and params(1) chooses "0" for the header or "1" for the footer.
    ''' A missing or different selector returns Nothing.
    ''' </summary>
    Public Shared Function getCabecalhoOuRodapeReceita(params() As String) As Byte()
        Dim NomeMedico As String = ""
        Dim SWCabecalhoRodape As String = ""
        Dim SWCabecalhoPadrao As String = -1
        Dim DoctorsProfessional As String = ""
        Dim DoctorsINI As String = "extensao"

        If (params.Count > 0) Then
            NomeMedico = params(0).Trim()
        End If

        If (params.Count > 1) Then
            SWCabecalhoRodape = params(1).Trim()
        End If

        Select Case SWCabecalhoRodape.Trim()
            Case "0" '#Cabecalho
                Return getINICabecalhoRodape(NomeMedico, "Cabecalho")
            Case "1" '#Rodape
                Return getINICabecalhoRodape(NomeMedico, "Rodape")
        End Select

        Return Nothing
    End Function

    Public Shared Function getINICabecalhoRodape(ByVal NomeMedico As String, ParamIniBuscar As String) As Byte()
        Dim ININame = NomeMedico & ".ini"
        Dim caminho As String = Globals.GetIniValor(ININame, "Receita", ParamIniBuscar)
        Dim CaminhoArrayString = caminho.Split("=")
        If (CaminhoArrayString.Length < 2) Then
            Return Nothing
        End If
        Dim CaminhoArquivo = CaminhoArrayString(1).Trim
        Dim ExtArquivo As String

        ' Only the all-lowercase and all-uppercase placeholder spellings are replaced. Because the
        ' replacement ends with a backslash, CorrigeBarrasDuplas runs afterwards to collapse any
        ' doubled separator.
        If (CaminhoArquivo.Contains("@dirsistema")) Then
            CaminhoArquivo = CaminhoArquivo.Replace("@dirsistema", DiretorioSistema & "\")
        ElseIf (CaminhoArquivo.Contains("@DIRSISTEMA")) Then
            CaminhoArquivo = CaminhoArquivo.Replace("@DIRSISTEMA", DiretorioSistema & "\")
        End If

        CaminhoArquivo = utilArquivos.CorrigeBarrasDuplas(CaminhoArquivo)

        ' The extension is everything after the last dot. For "C:\sis\logo.PNG" (length 15, last
        ' dot at 1-based position 12), Right(3) gives "PNG", which is lowercased for the checks. A
        ' path with no dot makes InStrRev return 0, so the whole path is treated as the extension.
        ExtArquivo = Global.ZenleTro.UString.Right(CaminhoArquivo, CaminhoArquivo.Length - (InStrRev(CaminhoArquivo, ".")))

        ' Text files become HTML-like text: spaces turn into &nbsp;. CRLF is replaced before a
        ' lone CR so that each pair becomes a single <br/> with no stray line feed. Lone LF
        ' characters are left as they are.
        If (ExtArquivo.ToLower() = "txt") Then
            Dim SBTXT As String = My.Computer.FileSystem.ReadAllText(CaminhoArquivo)
            SBTXT = Replace(SBTXT, " ", "&nbsp;")
            SBTXT = Replace(SBTXT, vbCrLf, "<br/>")
            SBTXT = Replace(SBTXT, vbCr, "<br/>")
            Return System.Text.Encoding.UTF8.GetBytes(SBTXT)
        ElseIf ExtArquivo.ToLower = "jpg" Or ExtArquivo.ToLower = "jpeg" Or ExtArquivo.ToLower = "bmp" Or ExtArquivo.ToLower = "png" Or ExtArquivo.ToLower = "gif" Then
            ' Image files are read through cmdImagem.ObtemArquivoImagemDisco, and those bytes are
            ' returned unchanged.
            Return cmdImagem.ObtemArquivoImagemDisco(CaminhoArquivo, 0, 0, 0, "")
        Else
            ' The error follows the same "erro; " text convention as the other methods but is
            ' returned as bytes.
            Return System.Text.Encoding.UTF8.GetBytes("erro; não foi possivel identificar o tipo de arquivo para cabecalho/rodape")
        End If
    End Function

    Public Shared Function getRodape(ByVal NomeMedico As String) As Byte()
        Dim result As String = ""
        Dim SW As String

        Select Case SW.Trim()
            Case "1" '#Rodape
                Return System.Text.Encoding.UTF8.GetBytes(result)
            Case "2" '#Imagem - Arquivo bmp, jpg ou jpeg
            Case Else

        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' This is an instance method. It sets the shared Geral.DiretorioDados and
    ''' ClasseDataAccess.DataBasePath to the public data folder, so later table opens elsewhere see
    ''' that path. Init and Insert failures only go to debug output, and the caller gets no status.
    ''' </summary>
    Public Sub AdicionarReceitaTxtPaci(ByVal codigoPaciente As Integer, ByVal dataHistorico As String, ByVal nomeAtributo As String, ByVal numeroHistorico As String, ByVal textoRTF As String)
        Dim ormHistorico As New ClasseORMTextoAnexoHistorico

        DoctorsOffice.Util.Geral.DiretorioDados = DiretorioDadosPublico
        Dim dbHistorico As New ClasseDataAccess

        ClasseDataAccess.DataBasePath = Geral.DiretorioDados
        If Not dbHistorico.Init(TabelasDoctors.enumTabelasDoctors.enumHistoricoAnexoTxtPaciente, ClasseDataAccess.enumDataBaseType.eDataBaseBtrieve, Nothing) Then Debug.Print(dbHistorico.LastErrorDescription & ": " & dbHistorico.LastError)


        ' The inserted record holds the patient code, consultation date, attribute name, history
        ' position and RTF text.
        ormHistorico.CodPaciente = codigoPaciente
        ormHistorico.DataConsulta = dataHistorico
        ormHistorico.Atributo = nomeAtributo
        ormHistorico.PosicaoHistorico = numeroHistorico
        ormHistorico.Texto = textoRTF


        If Not dbHistorico.Insert(ormHistorico) Then
            Debug.Print(dbHistorico.LastErrorDescription)
        End If

        dbHistorico.CloseTable()
    End Sub

    Private Shared Function GetCabecalhoSource(ByVal nomeMedico As String) As String
        Dim x = Globals.GetIniValor(nomeMedico, "Receita", "*")
    End Function

    ''' <summary>
    ''' Returns a JSON array, possibly "[]". Rows whose trimmed name has three characters or fewer,
    ''' such as "AAS", or whose code is empty are skipped. Because of the left join, one code can
    ''' produce several entries, one per info row.
    ''' </summary>
    Public Shared Function getDetalheMedicamentoJson(ByVal idMedicamento As String) As String
        Dim Result As String = ""
        Dim ResultDT As DataTable = New DataTable
        Dim strSQL As String = sqlMedicamentosByCod
        Dim itens As List(Of mdlMedicamento) = New List(Of mdlMedicamento)
        Dim codigoMedicamento As Integer = 0
        Integer.TryParse(idMedicamento, codigoMedicamento)
        ResultDT = dalGenerics.getDataTableFromSQL(strSQL.Replace("@CodMedicamento", codigoMedicamento.ToString))

        If (ResultDT IsNot Nothing) Then
            For Each r As DataRow In ResultDT.Rows
                If (r("Medicamentos.NomeMedicamento").ToString.Trim.Length > 3 AndAlso r("Medicamentos.CodMedicamento").ToString.Trim <> "") Then
                    Dim med As mdlMedicamento = getModelMedicamentoFromDataRow(r)
                    If (med IsNot Nothing) Then
                        itens.Add(med)
                    End If
                End If
            Next
        End If

        Return JsonConvert.SerializeObject(itens)
    End Function

    ''' <summary>
    ''' Reads share.inf lines of the form "code,flag". The first line whose trimmed first field
    ''' equals CodigoUsuario decides: flag "0" returns False, so the caller uses the personal
    ''' folder, and any other flag returns True. Later matching lines are ignored.
    ''' </summary>
    Private Shared Function VerificaCompartilhamentoRemedio(ByVal CodigoUsuario As String) As Boolean
        Dim arq As StreamReader = Nothing
        Dim oneline As String = ""

        Try
            arq = New StreamReader(DiretorioSistema & "\share.inf")
            While arq.EndOfStream = False
                oneline = arq.ReadLine()
                If oneline <> "" Then
                    Dim values() As String = oneline.Split(",")
                    ' Only the file side is trimmed, so CodigoUsuario must arrive without
                    ' surrounding spaces to match. A matching line with no comma throws, is
                    ' logged, and ends in the True fallback.
                    If values(0).Trim = CodigoUsuario Then
                        If values(1).Trim = "0" Then
                            Return False
                        Else
                            Return True
                        End If
                    End If
                End If
            End While
        Catch ex As Exception
            Call utilLogs.EscreveLogErroGeral(utilLogs.EnumFormatoLog.eFormatoErro, "MemoryTableDoctors.vb", "CarregaUsuarios", "", "Erro ao durante criação de Hashtable lendo arquivo share.INF", "", ex.Message, "")
        Finally
            ' Finally runs on the early Returns as well, so the reader is closed in every path
            ' once it has been opened.
            If arq IsNot Nothing Then arq.Close()
        End Try

        ' A missing file, no matching line, or a read error all end here, which selects the shared
        ' public table.
        Return True
    End Function

    ''' <summary>
    ''' Uses the same SQL as getDetalheMedicamentoJson but returns the raw table inside a DataSet.
    ''' If the query returns Nothing, an empty DataSet is returned.
    ''' </summary>
    Public Shared Function getDetalheMedicamentoDt(ByVal idMedicamento As String) As DataSet
        Dim Result As DataTable = New DataTable
        Dim ReturnDataSet As DataSet = New DataSet

        Dim strSQL As String = sqlMedicamentosByCod
        Dim codigoMedicamento As Integer = 0
        Integer.TryParse(idMedicamento, codigoMedicamento)
        Result = dalGenerics.getDataTableFromSQL(strSQL.Replace("@CodMedicamento", codigoMedicamento.ToString))

        If (Result IsNot Nothing) Then
            ReturnDataSet.Tables.Add(Result)
        End If

        Return ReturnDataSet
    End Function

    ''' <summary>
    ''' IIf always evaluates both of its arguments, so every conversion runs for every row. When a
    ''' conversion throws, the Catch only prints it, and the object is returned with the fields
    ''' filled up to that point.
    ''' </summary>
    Private Shared Function getModelMedicamentoFromDataRow(ByVal r As DataRow) As mdlMedicamento
        Dim med As mdlMedicamento = New mdlMedicamento
        Dim tmpDesc As String

        Try
            med.CodMedicamento = IIf(r("Medicamentos.CodMedicamento") IsNot Nothing, Convert.ToInt16(r("Medicamentos.CODMEDICAMENTO").ToString.Trim()), 0)
            med.NomeMedicamento = IIf(r("Medicamentos.NOMEMEDICAMENTO") IsNot Nothing, r("Medicamentos.NomeMedicamento").ToString.Trim(), "")
            med.TipoMedicamento = IIf(r("Medicamentos.TIPOMEDICAMENTO") IsNot Nothing, r("Medicamentos.TipoMedicamento").ToString.Trim(), "")
            med.NomeComercial1 = IIf(r("Medicamentos.NOMECOMERCIAL1") IsNot Nothing, r("Medicamentos.NomeComercial1").ToString.Trim(), "")
            med.NomeComercial2 = IIf(r("Medicamentos.NOMECOMERCIAL2") IsNot Nothing, r("Medicamentos.NomeComercial2").ToString.Trim(), "")
            med.NomeComercial3 = IIf(r("Medicamentos.NOMECOMERCIAL3") IsNot Nothing, r("Medicamentos.NomeComercial3").ToString.Trim(), "")
            med.TipoUso = IIf(r("Medicamentos.TipoUso") IsNot Nothing, Convert.ToInt16(r("Medicamentos.TIPOUSO").ToString.Trim()), 0)
            med.DoseKg = IIf(r("Medicamentos.DoseKG") IsNot Nothing, r("Medicamentos.DOSEKG").ToString.Trim(), "")
            med.Outros = IIf(r("Medicamentos.Outros") IsNot Nothing, r("Medicamentos.OUTROS").ToString.Trim(), "")
            med.UsarReceituarioEspecial = IIf(r("Medicamentos.UsarReceituarioEspecial") IsNot Nothing, r("Medicamentos.USARRECEITUARIOESPECIAL").ToString.Trim(), "N")
            ' When a medication has no info row, the left join yields DBNull, and this maps it to
            ' 0.
            med.InfoMedTipo = If(Not IsDBNull(r("InfoMedicamento.Tipo")), Convert.ToInt16(r("InfoMedicamento.TIPO").ToString.Trim()), CShort(0))

            'Tratamento campos rtf
            tmpDesc = r("Medicamentos.Descricao").ToString().Trim()
            Dim campoChaveMed As String = ""
            ' The "\rtf1" marker separates RTF from plain text. RTF is converted to Unicode plain
            ' text and decoded as UTF-16 with Encoding.Unicode.
            If (Not tmpDesc.Contains("\rtf1")) Then
                med.Descricao = tmpDesc
            Else
                Dim mTx As New frmTxConverter
                mTx.SetValorRTF(tmpDesc)
                Dim Bytes = mTx.GetValorFromTX(frmTxConverter.EnumTipoTexto.eTxTextUnicode)
                med.Descricao = System.Text.Encoding.Unicode.GetString(Bytes)
            End If

            ' DBNull.ToString returns an empty string, so a medication without an info row gets an
            ' empty InfoMedDescricao.
            tmpDesc = r("InfoMedicamento.Descricao").ToString().Trim()
            Dim campoChaveInfoMed As String = ""
            If (Not tmpDesc.Contains("\rtf1")) Then
                med.InfoMedDescricao = tmpDesc
            Else
                Dim mTx As New frmTxConverter
                mTx.SetValorRTF(tmpDesc)
                Dim Bytes = mTx.GetValorFromTX(frmTxConverter.EnumTipoTexto.eTxTextUnicode)
                med.InfoMedDescricao = System.Text.Encoding.Unicode.GetString(Bytes)
            End If

            med.ExtraInfos = ""


        Catch ex As Exception
            Debug.Print(ex.Message)
        Finally
        End Try

        Return med
    End Function

    ''' <summary>
    ''' params(0) is the dispatcher's return-type selector. The user is params(1) and the user code
    ''' is params(2). The share.inf check decides between the public table and the user's folder.
    ''' All records are read, RTF descriptions are converted, and the list is sorted by name and
    ''' serialized. If either the user or the code is empty, "" is returned.
    ''' </summary>
    Public Shared Function getAllMedicamentosJson(ByVal params() As String) As String
        Dim lista As List(Of mdlMedicamento) = New List(Of mdlMedicamento)
        Dim med As mdlMedicamento
        Dim colLocal As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        Dim medLocal As New ClasseORMMedicamentos
        Dim tmpAbreviacao As String
        Dim CodigoUsuario As String = ""
        Dim Usuario As String = ""

        If (params IsNot Nothing AndAlso params.Length > 0) Then
            Usuario = params(1)
            CodigoUsuario = params(2)
        End If

        If (Usuario <> "") And (CodigoUsuario <> "") Then
            If VerificaCompartilhamentoRemedio(CodigoUsuario) Then
                If Not AbreArquivos() Then
                    LastEventDescription = "erro; não foi possível abrir a tabela de medicamentos"
                    LastEventHadError = True
                    Return ""
                End If
            Else
                If Not AbreArquivosPastaPessoal(DiretorioSistema & "\Dados\" & Usuario) Then
                    LastEventDescription = "erro; não foi possível abrir a tabela de medicamentos"
                    LastEventHadError = True
                    Return ""
                End If
            End If

            ' The collection is filled with ClasseORMMedicamentos objects supplied by
            ' dbRemedios_CreateNewObject. On failure, LastErrorCode is set to 0 instead of the
            ' data layer's code.
            If Not dbRemedios.GetAll(colLocal, -1) Then
                LastEventDescription = "erro; " & dbRemedios.LastErrorDescription
                LastEventHadError = True
                LastErrorCode = 0
                Return ""
            End If

            Try
                If (colLocal IsNot Nothing) Then
                    ' If any step of the loop throws, the Catch keeps the items added so far, and
                    ' they are still sorted and serialized.
                    For Each medLocal In colLocal
                        med = New mdlMedicamento
                        med.CodMedicamento = medLocal.CodMedicamento
                        med.NomeMedicamento = medLocal.NomeMedicamento
                        med.TipoMedicamento = medLocal.TipoMedicamento
                        med.NomeComercial1 = medLocal.NomeComercial1
                        med.NomeComercial2 = medLocal.NomeComercial2
                        med.NomeComercial3 = medLocal.NomeComercial3
                        med.TipoUso = medLocal.TipoUso
                        med.DoseKg = medLocal.DoseKg
                        med.Outros = medLocal.Outros
                        med.UsarReceituarioEspecial = medLocal.UsarReceituarioEspecial

                        tmpAbreviacao = medLocal.Descricao
                        Dim campoChave As String = ""
                        If (Not tmpAbreviacao.Contains("\rtf1")) Then
                            med.Descricao = tmpAbreviacao
                        Else
                            Dim mTx As New frmTxConverter
                            mTx.SetValorRTF(tmpAbreviacao)
                            Dim Bytes = mTx.GetValorFromTX(frmTxConverter.EnumTipoTexto.eTxTextUnicode)
                            med.Descricao = System.Text.Encoding.Unicode.GetString(Bytes)

                        End If
                        med.ExtraInfos = ""

                        lista.Add(med)
                    Next
                End If
            Catch ex As Exception
                Debug.Print(ex.Message)
            Finally

            End Try

            If (lista IsNot Nothing AndAlso lista.Count > 0) Then
                ' CompareTo uses the current culture's string comparison.
                lista.Sort(Function(p, q) p.NomeMedicamento.CompareTo(q.NomeMedicamento))
            End If

            Return JsonConvert.SerializeObject(lista)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Reads through SQL via dalGenerics instead of the table handles, so the share.inf choice
    ''' between the public and personal tables does not apply here.
    ''' </summary>
    Public Shared Function getAllMedicamentosDt() As DataSet
        Dim Result As DataSet = New DataSet
        Dim ResultDT As DataTable = New DataTable
        ResultDT = dalGenerics.getDataTableFromSQL(sqlTodosMedicamentos)

        If (ResultDT IsNot Nothing) Then
            Result.Tables.Add(ResultDT)
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Always opens the public tables. On an open failure it returns the new empty collection. When
    ''' GetAll fails, only the description and code are set, not LastEventHadError.
    ''' </summary>
    Public Shared Function getAllMedicamentosCol() As Microsoft.VisualBasic.Collection
        colRemedios = New Microsoft.VisualBasic.Collection

        LastEventDescription = ""
        LastErrorCode = 0
        LastEventHadError = False

        If Not AbreArquivos() Then
            LastEventDescription = "erro; não foi possível abrir a tabela de medicamentos"
            LastEventHadError = True
            Return colRemedios
        End If

        If Not dbRemedios.GetAll(colRemedios, -1) Then
            LastEventDescription = "erro; " & dbRemedios.LastErrorDescription
            LastErrorCode = dbRemedios.LastError
        End If

        getAllMedicamentosCol = colRemedios

    End Function

    ''' <summary>
    ''' Expects params "code;user;usercode". The record is read into the shared ormRemedio field,
    ''' and the result is one JSON object. If any of the three parameters is empty, "" is returned.
    ''' </summary>
    Public Shared Function getRemedio(ByVal params() As String) As String
        ormRemedio = New ClasseORMMedicamentos
        Dim objRemedio As mdlMedicamento

        LastEventDescription = ""
        LastErrorCode = 0
        LastEventHadError = False

        objRemedio = New mdlMedicamento

        Dim CodigoUsuario As String = ""
        Dim Usuario As String = ""
        Dim CodMedicamento As String = ""

        If (params IsNot Nothing AndAlso params.Length > 0) Then
            CodMedicamento = params(0)
            Usuario = params(1)
            CodigoUsuario = params(2)
        End If

        If (CodMedicamento <> "") And (Usuario <> "") And (CodigoUsuario <> "") Then
            If VerificaCompartilhamentoRemedio(CodigoUsuario) Then
                If Not AbreArquivos() Then
                    LastEventDescription = "erro; não foi possível abrir a tabela de medicamentos"
                    LastEventHadError = True
                    Return ""
                End If
            Else
                If Not AbreArquivosPastaPessoal(DiretorioSistema & "\Dados\" & Usuario) Then
                    LastEventDescription = "erro; não foi possível abrir a tabela de medicamentos"
                    LastEventHadError = True
                    Return ""
                End If
            End If

            ' CodMedicamento is concatenated into the filter text as-is, so the caller must send
            ' the bare numeric code.
            If Not dbRemedios.GetByFilter(ormRemedio, True, 0, "*", "CODMEDICAMENTO=" & CodMedicamento, "", 1) Then
                LastEventDescription = "erro; " & dbRemedios.LastErrorDescription
                LastEventHadError = True
                LastErrorCode = 0
                Return ""
            End If

            Dim tmpAbreviacao As String

            Try
                If (ormRemedio IsNot Nothing) Then
                    objRemedio.CodMedicamento = ormRemedio.CodMedicamento
                    objRemedio.NomeMedicamento = ormRemedio.NomeMedicamento
                    objRemedio.TipoMedicamento = ormRemedio.TipoMedicamento
                    objRemedio.NomeComercial1 = ormRemedio.NomeComercial1
                    objRemedio.NomeComercial2 = ormRemedio.NomeComercial2
                    objRemedio.NomeComercial3 = ormRemedio.NomeComercial3
                    objRemedio.TipoUso = ormRemedio.TipoUso
                    objRemedio.DoseKg = ormRemedio.DoseKg
                    objRemedio.Outros = ormRemedio.Outros
                    objRemedio.UsarReceituarioEspecial = ormRemedio.UsarReceituarioEspecial

                    tmpAbreviacao = ormRemedio.Descricao
                    Dim campoChave As String = ""
                    If (Not tmpAbreviacao.Contains("\rtf1")) Then
                        objRemedio.Descricao = tmpAbreviacao
                    Else
                        Dim mTx As New frmTxConverter
                        mTx.SetValorRTF(tmpAbreviacao)
                        Dim Bytes = mTx.GetValorFromTX(frmTxConverter.EnumTipoTexto.eTxTextUnicode)
                        objRemedio.Descricao = System.Text.Encoding.Unicode.GetString(Bytes)
                    End If
                    objRemedio.ExtraInfos = ""

                End If
            Catch ex As Exception
                Debug.Print(ex.Message)
            Finally

            End Try

            ' The object is serialized even when the mapping stopped early, so it carries only the
            ' fields set before the exception.
            Return JsonConvert.SerializeObject(objRemedio)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns the TipoListaMedicamentosPortal value from &lt;usuario&gt;.INI, or "" when it is not
    ''' set.
    ''' </summary>
    Public Shared Function ObtemTipoListaRemedioPortal(ByVal usuario As String) As String
        Return Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", "RECEITA", "TipoListaMedicamentosPortal", "")
    End Function

    Public Shared Function DefineTipoListaRemedioPortal(ByVal usuario As String, ByVal value As String) As String
        Try
            ' Path.GetFileName drops any folder parts from usuario, so "..\x" writes x.INI in the
            ' system directory.
            Global.ZenleTro.UIni.INIWrite(DiretorioSistema & "\" & Path.GetFileName(usuario) & ".INI", "RECEITA", "TipoListaMedicamentosPortal", value)
            Return "sucesso"
        Catch ex As Exception
            Return "Erro: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Always opens the public tables. A GetByFilter failure is flagged as an error only when
    ''' LastError is greater than 0. Otherwise, the collection is returned as filled.
    ''' </summary>
    Public Function getInfoRemedio(ByVal codRemedio As Integer) As Microsoft.VisualBasic.Collection

        colInfoRemedios = New Microsoft.VisualBasic.Collection

        LastEventDescription = ""
        LastErrorCode = 0
        LastEventHadError = False

        If Not AbreArquivos() Then
            LastEventDescription = "erro; não foi possível abrir a tabela de medicamentos"
            LastEventHadError = True
            Return colInfoRemedios
        End If

        If Not dbInfoRemedios.GetByFilter(colInfoRemedios, True, 0, "*", "CODMEDICAMENTO=" & CStr(codRemedio) & " AND TIPO => 0", "", 0) Then
            If dbInfoRemedios.LastError > 0 Then
                LastEventHadError = True
                LastErrorCode = dbInfoRemedios.LastError
                LastEventDescription = dbInfoRemedios.LastErrorDescription
            End If
        End If

        getInfoRemedio = colInfoRemedios

    End Function

    ''' <summary>
    ''' Closes any previous tables, then opens the medication table and the info table from the
    ''' public data folder. DataBasePath is a shared setting, so it is assigned before each Init. If
    ''' either Init fails, the method returns False.
    ''' </summary>
    Private Shared Function AbreArquivos() As Boolean

        FechaArquivos()
        dbRemedios = New ClasseDataAccess
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If Not dbRemedios.Init(TabelasDoctors.enumTabelasDoctors.eMEDICAMENTOS, ClasseDataAccess.enumDataBaseType.eDataBaseBtrieve, Nothing) Then Return False
        dbRemedios.AlwaysGetBtrievePosition = True

        dbInfoRemedios = New ClasseDataAccess
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If Not dbInfoRemedios.Init(TabelasDoctors.enumTabelasDoctors.eINFOMEDCAMPOS, ClasseDataAccess.enumDataBaseType.eDataBaseBtrieve, Nothing) Then Return False
        dbInfoRemedios.AlwaysGetBtrievePosition = True

        Return True
    End Function

    ''' <summary>
    ''' Works the same way as AbreArquivos but uses the given directory, for example the system
    ''' directory plus \Dados\&lt;user&gt;. DataBasePath keeps that directory after the method
    ''' returns.
    ''' </summary>
    Private Shared Function AbreArquivosPastaPessoal(ByVal Diretorio As String) As Boolean
        FechaArquivos()
        dbRemedios = New ClasseDataAccess
        ClasseDataAccess.DataBasePath = Diretorio
        If Not dbRemedios.Init(TabelasDoctors.enumTabelasDoctors.eMEDICAMENTOS, ClasseDataAccess.enumDataBaseType.eDataBaseBtrieve, Nothing) Then Return False
        dbRemedios.AlwaysGetBtrievePosition = True

        dbInfoRemedios = New ClasseDataAccess
        ClasseDataAccess.DataBasePath = Diretorio
        If Not dbInfoRemedios.Init(TabelasDoctors.enumTabelasDoctors.eINFOMEDCAMPOS, ClasseDataAccess.enumDataBaseType.eDataBaseBtrieve, Nothing) Then Return False
        dbInfoRemedios.AlwaysGetBtrievePosition = True

        Return True
    End Function

    ''' <summary>
    ''' Does nothing for a handle whose field is Nothing, as on the first call, or whose table is
    ''' not open.
    ''' </summary>
    Private Shared Sub FechaArquivos()
        If Not dbRemedios Is Nothing Then
            If Not dbRemedios.Table Is Nothing Then
                If dbRemedios.Table.IsOpen Then
                    dbRemedios.Table.Close()
                End If
            End If
        End If

        If Not dbInfoRemedios Is Nothing Then
            If Not dbInfoRemedios.Table Is Nothing Then
                If dbInfoRemedios.Table.IsOpen Then
                    dbInfoRemedios.Table.Close()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The data access raises CreateNewObject when it needs a fresh record object. This handler
    ''' supplies medication ORM objects, and the one below supplies info ORM objects.
    ''' </summary>
    Private Shared Sub dbRemedios_CreateNewObject(ByRef Obj As Object) Handles dbRemedios.CreateNewObject
        Obj = New ClasseORMMedicamentos
    End Sub

    Private Shared Sub dbInfoRemedios_CreateNewObject(ByRef Obj As Object) Handles dbInfoRemedios.CreateNewObject
        Obj = New ClasseORMInfoMed
    End Sub

End Class
End Namespace
