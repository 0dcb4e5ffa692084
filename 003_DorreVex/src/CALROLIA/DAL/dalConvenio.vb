' Data access for mdlConvenio records, running everything on one Btrieve command passed to the
' constructor and held by dalBase as cmd. Insert, update and delete build SQL text with inherited
' helpers from the model and the table name, then execute it. The select methods run SQL supplied
' by the caller and return a DataTable, a list, or the first row as a model. Each method first
' checks that cmd and its Connection exist and returns 0 or Nothing if not, so the command must be
' connected before any call.
Namespace CALROLIA.DAL
Public Class dalConvenio
    Inherits dalBase
    Implements IdalDoctors(Of CALROLIA.Model.mdlConvenio)
    ''' <summary>
    ''' The table name set here is passed to every SQL-building call below, so it decides which
    ''' table all writes and deletes reach.
    ''' </summary>
    Sub New(ByVal command As Global.PribeVio.BtrvCommand)
        MyBase.New(command)

        Me.NomeArquivoBtrieve = "CONVENIO.DAT"
        Me.NomeTabelaDoctors = "Convenio"
    End Sub

    ''' <summary>
    ''' Returns 0 for a null model and also for a missing command or connection, so a caller cannot
    ''' tell a skipped insert from one that affected no rows; otherwise it returns the
    ''' ExecuteNonQuery count.
    ''' </summary>
    Public Function dbInsert(ByVal modelo As CALROLIA.Model.mdlConvenio) As Integer Implements IdalDoctors(Of Model.mdlConvenio).dbInsert
        If modelo Is Nothing Then
            Return 0
        ElseIf cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return 0
        Else
            Try
                ' Overwrites the text of the shared command, so the same command must not be in
                ' use by another operation at the same time.
                cmd.CommandText = getSQLInsert(modelo, Me.NomeTabelaDoctors)
                Return cmd.ExecuteNonQuery
            Catch ex As Exception
                Debug.Print(ex.Message)
                ' The rethrow keeps only the message, so callers receive a plain Exception without
                ' the original type or stack trace.
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbUpdate(ByVal modelo As Model.mdlConvenio) As Integer Implements IdalDoctors(Of Model.mdlConvenio).dbUpdate
        If modelo Is Nothing Then
            Return 0
        ElseIf cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return 0
        Else
            Try
                ' The row is matched on CODCONVENIO, with the key turned into text; the whole
                ' model goes to the helper to supply the new column values.
                cmd.CommandText = getSQLUpdate(modelo, Me.NomeTabelaDoctors, "CODCONVENIO", modelo.CodConvenio.ToString)
                Return cmd.ExecuteNonQuery
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbDelete(ByVal modelo As CALROLIA.Model.mdlConvenio) As Integer Implements IdalDoctors(Of Model.mdlConvenio).dbDelete
        If modelo Is Nothing Then
            Return 0
        ElseIf cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return 0
        Else
            Try
                ' The match is on CodConvenio alone, so only the model's key matters for a delete
                ' and its other fields are ignored.
                cmd.CommandText = getSQLDelete(Me.NomeTabelaDoctors, "CodConvenio", modelo.CodConvenio)
                Return cmd.ExecuteNonQuery
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbSelectToDataTable(ByVal strSQL As String) As System.Data.DataTable Implements IdalDoctors(Of Model.mdlConvenio).dbSelectToDataTable
        If cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return Nothing
        Else
            Try
                Return dbExecutaSQLRetornaDataTable(strSQL, cmd)
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbSelectToList(ByVal strSQL As String) As System.Collections.Generic.List(Of Model.mdlConvenio) Implements IdalDoctors(Of Model.mdlConvenio).dbSelectToList
        If cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return Nothing
        Else
            Try
                Dim oListModel As New List(Of Model.mdlConvenio)
                Dim dt As DataTable = dbExecutaSQLRetornaDataTable(strSQL, cmd)

                ' A model instance is created only so its converter can turn the result table into
                ' the list.
                Return New Model.mdlConvenio().ConverteDataTableToList(dt)

            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbSelectToModel(ByVal strSQL As String) As Model.mdlConvenio Implements IdalDoctors(Of Model.mdlConvenio).dbSelectToModel
        If cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return Nothing
        Else
            Try
                Dim dt As New DataTable
                dt = dbExecutaSQLRetornaDataTable(strSQL, cmd)
                ' Only the first row is used, so extra rows are ignored; an empty result returns
                ' Nothing instead of raising an error.
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Return New Model.mdlConvenio(dt.Rows(0))
                End If
                Return Nothing
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function
End Class
End Namespace
