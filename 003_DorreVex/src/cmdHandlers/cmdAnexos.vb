Imports System.Text
Imports DoctorsOffice.util
Imports DoctorsOffice.Util.Orms
Imports PribeVio
Imports DorreVex.CALROLIA.DAL
Imports ZenleTro

Namespace cmdHandlers
''' <summary>
''' Shared entry point for attachment tasks. Every member is Shared, so the error fields, the three
''' ClasseDataAccess handles and ormAnexo are one copy for all callers. Replies are plain strings:
''' either JSON, or text that starts with "erro;" or "Erro;".
''' </summary>
Public Class cmdAnexos

    ''' <summary>
    ''' Each member's number is set by hand, and no member has the value 12.
    ''' </summary>
    Private Enum EnumTipoRetornoTX
        eAnsiText = 1 '* ANSI text
        eTxTextANSI = 2    '* TX Text
        eTxTextFormattedANSI = 3    '* Formatted TX Text
        eHTML = 4  '* HTML
        eRTF = 5    ' * RTF
        eUnicodeText = 6 '* Unicode text
        eTxTextUnicode = 7 '* Unicode TX Text
        eTxTextFormattedUnicode = 8 '* Formatted Unicode TX Text
        eWord97_2003 = 9  '* Word 97-2003
        eXML = 10  ' * XML
        eCSS = 11  ' * CSS
        eWord = 13  ' * Word 2007 and Word 2010 document
    End Enum

    ''' <summary>
    ''' Static initializer: the folder is read once from Principal.DiretorioSistema when the type is
    ''' first used. A later change to that value is not seen here.
    ''' </summary>
    Private Shared DiretorioSistema As String = Principal.DiretorioSistema
    ''' <summary>
    ''' AbreArquivos sets this folder as ClasseDataAccess.DataBasePath before each table Init.
    ''' </summary>
    Private Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"
    Private Const cRetornoString As Integer = 0
    Private Const cRetornoByteArray As Integer = 1
    Private Const cRetornoDataSet As Integer = 2

    ''' <summary>
    ''' Dispatches on Tarefa.Comando and turns each handler's result into bytes. String results are
    ''' encoded as UTF-8, the dataset goes through utilWebService, and the file comes back as raw
    ''' bytes. Parametros is split before the Try, so it must not be Nothing. Unknown commands and
    ''' caught exceptions both end at the final Return Nothing. Only exceptions set
    ''' LastEventHadError.
    ''' </summary>
    Public Shared Function ExecutaTarefaDorreVex(Tarefa As ServicosDoctors.ClasseTarefa) As Byte()
        ' Clears the shared error state so that, after this call, it describes only this task.
        LastEventDescription = String.Empty
        LastEventHadError = False
        LastErrorCode = 0

        Dim cmd As String = "'"
        Dim pars = Tarefa.Parametros.Split(";"c)
        Try
            cmd = Tarefa.Comando
            Select Case cmd
                Case "GET_ANEXO_BY_ID"
                    Dim obj As String = ""
                    ' Only the first ';' field is used as the id. When getAnexoByIDJson returns
                    ' Nothing (non-numeric id or no row), UTF8.GetBytes(Nothing) throws
                    ' ArgumentNullException. The Catch then gives Nothing with the error flag set.
                    obj = getAnexoByIDJson(pars(0))
                    Return Encoding.UTF8.GetBytes(obj)

                Case "SAVE_FROM_DOCTORSSIGN"
                    Dim Retorno As String = ""
                    ' The raw Parametros is passed on, because these handlers split on '|'
                    ' themselves.
                    setSaveFromDoctorsSign(Tarefa.Parametros, Retorno)
                    Return Encoding.UTF8.GetBytes(Retorno)

                Case "GET_ANEXO_BY_TEMPID"
                    Dim Retorno As String = ""
                    getAnexoByTempID(Tarefa.Parametros, Retorno)
                    Return Encoding.UTF8.GetBytes(Retorno)

                Case "SAVE_FROM_ORM"
                    Dim Retorno As String = ""
                    setInsertFromORM(Tarefa.Parametros, Retorno)
                    Return Encoding.UTF8.GetBytes(Retorno)

                Case "UPDATE_ANEXO_FROM_ORM"
                    Dim Retorno As String = ""
                    updateAnexoFromOrm(Tarefa.Parametros, Retorno)
                    Return Encoding.UTF8.GetBytes(Retorno)

                Case "GET_ANEXOS_BY_FILTER_DATA"
                    Return utilWebService.ConvertDataSetToByteArray(ObterAnexosBy_Data_Status_Paciente(Tarefa.Parametros))

                Case "GET_ARQUIVO_ANEXO"
                    ' The stored file is returned as it is on disk, not encoded as text.
                    Return GetArquivoAnexo(pars(0))

                Case "GET_CODIGO_ACESSO_ANEXO"
                    Return Encoding.UTF8.GetBytes(ObterCodigoAcessoAnexo(Tarefa.Parametros))
                ' Unknown commands reach Return Nothing without setting any error field.
                Case Else
            End Select

        Catch ex As Exception
            Debug.Print(ex.Message)
            LastEventDescription = ex.Message
            LastEventHadError = True
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Expects "NomeBase;CodPaciente;Issuer". It returns "0" when no access code is required or no
    ''' phone can be picked. Otherwise it returns the last four characters of the phone number
    ''' chosen by the patient's FoneSMS setting. Missing or invalid input gives "ERRO;..." text.
    ''' Fewer than three fields throws, and ExecutaTarefaDorreVex catches that.
    ''' </summary>
    Public Shared Function ObterCodigoAcessoAnexo(params As String) As String

        Dim Parametros = params.Split(";"c).ToList()

        Dim NomeBase As String = ""
        Dim CodPaciente As Int64 = 0
        Dim Issuer As String = ""

        NomeBase = Parametros.Item(0).ToString()
        ' The string is converted implicitly to Int64, so non-numeric text throws
        ' InvalidCastException instead of failing the check on the next line.
        CodPaciente = Parametros.Item(1).ToString()
        Issuer = Parametros.Item(2).ToString()
        If NomeBase = "" Or CodPaciente = 0 Or Issuer = "" Then Return "ERRO;Faltando informações"
        ' NomeBase becomes part of the .ini path, so it must be a plain file name.
        If Not NomeArquivoValido(NomeBase) Then Return "ERRO;Nome da base inválido"

        Dim FoneSMS As String

        ' The section is the Issuer in upper case. A missing key yields "0".
        FoneSMS = UIni.INIRead(DiretorioSistema & "\" & NomeBase & ".ini", Issuer.ToUpper(), "ExigirSenhaAbrirImpresso", "0")

        ' The string is compared with a number, so "0" (including the default) means no code is
        ' required and ends the call here.
        If FoneSMS = 0 Then
            Return "0"
        End If

        ' The tables must be open because dbGuia and dbPaciente are read next.
        If Not AbreArquivos() Then Return "ERRO;Não foi possivel fazer a busca"

        Dim InfoPaciente As New ClasseORMInfoPaciente
        Dim Paciente As New ClasseORMPacientes

        ' The GUIA record is looked up by patient code. When it is missing, the reply is "0".
        If dbGuia.GetById(InfoPaciente, CodPaciente) Then
            Dim Variavel_FoneSMS As String = ""
            Variavel_FoneSMS = InfoPaciente.FoneSMS
            ' Setting "3" takes FoneAdicional2 from the GUIA record and never reads the patient
            ' table.
            If Variavel_FoneSMS = "3" Then

                Return UString.Right(InfoPaciente.FoneAdicional2.ToString(), 4)
            ElseIf dbPaciente.GetById(Paciente, CodPaciente) Then
                ' An empty setting and "1" both pick Paciente.Fone. "2" picks FoneAdicional. Any
                ' other value falls through to the final "0".
                If Variavel_FoneSMS = "" Then
                    Return UString.Right(Paciente.Fone.ToString(), 4)
                End If
                If Variavel_FoneSMS = "1" Then
                    Return UString.Right(Paciente.Fone.ToString(), 4)
                ElseIf Variavel_FoneSMS = "2" Then
                    Return UString.Right(Paciente.FoneAdicional.ToString(), 4)
                End If
            Else
                Return "0"
            End If
        Else
            Return "0"
        End If
        Return "0"

    End Function
    ''' <summary>
    ''' Expects "x;start;end;CodPaciente": field 0 is ignored. It returns attachments of one patient
    ''' whose DATAINSERCAO lies between the two bounds, both included. The result has two extra
    ''' empty string columns. It returns Nothing on a non-numeric code or an exception, and a
    ''' dataset with no tables when the query yields Nothing.
    ''' </summary>
    Public Shared Function ObterAnexosBy_Data_Status_Paciente(params As String) As Data.DataSet
        Dim Parametros = params.Split(";"c).ToList()

        Dim DataInicial As String = ""
        Dim DataFinal As String = ""
        Dim Status As String = ""
        Dim CodPaciente As String = ""
        Try
            ' Fewer than four fields throws here. The Catch returns Nothing with the error flag
            ' set.
            DataInicial = Parametros(1)
            DataFinal = Parametros(2)
            CodPaciente = Parametros(3)
            ' A failure is only recorded. The query still runs, because it goes through
            ' dalGenerics, not dbAnexos.
            If Not AbreArquivos() Then
                LastEventDescription = dbAnexos.LastErrorDescription
                LastEventHadError = True
                LastErrorCode = dbAnexos.LastError
            End If
            Dim dsAnexos As New Data.DataSet
            Dim dtAnexos As New Data.DataTable
            Dim CodPacienteNumerico As Long
            ' Only a value that parses as Long reaches the SQL text. A non-numeric code returns
            ' Nothing without setting the error flag.
            If Not Long.TryParse(CodPaciente, CodPacienteNumerico) Then Return Nothing
            ' The bounds are compared as text, with single quotes doubled. They must therefore use
            ' the same yyyyMMdd form that the insert methods write into DATAINSERCAO.
            Dim sqlFiltro As String =
                    "select " &
                    "Anexos.IDSEQ, " &
                    "Anexos.Status, " &
                    "Anexos.TIPOANEXO, " &
                    "Anexos.NOMEARQUIVO, " &
                    "Anexos.CODPACIENTE, " &
                    "Anexos.ASSINADO, " &
                    "Anexos.MEDICO, " &
                    "Anexos.DATAINSERCAO " &
                    "from Anexos WHERE Anexos.CODPACIENTE = " & CodPacienteNumerico.ToString() & " AND Anexos.DATAINSERCAO >='" & DataInicial.Replace("'", "''") & "' AND Anexos.DATAINSERCAO <='" & DataFinal.Replace("'", "''") & "'"
            dtAnexos = dalGenerics.getDataTableFromSQL(sqlFiltro)
            If dtAnexos IsNot Nothing Then
                ' ABRIR and TIPOIMPRESSO are added empty. Nothing in this class fills them.
                Dim columnABRIR As New Data.DataColumn("ABRIR", Type.GetType("System.String"))
                dtAnexos.Columns.Add(columnABRIR)
                columnABRIR = New Data.DataColumn("TIPOIMPRESSO", Type.GetType("System.String"))
                dtAnexos.Columns.Add(columnABRIR)
                dsAnexos.Tables.Add(dtAnexos)
            End If
            Return dsAnexos
        Catch ex As Exception
            LastEventDescription = ex.Message
            LastEventHadError = True
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' params is a ClasseORMAnexos as JSON. The row with the same IdSeq must already exist, and
    ''' that row is updated with the incoming object. Retorno is "sucesso" or "Erro;" plus a reason.
    ''' Every failure sets the shared error fields, and a null object sets code 8000.
    ''' </summary>
    Public Shared Function updateAnexoFromOrm(params As String, ByRef Retorno As String) As Boolean
        Dim ormAnx As New ClasseORMAnexos
        Dim ormObtido As New ClasseORMAnexos
        Try
            ormAnx = Newtonsoft.Json.JsonConvert.DeserializeObject(Of ClasseORMAnexos)(params)
            If ormAnx IsNot Nothing Then
                If Not AbreArquivos() Then
                    Retorno = "Erro;" & "BANCO DE DADOS NÃO INICIALIZADO"
                    LastEventDescription = dbAnexos.LastErrorDescription
                    LastEventHadError = True
                    LastErrorCode = dbAnexos.LastError
                    Return False
                End If
                ' The loaded values are used only to prove the row exists. They are then dropped,
                ' and the incoming object is what Update receives.
                If dbAnexos.GetById(ormObtido, ormAnx.IdSeq) Then
                    'update
                    ormObtido = ormAnx
                    If dbAnexos.Update(ormObtido) Then
                        Retorno = "sucesso"
                        Return True
                    Else
                        Retorno = "Erro;" & dbAnexos.LastErrorDescription
                        LastEventDescription = dbAnexos.LastErrorDescription
                        LastEventHadError = True
                        LastErrorCode = dbAnexos.LastError
                        Return False
                    End If
                Else
                    Retorno = "Erro;" & dbAnexos.LastErrorDescription
                    LastEventDescription = dbAnexos.LastErrorDescription
                    LastEventHadError = True
                    LastErrorCode = dbAnexos.LastError
                    Return False
                End If
            Else
                ' Reached when the JSON deserializes to Nothing, for example an empty string or
                ' the literal null.
                Retorno = "Erro;" & "ORM INVÁLIDA"
                LastEventDescription = "ORM INVÁLIDA"
                LastEventHadError = True
                LastErrorCode = 8000
                Return False
            End If
        Catch ex As Exception
            Debug.Print(ex.Message)
            ' Malformed JSON and other exceptions land here. LastErrorCode keeps whatever value it
            ' already had.
            Retorno = "Erro;" & ex.Message
            LastEventDescription = ex.Message
            LastEventHadError = True
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Expects "user|ormJson|base64|filters", where the fourth segment is optional. It deserializes
    ''' the record, requires CodPaciente, and reads the patient's name. It then decodes the file,
    ''' picks the user's folder, builds a free file name, writes the file, stamps the path, user and
    ''' time, inserts the row, and replies with the stored row as JSON. The file is written before
    ''' Insert, so a failed insert leaves the file on disk.
    ''' </summary>
    Public Shared Function setInsertFromORM(params As String, ByRef Retorno As String) As Boolean
        Dim IdTrace As String = "010"
        Try
            Dim UsrInsercao As String = ""
            'params = UsrInsercao|ormJson|dataBase64|filtros
            Dim CodPaciente As Integer = 0
            Dim NomePaciente As String = ""
            Dim TipoImpresso As String = ""
            Dim sParams() As String = params.Split("|"c)
            UsrInsercao = sParams(0)
            IdTrace = "015"
            Dim asFilters() As String
            If Not sParams.Length < 4 Then
                asFilters = sParams(3).Split(";"c)
            End If
            IdTrace = "020"
            ' At least two segments are needed. With fewer, an index exception is caught and
            ' becomes "erro;" plus its message.
            Dim ormAnexos As ClasseORMAnexos = Newtonsoft.Json.JsonConvert.DeserializeObject(Of ClasseORMAnexos)(sParams(1))
            If ormAnexos Is Nothing Then
                Retorno = "erro;objeto json contendo ORMAnexo inválido"
                Return False
            End If
            IdTrace = "021"
            ' The user name from the JSON is used only when the first segment is empty.
            If UsrInsercao = "" Then If ormAnexos.UsrInsercao <> "" Then UsrInsercao = ormAnexos.UsrInsercao
            If ormAnexos.CodPaciente = 0 Then
                Retorno = "erro;Codigo do paciente inválido ou não informado"
                Return False
            End If
            CodPaciente = ormAnexos.CodPaciente
            ' If no patient row is found, NomePaciente stays "". A generated name then starts with
            ' "_", for example "_42_Receita_user_01.pdf".
            Dim dtPaciente As DataTable = dalGenerics.getDataTableFromSQL("select Nome from paciente where codpaciente=" & CodPaciente.ToString())
            If dtPaciente IsNot Nothing Then
                If dtPaciente.Rows.Count > 0 Then
                    NomePaciente = dtPaciente.Rows(0).Item("Nome").ToString().Trim()
                End If
            End If

            IdTrace = "030"
            ' Invalid Base64 throws FormatException. The Catch reports it as "erro;" plus the
            ' message.
            Dim FileArray = Convert.FromBase64String(sParams(2))
            If FileArray Is Nothing Then
                Retorno = "erro;Erro na conversao do arquivo anexo"
                Return False
            End If
            IdTrace = "035"
            If Not sParams.Length < 4 Then
                asFilters = sParams(3).Split(";"c)
            End If


            ' The number becomes text. GerarNomeArquivoPDF turns "1", "2" and "3" into words and
            ' keeps any other number as digits.
            TipoImpresso = ormAnexos.TipoAnexo.ToString
            ' The user name is used both in the .ini path and in the file name. An empty name
            ' passes, because NomeArquivoValido accepts empty input.
            If Not NomeArquivoValido(UsrInsercao) Then
                Retorno = "erro;Nome de usuário inválido"
                Return False
            End If
            ' With IncluirDrive False, a folder under DADOS is stored starting at "\DADOS".
            ' GetArquivoAnexo later puts DiretorioSistema in front of such paths.
            Dim Pasta = cmdAnexos.ObterPastaSalvarPDF(UsrInsercao, False)
            Dim NomePDF = cmdAnexos.GerarNomeArquivoPDF(TipoImpresso, Pasta, NomePaciente, CodPaciente, UsrInsercao)
            ' The name includes the patient name from the database. Any character that is invalid
            ' in a file name, such as '/', rejects the whole insert.
            If Not NomeArquivoValido(NomePDF) Then
                Retorno = "erro;Nome do arquivo PDF inválido"
                Return False
            End If
            ' On failure, SalvaArquivoFromByteArray leaves its own message in Retorno.
            If Not utilArquivos.SalvaArquivoFromByteArray(NomePDF, Pasta, FileArray, Retorno) Then Return False
            ormAnexos.NomeArquivo = NomePDF
            ormAnexos.CaminhoArquivo = Pasta
            ormAnexos.UsrInsercao = UsrInsercao
            ' The yyyyMMdd date is what the text range in ObterAnexosBy_Data_Status_Paciente
            ' compares against.
            ormAnexos.DataInsercao = Now.ToString("yyyyMMdd")
            ormAnexos.HoraInsercao = Now.ToString("HH:mm")
            If Not AbreArquivos() Then Return False
            IdTrace = "040"
            If dbAnexos.Insert(ormAnexos) Then
                Dim insertedAnexo As New ClasseORMAnexos
                IdTrace = "050"
                ' The row read by GetLast is what is serialized back to the caller.
                If dbAnexos.GetLast(insertedAnexo) Then
                    Dim sReturn = Newtonsoft.Json.JsonConvert.SerializeObject(insertedAnexo)
                    IdTrace = "060"
                    Retorno = sReturn
                End If
            Else
                Retorno = "erro;" & dbAnexos.LastErrorDescription
                Return False
            End If
        Catch ex As Exception
            Retorno = "erro;" & ex.Message
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' tempID names a text file, DADOS\TEMP\&lt;tempID&gt;.pdf, that holds an attachment id. That
    ''' id is then loaded through getAnexoByIDJson. The name has the same shape as the Dominio &amp;
    ''' ".pdf" that setSaveFromDoctorsSign passes to SalvaArquivoTemporario, together with the new
    ''' IdSeq.
    ''' </summary>
    Public Shared Function getAnexoByTempID(params As String, ByRef Retorno As String) As Boolean
        'Pega o código temporário da string params, abre o arquivo temporário, lê o id do anexo, retorna o anexo json
        Dim sParams = params.Split(";"c)
        Dim tempID As String = sParams(0)
        ' A plain name keeps the path inside TEMP. An empty id still passes and looks for ".pdf".
        If Not NomeArquivoValido(tempID) Then
            Retorno = "erro;Codigo temporário inválido ou não encontrado"
            Return False
        End If
        Dim filepath As String = Globals.DiretorioSistema & "\DADOS\TEMP\" & tempID & ".pdf"
        Dim anexoID As String = ""
        Dim aidNum As Integer = 0
        ' When the read fails, anexoID carries the text that the last branch reports.
        If utilArquivos.GetTextFromFile(filepath, anexoID) Then
            If Integer.TryParse(anexoID, aidNum) Then
                If aidNum > 0 Then
                    ' If the row is missing, Retorno becomes Nothing while True is returned.
                    ' ExecutaTarefaDorreVex then fails on GetBytes and replies Nothing with the
                    ' error flag set.
                    Retorno = getAnexoByIDJson(aidNum)
                    Return True
                Else
                    Retorno = "erro;Codigo do anexo inválido"
                    Return False
                End If
            Else
                Retorno = "erro;Codigo temporário inválido ou não encontrado"
                Return False
            End If
        Else
            Retorno = "erro;" & anexoID
            Return False
        End If
    End Function
    ''' <summary>
    ''' Expects "dados|assinatura". dados has exactly eight ';' fields: patient, title, type, owner,
    ''' signed flag, doctor, signer code and Base64 PDF. assinatura holds four key=value fields:
    ''' domain, certificate, date and time. The method saves the PDF in the doctor's folder and
    ''' inserts a fully built record. It replies with the stored row as JSON, then records a temp
    ''' file named after the domain with the new IdSeq.
    ''' </summary>
    Public Shared Function setSaveFromDoctorsSign(params As String, ByRef Retorno As String) As Boolean
        Dim IdTrace As String = "010"
        Try
            Dim sParams() As String = params.Split("|"c)
            Dim sDados() As String = sParams(0).Split(";"c)
            ' Base64 uses no ';' or '|', so the PDF field cannot change the field count.
            If sDados.Length <> 8 Then
                Retorno = "erro; número de parametros incorreto"
                Return False
            End If
            IdTrace = "015"
            Dim sAssinatura() As String = sParams(1).Split(";"c)
            IdTrace = "020"
            Dim CodPaciente As String = sDados(0)
            Dim Titulo As String = sDados(1)
            Dim TipoImpresso As String = sDados(2)
            Dim CodDonoAnexo As String = sDados(3)
            Dim Assinado_running As String = sDados(4).ToUpper.Trim
            Dim NomeMedico As String = sDados(5)
            Dim CodUsuarioAssinou As String = sDados(6)
            Dim DataBase64 As String = sDados(7)
            IdTrace = "025"
            'dominio;NomeCertificado;DataSing;HoraSign
            Dim Dominio As String = sAssinatura(0).Split("="c)(1)
            ' Only the literal prefix is removed, so any '=' inside the certificate name survives.
            ' The prefix match is case-sensitive.
            Dim NomeCertificado As String = sAssinatura(1).Replace("nomecertificado=", "")
            Dim DataSign As String = sAssinatura(2).Split("="c)(1)
            Dim HoraSign As String = sAssinatura(3).Split("="c)(1)

            Dim NomePaciente As String = ""

            IdTrace = "030"
            Dim FileArray = Convert.FromBase64String(sDados(7))

            IdTrace = "035"
            Dim CodPacientenNumerico As Integer = 0
            If Not Integer.TryParse(CodPaciente, CodPacientenNumerico) Then
                Retorno = "erro;Codigo do paciente inválido ou não informado"
                Return False
            End If
            Dim dtPaciente As DataTable = dalGenerics.getDataTableFromSQL("select Nome from paciente where codpaciente=" & CodPacientenNumerico.ToString())
            If dtPaciente IsNot Nothing Then
                If dtPaciente.Rows.Count > 0 Then
                    NomePaciente = dtPaciente.Rows(0).Item("Nome").ToString().Trim()
                End If
            End If
            ' A non-numeric owner code stops the call before any file is written.
            Dim iCodDonoAnexo As Integer = 0
            If Not Integer.TryParse(CodDonoAnexo, iCodDonoAnexo) Then
                Retorno = "erro;CodDonoAnexo não informado ou inválido"
                Return False
            End If


            Dim Assinado As String = "0"
            ' The String is passed ByRef to an Integer parameter. Parsing "15" leaves "15", and
            ' non-numeric text makes TryParse write 0, so Assinado becomes "0".
            Integer.TryParse(CodUsuarioAssinou, Assinado)

            Dim TipoAnexo As Int16 = 1
            ' On failure TryParse writes 0. Non-numeric TipoImpresso therefore gives TipoAnexo 0,
            ' not the initial 1.
            Int16.TryParse(TipoImpresso, TipoAnexo)
            IdTrace = "040"
            ' NomeMedico is used in the .ini path and the file name, and Dominio in the temp file
            ' name, so both must be plain names.
            If Not NomeArquivoValido(NomeMedico) OrElse Not NomeArquivoValido(Dominio) Then
                Retorno = "erro;Nome do médico ou domínio inválido"
                Return False
            End If
            Dim Pasta = cmdAnexos.ObterPastaSalvarPDF(NomeMedico, False)
            Dim NomePDF = cmdAnexos.GerarNomeArquivoPDF(TipoImpresso, Pasta, NomePaciente, CodPacientenNumerico, NomeMedico)
            If Not NomeArquivoValido(NomePDF) Then
                Retorno = "erro;Nome do arquivo PDF inválido"
                Return False
            End If


            If Not utilArquivos.SalvaArquivoFromByteArray(NomePDF, Pasta, FileArray, Retorno) Then Return False

            IdTrace = "045"
            ' This assigns the Shared ormAnexo field, which every call overwrites.
            ormAnexo = New ClasseORMAnexos
            With ormAnexo
                .IdSeq = 0
                .Status = "A"
                .TituloAnexo = Titulo
                .ExtensaoAnexo = "PDF"
                .TipoAnexo = TipoAnexo
                .NomeArquivo = NomePDF
                .CaminhoArquivo = Pasta
                .Permissao = ""
                .CodDonoAnexo = iCodDonoAnexo
                .CodPaciente = CodPacientenNumerico
                .ChaveHistorico = ""
                ' The upper-cased flag from field 4 goes to Assinado. The parsed signer code goes
                ' to CodUsuarioAssinou.
                .Assinado = Assinado_running
                .NomeCertificado = NomeCertificado
                .DataAssinatura = DataSign
                .HoraAssinatura = HoraSign
                .DocumentoAssinante = ""
                .CodUsuarioAssinou = Assinado
                .Medico = NomeMedico
                .DataInsercao = Now.ToString("yyyyMMdd")
                .HoraInsercao = Now.ToString("HH:mm")
                .DataAteracao = ""
                .HoraAteracao = ""
                .UsrInsercao = NomeMedico
                .UsrAlteracao = ""
                .EnviadoEmail = "N"
                .Compartilhado = "N"
                .Impresso = "N"
                .AcessadoOnline = "N"
                .FlagAnexo = "E"
                .CodAcesso = ""
                .Resumo = " "
            End With
            IdTrace = "050"
            If Not AbreArquivos() Then Return False
            If dbAnexos.Insert(ormAnexo) Then
                Dim savedAnexo As New ClasseORMAnexos()
                IdTrace = "055"
                If dbAnexos.GetLast(savedAnexo) Then
                    IdTrace = "060"
                    Retorno = Newtonsoft.Json.JsonConvert.SerializeObject(savedAnexo)
                    IdTrace = "065"
                    Dim result As String = ""
                    ' The temp file's outcome in result does not change the True reply.
                    utilArquivos.SalvaArquivoTemporario(Dominio & ".pdf", savedAnexo.IdSeq.ToString(), result)
                    Return True
                Else
                    Retorno = "erro; erro ao salvar o ORMAnexo (" & IdTrace & ")"
                    Return False
                End If
            Else
                ' A failed insert falls through to Return False below.
                Retorno = "erro;" & "erro ao salvar o ORMAnexo (" & IdTrace & ") - " & dbAnexos.LastErrorDescription
            End If

            Return False

        Catch ex As Exception
            ' The bracketed IdTrace names the last step reached before the exception.
            Retorno = "erro;" & "[" & IdTrace & "] & " & "erro no procedimento de criacao do PDF - " & ex.Message
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Chooses where a user's PDFs go. The default token is &lt;PDF_PESSOAL&gt; when the .ini has a
    ''' personal folder, and &lt;PDF&gt; otherwise. Impressos/PastaSalvarPDFAssinado can override it
    ''' with a token or a literal folder. The folder is created if missing. With IncluirDrive False,
    ''' any path containing "\DADOS" is cut to start there.
    ''' </summary>
    Public Shared Function ObterPastaSalvarPDF(NomeUsuario As String, Optional IncluirDrive As Boolean = True) As String
        Dim PastaSalvarPDFMedico As String = String.Empty
        Dim IniFullPath As String = Globals.DiretorioSistema & "\" & NomeUsuario & ".ini"
        ' A missing key falls back to the system's DADOS folder.
        Dim PastaDados As String = UIni.INIRead(IniFullPath, "Diretorios", "DiretorioDados", Globals.DiretorioSistema & "\DADOS")
        Dim PastaDadosPessoal As String = UIni.INIRead(IniFullPath, "Diretorios", "DiretorioPessoal")
        Select Case PastaDadosPessoal <> ""
            Case True : PastaSalvarPDFMedico = "<PDF_PESSOAL>"
            Case Else
                Select Case PastaDados <> ""
                    Case True : PastaSalvarPDFMedico = "<PDF>"
                    Case Else
                        ' This is reached only when DiretorioDados is present but empty. The
                        ' system DADOS folder is then used.
                        If PastaDados = "" Then PastaDados = Globals.DiretorioSistema & "\DADOS" : PastaSalvarPDFMedico = "<PDF>"
                End Select
        End Select
        Dim PastaSalvarPDF As String = UIni.INIRead(IniFullPath, "Impressos", "PastaSalvarPDFAssinado", PastaSalvarPDFMedico)
        Dim PastaPDF As String
        Select Case PastaSalvarPDF
            ' The PDF tokens add a year\Month subfolder, with the month name in the current
            ' culture, for example "...\PDF\IMPRESSOS\<year>\Março" under pt-BR.
            Case "<PDF>" : PastaPDF = PastaDados & "\PDF\IMPRESSOS\" & GerarNomePastaPeriodo(Now, True, True, False)
            Case "<PDF_PESSOAL>" : PastaPDF = PastaDadosPessoal & "\PDF\IMPRESSOS\" & GerarNomePastaPeriodo(Now, True, True, False)
            Case "<TEXTOS>" : PastaPDF = PastaDados & "\TEXTOS"
            Case "<TEXTOS_PESSOAL>" : PastaPDF = PastaDadosPessoal & "\TEXTOS"
            ' Any value that is not a known token is used as a literal folder path.
            Case Else : PastaPDF = PastaSalvarPDF
        End Select

        ' CreateDirectory also creates missing parent folders. This runs in both return modes.
        If Not IO.Directory.Exists(PastaPDF) Then IO.Directory.CreateDirectory(PastaPDF)

        If IncluirDrive Then Return PastaPDF

        ' Contains is case-sensitive and needs no backslash before "DADOS". If "\DADOS" is absent,
        ' IndexOf gives -1 and Substring throws. The empty Catch then returns the full path.
        ' "C:\X\DADOS\PDF" becomes "\DADOS\PDF".
        If PastaPDF.Contains("DADOS") Then
            'Retorne apenas a rota
            Dim CaminhoSemDrive As String = ""
            Try
                CaminhoSemDrive = PastaPDF.Substring(PastaPDF.IndexOf("\DADOS"), PastaPDF.Length - PastaPDF.IndexOf("\DADOS"))
                PastaPDF = CaminhoSemDrive
            Catch ex As Exception

            End Try

            Return PastaPDF
        Else
            Return PastaPDF
        End If
    End Function

    ''' <summary>
    ''' On Error Resume Next skips any failing statement. For example, an empty Pasta makes
    ''' Substring throw, and that test is simply skipped. Codes 1 to 3 become words. Numbers 01 to
    ''' 99 are tried until a name is free. If all exist, the "_99" name is returned anyway.
    ''' </summary>
    Public Shared Function GerarNomeArquivoPDF(TipoImpresso As String, Pasta As String, NomePaciente As String, CodPaciente As Integer, NomeMedico As String) As String
        On Error Resume Next
        Select Case TipoImpresso
            Case "1" : TipoImpresso = "Receita"
            Case "2" : TipoImpresso = "Atestado"
            Case "3" : TipoImpresso = "Exames"
        End Select
        Dim NumeroArquivo As Integer = 1
        Dim NomeArquivoPDF As String
        Dim FullPath_nome As String = Pasta
        FullPath_nome = FullPath_nome.ToUpper()
        ' The path is upper-cased first, so the token matches in any case. This changes only the
        ' existence check, not the returned name.
        FullPath_nome = FullPath_nome.Replace("@DIRETORIOSISTEMA", DiretorioSistema)
        ' A stored relative path such as "\DADOS\..." is resolved against the system folder, as
        ' GetArquivoAnexo does.
        If FullPath_nome.Substring(0, 1) = "\" Then FullPath_nome = DiretorioSistema & FullPath_nome
        Do
            ' The result looks like "<PACIENTE>_42_Atestado_<medico>_01.pdf". Only the patient
            ' name is upper-cased.
            NomeArquivoPDF = NomePaciente.ToUpper & "_" & CodPaciente & "_" & TipoImpresso & "_" & NomeMedico & "_" & Format(NumeroArquivo, "00") & ".pdf"
            NumeroArquivo = NumeroArquivo + 1
        Loop While FileIO.FileSystem.FileExists(FullPath_nome & "\" & NomeArquivoPDF) And NumeroArquivo < 100
        Return NomeArquivoPDF
    End Function

    ''' <summary>
    ''' Joins the selected parts with '\'. With year and month it gives "yyyy\Month". The month name
    ''' is lower-cased, then title-cased in the current culture.
    ''' </summary>
    Public Shared Function GerarNomePastaPeriodo(Data As Date, Ano As Boolean, Mes As Boolean, Dia As Boolean) As String
        Dim CaminhoPeriodo As String = ""
        If Ano Then CaminhoPeriodo = CaminhoPeriodo & Data.ToString("yyyy")
        If Mes Then CaminhoPeriodo = CaminhoPeriodo & IIf(CaminhoPeriodo <> "", "\", "") & Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(Data.ToString("MMMM").ToLower())
        If Dia Then CaminhoPeriodo = CaminhoPeriodo & IIf(CaminhoPeriodo <> "", "\", "") & Data.ToString("dd")
        Return CaminhoPeriodo
    End Function

    ''' <summary>
    ''' Loads one attachment by numeric id into mdlAnexos. It adds patient data (with insurer and
    ''' GUIA via left joins) and the matching professional with a photo id, turns an RTF summary
    ''' into text, and returns JSON. It returns Nothing on a non-numeric id, a missing row or an
    ''' exception.
    ''' </summary>
    Public Shared Function getAnexoByIDJson(IdSeq As String) As String
        Dim DTAAnexo As New DataTable
        Dim cmdAnexo As String = "select * from Anexos where idseq=@IDAnexo"
        Dim IdSeqNumerico As Long
        If Not Long.TryParse(IdSeq, IdSeqNumerico) Then Return Nothing
        DTAAnexo = dalGenerics.getDataTableFromSQL(cmdAnexo.Replace("@IDAnexo", IdSeqNumerico.ToString()))
        If DTAAnexo IsNot Nothing AndAlso DTAAnexo.Rows.Count > 0 Then
            Try
                Dim mdl As Models.mdlAnexos = New Models.mdlAnexos(DTAAnexo.Rows(0))
                If mdl IsNot Nothing Then
                    If mdl.CodPaciente > 0 Then
                        Dim cmdPaciente As String
                        ' The left joins keep the patient even when there is no insurer or no GUIA
                        ' row.
                        cmdPaciente = "select Paciente.*, NomeConvenio, Matricula, CPF, FoneAdicional2, FoneSMS from Paciente left outer join convenio on convenio.CodConvenio=Paciente.CodConvenio left outer join GUIA on GUIA.CodPaciente=Paciente.CodPaciente where Paciente.CodPaciente=@CodPaciente"
                        Dim dtPaciente = dalGenerics.getDataTableFromSQL(cmdPaciente.Replace("@CodPaciente", mdl.CodPaciente.ToString()))
                        If dtPaciente IsNot Nothing AndAlso dtPaciente.Rows.Count > 0 Then
                            mdl.FillCamposPaciente(dtPaciente.Rows(0))
                        End If
                    End If

                    If mdl.Medico.Length > 0 Then
                        Dim fotoId As Integer = 0
                        Dim cmdProfissionais As String = "select * from profissionais"
                        ' All professionals are read and compared by USUARIO, ignoring case and
                        ' outer spaces. The first match wins.
                        Dim dtUsuarios As DataTable = dalGenerics.getDataTableFromSQL(cmdProfissionais)
                        If dtUsuarios IsNot Nothing AndAlso dtUsuarios.Rows.Count > 0 Then
                            For Each userRow As DataRow In dtUsuarios.Rows
                                If userRow("USUARIO").ToString().Trim.ToUpper = mdl.Medico.Trim.ToUpper Then
                                    Try
                                        Dim dtUser = getUsuarioCurriculoFoto(mdl.Medico.Trim.ToUpper)
                                        If dtUser IsNot Nothing AndAlso dtUser.Rows.Count > 0 Then
                                            ' fotoId stays 0 when no user row is found or Foto is
                                            ' not numeric.
                                            Integer.TryParse(dtUser.Rows(0).Item("Foto").ToString, fotoId)
                                        End If
                                    Catch ex As Exception
                                        Debug.Print(ex.Message)
                                    End Try
                                    mdl.FillCamposProfissional(userRow, fotoId)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    ' The RTF summary is converted before serialization, so the JSON carries text
                    ' instead of RTF markup.
                    TrataRTF(mdl)
                    Return Newtonsoft.Json.JsonConvert.SerializeObject(mdl)
                End If
            Catch ex As Exception
                Debug.Print(ex.Message)
            End Try

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Empty or Nothing input is accepted. Any character from GetInvalidFileNameChars, which
    ''' includes the path separators on Windows, rejects the name.
    ''' </summary>
    Private Shared Function NomeArquivoValido(Nome As String) As Boolean
        ' Aceita apenas um nome simples de arquivo, sem pastas
        If String.IsNullOrEmpty(Nome) Then Return True
        If Nome.IndexOfAny(IO.Path.GetInvalidFileNameChars()) >= 0 Then Return False
        ' A name made only of dots and spaces, such as "..", trims to "" and is rejected.
        Return Nome.Trim("."c, " "c) <> ""
    End Function

    Private Shared Function getUsuarioCurriculoFoto(nomeUsuario As String) As DataTable
        Dim cmdUsuario = "select Codigo,Nome,CodDetalhePessoa,Foto,CodObsCurriculum,CodObsCurriculumResumido from UsuarioDoctors join DetalhePessoas on UsuarioDoctors.CodDetalhePessoa=DetalhePessoas.CodDetalhePessoa Where Codigo='@NOMEUSUARIO'"
        ' The name is upper-cased and its quotes are doubled before it is put into the quoted
        ' literal.
        Return dalGenerics.getDataTableFromSQL(cmdUsuario.Replace("@NOMEUSUARIO", nomeUsuario.ToUpper.Replace("'", "''")))
    End Function

    Private Shared Sub TrataRTF(ByRef obj As Models.mdlAnexos)
        ' Este método trata o conteúdo RTF do campo 'Resumo' da tabela 'Anexos'
        ' e verifica o conteúdo. Caso seja um conteúdo RTF, o método converte para
        ' texto formatado Unicode

        Dim RTF As String = obj.Resumo.Trim

        ' The marker is searched anywhere in the trimmed text. A Nothing Resumo throws at Trim,
        ' and getAnexoByIDJson catches that.
        If RTF.Contains("{\rtf") Then
            Dim txc As New frmTxConverter
            txc.SetValorRTF(obj.Resumo)
            Dim aValue As Byte() = txc.GetValorFromTX(frmTxConverter.EnumTipoTexto.eTxTextFormattedUnicode)
            ' The converter's bytes are decoded as UTF-8 and replace the RTF.
            obj.Resumo = System.Text.Encoding.UTF8.GetString(aValue)
        End If

    End Sub

    ''' <summary>
    ''' Returns the raw Anexos row in a DataSet for an integer id. A valid id with no row still
    ''' returns a dataset with an empty table. Both failure paths set LastErrorCode to -1.
    ''' </summary>
    Public Shared Function getAnexoByIDDataSet(IdSeq As String) As Data.DataSet

        Dim vIdSeq As Integer = 0

        If Not Integer.TryParse(IdSeq, vIdSeq) Then
            LastErrorCode = -1
            LastEventDescription = "Não foi possível obter IDSeq do anexo"
            LastEventHadError = True
            Return Nothing
        End If

        Dim DTAAnexo As New Data.DataTable
        Dim WCLAnexos As New List(Of ClasseORMAnexos)

        Dim cmdAnexo As String = "select * from Anexos where IdSeq=@ID"

        DTAAnexo = dalGenerics.getDataTableFromSQL(cmdAnexo.Replace("@ID", vIdSeq.ToString))

        If DTAAnexo IsNot Nothing Then
            Dim DTSAnexo As New Data.DataSet
            DTSAnexo.Tables.Add(DTAAnexo)

            Return DTSAnexo

        Else
            LastErrorCode = -1
            LastEventDescription = "Não foi possível obter anexo com id=" & vIdSeq.ToString
            LastEventHadError = True
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Unlike the other methods that open the tables, this one always closes them in Finally, on
    ''' both success and failure.
    ''' </summary>
    Public Shared Function InsertAnexo(ormAnexo As ClasseORMAnexos) As Boolean
        Try
            If ormAnexo Is Nothing Then
                Return False
            End If
            If Not AbreArquivos() Then
                Return False
            End If
            Return dbAnexos.Insert(ormAnexo)

        Catch ex As Exception
            Dim ErrorMessage As String = ex.ToString
            Return False
        Finally
            FechaArquivos()
        End Try
    End Function

    ''' <summary>
    ''' Returns the file bytes for an attachment id. A missing record or missing file gives Nothing.
    ''' A non-numeric id makes CLng throw, and the Catch records the message. The tables are always
    ''' closed in Finally.
    ''' </summary>
    Public Shared Function GetArquivoAnexo(IdAnexo As String) As Byte()
        Try
            If IdAnexo <> "" Then
                If Not AbreArquivos() Then
                    Return Nothing
                End If
                Dim ormAnexos As New ClasseORMAnexos
                If dbAnexos.GetById(ormAnexos, CLng(IdAnexo)) Then
                    Dim ar() As Byte
                    Dim FilePath As String = ormAnexos.CaminhoArquivo & "\" & ormAnexos.NomeArquivo
                    ' Paths stored from "\DADOS" by ObterPastaSalvarPDF are made absolute here.
                    If FilePath.StartsWith("\") Then FilePath = DiretorioSistema & FilePath ' saved without the drive (ObterPastaSalvarPDF)
                    If FileIO.FileSystem.FileExists(FilePath) Then ar = FileIO.FileSystem.ReadAllBytes(FilePath) : Return ar
                    Return Nothing
                End If
                Return Nothing
            End If
            Return Nothing
        Catch ex As Exception
            LastEventDescription = ex.Message
            LastEventHadError = True
            Return Nothing
        Finally
            FechaArquivos()
        End Try
    End Function

#Region "Codigo da Antiga classe WS Anexos"
    Public Shared colAnexos As Collection
    Public Shared ormAnexo As ClasseORMAnexos

    ''' <summary>
    ''' Shared by all calls. Only ExecutaTarefaDorreVex resets them, so direct callers may see a
    ''' previous call's error.
    ''' </summary>
    Public Shared LastEventHadError As Boolean
    Public Shared LastEventDescription As String
    Public Shared LastErrorCode As Integer

    ''' <summary>
    ''' Declared WithEvents so that the CreateNewObject handlers below can supply the ORM type for
    ''' each table.
    ''' </summary>
    Public Shared WithEvents dbAnexos As ClasseDataAccess
    Public Shared WithEvents dbGuia As ClasseDataAccess
    Public Shared WithEvents dbPaciente As ClasseDataAccess
    ''' <summary>
    ''' Creates missing handles, initializes ANEXOS, GUIA and PACIENTE from the public data folder,
    ''' and opens any table that is not open. It stops at the first failing Init, so later handles
    ''' are left uninitialized.
    ''' </summary>
    Private Shared Function AbreArquivos() As Boolean
        If dbAnexos Is Nothing Then dbAnexos = New ClasseDataAccess
        If cmdAnexos.dbGuia Is Nothing Then dbGuia = New ClasseDataAccess
        If dbPaciente Is Nothing Then dbPaciente = New ClasseDataAccess

        ' DataBasePath is set through the type name, so it is shared. It is set again before each
        ' Init, so every table is initialized against the public data folder.
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If Not dbAnexos.Init(DoctorsOffice.Util.TabelasDoctors.enumTabelasDoctors.ANEXOS) Then Return False

        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If Not dbGuia.Init(TabelasDoctors.enumTabelasDoctors.GUIA) Then Return False

        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If Not dbPaciente.Init(TabelasDoctors.enumTabelasDoctors.PACIENTE) Then Return False

        If Not dbAnexos.Table Is Nothing Then If Not dbAnexos.Table.IsOpen Then dbAnexos.Table.Open()
        If Not dbGuia.Table Is Nothing Then If Not dbGuia.Table.IsOpen Then dbGuia.Table.Open()
        If Not dbPaciente.Table Is Nothing Then If Not dbPaciente.Table.IsOpen Then dbPaciente.Table.Open()

        Return True
    End Function

    ''' <summary>
    ''' Closes only tables that exist and are open, so it can run after a partial or failed
    ''' AbreArquivos.
    ''' </summary>
    Private Shared Sub FechaArquivos()
        If Not dbAnexos Is Nothing Then If Not dbAnexos.Table Is Nothing Then If dbAnexos.Table.IsOpen Then dbAnexos.Table.Close()
        If Not cmdAnexos.dbGuia Is Nothing Then If Not cmdAnexos.dbGuia.Table Is Nothing Then If dbGuia.Table.IsOpen Then dbGuia.Table.Close()
        If Not dbPaciente Is Nothing Then If Not dbPaciente.Table Is Nothing Then If dbPaciente.Table.IsOpen Then dbPaciente.Table.Close()
    End Sub

    ''' <summary>
    ''' When dbAnexos raises CreateNewObject, this supplies a ClasseORMAnexos. The two handlers
    ''' below do the same for GUIA and PACIENTE.
    ''' </summary>
    Private Shared Sub dbAnexos_CreateNewObject(ByRef Obj As Object) Handles dbAnexos.CreateNewObject
        Obj = New ClasseORMAnexos
    End Sub

    Private Shared Sub dbGuia_CreateNewObject(ByRef Obj As Object) Handles dbGuia.CreateNewObject
        Obj = New ClasseORMInfoPaciente
    End Sub

    Private Shared Sub dbPaciente_CreateNewObject(ByRef Obj As Object) Handles dbPaciente.CreateNewObject
        Obj = New ClasseORMPacientes
    End Sub
#End Region

End Class
End Namespace
