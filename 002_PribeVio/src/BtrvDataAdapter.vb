' Fills DataSets and DataTables by handing the select command's text to that command's BtrvQuery
' object. Each Fill and FillSchema first makes sure the command has a query object, taking it from
' the command's connection when missing, and then delegates. After a Fill, RowsAffected and
' RowsReaded are copied off the query object. Unlike BtrvCommand's Execute methods, nothing here
' opens the connection, so if neither the command nor its connection has a query object the call
' does nothing. Insert, update and delete commands are only stored and handed back, and Update
' always returns 0.
Option Strict On
Option Explicit On 

Imports System.Data
Public Class BtrvDataAdapter
    Implements System.Data.IDbDataAdapter

    ''' <summary>
    ''' Set only by the constructors that take command text. With the other constructors it stays
    ''' Nothing; Fill and FillSchema take the query from the select command's own connection.
    ''' </summary>
    Private m_Connection As BtrvConnection

    ''' <summary>
    ''' Only the select command is read by this class; it must be set before any Fill or FillSchema,
    ''' which dereference it unconditionally.
    ''' </summary>
    Private mvarSelectCommand As BtrvCommand
    Private mvarInsertCommand As BtrvCommand
    Private mvarDeleteCommand As BtrvCommand
    Private mvarUpdateCommand As BtrvCommand
    Private mvarRowsAffected As Integer
    Private mvarRowsReaded As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal SelectCommand As BtrvCommand)
        mvarSelectCommand = SelectCommand
    End Sub

    ''' <summary>
    ''' The connection is created closed and has no query object yet; Fill does not open it, so
    ''' SelectCommand.Connection must be opened first or Fill reads nothing.
    ''' </summary>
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
        ' A connection gets its query object only from Open or AddMemoryTable, so a never-opened
        ' connection leaves SQL Nothing and the block below is skipped.
        If mvarSelectCommand.SQL Is Nothing AndAlso mvarSelectCommand.Connection IsNot Nothing Then mvarSelectCommand.SQL = CType(mvarSelectCommand.Connection, BtrvConnection).SQL
        If mvarSelectCommand.SQL IsNot Nothing Then
            mvarSelectCommand.SQL.Fill(mvarSelectCommand.CommandText, dataSet)
            ' Counts are taken from the query object after the fill so they describe this
            ' statement.
            mvarRowsAffected = mvarSelectCommand.SQL.RowsAffected
            mvarRowsReaded = mvarSelectCommand.SQL.RowsReaded
        End If
        ' When the fill was skipped this is the previous fill's count, or 0 on a new adapter.
        Return mvarRowsAffected
    End Function

    ''' <summary>
    ''' srcTable is passed through as the target table name; otherwise this matches the DataSet
    ''' overload.
    ''' </summary>
    Public Function Fill(ByVal dataSet As System.Data.DataSet, ByVal srcTable As String) As Integer
        If mvarSelectCommand.SQL Is Nothing AndAlso mvarSelectCommand.Connection IsNot Nothing Then mvarSelectCommand.SQL = CType(mvarSelectCommand.Connection, BtrvConnection).SQL
        If mvarSelectCommand.SQL IsNot Nothing Then
            mvarSelectCommand.SQL.Fill(mvarSelectCommand.CommandText, dataSet, srcTable)
            mvarRowsAffected = mvarSelectCommand.SQL.RowsAffected
            mvarRowsReaded = mvarSelectCommand.SQL.RowsReaded
        End If
        Return mvarRowsAffected
    End Function

    ''' <summary>
    ''' Fills the given table directly, with the same borrow-and-skip rules as the DataSet
    ''' overloads.
    ''' </summary>
    Public Function Fill(ByVal dt As DataTable) As Integer
        If mvarSelectCommand.SQL Is Nothing AndAlso mvarSelectCommand.Connection IsNot Nothing Then mvarSelectCommand.SQL = CType(mvarSelectCommand.Connection, BtrvConnection).SQL
        If mvarSelectCommand.SQL IsNot Nothing Then
            mvarSelectCommand.SQL.Fill(mvarSelectCommand.CommandText, dt)
            mvarRowsAffected = mvarSelectCommand.SQL.RowsAffected
            mvarRowsReaded = mvarSelectCommand.SQL.RowsReaded
        End If
        Return mvarRowsAffected
    End Function

    Public Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements System.Data.IDataAdapter.FillSchema
        If mvarSelectCommand.SQL Is Nothing AndAlso mvarSelectCommand.Connection IsNot Nothing Then mvarSelectCommand.SQL = CType(mvarSelectCommand.Connection, BtrvConnection).SQL
        If mvarSelectCommand.SQL IsNot Nothing Then
            ' The query object adds the schema to dataSet; the return value below is Nothing even
            ' when tables were created.
            mvarSelectCommand.SQL.FillSchema(Me.SelectCommand.CommandText, dataSet)
        End If
        Return Nothing
    End Function

    Public Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        Return Nothing
    End Function

    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
            'ojo no guardamos este valor en ningún sitio
        End Set
    End Property

    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Add
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
            'ojo no guardamos este valor en ningún sitio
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
            mvarDeleteCommand = CType(Value, BtrvCommand)
        End Set
    End Property

    Public Property InsertCommand() As System.Data.IDbCommand Implements System.Data.IDbDataAdapter.InsertCommand
        Get
            Return mvarInsertCommand
        End Get
        Set(ByVal Value As System.Data.IDbCommand)
            mvarInsertCommand = CType(Value, BtrvCommand)
        End Set
    End Property
    Public Property SelectCommand() As System.Data.IDbCommand Implements System.Data.IDbDataAdapter.SelectCommand
        Get
            Return mvarSelectCommand
        End Get
        Set(ByVal Value As System.Data.IDbCommand)
            mvarSelectCommand = CType(Value, BtrvCommand)
        End Set
    End Property

    Public Property UpdateCommand() As System.Data.IDbCommand Implements System.Data.IDbDataAdapter.UpdateCommand
        Get
            Return mvarUpdateCommand
        End Get
        Set(ByVal Value As System.Data.IDbCommand)
            mvarUpdateCommand = CType(Value, BtrvCommand)
        End Set
    End Property

    ''' <summary>
    ''' Only the constructors that take command text set m_Connection, so an adapter built from a
    ''' command or with no arguments always reports -1 here, even after a successful Fill.
    ''' </summary>
    Public ReadOnly Property QueryTime() As Single
        Get
            If m_Connection IsNot Nothing AndAlso m_Connection.SQL IsNot Nothing Then
                Return m_Connection.SQL.QueryTime
            Else
                Return -1
            End If
        End Get
    End Property

End Class
