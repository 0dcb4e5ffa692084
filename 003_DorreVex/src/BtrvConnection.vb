''' <summary>
''' Holds a table-definition list keyed by upper-case name, a database name and a connection string,
''' and owns the BtrvQuery that commands and adapters execute on. Open or AddMemoryTable creates
''' that query lazily, passing the database name current at that moment. Close keeps the query for
''' reuse, while Dispose closes it and then disposes it. Commands created here share the query
''' through the Friend SQL field.
''' </summary>
Public Class BtrvConnection
    Implements System.Data.IDbConnection

    Friend SQL As BtrvQuery
    Private mvarConnectionString As String
    Private mvarState As ConnectionState = ConnectionState.Closed
    Private mvarDataBase As String
    Private mvarTableInfo As ListaBtrieveTableInfo

    Public Sub New()
    End Sub

    Public Sub New(ByVal ConnectionString As String)
        MyClass.New()
        mvarConnectionString = ConnectionString
    End Sub

    Public Sub AddDataBase(ByVal DataBaseTableDefs As ListaBtrieveTableInfo)
        mvarTableInfo = DataBaseTableDefs
    End Sub

    Public Sub AddTable(ByVal TableName As String, ByVal Path As String, ByVal TableDef As BtrvTableDef)
        ' The list is created on first use. Names are stored upper-cased, so adding "Clients"
        ' after "CLIENTS" updates that entry's path and definition instead of adding a second one.
        If mvarTableInfo Is Nothing Then mvarTableInfo = New ListaBtrieveTableInfo

        Dim vti As BtrieveTableInfo = mvarTableInfo(TableName.ToUpper)
        If vti Is Nothing Then
            mvarTableInfo.Add(TableName.ToUpper, New BtrieveTableInfo(Path, TableDef))
        Else
            vti.Path = Path
            vti.TableDef = TableDef
        End If
    End Sub

    Public Sub AddMemoryTable(ByVal TableName As String, ByVal MemoryTable As CALROLIAMemoryTable)
        ' Memory tables live in the query, so one is created here if Open has not run yet.
        If SQL Is Nothing Then
            SQL = New BtrvQuery(mvarDataBase, Me)
        End If
        SQL.AddMemoryTable(TableName.ToUpper, MemoryTable)
    End Sub

    Public ReadOnly Property Tables() As SQLTableCollection
        Get
            ' Nothing until Open or AddMemoryTable has created the query.
            If SQL IsNot Nothing Then
                Return SQL.Tables
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Function BeginTransaction() As System.Data.IDbTransaction Implements System.Data.IDbConnection.BeginTransaction
        Return Nothing
    End Function

    Public Function BeginTransaction(ByVal il As System.Data.IsolationLevel) As System.Data.IDbTransaction Implements System.Data.IDbConnection.BeginTransaction
        Return Nothing
    End Function

    Public Sub ChangeDatabase(databaseName As String) Implements System.Data.IDbConnection.ChangeDatabase
        ' Trailing slashes are dropped, so "DATA//" is stored as "DATA". The name is only stored:
        ' a query that already exists is not rebuilt.
        databaseName = databaseName.TrimEnd("/"c)
        mvarDataBase = databaseName
    End Sub

    Public Sub Close() Implements System.Data.IDbConnection.Close
        ' The query is closed but kept, so a later Open reuses it rather than building a new one.
        mvarState = ConnectionState.Closed

        If SQL IsNot Nothing Then
            SQL.Close()
        End If
    End Sub

    Public Property ConnectionString() As String Implements System.Data.IDbConnection.ConnectionString
        Get
            Return mvarConnectionString
        End Get
        Set(ByVal Value As String)
            mvarConnectionString = Value
        End Set
    End Property

    Public ReadOnly Property ConnectionTimeout() As Integer Implements System.Data.IDbConnection.ConnectionTimeout
        Get
            Return 0
        End Get
    End Property

    Public Function CreateCommand() As System.Data.IDbCommand Implements System.Data.IDbConnection.CreateCommand
        ' The command copies this connection's current query, which is Nothing before Open.
        Return New BtrvCommand("", Me)
    End Function

    Public ReadOnly Property Database() As String Implements System.Data.IDbConnection.Database
        Get
            Return mvarDataBase
        End Get
    End Property

    Public Sub Open() Implements System.Data.IDbConnection.Open
        mvarState = ConnectionState.Open
        If SQL Is Nothing Then
            SQL = New BtrvQuery(mvarDataBase, Me)
        End If
    End Sub

    Public ReadOnly Property State() As System.Data.ConnectionState Implements System.Data.IDbConnection.State
        Get
            Return mvarState
        End Get
    End Property

    Public Property TableInfo As ListaBtrieveTableInfo
        Get
            Return mvarTableInfo
        End Get
        Set(ByVal Value As ListaBtrieveTableInfo)
            mvarTableInfo = Value
        End Set
    End Property

    Public Sub Dispose() Implements System.Data.IDbConnection.Dispose
        Close()

        If SQL IsNot Nothing Then
            Call SQL.Dispose()
        End If
    End Sub

End Class
