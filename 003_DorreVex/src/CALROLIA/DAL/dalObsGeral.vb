' Data access for mdlObsGeral records through the inherited command cmd, set in the constructor.
' Writes build their SQL with dalBase helpers from the model, the table name and the CodObsGeral
' key, then report the ExecuteNonQuery count. Reads run SQL from the caller and return a table, a
' converted list, or a model made from the first row. A missing command or connection gives 0 or
' Nothing, and errors are printed to debug output and rethrown with only their message.
Namespace CALROLIA.DAL
Public Class dalObsGeral
    Inherits dalBase
    Implements IdalDoctors(Of CALROLIA.Model.mdlObsGeral)

    ''' <summary>
    ''' Every SQL helper below receives the table name set here, so this name fixes the table that
    ''' all operations target.
    ''' </summary>
    Sub New(ByVal command As Global.PribeVio.BtrvCommand)
        MyBase.New(command)

        Me.NomeArquivoBtrieve = "OBSGERAL.DAT"
        Me.NomeTabelaDoctors = "ObsGeral"
    End Sub

    ''' <summary>
    ''' A null model and an unconnected command both return 0, the same value as a delete that
    ''' matched nothing.
    ''' </summary>
    Public Function dbDelete(ByVal modelo As CALROLIA.Model.mdlObsGeral) As Integer Implements IdalDoctors(Of Model.mdlObsGeral).dbDelete
        If modelo Is Nothing Then
            Return 0
        ElseIf cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return 0
        Else
            Try
                ' Only the key is taken from the model, so every row with that CodObsGeral value
                ' is deleted.
                cmd.CommandText = getSQLDelete(Me.NomeTabelaDoctors, "CodObsGeral", modelo.CodObsGeral)
                Return cmd.ExecuteNonQuery
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbInsert(ByVal modelo As CALROLIA.Model.mdlObsGeral) As Integer Implements IdalDoctors(Of Model.mdlObsGeral).dbInsert
        If modelo Is Nothing Then
            Return 0
        ElseIf cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return 0
        Else
            Try
                ' Setting CommandText on the shared command replaces any text a previous call left
                ' on it.
                cmd.CommandText = getSQLInsert(modelo, Me.NomeTabelaDoctors)
                Return cmd.ExecuteNonQuery
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbSelectToDataTable(ByVal strSQL As String) As DataTable Implements IdalDoctors(Of Model.mdlObsGeral).dbSelectToDataTable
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

    Public Function dbSelectToList(ByVal strSQL As String) As System.Collections.Generic.List(Of Model.mdlObsGeral) Implements IdalDoctors(Of Model.mdlObsGeral).dbSelectToList
        If cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return Nothing
        Else
            Try
                Dim oListModel As New List(Of Model.mdlObsGeral)
                Dim dt As DataTable = dbExecutaSQLRetornaDataTable(strSQL, cmd)

                ' The new model instance exists only to reach its converter for the result table.
                Return New Model.mdlObsGeral().ConverteDataTableToList(dt)

            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbSelectToModel(ByVal strSQL As String) As Model.mdlObsGeral Implements IdalDoctors(Of Model.mdlObsGeral).dbSelectToModel
        If cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return Nothing
        Else
            Try
                Dim dt As New DataTable
                dt = dbExecutaSQLRetornaDataTable(strSQL, cmd)
                ' Only the first row becomes a model; an empty or null table yields Nothing.
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Return New Model.mdlObsGeral(dt.Rows(0))
                End If
                Return Nothing
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbUpdate(ByVal modelo As Model.mdlObsGeral) As Integer Implements IdalDoctors(Of Model.mdlObsGeral).dbUpdate
        If modelo Is Nothing Then
            Return 0
        ElseIf cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return 0
        Else
            Try
                ' Update matches on CODOBSGERAL with the key as text, while the model supplies the
                ' values for the helper to write.
                cmd.CommandText = Me.getSQLUpdate(modelo, Me.NomeTabelaDoctors, "CODOBSGERAL", modelo.CodObsGeral.ToString)
                Return cmd.ExecuteNonQuery
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function
End Class
End Namespace
