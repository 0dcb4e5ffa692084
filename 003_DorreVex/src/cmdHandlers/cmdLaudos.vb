Imports PribeVio
Imports ZenleTro
Imports Newtonsoft.Json
Imports DoctorsOffice.Util

Namespace cmdHandlers
''' <summary>
''' Answers report queries for DorreVex. A dispatcher decodes a command and semicolon-separated
''' parameters, and four query methods open the shared tables, join exam, report header, report,
''' patient, procedure, insurance and attachment records, and return JSON or an error text. Each
''' query opens the tables when it starts and closes them before each early return and in its
''' Finally blocks.
''' </summary>
Public Class cmdLaudos



    'Tabelas envolvidas
    '------------------
    '--------------
    ' Arquivo.....: DADOS\CABLAUDO.VEL
    ' Chave 1.....: STATUS 
    '               CODPACIENTE 
    '--------------
    ' Arquivo.....: DADOS\EXAMESPACIENTE.VEL
    ' Chave 1.....: CODEXAMEPACIENTE 
    ' Chave 2.....: CODCABLAUDO 
    '-------------------
    ' Arquivo ....:DADOS\LAUDOS.vel
    ' Chave 1..........: CODLAUDO 
    '                     TIPORESULTADO 
    ' Chave 2..........: CODEXAMEPACIENTE 
    '                     TIPORESULTADO
    '---------------------
    ' Arquivo ....:DADOS\Pacientes.vel
    ' Chave 1..........: CODESTADO 
    '                     CODPACIENTE 
    '---------------------
    ' Arquivo ....:DADOS\Procedimentos.vel
    ' Chave 1..........: CODPROCEDIMENTO 


#Region " Variáveis Públicas "
    ''' <summary>
    ''' Holds the full exception text or the "erro;" message of the last failed request. The
    ''' dispatcher clears it first. getHeaderLaudosByPaci and getModelLaudoByCodExamPaci write it on
    ''' failure, while the two display methods do not.
    ''' </summary>
    Public Shared LastEventDescription As String

    ''' <summary>
    ''' True after a failure recorded by the dispatcher or by the two methods named above. Read it
    ''' together with LastEventDescription right after a task, since the next dispatched task resets
    ''' it to False.
    ''' </summary>
    Public Shared LastEventHadError As Boolean

    ''' <summary>
    ''' Cleared by the dispatcher at the start of each task; no method here assigns it afterwards.
    ''' </summary>
    Public Shared MsgParaDiario As String

    Public Shared AnotarDiario As Boolean

    ''' <summary>
    ''' Opens the seven shared tables in a fixed order and returns False as soon as one Init fails.
    ''' DataBasePath is a class-wide value on ClasseDataAccess, so it is set again before each Init.
    ''' Each new instance replaces its field. The caller must call FechaArquivos when done, which
    ''' every query method does in its Finally block.
    ''' </summary>
    Private Shared Function AbreArquivos() As Boolean


        dbCabLaudo = New ClasseDataAccess()
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        ' The first table returns without closing anything, since no other table has been opened
        ' yet in this call. From the second table on, a failed Init calls FechaArquivos before
        ' returning.
        If dbCabLaudo.Init(TabelasDoctors.enumTabelasDoctors.CABLAUDO) = False Then
            Return False
        End If

        dbExamesPaciente = New ClasseDataAccess()
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If dbExamesPaciente.Init(TabelasDoctors.enumTabelasDoctors.EXAMESPACIENTE) = False Then
            FechaArquivos()
            Return False
        End If

        dbLaudos = New ClasseDataAccess()
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If dbLaudos.Init(TabelasDoctors.enumTabelasDoctors.Laudos) = False Then
            FechaArquivos()
            Return False
        End If

        dbPaciente = New ClasseDataAccess()
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If dbPaciente.Init(TabelasDoctors.enumTabelasDoctors.PACIENTES) = False Then
            FechaArquivos()
            Return False
        End If

        dbConvenio = New ClasseDataAccess()
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If dbConvenio.Init(TabelasDoctors.enumTabelasDoctors.Convenios) = False Then
            FechaArquivos()
            Return False
        End If

        dbProcedimento = New ClasseDataAccess()
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If dbProcedimento.Init(TabelasDoctors.enumTabelasDoctors.Procedimentos) = False Then
            FechaArquivos()
            Return False
        End If

        dbAnexos = New ClasseDataAccess()
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If dbAnexos.Init(TabelasDoctors.enumTabelasDoctors.ANEXOS) = False Then
            FechaArquivos()
            Return False
        End If


        Return True

    End Function


    ''' <summary>
    ''' Closes each table in its own Try, so an exception from one CloseTable does not keep the
    ''' others from closing. Query methods call it several times on one exit path (explicitly, then
    ''' in inner and outer Finally blocks); those repeat calls rely on the per-table Try blocks to
    ''' absorb any exception from closing again. Fields that were never created are skipped by the
    ''' Nothing checks.
    ''' </summary>
    Private Shared Sub FechaArquivos()
        Try
            If dbCabLaudo IsNot Nothing Then dbCabLaudo.CloseTable()
        Catch ex As Exception
        End Try

        Try
            If dbExamesPaciente IsNot Nothing Then dbExamesPaciente.CloseTable()
        Catch ex As Exception
        End Try

        Try
            If dbLaudos IsNot Nothing Then dbLaudos.CloseTable()
        Catch ex As Exception
        End Try

        Try
            If dbPaciente IsNot Nothing Then dbPaciente.CloseTable()
        Catch ex As Exception
        End Try

        Try
            If dbConvenio IsNot Nothing Then dbConvenio.CloseTable()
        Catch ex As Exception
        End Try

        Try
            If dbProcedimento IsNot Nothing Then dbProcedimento.CloseTable()
        Catch ex As Exception
        End Try

        Try
            If dbAnexos IsNot Nothing Then dbAnexos.CloseTable()
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Shared initializers run once, when the class is first used, so a later change to
    ''' Principal.DiretorioSistema does not reach these paths.
    ''' </summary>
    Private Shared DiretorioSistema As String = Principal.DiretorioSistema
    ''' <summary>
    ''' Base folder for every table opened by AbreArquivos. Attachment paths stored as starting with
    ''' "\DADOS" or "\" are rooted at DiretorioSistema instead.
    ''' </summary>
    Private Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"

#End Region

#Region "Enumeradores"

    ''' <summary>
    ''' Output format requested from frmTxConverter.GetValorFromTX when a report's stored RTF is
    ''' converted; the dispatcher defaults to eRTF (5). No member has the value 12.
    ''' </summary>
    Public Enum EnumTipoRetornoTX
        eAnsiText = 1
        eTxTextANSI = 2
        eTxTextFormattedANSI = 3
        eHTML = 4
        eRTF = 5
        eUnicodeText = 6
        eTxTextUnicode = 7
        eTxTextFormattedUnicode = 8
        eWord97_2003 = 9
        eXML = 10
        eCSS = 11

        eWord = 13
    End Enum

#End Region

#Region " Funções e Subs "

    ''' <summary>
    ''' Decodes one task: Comando selects the query, and Parametros is split on ";" into positional
    ''' fields. Each Case returns the query's string as UTF-8 bytes, so failures travel as text
    ''' rather than as exceptions. An unknown command falls through and returns Nothing. The shared
    ''' status fields are reset first, so they describe only this task.
    ''' </summary>
    Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As DorreVex.ServicosDoctors.ClasseTarefa) As Byte()

        LastEventDescription = ""
        LastEventHadError = False
        MsgParaDiario = ""

        Dim vetParams() As String
        Dim Resposta As String = ""

        Try
            Select Case Tarefa.Comando
                Case "GET_LAUDO_BY_CODEXAMPACI"
                    ' For example, "123;8" gives CodExamePaci 123 and format eTxTextUnicode (8),
                    ' while "123" alone keeps eRTF. The first field must be an integer, or the
                    ' request is rejected before any table is opened.
                    vetParams = Tarefa.Parametros.Split(";")
                    Dim CodExamePaci As Integer
                    Dim CodTipoRetorno As Integer = EnumTipoRetornoTX.eRTF
                    If Integer.TryParse(vetParams(0), CodExamePaci) = False Then
                        Return System.Text.UnicodeEncoding.UTF8.GetBytes("erro;Codigo de exame invalido")
                    End If

                    If vetParams.Length >= 2 Then
                        ' Integer.TryParse writes 0 when it fails, so a second field that is
                        ' present but not numeric replaces the eRTF default with 0 rather than
                        ' keeping it.
                        Integer.TryParse(vetParams(1), CodTipoRetorno)
                    End If

                    Resposta = getModelLaudoByCodExamPaci(CodExamePaci, CodTipoRetorno)

                    Return System.Text.UnicodeEncoding.UTF8.GetBytes(Resposta)

                Case "GET_LAUDOHEADERS_BY_CODPACIENTE"
                    ' Fields are the patient code, an optional start date and an optional end
                    ' date. A non-numeric patient code becomes 0 through TryParse, and
                    ' getHeaderLaudosByPaci validates the dates.
                    vetParams = Tarefa.Parametros.Split(";")
                    Dim DtInicial As String = ""
                    Dim DtFinal As String = ""
                    Dim CodPaciente As Integer = 0

                    Integer.TryParse(vetParams(0), CodPaciente)
                    If vetParams.Length >= 2 Then
                        DtInicial = vetParams(1)
                    End If
                    If vetParams.Length >= 3 Then
                        DtFinal = vetParams(2)
                    End If
                    Resposta = getHeaderLaudosByPaci(CodPaciente, DtInicial, DtFinal)
                    Return System.Text.UnicodeEncoding.UTF8.GetBytes(Resposta)

                Case "GET_LAUDOS_EXIBICAO"
                    ' ObterLaudosExibicao reads the whole array itself: patient code first, then
                    ' the start and end of the DTLANCAMENTO range.
                    vetParams = Tarefa.Parametros.Split(";")
                    Return System.Text.UnicodeEncoding.UTF8.GetBytes(ObterLaudosExibicao(vetParams))

                Case "GET_LAUDO_EXIBICAO_BY_ID"
                    ' ObterLaudoExibicaoByID expects the report header code followed by the
                    ' patient code that must own it.
                    vetParams = Tarefa.Parametros.Split(";")
                    Return System.Text.UnicodeEncoding.UTF8.GetBytes(ObterLaudoExibicaoByID(vetParams))

            End Select


        Catch ex As Exception
            ' Exceptions escaping a query end here, including ones raised before the query's own
            ' Try, such as failed conversions of the parameters. The full exception text is both
            ' stored and returned to the client as the response body.
            LastEventDescription = ex.ToString
            LastEventHadError = True
            Return System.Text.UnicodeEncoding.UTF8.GetBytes(ex.ToString)
        End Try

        ' Reached only when Comando matches no Case.
        Return Nothing
    End Function

  
    ''' <summary>
    ''' Lists a patient's exams as summary JSON, one entry per exam record, with its procedure name
    ''' looked up. The optional dates must be exactly yyyyMMdd. Each one that parses adds a bound on
    ''' DATACONSULTA, and an absent or unparsable date leaves that side of the range open.
    ''' </summary>
    Public Shared Function getHeaderLaudosByPaci(ByVal CodPaciente As Integer,
                                                              Optional ByVal DtInicial As String = "",
                                                              Optional ByVal DtFinal As String = "") As String

        Dim vetModelsLaudos As New List(Of Models.mdlLaudoOnline)
        Dim colResults As New Collection
        Dim vetProcedimentos As New List(Of Orms.ClasseORMTabelaAMB)
        Dim RetorWM As String

        ' These locals shadow the shared ClasseDataAccess fields of the same names. The shared
        ' table objects are therefore reached through the cmdLaudos prefix, while the locals only
        ' hold ORM records.
        Dim dbCabLaudo As New Orms.ClasseORMCabecalhoLaudo
        Dim dbExamesPaciente As New Orms.ClasseORMExamesPaciente
        Dim dbLaudos As New Orms.ClasseORMLaudos
        Dim dbPaciente As New Orms.ClasseORMPacientes
        Dim dbProcedimento As New Orms.ClasseORMTabelaAMB
        Dim dbConvenio As New Orms.ClasseORMConvenios

        Dim DataInicial As Date
        Dim DataFinal As Date
        Dim dtIniFormated As String = "19800101"
        Dim dtFimFormated As String = Now.ToString("yyyyMMdd")
        Dim FiltroAnd As String = ""
        Dim Filtro As String = ""

        Try
            If AbreArquivos() = False Then
                FechaArquivos()
                LastEventHadError = True
                RetorWM = "erro;Não foi possível acessar o banco de dados no momento"
                LastEventDescription = RetorWM
                Return RetorWM
            End If

            ' Example: patient 42 with both dates valid produces CODPACIENTE=42 AND
            ' DATACONSULTA>='…' AND DATACONSULTA<='…'. Each bound is rewritten in the same
            ' eight-digit yyyyMMdd form the input was required to have.
            Filtro = "CODPACIENTE=" & CodPaciente.ToString

            ' The length test skips short or empty values before parsing. A longer value with
            ' extra characters still fails the exact parse and adds no bound.
            If DtInicial.Length >= 8 Then
                If Date.TryParseExact(DtInicial, "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture,
                           Globalization.DateTimeStyles.None, DataInicial) Then
                    dtIniFormated = DataInicial.ToString("yyyyMMdd")
                    FiltroAnd = " AND DATACONSULTA>='" & dtIniFormated & "'"
                End If
            End If
            If DtFinal.Length >= 8 Then
                If Date.TryParseExact(DtFinal, "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture,
                               Globalization.DateTimeStyles.None, DataFinal) Then
                    dtFimFormated = DataFinal.ToString("yyyyMMdd")
                    FiltroAnd &= " AND DATACONSULTA<='" & dtFimFormated & "'"
                End If
            End If

            ' The patient filter and the date bounds are passed as one combined string. A failure
            ' returns "erro;" with the data layer's error text.
            If cmdLaudos.dbExamesPaciente.GetByFilter(colResults, True, 0, "*", Filtro & FiltroAnd, , 1) = False Then
                FechaArquivos()
                LastEventHadError = True
                RetorWM = "erro;" & cmdLaudos.dbExamesPaciente.LastErrorDescription
                LastEventDescription = RetorWM
                Return RetorWM
            End If

            ' One procedure record is reused for every exam; its values are copied into the model
            ' before the next lookup overwrites it.
            Dim dbProcedimentoAux As New Orms.ClasseORMTabelaAMB

            ' The loop variable is the local dbExamesPaciente, so each element of the collection
            ' must be a ClasseORMExamesPaciente, or the loop throws.
            For Each dbExamesPaciente In colResults
                Dim mdl As New Models.mdlLaudoOnline

                mdl.CodExamePaciente = dbExamesPaciente.CodExamePaciente
                mdl.CodCabLaudo = dbExamesPaciente.CodCabLaudo
                mdl.CodPaciente = dbExamesPaciente.CodPaciente
                mdl.CodProcedimento = dbExamesPaciente.CodProcedimento
                mdl.ExamPaciEstado = dbExamesPaciente.Estado
                mdl.ExamPaciDtConsulta = dbExamesPaciente.DataConsulta
                ' A failed procedure lookup overwrites the code copied from the exam with 0 and
                ' leaves the name empty. A missing procedure therefore shows up as code 0 rather
                ' than as an error.
                If cmdLaudos.dbProcedimento.GetById(dbProcedimentoAux, dbExamesPaciente.CodProcedimento) Then
                    mdl.CodProcedimento = dbProcedimentoAux.CodProcedimento
                    mdl.ProcedimentoNome = dbProcedimentoAux.Procedimento
                Else
                    mdl.CodProcedimento = 0
                    mdl.ProcedimentoNome = ""
                End If

                vetModelsLaudos.Add(mdl)
            Next
            RetorWM = ""

            ' An empty collection serializes to "[]", which callers receive instead of an error.
            RetorWM = JsonConvert.SerializeObject(vetModelsLaudos)

            Return RetorWM

        Catch ex As Exception
            LastEventDescription = ex.ToString
            LastEventHadError = True
            ' Unlike the explicit failures, this returns the exception text without the "erro;"
            ' prefix.
            Return ex.ToString
        Finally
            FechaArquivos()
        End Try

    End Function

    ''' <summary>
    ''' Builds one full report for a single exam record. The lookups run as a chain, each using a
    ''' key from the previous record: exam by CODEXAMEPACIENTE, header by the exam's CodCabLaudo,
    ''' procedure by the exam's CodProcedimento, report by the exam code, and patient by the
    ''' header's CodPaciente. Any failed lookup in that chain returns "erro;" with the table's error
    ''' text; only the insurance lookup is optional. The stored RTF is converted to TipoRetornoLaudo
    ''' and returned inside the JSON, together with any attachment bytes.
    ''' </summary>
    Public Shared Function getModelLaudoByCodExamPaci(ByVal CodExamPaci As Integer,
                       ByVal TipoRetornoLaudo As EnumTipoRetornoTX) As String

        Dim ModelLaudo As New Models.mdlLaudoOnline
        Dim RetorWM As String
        Dim dbCabLaudo As New Orms.ClasseORMCabecalhoLaudo
        Dim dbExamesPaciente As New Orms.ClasseORMExamesPaciente
        Dim dbLaudos As New Orms.ClasseORMLaudos
        Dim dbPaciente As New Orms.ClasseORMPacientes
        Dim dbProcedimento As New Orms.ClasseORMTabelaAMB
        Dim dbConvenio As New Orms.ClasseORMConvenios
        Dim dbAnexos As New Orms.ClasseORMAnexos

        Try
            If AbreArquivos() = False Then
                FechaArquivos()
                LastEventHadError = True
                RetorWM = "erro;Não foi possível acessar o banco de dados no momento"
                LastEventDescription = RetorWM
                Return RetorWM
            End If

            If cmdLaudos.dbExamesPaciente.GetByFilter(dbExamesPaciente, True, 1, "*", "CODEXAMEPACIENTE=" & CodExamPaci.ToString, , 2) = False Then
                FechaArquivos()
                LastEventHadError = True
                RetorWM = "erro;" & cmdLaudos.dbExamesPaciente.LastErrorDescription
                LastEventDescription = RetorWM
                Return RetorWM
            End If

            If cmdLaudos.dbCabLaudo.GetById(dbCabLaudo, dbExamesPaciente.CodCabLaudo) = False Then
                FechaArquivos()
                LastEventHadError = True
                RetorWM = "erro;" & cmdLaudos.dbCabLaudo.LastErrorDescription
                LastEventDescription = RetorWM
                Return RetorWM
            End If

            If cmdLaudos.dbProcedimento.GetById(dbProcedimento, dbExamesPaciente.CodProcedimento) = False Then
                FechaArquivos()
                LastEventHadError = True
                RetorWM = "erro;" & cmdLaudos.dbProcedimento.LastErrorDescription
                LastEventDescription = RetorWM
                Return RetorWM
            End If

            If cmdLaudos.dbLaudos.GetByFilter(dbLaudos, True, 1, "*", "CODEXAMEPACIENTE=" & dbExamesPaciente.CodExamePaciente.ToString, , 1) = False Then
                FechaArquivos()
                LastEventHadError = True
                RetorWM = "erro;" & cmdLaudos.dbLaudos.LastErrorDescription
                LastEventDescription = RetorWM
                Return RetorWM
            End If

            ' The patient key comes from the report header rather than from the exam record.
            If cmdLaudos.dbPaciente.GetById(dbPaciente, dbCabLaudo.CodPaciente) = False Then
                FechaArquivos()
                LastEventHadError = True
                RetorWM = "erro;" & cmdLaudos.dbPaciente.LastErrorDescription
                LastEventDescription = RetorWM
                Return RetorWM
            End If

            ' Insurance is optional. A code of zero or less skips the lookup and keeps the freshly
            ' created record. A failed lookup is replaced by a record with the same code and an
            ' empty name, so the report is still produced with an empty PacienteConvenio.
            If dbPaciente IsNot Nothing AndAlso dbPaciente.CodConvenio > 0 Then
                If cmdLaudos.dbConvenio.GetById(dbConvenio, dbPaciente.CodConvenio) = False Then
                    dbConvenio = New Orms.ClasseORMConvenios
                    dbConvenio.CodConvenio = dbPaciente.CodConvenio
                    dbConvenio.NomeConvenio = ""
                End If
            End If

            ' Fields come from five records; LaudoStatus is taken from the header, not from the
            ' report row.
            With ModelLaudo
                .CodExamePaciente = dbExamesPaciente.CodExamePaciente
                .CodCabLaudo = dbExamesPaciente.CodCabLaudo
                .CodPaciente = dbPaciente.CodPaciente
                .CodProcedimento = dbExamesPaciente.CodProcedimento
                .CodLaudo = dbLaudos.CodLaudo
                .ProcedimentoNome = dbProcedimento.Procedimento
                .NomeMedico = dbCabLaudo.Medico
                .NomeSolicitante = dbCabLaudo.Solicitante
                .NomeUsuario = dbCabLaudo.Usuario
                .CabLaudoDtLancamento = dbCabLaudo.DtLancamento
                .CabLaudoDtEntrega = dbCabLaudo.DtEntrega
                .CabLaudoHoraEntrega = dbCabLaudo.HoraEntrega
                .LaudoStatus = dbCabLaudo.Status
                .ExamPaciEstado = dbExamesPaciente.Estado
                .ExamPaciDtConsulta = dbExamesPaciente.DataConsulta
                .PacienteNome = dbPaciente.Nome
                .PacienteSexo = dbPaciente.Sexo
                .PacienteConvenio = dbConvenio.NomeConvenio
                .PacienteDtNascimento = dbPaciente.DtNascimento
                .LaudoStatus = dbCabLaudo.Status
                .LaudoDtConsulta = dbLaudos.DataConsulta
                .LaudoTipoResultado = dbLaudos.TipoResultado
                .LaudoDtHoraAlteracao = dbLaudos.DataHoraAlteracao
            End With

            ' A nonzero CodAnexo makes the attachment mandatory: a failed lookup aborts the whole
            ' report with an error. In the display methods, a failed lookup only turns off the
            ' download.
            If dbExamesPaciente.CodAnexo <> 0 Then
                If cmdLaudos.dbAnexos.GetById(dbAnexos, dbExamesPaciente.CodAnexo) = False Then
                    FechaArquivos()
                    LastEventHadError = True
                    RetorWM = "erro;" & cmdLaudos.dbAnexos.LastErrorDescription
                    LastEventDescription = RetorWM
                    Return RetorWM
                End If

                ' Both name and folder must be non-empty; otherwise CodAnexo and Anexo on the
                ' model are left unassigned.
                If dbAnexos.NomeArquivo <> "" And dbAnexos.CaminhoArquivo <> "" Then
                    Dim CaminhoArquivo As String = dbAnexos.CaminhoArquivo
                    ' Stored folders that begin with "\DADOS" are taken as relative to the system
                    ' folder: "\DADOS\ANEXOS" with file "a.pdf" becomes DiretorioSistema &
                    ' "\DADOS\ANEXOS\a.pdf". Any other folder is used as stored.
                    If CaminhoArquivo.StartsWith("\DADOS", StringComparison.Ordinal) Then
                        Dim CaminhoAux As String = ""
                        CaminhoAux = DiretorioSistema & CaminhoArquivo
                        CaminhoArquivo = CaminhoAux
                    End If

                    CaminhoArquivo &= "\" & dbAnexos.NomeArquivo

                    ' A missing file is not an error: CodAnexo is reported as 0 and no bytes are
                    ' attached, so the client gets the report without the attachment.
                    If IO.File.Exists(CaminhoArquivo) Then
                        Dim vetBinary As Byte() = IO.File.ReadAllBytes(CaminhoArquivo)
                        ModelLaudo.CodAnexo = dbExamesPaciente.CodAnexo
                        ModelLaudo.Anexo = vetBinary
                    Else
                        ModelLaudo.CodAnexo = 0
                    End If
                End If
            End If

            ' frmTxConverter receives the report text as RTF and returns it as bytes in the
            ' requested format; they are decoded here as UTF-8 before going into the JSON. The
            ' format value comes unchanged from the dispatcher, including 0 when its second field
            ' was not numeric.
            Dim msgRet As New frmTxConverter
            msgRet.SetValorRTF(dbLaudos.Laudo)
            Dim vetTextoLaudo = msgRet.GetValorFromTX(TipoRetornoLaudo)
            ModelLaudo.LaudoTexto = System.Text.UnicodeEncoding.UTF8.GetString(vetTextoLaudo)

            Dim jsonModelLaudo As String

            jsonModelLaudo = JsonConvert.SerializeObject(ModelLaudo)
            Return jsonModelLaudo

        Catch ex As Exception
            LastEventDescription = ex.ToString
            LastEventHadError = True
            Return ex.ToString
        Finally
            FechaArquivos()
        End Try

    End Function


