''' <summary>
''' Runs text commands against the BtrvQuery of a BtrvConnection, as a non-query, a scalar or a
''' reader. The query is cached in the Friend SQL field. It is copied from the connection when the
''' command is built. If it is still Nothing, it is fetched again on each execution, after a closed
''' connection has been opened. A reader returned here reads its rows from that same cached query.
''' </summary>
Public Class BtrvCommand
    Implements System.Data.IDbCommand

    Private m_connection As BtrvConnection
    Private m_sCmdText As String
    Private m_updatedRowSource As System.Data.UpdateRowSource = System.Data.UpdateRowSource.None
    ''' <summary>
    ''' Nothing until the connection that supplies it has created its query.
    ''' </summary>
    Friend SQL As BtrvQuery

    Public Sub New()
    End Sub

    Public Sub New(ByVal cmdText As String)
        m_sCmdText = cmdText
    End Sub

    ''' <summary>
    ''' Copies the connection's query as it stands now, which is Nothing before Open or
    ''' AddMemoryTable; the Execute methods fetch it again later.
    ''' </summary>
    Public Sub New(ByVal cmdText As String, ByVal connection As BtrvConnection)
        Me.New(cmdText)
        m_connection = connection
        SQL = m_connection.SQL
    End Sub

    Public Sub Cancel() Implements System.Data.IDbCommand.Cancel

    End Sub

    Public Property CommandText() As String Implements System.Data.IDbCommand.CommandText
        Get
            Return m_sCmdText
        End Get
        Set(ByVal Value As String)
            m_sCmdText = Value
        End Set
    End Property

    ''' <summary>
    ''' Only zero is accepted, matching the getter; any other timeout throws NotSupportedException.
    ''' </summary>
    Public Property CommandTimeout() As Integer Implements System.Data.IDbCommand.CommandTimeout
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)
            If Value <> 0 Then
                Throw New System.NotSupportedException
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only Text is supported; setting any other type throws.
    ''' </summary>
    Public Property CommandType() As System.Data.CommandType Implements System.Data.IDbCommand.CommandType
        Get
            Return System.Data.CommandType.Text
        End Get
        Set(ByVal Value As System.Data.CommandType)
            If Value <> System.Data.CommandType.Text Then
                Throw New System.NotSupportedException
            End If
        End Set
    End Property

    Public Property Connection() As System.Data.IDbConnection Implements System.Data.IDbCommand.Connection
        Get
            Return m_connection
        End Get
        Set(ByVal Value As System.Data.IDbConnection)
            ' A different connection clears the cached query, so the next Execute takes the new
            ' connection's query; reassigning the same object keeps it. A connection of another
            ' type fails the CType below with an invalid cast.
            If Not (m_connection Is Value) Then
                Transaction = Nothing
                SQL = Nothing
            End If
            m_connection = CType(Value, BtrvConnection)
        End Set
    End Property

    Public Function CreateParameter() As System.Data.IDbDataParameter Implements System.Data.IDbCommand.CreateParameter
        Return Nothing
    End Function

    Public Function ExecuteNonQuery() As Integer Implements System.Data.IDbCommand.ExecuteNonQuery
        ' A closed connection is opened first, because Open is what creates the connection's
        ' query; every Execute method starts with these same steps.
        If m_connection.State = ConnectionState.Closed Then
            m_connection.Open()
        End If

        If SQL Is Nothing Then SQL = m_connection.SQL

        Return SQL.ExecuteNonQuery(m_sCmdText)
    End Function

    Public Function ExecuteReader() As System.Data.IDataReader Implements System.Data.IDbCommand.ExecuteReader
        If m_connection.State = ConnectionState.Closed Then
            m_connection.Open()
        End If

        If SQL Is Nothing Then SQL = m_connection.SQL

        ' The reader built below pulls its rows from SQL, so ExecuteSQL must run first. Any
        ' failure is replaced by a new exception carrying the connection query's ErrorMessage,
        ' with no inner exception.
        Try
            SQL.ExecuteSQL(m_sCmdText)
            Return New BtrvDataReader(Me)
        Catch ex As Exception
            Throw New Exception(m_connection.SQL.ErrorMessage)
        End Try
    End Function

    ''' <summary>
    ''' The behavior argument is ignored; after the same opening steps this delegates to the
    ''' parameterless overload.
    ''' </summary>
    Public Function ExecuteReader(ByVal behavior As System.Data.CommandBehavior) As System.Data.IDataReader Implements System.Data.IDbCommand.ExecuteReader
        If m_connection.State = ConnectionState.Closed Then
            m_connection.Open()
        End If
        If SQL Is Nothing Then SQL = m_connection.SQL
        Return ExecuteReader()
    End Function

    Public Function ExecuteScalar() As Object Implements System.Data.IDbCommand.ExecuteScalar
        If m_connection.State = ConnectionState.Closed Then
            m_connection.Open()
        End If
        If SQL Is Nothing Then SQL = m_connection.SQL
        Return SQL.ExecuteScalar(m_sCmdText)
    End Function

    ''' <summary>
    ''' Reads the connection's query, not this command's SQL field; -1 when there is no connection
    ''' or it has no query yet.
    ''' </summary>
    Public ReadOnly Property QueryTime As Single
        Get
            If Not m_connection Is Nothing AndAlso Not m_connection.SQL Is Nothing Then
                Return m_connection.SQL.QueryTime
            End If
            Return -1
        End Get
    End Property

    Public ReadOnly Property Parameters() As System.Data.IDataParameterCollection Implements System.Data.IDbCommand.Parameters
        Get
            Return Nothing
        End Get
    End Property

    Public Sub Prepare() Implements System.Data.IDbCommand.Prepare
    End Sub

    Public Property Transaction() As System.Data.IDbTransaction Implements System.Data.IDbCommand.Transaction
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Data.IDbTransaction)
        End Set
    End Property

    Public Property UpdatedRowSource() As System.Data.UpdateRowSource Implements System.Data.IDbCommand.UpdatedRowSource
        Get
            Return m_updatedRowSource
        End Get
        Set(ByVal Value As System.Data.UpdateRowSource)
            m_updatedRowSource = Value
        End Set
    End Property


    Public Sub Dispose() Implements System.Data.IDbCommand.Dispose
    End Sub

End Class
