Imports PribeVio
Imports DoctorsOffice.Util
Imports DorreVex.CALROLIA.Model

Namespace CALROLIA.DAL
    
    ''' <summary>
    ''' Data access for scheduled appointments. Each named agenda has its own table, named "AGENDA_"
    ''' plus the upper-cased agenda name. The SQL text is built by the inherited dalBase helpers and
    ''' run on the command passed to the constructor.
    ''' </summary>
    Public Class dalAgendaMedica
        Inherits dalBase
        Implements IdalDoctors(Of mdlAgendaMedica)

        ''' <summary>
        ''' Records the Btrieve file and table names on the base class. The write methods below
        ''' build their table name from the model and do not use NomeTabelaDoctors.
        ''' </summary>
        Public Sub New(ByVal command As BtrvCommand)
            MyBase.New(command)
            NomeArquivoBtrieve = "AGENDMED.DAT"
            NomeTabelaDoctors = "AgendaMedica"
        End Sub
        ''' <summary>
        ''' Returns the affected-row count from ExecuteNonQuery. It returns 0 when the model is
        ''' Nothing, the command has no connection, or the agenda name fails validation. Driver
        ''' errors are rethrown as a new Exception that carries only the original message.
        ''' </summary>
        Public Function dbInsert(modelo As mdlAgendaMedica) As Integer Implements IdalDoctors(Of mdlAgendaMedica).dbInsert
            If modelo Is Nothing Then Return 0
            If (cmd Is Nothing) Or (cmd.Connection Is Nothing) Then Return 0
            Try
                ' Cleaning runs first, so both the validity check and the generated SQL see the
                ' cleaned NomeAgenda. The caller's model object is changed in place.
                RemoveApostrofoObjAgendaMedica(modelo)
                ' The check receives the name as typed, but the SQL uses it upper-cased. For
                ' example, NomeAgenda "centro" is checked as "AGENDA_centro" and written to
                ' "AGENDA_CENTRO".
                If Not cmdHandlers.cmdAgendaMedica.NomeAgendaValido("AGENDA_" & modelo.NomeAgenda) Then Return 0
                cmd.CommandText = getSQLInsert(modelo, "AGENDA_" & modelo.NomeAgenda.ToUpper)
                Debug.Print(cmd.CommandText)
                Dim result = cmd.ExecuteNonQuery()
                ' Reads the table's LastError right after execution, looking the table up by the
                ' same upper-cased name used in the SQL.
                Dim ultimoErro = CType(cmd.Connection, BtrvConnection).SQL.Tables.Item("AGENDA_" & modelo.NomeAgenda.ToUpper).LastError
                Return result
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Follows the same flow as dbInsert, but the generated UPDATE targets the row whose
        ''' CODAGENDAMENTO equals the model's CodAgendamento.
        ''' </summary>
        Public Function dbUpdate(modelo As mdlAgendaMedica) As Integer Implements IdalDoctors(Of mdlAgendaMedica).dbUpdate
            If modelo Is Nothing Then Return 0
            If (cmd Is Nothing) Or (cmd.Connection Is Nothing) Then Return 0
            Try
                RemoveApostrofoObjAgendaMedica(modelo)
                If Not cmdHandlers.cmdAgendaMedica.NomeAgendaValido("AGENDA_" & modelo.NomeAgenda) Then Return 0
                cmd.CommandText = getSQLUpdate(modelo, "AGENDA_" & modelo.NomeAgenda.ToUpper, "CODAGENDAMENTO", modelo.CodAgendamento.ToString)
                Return cmd.ExecuteNonQuery()
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Deletes by CODAGENDAMENTO in the agenda's table. Unlike insert and update, the model's
        ''' strings are not cleaned first, so NomeAgenda is validated and used exactly as given.
        ''' </summary>
        Public Function dbDelete(modelo As mdlAgendaMedica) As Integer Implements IdalDoctors(Of mdlAgendaMedica).dbDelete
            If modelo Is Nothing Then Return 0
            If (cmd Is Nothing) Or (cmd.Connection Is Nothing) Then Return 0
            Try
                If Not cmdHandlers.cmdAgendaMedica.NomeAgendaValido("AGENDA_" & modelo.NomeAgenda) Then Return 0
                cmd.CommandText = getSQLDelete("AGENDA_" & modelo.NomeAgenda.ToUpper, "CODAGENDAMENTO", CStr(modelo.CodAgendamento))
                Return cmd.ExecuteNonQuery()
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Passes the caller's SQL unchanged to the base helper. Returns Nothing when the command
        ''' has no connection.
        ''' </summary>
        Public Function dbSelectToDataTable(strSQL As String) As DataTable Implements IdalDoctors(Of mdlAgendaMedica).dbSelectToDataTable
            If (cmd Is Nothing) Or (cmd.Connection Is Nothing) Then Return Nothing
            Try
                Return dbExecutaSQLRetornaDataTable(strSQL, cmd)
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Conversion of rows to models is handed to ConverteDataTableToList on a throwaway
        ''' mdlAgendaMedica instance.
        ''' </summary>
        Public Function dbSelectToList(strSQL As String) As System.Collections.Generic.List(Of mdlAgendaMedica) Implements IdalDoctors(Of mdlAgendaMedica).dbSelectToList
            If (cmd Is Nothing) Or (cmd.Connection Is Nothing) Then Return Nothing
            Try
                Dim l As New List(Of mdlAgendaMedica)
                Dim dt = dbExecutaSQLRetornaDataTable(strSQL, cmd)
                Dim m = New mdlAgendaMedica
                Return m.ConverteDataTableToList(dt)
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Only the first row of the result becomes a model. An empty or Nothing result also
        ''' returns Nothing, so the return value alone does not tell "no match" apart from "no
        ''' connection".
        ''' </summary>
        Public Function dbSelectToModel(strSQL As String) As mdlAgendaMedica Implements IdalDoctors(Of mdlAgendaMedica).dbSelectToModel
            If (cmd Is Nothing) Or (cmd.Connection Is Nothing) Then Return Nothing
            Try
                Dim dt As New DataTable
                dt = dbExecutaSQLRetornaDataTable(strSQL, cmd)
                If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                    Return New mdlAgendaMedica(dt.Rows(0))
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Runs each string field listed below through LimpaStringParaSQL before it is concatenated
        ''' into SQL text. Fields not listed keep their values.
        ''' </summary>
        Private Sub RemoveApostrofoObjAgendaMedica(ByRef modelo As mdlAgendaMedica)
            If modelo Is Nothing Then Exit Sub
            'remove apostrofos dos campos tipo string...
            Try
                ' The empty Catch means an exception on one field ends the cleaning silently. That
                ' field and every later one in the list keep their raw values.
                With modelo
                    .Atendente = utilGenerics.LimpaStringParaSQL(.Atendente)
                    .Data = utilGenerics.LimpaStringParaSQL(.Data)
                    .DtConfirmacao = utilGenerics.LimpaStringParaSQL(.DtConfirmacao)
                    .DtMarcacao = utilGenerics.LimpaStringParaSQL(.DtMarcacao)
                    .DtUltimaAlteracao = utilGenerics.LimpaStringParaSQL(.DtUltimaAlteracao)
                    .Efetivada = utilGenerics.LimpaStringParaSQL(.Efetivada)
                    .Email = utilGenerics.LimpaStringParaSQL(.Email)
                    .EnviarEmail = utilGenerics.LimpaStringParaSQL(.EnviarEmail)
                    .EnviarSMS = utilGenerics.LimpaStringParaSQL(.EnviarSMS)
                    .Filler = utilGenerics.LimpaStringParaSQL(.Filler)
                    .Hora = utilGenerics.LimpaStringParaSQL(.Hora)
                    .HoraConfirmacao = utilGenerics.LimpaStringParaSQL(.HoraConfirmacao)
                    .HoraMarcacao = utilGenerics.LimpaStringParaSQL(.HoraMarcacao)
                    .HoraUltimaAlteracao = utilGenerics.LimpaStringParaSQL(.HoraUltimaAlteracao)
                    .NomeAgenda = utilGenerics.LimpaStringParaSQL(.NomeAgenda)
                    .NomePaciente = utilGenerics.LimpaStringParaSQL(.NomePaciente)
                    .Observacao = utilGenerics.LimpaStringParaSQL(.Observacao)
                    .PacienteConfirmado = utilGenerics.LimpaStringParaSQL(.PacienteConfirmado)
                    .Telefone = utilGenerics.LimpaStringParaSQL(.Telefone)
                    .Telefone2 = utilGenerics.LimpaStringParaSQL(.Telefone2)
                    .TemObs = utilGenerics.LimpaStringParaSQL(.TemObs)
                    .Tipo = utilGenerics.LimpaStringParaSQL(.Tipo)
                End With
            Catch
            End Try
        End Sub

    End Class
End Namespace
