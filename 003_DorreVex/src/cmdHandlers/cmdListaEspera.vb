Imports PribeVio
Imports DorreVex.ServicosDoctors
Imports DorreVex.CALROLIA.DAL
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms

Namespace cmdHandlers
''' <summary>
''' Answers task commands for the waiting list: ExecutaTarefaDorreVex splits the task's
''' semicolon-separated parameters and routes the command to a handler, which returns its result as
''' a byte array. For a doctor's list, GetListaEsperaByParams queries today's waiting-list rows,
''' adds computed columns for waiting time, birth date and profession, and serializes a DataSet. The
''' shared LastEventDescription and LastEventHadError fields are reset at the start of each call and
''' set whenever an error is turned into message bytes. AbreArquivos and FechaArquivos open and
''' close a shared Btrieve data-access object whose CreateNewObject event is answered with
''' ClasseORMEspera instances.
''' </summary>
Public Class cmdListaEspera
    Public Shared LastEventDescription As String
    Public Shared LastEventHadError As Boolean
    Private Shared DiretorioSistema As String = Globals.DiretorioSistema
    Private Shared DiretorioDadosPublico = String.Concat(DiretorioSistema, "\DADOS")
    ''' <summary>
    ''' WithEvents lets dbEspera_CreateNewObject handle this object's CreateNewObject event; the
    ''' instance is shared by every call.
    ''' </summary>
    Private Shared WithEvents dbEspera As ClasseDataAccess
    Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As ServicosDoctors.ClasseTarefa) As Byte()
        ' Status is cleared first so callers can read LastEventHadError after the call to tell
        ' message bytes from serialized data.
        LastEventDescription = String.Empty
        LastEventHadError = False
        ' A null task, and any command matching neither case below, returns Nothing because a
        ' Byte() function's default value is Nothing.
        If Tarefa Is Nothing Then Exit Function
        'A tarefa que inclui os parametros separando 
        'cada parametro por PONTO-E-VIRGULA 
        Dim mParams() As String = Tarefa.Parametros.Split(";"c)
        Try
            Select Case Tarefa.Comando
                Case "OBTEM_POR_CODESPERA"
                    Return Nothing
                Case "LISTA_POR_MEDICO"
                    Return GetListaEsperaByParams(mParams)
            End Select
        Catch ex As Exception
            LastEventDescription = "Erro: " & ex.Message
            LastEventHadError = True
            Return System.Text.Encoding.UTF8.GetBytes(LastEventDescription)
        End Try
    End Function

    ''' <summary>
    ''' Creates the data-access object only once and sets the shared database path; the Espera table
    ''' is initialised as Btrieve on every call, and on failure the table is closed before returning
    ''' False.
    ''' </summary>
    Private Shared Function AbreArquivos() As Boolean
        If dbEspera Is Nothing Then
            dbEspera = New ClasseDataAccess()
            ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        End If
        If dbEspera.Init(TabelasDoctors.enumTabelasDoctors.Espera, ClasseDataAccess.enumDataBaseType.Btrieve, Nothing) Then
            Return True
        Else
            FechaArquivos()
            Return False
        End If
    End Function

    Private Shared Sub FechaArquivos()
        Try
            ' Close failures are ignored so that cleanup cannot throw.
            If dbEspera IsNot Nothing Then dbEspera.CloseTable()
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub dbEspera_CreateNewObject(ByRef Obj As Object) Handles dbEspera.CreateNewObject
        Obj = New ClasseORMEspera
    End Sub

    ''' <summary>
    ''' Params(1) must exist, otherwise the index error is caught below and returned as message
    ''' bytes; Params(2), when present, is the doctor code used as a filter.
    ''' </summary>
    Private Shared Function GetListaEsperaByParams(ByVal Params() As String) As Byte()
        Try
            Dim NomeMedico As String = Params(1).ToString().ToLower().Trim()
            ' With fewer than three parameters the code is empty and no doctor filter is added;
            ' single quotes are doubled so the code stays inside the SQL literal.
            Dim CodigoMedico As String = If(Params.Length >= 3, Params(2), "").ToString().ToUpper().Replace("'", "''")
            Dim strDataHoje As String = Format(Now.Day, "00") & "/" & Format(Now.Month, "00") & "/" & Now.Year.ToString()
            Dim strDataHojeV08 As String = Now.ToString("yyyyMMdd")
            Dim SQLEsperaDoDia As String = "Select ESPERA.*,Convenio.NomeConvenio as NomeConvenio from ESPERA left outer join Paciente on espera.codpaciente=paciente.codpaciente left outer join Convenio on ESPERA.codconvenio=convenio.codconvenio where Data='" & strDataHojeV08 & "'"
            Dim SQLEsperaDoDiaOLD As String = "Select ESPERAOLD.*,Paciente.Nome as Paciente,Convenio.NomeConvenio as Convenio from ESPERAOLD left outer join paciente on ESPERAOLD.codpaciente=paciente.codpaciente left outer join convenio on ESPERAOLD.codconvenio=convenio.codconvenio where Data='" & strDataHoje & "'"
            Dim SQLAJuntaFiltroMedicoCodEspera As String = " and @ESPERA@.Medico='" & CodigoMedico.ToUpper & "'"
            Dim strSQLEspera As String = ""
            Dim strSQLEsperaPaciNaoCadastrado = "select CodPaciente, Nome, DtNascimento, AnoNascimento, MesDiaNascimento, Profissao from paciente where codpaciente=@codpaci"
            Dim mDS As New DataSet
            Dim mDT As New DataTable
            ' A version value below 6 selects the ESPERAOLD table and its dd/MM/yyyy dates;
            ' otherwise the ESPERA table with yyyyMMdd dates is used.
            If Val(Globals.VersaoDoctors) < 6 Then
                strSQLEspera = SQLEsperaDoDiaOLD
                If CodigoMedico <> "" Then strSQLEspera = strSQLEspera & " and ESPERAOLD.Medico='" & CodigoMedico.ToUpper & "'"
            Else
                strSQLEspera = SQLEsperaDoDia
                If CodigoMedico <> "" Then strSQLEspera = strSQLEspera & " and ESPERA.Medico='" & CodigoMedico.ToUpper & "'"
            End If
            mDT = dalGenerics.getDataTableFromSQL(strSQLEspera)
            If Not mDT Is Nothing Then
                ' These four columns are added to every result table with defaults, so rows that
                ' fail parsing or have no patient still carry "" or 0.
                Dim mColDTNasc As New DataColumn("DtNascimento", GetType(String))
                mColDTNasc.DefaultValue = ""
                mDT.Columns.Add(mColDTNasc)
                Dim mColProfissao As New DataColumn("Profissao", GetType(String))
                mColProfissao.DefaultValue = ""
                mDT.Columns.Add(mColProfissao)
                Dim mColMinutosEspera As New DataColumn("MinutosEspera", GetType(Double))
                mColMinutosEspera.DefaultValue = 0
                mDT.Columns.Add(mColMinutosEspera)
                Dim mColTempoEspera As New DataColumn("TempoEspera", GetType(String))
                mColTempoEspera.DefaultValue = ""
                mDT.Columns.Add(mColTempoEspera)
                If mDT.Rows.Count > 0 Then
                    For Each mRow As DataRow In mDT.Rows
                        Try
                            Dim strDataRegistro As String = mRow("DATA").ToString
                            ' Older dd/MM/yyyy text is reordered into yyyyMMdd by taking
                            ' characters 6-9, then 3-4, then 0-1, so the parse below handles both
                            ' versions.
                            If Val(Globals.VersaoDoctors) < 6 Then strDataRegistro = strDataRegistro.Substring(6, 4) & strDataRegistro.Substring(3, 2) & strDataRegistro.Substring(0, 2)
                            Dim DataRegistro As New DateTime(Convert.ToInt32(strDataRegistro.Substring(0, 4)),
                                                          Convert.ToInt32(strDataRegistro.Substring(4, 2)),
                                                          Convert.ToInt32(strDataRegistro.Substring(6, 2)),
                                                          Convert.ToInt32(mRow("HORA").ToString.Substring(0, 2)),
                                                          Convert.ToInt32(mRow("HORA").ToString.Substring(3, 2)), 0)
                            ' HORA must start with HH, a separator and mm; any parse failure
                            ' leaves this row's waiting-time columns at their defaults because the
                            ' exception is swallowed.
                            Dim Intervalo As TimeSpan = Now - DataRegistro
                            ' Only the Hours component is formatted, so a 25h10m wait shows as
                            ' "01:10", while MinutosEspera holds the truncated total, 1510.
                            Dim strTempoEspera = Intervalo.Hours.ToString("00") & ":" & Intervalo.Minutes.ToString("00")
                            mRow("TempoEspera") = strTempoEspera
                            mRow("MinutosEspera") = Math.Truncate(Intervalo.TotalMinutes)
                        Catch ex As Exception
                        End Try
                        ' A code that is blank or "0" means the person is not a registered
                        ' patient, so the else branch derives Profissao from TIPOPESSOA instead.
                        If mRow("CODPACIENTE").ToString.Trim <> "" AndAlso mRow("CODPACIENTE").ToString.Trim <> "0" Then
                            ' One extra query runs per registered row, with the patient code
                            ' placed directly into the statement text.
                            Dim mTempDT As DataTable = dalGenerics.getDataTableFromSQL(strSQLEsperaPaciNaoCadastrado.Replace("@codpaci", mRow("CODPACIENTE").ToString.Trim))
                            If Not mTempDT Is Nothing Then
                                If mTempDT.Rows.Count > 0 Then
                                    ' Fields are copied only when the returned code matches the
                                    ' row's code; the birth date is cut to its first 10
                                    ' characters.
                                    If mTempDT.Rows(0).Item("CODPACIENTE").ToString.Trim = mRow("CODPACIENTE").ToString.Trim Then
                                        mRow("DtNascimento") = Left(mTempDT.Rows(0).Item("DTNASCIMENTO").ToString.Trim, 10)
                                        mRow("Profissao") = mTempDT.Rows(0).Item("PROFISSAO").ToString.Trim
                                    End If
                                End If
                            End If
                        Else
                            ' Each single-letter type is mapped to a Portuguese label, and unknown
                            ' letters give an empty profession.
                            Dim mTipoPessoa As String = mRow("TIPOPESSOA").ToString.Trim
                            Dim mStrProfissao As String = ""
                            Select Case mTipoPessoa
                                Case "R"
                                    mStrProfissao = "Representante"
                                Case "A"
                                    mStrProfissao = "Amigo"
                                Case "M"
                                    mStrProfissao = "Médico"
                                Case "E"
                                    mStrProfissao = "Familiar"
                                Case "S"
                                    mStrProfissao = "Prestador serv"
                                Case "F"
                                    mStrProfissao = "Funcionário"
                                Case "O"
                                    mStrProfissao = "Outro"
                                Case Else
                                    mStrProfissao = ""
                            End Select
                            mRow("Profissao") = mStrProfissao
                        End If
                    Next
                End If
            ElseIf mDT Is Nothing Then
                mDT = New DataTable()
            End If
            mDS.Tables.Add(mDT)
            ' The single table is wrapped in a DataSet and serialized to bytes; errors instead
            ' return the UTF-8 message and set LastEventHadError.
            Return utilWebService.DataSetToByteArray(mDS)
        Catch ex As Exception
            LastEventDescription = ex.Message
            LastEventHadError = True
            Return System.Text.Encoding.UTF8.GetBytes(ex.Message)
        End Try
    End Function
End Class
End Namespace
