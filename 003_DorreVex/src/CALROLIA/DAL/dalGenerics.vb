Imports PribeVio

Namespace CALROLIA.DAL
    ''' <summary>
    ''' Shared helpers that run raw SQL against one connection, taken from Principal.Cn when the
    ''' type is first used.
    ''' </summary>
    Public Class dalGenerics
        ''' <summary>
        ''' A single command shared by every call of UpdateFromSQL and DeleteFromSQL. It is created
        ''' on first use, and afterwards only its CommandText changes.
        ''' </summary>
        Shared command As BtrvCommand
        Shared adp As BtrvDataAdapter
        Shared conexao As BtrvConnection = Principal.Cn

#Region "Generic SQL Functions"
        ''' <summary>
        ''' A blank or whitespace-only string returns Nothing without using the connection.
        ''' Otherwise a new adapter fills a fresh DataTable.
        ''' </summary>
        Public Shared Function getDataTableFromSQL(ByVal sql As String) As DataTable
            If Len(sql.Trim) = 0 Then Return Nothing
            Dim dt As New DataTable
            Try
                adp = New BtrvDataAdapter(sql, conexao)
                adp.Fill(dt)
            Catch ex As Exception
                Debug.Print(ex.Message)
                Throw New Exception(ex.Message)
            Finally
            End Try
            Return dt
        End Function
        ''' <summary>
        ''' Returns ExecuteNonQuery's count, or 0 for blank SQL. DeleteFromSQL runs the same steps,
        ''' so either accepts any non-query statement.
        ''' </summary>
        Public Shared Function UpdateFromSQL(ByVal sql As String) As Integer
            If Len(sql.Trim) = 0 Then Return 0
            Try
                If (command Is Nothing) Then command = New BtrvCommand(sql, conexao)
                command.CommandText = sql
                Return command.ExecuteNonQuery
            Catch ex As Exception
                Throw New Exception(ex.ToString)
            End Try
        End Function
        Public Shared Function DeleteFromSQL(ByVal sql As String) As Integer
            If Len(sql.Trim) = 0 Then Return 0
            Try
                If (command Is Nothing) Then command = New BtrvCommand(sql, conexao)
                command.CommandText = sql
                Return command.ExecuteNonQuery
            Catch ex As Exception
                Throw New Exception(ex.ToString)
            End Try
        End Function
#End Region
    End Class
End Namespace