#End Region

#Region "Instâncias de classes de acesso a dados"

    ''' <summary>
    ''' These seven shared objects are the table handles used by every query. AbreArquivos replaces
    ''' them on each call and FechaArquivos closes them. WithEvents lets the handlers below respond
    ''' to their events.
    ''' </summary>
    Private Shared WithEvents dbCabLaudo As ClasseDataAccess
    Private Shared WithEvents dbExamesPaciente As ClasseDataAccess
    Private Shared WithEvents dbLaudos As ClasseDataAccess
    Private Shared WithEvents dbPaciente As ClasseDataAccess
    Private Shared WithEvents dbConvenio As ClasseDataAccess
    Private Shared WithEvents dbProcedimento As ClasseDataAccess
    Private Shared WithEvents dbAnexos As ClasseDataAccess

    ''' <summary>
    ''' When a shared data-access object raises CreateNewObject, its handler assigns a new object of
    ''' that table's ORM class to the ByRef argument. Each of the seven tables has one such handler.
    ''' </summary>
    Private Shared Sub dbCabLaudo_CreateNewObject(ByRef Obj As Object) Handles dbCabLaudo.CreateNewObject
        Obj = New Orms.ClasseORMCabecalhoLaudo
    End Sub
    Private Shared Sub dbConvenio_CreateNewObject(ByRef Obj As Object) Handles dbConvenio.CreateNewObject
        Obj = New Orms.ClasseORMConvenios
    End Sub
    Private Shared Sub dbExamesPaciente_CreateNewObject(ByRef Obj As Object) Handles dbExamesPaciente.CreateNewObject
        Obj = New Orms.ClasseORMExamesPaciente
    End Sub
    Private Shared Sub dbLaudos_CreateNewObject(ByRef Obj As Object) Handles dbLaudos.CreateNewObject
        Obj = New Orms.ClasseORMLaudos
    End Sub
    Private Shared Sub dbProcedimento_CreateNewObject(ByRef Obj As Object) Handles dbProcedimento.CreateNewObject
        Obj = New Orms.ClasseORMTabelaAMB
    End Sub
    Private Shared Sub dbPaciente_CreateNewObject(ByRef Obj As Object) Handles dbPaciente.CreateNewObject
        Obj = New Orms.ClasseORMPacientes
    End Sub
    Private Shared Sub dbAnexos_CreateNewObject(ByRef Obj As Object) Handles dbAnexos.CreateNewObject
        Obj = New Orms.ClasseORMAnexos
    End Sub

#End Region

    ''' <summary>
    ''' Returns one report header with all its exams for display, but only if the header belongs to
    ''' the given patient. params(0) is the header code and params(1) the patient code. Both are
    ''' converted before the Try, so a non-numeric or missing value raises an exception out of this
    ''' method. Each exam carries its PDF bytes only when its file is found and its Estado reaches
    ''' the INI threshold. Handled errors come back as text starting with "Erro;".
    ''' </summary>
    Public Shared Function ObterLaudoExibicaoByID(ByVal params() As String) As String

        Dim jsonModelLaudosPaciente As String = ""
        Dim StringCodLaudo As String
        Dim CodPaciente As Long
        Dim vetModelsLaudos As New Collection
        Dim dbExamesPaciente As New Orms.ClasseORMExamesPaciente

        ' CLng checks that the header code is numeric before it is stored back as text for
        ' GetById.
        StringCodLaudo = CLng(params(0))
        CodPaciente = params(1)

        Dim StatusMaior As Integer
        ' The download threshold is read from the Laudos section of Doctors.ini in the system
        ' folder, defaulting to 2. Integer.Parse throws if the entry is not an integer.
        Dim StatusString = UIni.INIRead(DiretorioSistema + "\Doctors.ini", "Laudos", "StatusPermitirAcessoWeb", "2")
        StatusMaior = Integer.Parse(StatusString)

        If StringCodLaudo = "" Then Return jsonModelLaudosPaciente

        Try
            If AbreArquivos() = False Then
                Return "Erro; Erro ao conectar com banco de dados"
            End If
            Dim dbCabLaudo As New Orms.ClasseORMCabecalhoLaudo
            Dim dbPaciente As New Orms.ClasseORMPacientes
            Dim dbConvenio As New Orms.ClasseORMConvenios

            If cmdLaudos.dbCabLaudo.GetById(dbCabLaudo, StringCodLaudo) = False Then
                FechaArquivos()
                Return "Erro;" & cmdLaudos.dbCabLaudo.LastErrorDescription + vbNewLine + "Codigo: " + cmdLaudos.dbCabLaudo.LastError.ToString
            End If
            ' A header that exists but belongs to another patient yields the same "Nenhum registro
            ' encontrado" as a missing one. A caller therefore only gets a header whose
            ' CodPaciente equals params(1).
            If dbCabLaudo Is Nothing OrElse dbCabLaudo.CodPaciente <> CodPaciente Then
                FechaArquivos()
                Return "Erro;Nenhum registro encontrado"
            End If
            If cmdLaudos.dbPaciente.GetById(dbPaciente, CodPaciente) = False Then
                FechaArquivos()
                Return "Erro;Paciente não encontrado." + vbNewLine + cmdLaudos.dbPaciente.LastErrorDescription
            End If
            If dbPaciente IsNot Nothing Then
                ' A failed insurance lookup is ignored. The record keeps whatever its creation or
                ' the lookup left in it, and its name is still copied into the model later.
                If cmdLaudos.dbConvenio.GetById(dbConvenio, dbPaciente.CodConvenio) = False Then
                End If
            End If

            Try
                If dbCabLaudo IsNot Nothing Then
                    Dim modelLaudo As New Models.mdlLaudos

                    modelLaudo.CodCabLaudo = dbCabLaudo.CodCabLaudo
                    modelLaudo.CodPaciente = dbCabLaudo.CodPaciente
                    modelLaudo.NomeMedico = dbCabLaudo.Medico
                    modelLaudo.NomeSolicitante = dbCabLaudo.Solicitante
                    modelLaudo.NomeUsuario = dbCabLaudo.Usuario
                    modelLaudo.CabLaudoDtLancamento = dbCabLaudo.DtLancamento
                    modelLaudo.CabLaudoDtDigitacao = dbCabLaudo.DtDigitacao
                    modelLaudo.CabLaudoLancadoDespesas = dbCabLaudo.LancadoDespesas
                    modelLaudo.CabLaudoDtEntrega = dbCabLaudo.DtEntrega
                    modelLaudo.CabLaudoHoraEntrega = dbCabLaudo.HoraEntrega
                    modelLaudo.CabLaudoDtPegou = dbCabLaudo.DtPegou
                    modelLaudo.CabLaudoHoraPegou = dbCabLaudo.HoraPegou
                    modelLaudo.CabLaudoStatus = dbCabLaudo.Status
                    modelLaudo.CabLaudoUsrAlteracao = dbCabLaudo.UsrAlteracao
                    modelLaudo.CabLaudoQuemPegouResultado = dbCabLaudo.QuemPegouResultado
                    modelLaudo.CabLaudoParentescoPegou = dbCabLaudo.ParentescoPegou
                    modelLaudo.CabLaudoDataHoraAlteracao = dbCabLaudo.DataHoraAlteracao
                    modelLaudo.CabLaudoEtiquetaImpressa = dbCabLaudo.EtiquetaImpressa
                    modelLaudo.CabLaudoEMailEnviado = dbCabLaudo.EMailEnviado
                    modelLaudo.CabLaudoObs = dbCabLaudo.Obs

                    vetModelsLaudos = New Collection

                    ' Fetches all exams sharing the header's CODCABLAUDO. If that fetch fails, the
                    ' whole request fails, since this method returns a single header.
                    If cmdLaudos.dbExamesPaciente.GetByFilter(vetModelsLaudos, True, 0, "*",
                                       "CODCABLAUDO=" & dbCabLaudo.CodCabLaudo.ToString, , -1) Then

                        For Each dbExamesPaciente In vetModelsLaudos
                            Dim modelEx As New Models.mdlExamesPaciente
                            Dim dbProcedimento As New Orms.ClasseORMTabelaAMB
                            Dim dbAnexos As New Orms.ClasseORMAnexos

                            modelEx.ExamesPaciCodExamePaciente = dbExamesPaciente.CodExamePaciente
                            modelEx.ExamesPaciCodCabLaudo = dbExamesPaciente.CodCabLaudo
                            modelEx.ExamesPaciCodPaciente = dbExamesPaciente.CodPaciente
                            modelEx.ExamesPaciDataConsulta = dbExamesPaciente.DataConsulta
                            modelEx.ExamesPaciCodProcedimento = dbExamesPaciente.CodProcedimento
                            If cmdLaudos.dbProcedimento.GetById(dbProcedimento, dbExamesPaciente.CodProcedimento) Then
                                modelEx.ExamesPaciNomeProcedimento = dbProcedimento.Procedimento
                            Else
                                modelEx.ExamesPaciNomeProcedimento = ""
                            End If
                            modelEx.ExamesPaciEstado = dbExamesPaciente.Estado
                            modelEx.ExamesPaciTipo = dbExamesPaciente.Tipo
                            modelEx.ExamesPaciDataHoraAlteracao = dbExamesPaciente.DataHoraAlteracao
                            modelEx.ExamesPaciCodAnexo = dbExamesPaciente.CodAnexo
                            ' The attachment is looked up for every exam, without first testing
                            ' CodAnexo. A failed lookup turns the download off.
                            If cmdLaudos.dbAnexos.GetById(dbAnexos, dbExamesPaciente.CodAnexo) Then
                                If dbAnexos IsNot Nothing Then
                                    Dim CaminhoFinalArquivoPDF As String = ""
                                    ' Folder and file name are joined with "\", and the stored
                                    ' folder is tried as is first.
                                    CaminhoFinalArquivoPDF = dbAnexos.CaminhoArquivo & "\" & dbAnexos.NomeArquivo
                                    If CaminhoFinalArquivoPDF <> "" Then
                                        ' An I/O exception while checking or reading the file is
                                        ' swallowed. PermitirDownload and the bytes stay as they
                                        ' were for this exam, and processing continues with the
                                        ' next exam.
                                        Try
                                            If IO.File.Exists(CaminhoFinalArquivoPDF) Then
                                                ' Example with the default threshold 2: an exam with
                                                ' Estado 1 gets PermitirDownload False and no bytes,
                                                ' while Estado 2 or 3 gets the file bytes and True.
                                                If modelEx.ExamesPaciEstado >= StatusMaior Then
                                                    Dim arqPdf As Byte() = IO.File.ReadAllBytes(CaminhoFinalArquivoPDF)
                                                    modelEx.ExamesPaciArquivoPDF = arqPdf
                                                    modelEx.PermitirDownload = True
                                                Else
                                                    modelEx.PermitirDownload = False
                                                End If
                                            Else
                                                ' When the stored path is not found and starts with
                                                ' "\", it is treated as relative to the system
                                                ' folder and tried once more. Any other missing path
                                                ' turns the download off.
                                                If CaminhoFinalArquivoPDF.Substring(0, 1) = "\" Then
                                                    CaminhoFinalArquivoPDF = DiretorioSistema & CaminhoFinalArquivoPDF
                                                    If IO.File.Exists(CaminhoFinalArquivoPDF) Then
                                                        If modelEx.ExamesPaciEstado >= StatusMaior Then
                                                            Dim arqPdf As Byte() = IO.File.ReadAllBytes(CaminhoFinalArquivoPDF)
                                                            modelEx.ExamesPaciArquivoPDF = arqPdf
                                                            modelEx.PermitirDownload = True
                                                        Else
                                                            modelEx.PermitirDownload = False
                                                        End If
                                                    Else
                                                        modelEx.PermitirDownload = False
                                                    End If

                                                Else
                                                    modelEx.PermitirDownload = False
                                                End If
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    Else
                                        'Caminho para o arquivo PDF não existe.
                                        modelEx.PermitirDownload = False
                                    End If
                                Else
                                    'Anexo não foi encontrado.
                                    modelEx.PermitirDownload = False
                                End If
                            Else
                                'Não foi encontrato um Anexo.
                                modelEx.PermitirDownload = False
                            End If

                            modelLaudo.ExamesPaci.Add(modelEx)
                        Next
                    Else
                        FechaArquivos()
                        Return "Erro;Erro ao obterexames do laudo: " & cmdLaudos.dbExamesPaciente.LastErrorDescription
                    End If

                    ' Patient and insurance data are copied after the exams, from the records
                    ' fetched before the loop.
                    If dbPaciente IsNot Nothing Then
                        modelLaudo.NomePaciente = dbPaciente.Nome
                        modelLaudo.DtNascimentoPaciente = dbPaciente.DtNascimento
                        modelLaudo.SexoPaciente = dbPaciente.Sexo
                    End If
                    If dbConvenio IsNot Nothing Then
                        modelLaudo.Convenio = dbConvenio.NomeConvenio
                    End If

                    ' Serializes a single mdlLaudos object, not a list as ObterLaudosExibicao
                    ' does.
                    jsonModelLaudosPaciente = JsonConvert.SerializeObject(modelLaudo)

                Else
                    FechaArquivos()
                    Return "Erro;Nenhum registro encontrado"
                End If

            Catch ex As Exception
                ' The inner handler catches exceptions from building the model; the outer one
                ' catches those from opening tables and the first lookups. Both return only
                ' ex.Message after "Erro;", not the full exception text used by the other queries.
                Return "Erro;" & ex.Message
            Finally
                FechaArquivos()
            End Try

        Catch ex As Exception
            FechaArquivos()
            Return "Erro;" & ex.Message
        Finally
            ' FechaArquivos can run up to three times on one exit path here; its per-table Try
            ' blocks absorb any exception from the repeat closes.
            FechaArquivos()
        End Try

        Return jsonModelLaudosPaciente
    End Function

    ''' <summary>
    ''' Lists all report headers of a patient, optionally limited by DTLANCAMENTO, as a JSON array
    ''' of mdlLaudos, each header with its exams and a download flag per exam. Unlike
    ''' ObterLaudoExibicaoByID, this reads no PDF bytes: the flag only says whether the file exists
    ''' and the exam's Estado reaches the INI threshold. Patient and insurance data are looked up
    ''' once and copied into every header.
    ''' </summary>
    Public Shared Function ObterLaudosExibicao(ByVal vetParams() As String) As String

        Dim CodPaciente As String = ""
        Dim DtInicial As String = ""
        Dim DtFinal As String = ""
        Dim jsonModelLaudosPaciente As String = ""
        Dim StatusMaior As Integer
        Dim vetModelsLaudoCabec As New Collection
        Dim dbCabLaudo As New Orms.ClasseORMCabecalhoLaudo
        Dim vetModelsLaudosExames As New Collection
        Dim dbExamesPaciente As New Orms.ClasseORMExamesPaciente
        Dim vetModelsLaudos As New List(Of Models.mdlLaudos)
        Dim dbPaciente As New Orms.ClasseORMPacientes
        Dim dbConvenio As New Orms.ClasseORMConvenios

        If vetParams.Length >= 1 Then
            CodPaciente = vetParams(0)
        End If

        ' Dates are used only when both positions exist: "42;A;B" gives both bounds, "42;A;" gives
        ' a start only, and "42;A" gives none because the array has only two fields. Apostrophes
        ' are removed before the values go into the filter text.
        If vetParams.Length >= 3 Then
            DtInicial = vetParams(1).Replace("'", "")
            DtFinal = vetParams(2).Replace("'", "")
        End If

        Dim StatusString = UIni.INIRead(DiretorioSistema + "\Doctors.ini", "Laudos", "StatusPermitirAcessoWeb", "2")
        StatusMaior = Integer.Parse(StatusString)

        ' An empty patient code returns an empty string, which the dispatcher sends as zero bytes.
        ' A non-numeric code fails at CLng below and returns "Erro;" with the conversion message.
        If CodPaciente = "" Then Return jsonModelLaudosPaciente

        Try
            If AbreArquivos() = False Then
                Return "Erro; Erro ao conectar com banco de dados"
            End If

            Dim Filtro As String = ""
            ' Builds a range on DTLANCAMENTO from whichever bounds are present, for example
            ' "DTLANCAMENTO >= 'A' AND DTLANCAMENTO <= 'B'". With neither bound, the filter stays
            ' empty.
            If (DtInicial <> "") And (DtFinal <> "") Then
                Filtro = "DTLANCAMENTO >= '" + DtInicial.Trim + "' AND DTLANCAMENTO <= '" + DtFinal.Trim + "'"
            Else
                If (DtInicial <> "") And (DtFinal = "") Then
                    Filtro = "DTLANCAMENTO >= '" + DtInicial.Trim + "'"
                Else
                    If (DtFinal <> "") And (DtInicial = "") Then
                        Filtro = "DTLANCAMENTO <= '" + DtFinal.Trim + "'"
                    End If
                End If
            End If

            If Filtro <> "" Then
                ' The date filter is passed as a separate argument after the patient filter;
                ' without dates, that argument is omitted.
                If cmdLaudos.dbCabLaudo.GetByFilter(vetModelsLaudoCabec, True, 0, "*", "CODPACIENTE=" & CLng(CodPaciente).ToString, Filtro, -1) = False Then
                    FechaArquivos()
                    Return "Erro;" & cmdLaudos.dbCabLaudo.LastErrorDescription + vbNewLine + "Codigo: " + cmdLaudos.dbCabLaudo.LastError.ToString
                End If
            Else
                If cmdLaudos.dbCabLaudo.GetByFilter(vetModelsLaudoCabec, True, 0, "*", "CODPACIENTE=" & CLng(CodPaciente).ToString, , -1) = False Then
                    FechaArquivos()
                    Return "Erro;" & cmdLaudos.dbCabLaudo.LastErrorDescription + vbNewLine + "Codigo: " + cmdLaudos.dbCabLaudo.LastError.ToString
                End If
            End If
            If cmdLaudos.dbPaciente.GetById(dbPaciente, CLng(CodPaciente)) = False Then
                FechaArquivos()
                Return "Erro;Paciente não encontrado." + vbNewLine + cmdLaudos.dbPaciente.LastErrorDescription
            End If
            If dbPaciente IsNot Nothing Then
                If cmdLaudos.dbConvenio.GetById(dbConvenio, dbPaciente.CodConvenio) = False Then
                End If
            End If

            Try
                ' A patient with no headers in range gets an error text rather than an empty
                ' array.
                If vetModelsLaudoCabec IsNot Nothing AndAlso vetModelsLaudoCabec.Count > 0 Then
                    For Each dbCabLaudo In vetModelsLaudoCabec
                        Dim modelLaudo As New Models.mdlLaudos

                        modelLaudo.CodCabLaudo = dbCabLaudo.CodCabLaudo
                        modelLaudo.CodPaciente = dbCabLaudo.CodPaciente
                        modelLaudo.NomeMedico = dbCabLaudo.Medico
                        modelLaudo.NomeSolicitante = dbCabLaudo.Solicitante
                        modelLaudo.NomeUsuario = dbCabLaudo.Usuario
                        modelLaudo.CabLaudoDtLancamento = dbCabLaudo.DtLancamento
                        modelLaudo.CabLaudoDtDigitacao = dbCabLaudo.DtDigitacao
                        modelLaudo.CabLaudoLancadoDespesas = dbCabLaudo.LancadoDespesas
                        modelLaudo.CabLaudoDtEntrega = dbCabLaudo.DtEntrega
                        modelLaudo.CabLaudoHoraEntrega = dbCabLaudo.HoraEntrega
                        modelLaudo.CabLaudoDtPegou = dbCabLaudo.DtPegou
                        modelLaudo.CabLaudoHoraPegou = dbCabLaudo.HoraPegou
                        modelLaudo.CabLaudoStatus = dbCabLaudo.Status
                        modelLaudo.CabLaudoUsrAlteracao = dbCabLaudo.UsrAlteracao
                        modelLaudo.CabLaudoQuemPegouResultado = dbCabLaudo.QuemPegouResultado
                        modelLaudo.CabLaudoParentescoPegou = dbCabLaudo.ParentescoPegou
                        modelLaudo.CabLaudoDataHoraAlteracao = dbCabLaudo.DataHoraAlteracao
                        modelLaudo.CabLaudoEtiquetaImpressa = dbCabLaudo.EtiquetaImpressa
                        modelLaudo.CabLaudoEMailEnviado = dbCabLaudo.EMailEnviado
                        modelLaudo.CabLaudoObs = dbCabLaudo.Obs

                        ' A new collection for each header keeps the exams of earlier headers out
                        ' of this one.
                        vetModelsLaudosExames = New Collection

                        If cmdLaudos.dbExamesPaciente.GetByFilter(vetModelsLaudosExames, True, 0, "*",
                                           "CODCABLAUDO=" & dbCabLaudo.CodCabLaudo.ToString, , -1) Then

                            For Each dbExamesPaciente In vetModelsLaudosExames
                                Dim modelEx As New Models.mdlExamesPaciente
                                Dim dbProcedimento As New Orms.ClasseORMTabelaAMB
                                Dim dbAnexos As New Orms.ClasseORMAnexos

                                modelEx.ExamesPaciCodExamePaciente = dbExamesPaciente.CodExamePaciente
                                modelEx.ExamesPaciCodCabLaudo = dbExamesPaciente.CodCabLaudo
                                modelEx.ExamesPaciCodPaciente = dbExamesPaciente.CodPaciente
                                modelEx.ExamesPaciDataConsulta = dbExamesPaciente.DataConsulta
                                modelEx.ExamesPaciCodProcedimento = dbExamesPaciente.CodProcedimento
                                If cmdLaudos.dbProcedimento.GetById(dbProcedimento, dbExamesPaciente.CodProcedimento) Then
                                    modelEx.ExamesPaciNomeProcedimento = dbProcedimento.Procedimento
                                Else
                                    modelEx.ExamesPaciNomeProcedimento = ""
                                End If
                                modelEx.ExamesPaciEstado = dbExamesPaciente.Estado
                                modelEx.ExamesPaciTipo = dbExamesPaciente.Tipo
                                modelEx.ExamesPaciDataHoraAlteracao = dbExamesPaciente.DataHoraAlteracao
                                modelEx.ExamesPaciCodAnexo = dbExamesPaciente.CodAnexo
                                ' A zero CodAnexo turns the download off without any attachment
                                ' lookup.
                                If dbExamesPaciente.CodAnexo <> 0 Then
                                    If cmdLaudos.dbAnexos.GetById(dbAnexos, dbExamesPaciente.CodAnexo) Then
                                        If dbAnexos IsNot Nothing Then
                                            Dim CaminhoFinalArquivoPDF As String = ""
                                            CaminhoFinalArquivoPDF = dbAnexos.CaminhoArquivo & "\" & dbAnexos.NomeArquivo
                                            If CaminhoFinalArquivoPDF <> "" Then
                                                Try
                                                    ' The file is not read here; only PermitirDownload
                                                    ' is set, from the file's existence and the exam's
                                                    ' Estado.
                                                    If IO.File.Exists(CaminhoFinalArquivoPDF) Then
                                                        If modelEx.ExamesPaciEstado >= StatusMaior Then
                                                            modelEx.PermitirDownload = True
                                                        Else
                                                            modelEx.PermitirDownload = False
                                                        End If
                                                    Else
                                                        ' Same fallback as in ObterLaudoExibicaoByID: a
                                                        ' stored path starting with "\" is retried under the
                                                        ' system folder.
                                                        If CaminhoFinalArquivoPDF.Substring(0, 1) = "\" Then
                                                            CaminhoFinalArquivoPDF = DiretorioSistema & CaminhoFinalArquivoPDF
                                                            If IO.File.Exists(CaminhoFinalArquivoPDF) Then
                                                                If modelEx.ExamesPaciEstado >= StatusMaior Then
                                                                    modelEx.PermitirDownload = True
                                                                Else
                                                                    modelEx.PermitirDownload = False
                                                                End If
                                                            Else
                                                                modelEx.PermitirDownload = False
                                                            End If
                                                        Else
                                                            modelEx.PermitirDownload = False
                                                        End If
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            Else
                                                'Caminho para o arquivo PDF não existe.
                                                modelEx.PermitirDownload = False
                                            End If
                                        Else
                                            'Anexo não foi encontrado.
                                            modelEx.PermitirDownload = False
                                        End If
                                    Else
                                        'Não foi encontrato um Anexo.
                                        modelEx.PermitirDownload = False
                                    End If
                                Else

                                    modelEx.PermitirDownload = False
                                End If

                                modelLaudo.ExamesPaci.Add(modelEx)
                            Next
                        Else
                            ' When loading exams fails for a header, a result with a single header
                            ' fails entirely. With several headers, the failing one is skipped
                            ' with Continue For and left out of the array, so the client receives
                            ' the others.
                            If vetModelsLaudoCabec.Count = 1 Then
                                FechaArquivos()
                                Return "Erro;Erro ao obterexames do laudo: " & cmdLaudos.dbExamesPaciente.LastErrorDescription
                            Else
                                If vetModelsLaudoCabec.Count > 1 Then
                                    Continue For
                                End If
                            End If

                        End If

                        ' The same patient and insurance data go into every header, since all
                        ' headers were selected by the same patient code.
                        If dbPaciente IsNot Nothing Then
                            modelLaudo.NomePaciente = dbPaciente.Nome
                            modelLaudo.DtNascimentoPaciente = dbPaciente.DtNascimento
                            modelLaudo.SexoPaciente = dbPaciente.Sexo
                        End If
                        If dbConvenio IsNot Nothing Then
                            modelLaudo.Convenio = dbConvenio.NomeConvenio
                        End If
                        vetModelsLaudos.Add(modelLaudo)
                    Next

                    ' The array keeps the order in which GetByFilter returned the headers.
                    jsonModelLaudosPaciente = JsonConvert.SerializeObject(vetModelsLaudos)
                Else
                    FechaArquivos()
                    Return "Erro;Nenhum registro encontrado"
                End If

            Catch ex As Exception
                ' Both handlers return ex.Message with the "Erro;" prefix; the Finally blocks
                ' close the tables.
                Return "Erro;" & ex.Message
            Finally
                FechaArquivos()
            End Try

        Catch ex As Exception
            FechaArquivos()
            Return "Erro;" & ex.Message
        Finally
            FechaArquivos()
        End Try

        Return jsonModelLaudosPaciente
    End Function

End Class
End Namespace
