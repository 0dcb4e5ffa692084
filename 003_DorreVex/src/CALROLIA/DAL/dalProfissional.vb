' Data access for mdlProfissional records on the Profissionais table, sharing one inherited
' command cmd across all calls. Writes build SQL with dalBase helpers keyed on CodProfissional and
' return the ExecuteNonQuery count. Reads execute SQL supplied by the caller. dbGetAll reuses
' dbSelectToList with a select over the whole table. A missing command or connection returns 0 or
' Nothing rather than raising an error, and real failures are rethrown as plain Exceptions
' carrying the original message.
Namespace CALROLIA.DAL
Public Class dalProfissional
    Inherits dalBase
    Implements IdalDoctors(Of CALROLIA.Model.mdlProfissional)

    ''' <summary>
    ''' This table name is what the helpers and dbGetAll's query use, so changing it redirects every
    ''' operation in the class.
    ''' </summary>
    Sub New(ByVal command As Global.PribeVio.BtrvCommand)
        MyBase.New(command)
        Me.NomeArquivoBtrieve = "PROFISS.DAT"
        Me.NomeTabelaDoctors = "Profissionais"
    End Sub

    Public Function dbDelete(ByVal modelo As CALROLIA.Model.mdlProfissional) As Integer Implements IdalDoctors(Of Model.mdlProfissional).dbDelete
        If modelo Is Nothing Then
            Return 0
        ElseIf cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return 0
        Else
            Try
                ' Deletes every row whose CodProfissional equals the model's key; fields other
                ' than the key are ignored.
                cmd.CommandText = getSQLDelete(Me.NomeTabelaDoctors, "CodProfissional", modelo.CodProfissional)
                Return cmd.ExecuteNonQuery
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbInsert(ByVal modelo As CALROLIA.Model.mdlProfissional) As Integer Implements IdalDoctors(Of Model.mdlProfissional).dbInsert
        If modelo Is Nothing Then
            Return 0
        ElseIf cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return 0
        Else
            Try
                ' Replaces the shared command's text before executing it, so the command must not
                ' be in use elsewhere at the same time.
                cmd.CommandText = getSQLInsert(modelo, Me.NomeTabelaDoctors)
                Return cmd.ExecuteNonQuery
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbSelectToDataTable(ByVal strSQL As String) As System.Data.DataTable Implements IdalDoctors(Of Model.mdlProfissional).dbSelectToDataTable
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

    Public Function dbSelectToList(ByVal strSQL As String) As System.Collections.Generic.List(Of Model.mdlProfissional) Implements IdalDoctors(Of Model.mdlProfissional).dbSelectToList
        If cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return Nothing
        Else
            Try
                Dim oListModel As New List(Of Model.mdlProfissional)
                Dim dt As DataTable = dbExecutaSQLRetornaDataTable(strSQL, cmd)

                ' The converter result is returned directly; the empty model instance serves only
                ' to call it.
                Return New Model.mdlProfissional().ConverteDataTableToList(dt)

            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Every professional of the table, as dbSelectToList gives them.
    ''' </summary>
    Public Function dbGetAll() As System.Collections.Generic.List(Of Model.mdlProfissional)
        ' The query is built from the table name, and Nothing comes back instead of an empty list
        ' when cmd or its Connection is missing.
        Return dbSelectToList("select * from " & Me.NomeTabelaDoctors)
    End Function

    Public Function dbSelectToModel(ByVal strSQL As String) As Model.mdlProfissional Implements IdalDoctors(Of Model.mdlProfissional).dbSelectToModel
        If cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return Nothing
        Else
            Try
                Dim dt As New DataTable
                dt = dbExecutaSQLRetornaDataTable(strSQL, cmd)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    ' Only the first row becomes a model; an empty result returns Nothing.
                    Return New Model.mdlProfissional(dt.Rows(0))
                End If
                Return Nothing
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function

    Public Function dbUpdate(ByVal modelo As Model.mdlProfissional) As Integer Implements IdalDoctors(Of Model.mdlProfissional).dbUpdate
        If modelo Is Nothing Then
            Return 0
        ElseIf cmd Is Nothing OrElse cmd.Connection Is Nothing Then
            Return 0
        Else
            Try
                ' The CodProfissional key is passed as text for the match, and the model supplies
                ' the column values to write.
                cmd.CommandText = Me.getSQLUpdate(modelo, Me.NomeTabelaDoctors, "CodProfissional", modelo.CodProfissional.ToString)
                Return cmd.ExecuteNonQuery
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End If
    End Function
End Class
End Namespace
