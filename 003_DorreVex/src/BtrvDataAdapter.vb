''' <summary>
''' Fills a DataSet or DataTable by handing the select command's text to that command's BtrvQuery,
''' then copies the query's affected and read row counts into the adapter. Each fill first resolves
''' the query. It uses the command's own SQL if set; otherwise the query of the adapter's
''' connection, or of the command's connection when the adapter has none. The connection is never
''' opened here, so its query must already exist. If it does not, the fill does nothing and returns
''' the previous count.
''' </summary>
Public Class BtrvDataAdapter
    Implements System.Data.IDbDataAdapter


    ''' <summary>
    ''' Set only by the constructors that take command text; SelectConnection prefers it over the
    ''' select command's connection.
    ''' </summary>
    Private m_Connection As BtrvConnection

    Dim mvarSelectCommand As BtrvCommand
    Dim mvarInsertCommand As BtrvCommand
    Dim mvarDeleteCommand As BtrvCommand
    Dim mvarUpdateCommand As BtrvCommand

    ''' <summary>
    ''' Copied from the query after each fill that found a query, and returned by every Fill
    ''' overload; 0 before the first such fill.
    ''' </summary>
    Private mvarRowsAffected As Integer
    Private mvarRowsReaded As Integer

    Public Sub New()

    End Sub

    ''' <summary>
    ''' With this constructor there is no adapter connection. Fill then uses the command's query,
    ''' or its connection's when it has none, and QueryTime reports -1.
    ''' </summary>
    Public Sub New(ByVal SelectCommand As BtrvCommand)
        mvarSelectCommand = SelectCommand
    End Sub

    Public Sub New(ByVal SelectCommandText As String, ByVal ConnectionString As String)
        m_Connection = New BtrvConnection(ConnectionString)
        mvarSelectCommand = New BtrvCommand(SelectCommandText, m_Connection)
    End Sub

    Public Sub New(ByVal SelectCommandText As String, ByVal Cn As BtrvConnection)
        m_Connection = Cn
        mvarSelectCommand = New BtrvCommand(SelectCommandText, Cn)
    End Sub

    Public ReadOnly Property RowsAffected() As Integer
        Get
            Return mvarRowsAffected
        End Get
    End Property

    Public ReadOnly Property RowsReaded() As Integer
        Get
            Return mvarRowsReaded
        End Get
    End Property


    Public Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill
        ' The query found is stored on the command, so later fills and the command's own Execute
        ' calls reuse it. If none is found, both counters keep their earlier values.
        If mvarSelectCommand.SQL Is Nothing AndAlso Not SelectConnection() Is Nothing Then mvarSelectCommand.SQL = SelectConnection().SQL
        If Not mvarSelectCommand.SQL Is Nothing Then
            mvarSelectCommand.SQL.Fill(mvarSelectCommand.CommandText, dataSet)
            mvarRowsAffected = mvarSelectCommand.SQL.RowsAffected
            mvarRowsReaded = mvarSelectCommand.SQL.RowsReaded
        End If
        Return mvarRowsAffected
    End Function

    Public Function Fill(ByVal dataSet As System.Data.DataSet, _
         ByVal srcTable As String) As Integer

        If mvarSelectCommand.SQL Is Nothing AndAlso Not SelectConnection() Is Nothing Then mvarSelectCommand.SQL = SelectConnection().SQL
        If Not mvarSelectCommand.SQL Is Nothing Then
            ' srcTable is forwarded to the query's Fill together with the command text and the
            ' dataset.
            mvarSelectCommand.SQL.Fill(mvarSelectCommand.CommandText, dataSet, srcTable)
            mvarRowsAffected = mvarSelectCommand.SQL.RowsAffected
            mvarRowsReaded = mvarSelectCommand.SQL.RowsReaded
        End If
        Return mvarRowsAffected
    End Function

    Public Function Fill(ByVal dt As System.Data.DataTable) As Integer
        If mvarSelectCommand.SQL Is Nothing AndAlso Not SelectConnection() Is Nothing Then mvarSelectCommand.SQL = SelectConnection().SQL
        If Not mvarSelectCommand.SQL Is Nothing Then
            ' Same query resolution as the DataSet overloads, but the rows go into the single
            ' given table.
            mvarSelectCommand.SQL.Fill(mvarSelectCommand.CommandText, dt)
            mvarRowsAffected = mvarSelectCommand.SQL.RowsAffected
            mvarRowsReaded = mvarSelectCommand.SQL.RowsReaded
        End If
        Return mvarRowsAffected
    End Function

    Public Function FillSchema(ByVal dataSet As System.Data.DataSet, _
         ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
        If mvarSelectCommand.SQL Is Nothing AndAlso Not SelectConnection() Is Nothing Then mvarSelectCommand.SQL = SelectConnection().SQL
        If Not mvarSelectCommand.SQL Is Nothing Then
            ' Any schema goes into dataSet only: the method returns Nothing in every case, so
            ' callers read the tables from dataSet.
            mvarSelectCommand.SQL.FillSchema(SelectCommand.CommandText, dataSet)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The adapter's own connection wins; otherwise the select command's connection, or Nothing if
    ''' it has none.
    ''' </summary>
    Private Function SelectConnection() As BtrvConnection
        If Not m_Connection Is Nothing Then Return m_Connection
        Return TryCast(CType(mvarSelectCommand, System.Data.IDbCommand).Connection, BtrvConnection)
    End Function

    Public Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        Return Nothing
    End Function

    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property

    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Return Nothing
        End Get
    End Property

    Public Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
        Return 0
    End Function

    Public Property DeleteCommand() As System.Data.IDbCommand Implements System.Data.IDbDataAdapter.DeleteCommand
        Get
            Return mvarDeleteCommand
        End Get
        Set(ByVal Value As System.Data.IDbCommand)
            mvarDeleteCommand = Value
        End Set
    End Property

    Public Property InsertCommand() As System.Data.IDbCommand Implements System.Data.IDbDataAdapter.InsertCommand
        Get
            Return mvarInsertCommand
        End Get
        Set(ByVal Value As System.Data.IDbCommand)
            mvarInsertCommand = Value
        End Set
    End Property

    Public Property SelectCommand() As System.Data.IDbCommand Implements System.Data.IDbDataAdapter.SelectCommand
        Get
            Return mvarSelectCommand
        End Get
        Set(ByVal Value As System.Data.IDbCommand)
            ' Value is narrowed to BtrvCommand on assignment, so a command from another provider
            ' fails with an invalid cast.
            mvarSelectCommand = Value
        End Set
    End Property

    Public Property UpdateCommand() As System.Data.IDbCommand Implements System.Data.IDbDataAdapter.UpdateCommand
        Get
            Return mvarUpdateCommand
        End Get
        Set(ByVal Value As System.Data.IDbCommand)
            mvarUpdateCommand = Value
        End Set
    End Property
    Public ReadOnly Property QueryTime As Single
        Get
            ' Only the adapter's own connection is consulted, even when the fill used a query
            ' taken from the select command.
            If Not m_Connection Is Nothing AndAlso Not m_Connection.SQL Is Nothing Then
                Return m_Connection.SQL.QueryTime
            End If
            Return -1
        End Get
    End Property
End Class
