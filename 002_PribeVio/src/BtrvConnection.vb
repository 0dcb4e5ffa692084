' Keeps a catalogue of table definitions keyed by upper-cased table name, plus a lazily created
' BtrvQuery in the public SQL field through which commands, readers and adapters run statements.
' Open or AddMemoryTable creates that query object with the database name current at that moment,
' so ChangeDatabase has to come first for the name to reach it. Close only marks the state and
' closes the query object without discarding it, so a later Open reuses it; Dispose closes and
' then disposes it. Transaction calls go to shared BtrvTable members.
Option Strict On
Option Explicit On 

Imports System.Data

Public Class BtrvConnection
    Implements IDbConnection

    Public SQL As BtrvQuery
    Private mvarConnectionString As String
    Private mvarState As System.Data.ConnectionState = ConnectionState.Closed
    Private mvarDataBase As String
    Private mvarTableInfo As ListaBtrieveTableInfo

    Public Sub New()
    End Sub


    Public Sub New(ByVal ConnectionString As String)
        Me.New()
        mvarConnectionString = ConnectionString
    End Sub

    Public Sub AddDataBase(ByVal DataBaseTableDefs As ListaBtrieveTableInfo)
        mvarTableInfo = DataBaseTableDefs
    End Sub

    ''' <summary>
    ''' Lookup and insert both use the upper-cased name, so "Orders" and "ORDERS" address one entry;
    ''' an existing entry has its Path and TableDef overwritten in place rather than being replaced.
    ''' </summary>
    Public Sub AddTable(ByVal TableName As String, ByVal Path As String, ByVal TableDef As BtrvTableDef)
        If mvarTableInfo Is Nothing Then mvarTableInfo = New ListaBtrieveTableInfo
        Dim mvarBtrieveTableInfo As BtrieveTableInfo = CType(mvarTableInfo.Item(TableName.ToUpper), BtrieveTableInfo)
        If mvarBtrieveTableInfo Is Nothing Then
            mvarTableInfo.Add(TableName.ToUpper, New BtrieveTableInfo(Path, TableDef))
        Else
            mvarBtrieveTableInfo.Path = Path
            mvarBtrieveTableInfo.TableDef = TableDef
        End If
    End Sub

    ''' <summary>
    ''' Creates the query object without changing State, so the connection stays Closed. The first
    ''' Execute then calls Open, which keeps this query object and its memory table because it only
    ''' creates one when SQL is Nothing.
    ''' </summary>
    Public Sub AddMemoryTable(ByVal TableName As String, ByVal MemoryTable As CALROLIAMemoryTable)
        If SQL Is Nothing Then SQL = New BtrvQuery(mvarDataBase, Me)
        Me.SQL.AddMemoryTable(TableName.ToUpper, MemoryTable)
    End Sub

    Public ReadOnly Property Tables() As SQLTableCollection
        Get
            If SQL IsNot Nothing Then
                Return SQL.Tables
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Function BeginTransaction() As IDbTransaction Implements IDbConnection.BeginTransaction
        ' Returns Nothing, so callers finish with EndTransaction or AbortTransaction on this
        ' connection rather than through an IDbTransaction.
        BtrvTable.BeginTransaction()
        Return Nothing
    End Function

    Public Function BeginTransaction(ByVal il As IsolationLevel) As IDbTransaction Implements IDbConnection.BeginTransaction
        Return BeginTransaction()
    End Function

    Public Sub EndTransaction()
        BtrvTable.EndTransaction()
    End Sub

    Public Sub AbortTransaction()
        BtrvTable.AbortTransaction()
    End Sub

    Public Sub ChangeDatabase(ByVal databaseName As String) Implements IDbConnection.ChangeDatabase
        ' Trailing slashes are stripped: "C:/data//" is stored as "C:/data".
        databaseName = databaseName.TrimEnd("/"c)
        mvarDataBase = databaseName
    End Sub

    Public Sub Close() Implements IDbConnection.Close
        mvarState = ConnectionState.Closed
        If Not SQL Is Nothing Then SQL.Close()
    End Sub

    Public Property ConnectionString() As String Implements IDbConnection.ConnectionString
        Get
            Return mvarConnectionString
        End Get
        Set(ByVal Value As String)
            mvarConnectionString = Value
        End Set
    End Property

    Public ReadOnly Property ConnectionTimeout() As Integer Implements IDbConnection.ConnectionTimeout
        Get
            Return 0
        End Get
    End Property

    Public Function CreateCommand() As IDbCommand Implements IDbConnection.CreateCommand
        ' Command text starts empty and must be set before execution.
        Return New BtrvCommand("", Me)
    End Function

    Public ReadOnly Property Database() As String Implements IDbConnection.Database
        Get
            Return mvarDataBase
        End Get
    End Property

    Public Sub Open() Implements IDbConnection.Open
        mvarState = ConnectionState.Open
        If SQL Is Nothing Then SQL = New BtrvQuery(mvarDataBase, Me)
    End Sub

    Public ReadOnly Property State() As System.Data.ConnectionState Implements System.Data.IDbConnection.State
        Get
            Return mvarState
        End Get
    End Property

    Public Property TableInfo() As ListaBtrieveTableInfo
        Get
            Return mvarTableInfo
        End Get
        Set(ByVal value As ListaBtrieveTableInfo)
            mvarTableInfo = Value
        End Set
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Close()
        If Not SQL Is Nothing Then SQL.Dispose()
    End Sub

End Class
