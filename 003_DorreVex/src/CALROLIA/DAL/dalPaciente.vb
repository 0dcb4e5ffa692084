' Data access for ormPaciente records over the Btrieve command held by dalBase, matching rows on
' CODPACIENTE. Insert, update and delete each build SQL text with an inherited helper and execute
' it on that command. The select methods take SQL from the caller and return a DataTable, a list,
' or a model built from the first row. Before doing any work, each method checks that cmd and its
' Connection exist. Errors are printed to debug output and rethrown as plain Exceptions.
Namespace CALROLIA.DAL
Public Class dalPaciente
    Inherits dalBase
    Implements IdalDoctors(Of Model.ormPaciente)
    ''' <summary>
    ''' The table name set here is the one every helper call below uses for PACIENTE operations.
    ''' </summary>
    Sub New(ByVal command As Global.PribeVio.BtrvCommand)
        MyBase.New(command)

        Me.NomeArquivoBtrieve = "PACIENTE.DAT"
        Me.NomeTabelaDoctors = "PACIENTE"

    End Sub

#Region " Metodos Doctors "

    Public Function dbUpdate(ByVal modelo As Model.ormPaciente) As Integer Implements IdalDoctors(Of Model.ormPaciente).dbUpdate
        If modelo Is Nothing Then
            Return 0
        ElseIf cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return 0
        Else
            Try
                ' Here CodPaciente is passed as it is, with no ToString call, as the key value for
                ' the CODPACIENTE match.
                cmd.CommandText = Me.getSQLUpdate(modelo, Me.NomeTabelaDoctors, "CODPACIENTE", modelo.CodPaciente)
                Return cmd.ExecuteNonQuery
            Catch ex As Exception
                Debug.Print(ex.Message)
                ' Only the message survives this rethrow; the original exception type and stack
                ' trace are lost to the caller.
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbSelectToModel(ByVal strSQL As String) As Model.ormPaciente Implements IdalDoctors(Of Model.ormPaciente).dbSelectToModel
        If cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return Nothing
        Else
            Try
                Dim dt As New DataTable
                dt = dbExecutaSQLRetornaDataTable(strSQL, cmd)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    ' Returns a patient built from the first row only; no rows, or a null table,
                    ' give Nothing.
                    Return New Model.ormPaciente(dt.Rows(0))
                End If
                Return Nothing
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbSelectToList(ByVal strSQL As String) As System.Collections.Generic.List(Of Model.ormPaciente) Implements IdalDoctors(Of Model.ormPaciente).dbSelectToList
        If cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return Nothing
        Else
            Try
                Dim oListModel As New List(Of Model.ormPaciente)
                Dim dt As DataTable = dbExecutaSQLRetornaDataTable(strSQL, cmd)

                ' The converter is reached through a new, empty model instance; its output is
                ' returned unchanged.
                Return New Model.ormPaciente().ConverteDataTableToList(dt)

            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbSelectToDataTable(ByVal strSQL As String) As System.Data.DataTable Implements IdalDoctors(Of Model.ormPaciente).dbSelectToDataTable
        If cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return Nothing
        Else
            Try
                ' Returns Nothing instead of an empty table when no command or connection is set.
                Return dbExecutaSQLRetornaDataTable(strSQL, cmd)
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbInsert(ByVal modelo As Model.ormPaciente) As Integer Implements IdalDoctors(Of Model.ormPaciente).dbInsert
        If modelo Is Nothing Then
            Return 0
        ElseIf cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return 0
        Else
            Try
                cmd.CommandText = getSQLInsert(modelo, Me.NomeTabelaDoctors)
                ' Returns the ExecuteNonQuery count, while a null model or an unconnected command
                ' returns 0 without touching the database.
                Return cmd.ExecuteNonQuery
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbDelete(ByVal modelo As Model.ormPaciente) As Integer Implements IdalDoctors(Of Model.ormPaciente).dbDelete
        If modelo Is Nothing Then
            Return 0
        ElseIf cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return 0
        Else
            Try
                ' The delete uses only CodPaciente, so the model's other fields do not affect
                ' which rows are removed.
                cmd.CommandText = getSQLDelete(Me.NomeTabelaDoctors, "CODPACIENTE", modelo.CodPaciente)
                Return cmd.ExecuteNonQuery
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

#End Region

End Class
End Namespace
