Imports DoctorsOffice.Util
Imports PribeVio

Namespace DAL
''' <summary>
''' All methods share one Shared connection, and cmd and adp are replaced on every call. Calls must
''' therefore not overlap across threads.
''' </summary>
Public Class dalGenerics

    Private Shared conexao As BtrvConnection
    Private Shared cmd As BtrvCommand
    Private Shared adp As BtrvDataAdapter

    Shared Function getDataTableFromSQL(sql As String) As DataTable
        ' Blank SQL returns Nothing rather than an empty table.
        If Len(sql.Trim) = 0 Then Return Nothing

        Dim dt = New DataTable
        Dim nRows As Integer

        Try

            ' A connection created here is neither given a database nor opened. AbreConexao does
            ' both and has to run before the first query.
            If conexao Is Nothing Then
                conexao = New BtrvConnection
            Else
                ' A closed connection is reopened on each call.
                If conexao.State = ConnectionState.Closed Then
                    conexao.Open()
                End If
            End If


            adp = New BtrvDataAdapter(sql, conexao)
            adp.Fill(dt)
            nRows = adp.RowsReaded

        Catch ex As Exception
            Debug.Print(ex.Message)
            Throw New Exception(ex.ToString)
        Finally

        End Try

        Return dt
    End Function

    Shared Function UpdateFromSQL(sql As String) As Integer

        ' Blank SQL returns 0 without touching the connection.
        If Len(sql.Trim) = 0 Then Return 0

        Try

            If conexao Is Nothing Then
                conexao = New BtrvConnection
            Else
                If conexao.State = ConnectionState.Closed Then
                    conexao.Open()
                End If
            End If

            cmd = New BtrvCommand(sql, conexao)
            Dim i As Integer = 0
            ' 0 means no row matched the WHERE clause, for example a message already marked read.
            Return cmd.ExecuteNonQuery

        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try

    End Function

    Shared Function DeleteFromSQL(sql As String) As Integer

        If Len(sql.Trim) = 0 Then Return 0

        Try

            If conexao Is Nothing Then
                conexao = New BtrvConnection
            Else
                If conexao.State = ConnectionState.Closed Then
                    conexao.Open()
                End If
            End If

            cmd = New BtrvCommand(sql, conexao)
            Return cmd.ExecuteNonQuery

        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Registers the database found under DirSistema and opens the shared connection. Failure is
    ''' reported only by throwing.
    ''' </summary>
    Shared Function AbreConexao(DirSistema As String) As Boolean

        Try
            If conexao Is Nothing Then conexao = New BtrvConnection
            conexao.AddDataBase(DoctorsOffice.Util.TabelasDoctors.DataBaseDoctorsOffice(DirSistema))
            conexao.Open()
            Return True
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Errors on close are discarded. The connection object is kept, and the next query reopens it.
    ''' </summary>
    Shared Sub FechaConexao()
        Try
            If conexao IsNot Nothing Then
                If conexao.State = ConnectionState.Open Then
                    conexao.Close()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
