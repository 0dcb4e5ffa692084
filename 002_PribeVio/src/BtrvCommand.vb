' Wraps a statement string and runs it through the BtrvQuery object that a BtrvConnection exposes
' in its SQL field. Each Execute method first opens the connection if it is closed, then takes the
' connection's query object when the command has none, and finally passes the command text to it.
' ExecuteReader returns a BtrvDataReader that keeps pulling rows from that same query object.
' CommandTimeout and CommandType are pinned to 0 and Text, and assigning any other value throws
' NotSupportedException.
Option Strict On
Option Explicit On 

Imports System
Imports System.Data
Public Class BtrvCommand
    Implements IDbCommand

    Private m_connection As BtrvConnection
    Private m_sCmdText As String
    Private m_updatedRowSource As UpdateRowSource = UpdateRowSource.None
    ''' <summary>
    ''' Query object the statement runs on; normally the connection's own SQL, so commands built on
    ''' one connection share it, and BtrvDataReader and BtrvDataAdapter read and assign it directly.
    ''' </summary>
    Friend SQL As BtrvQuery

    Public Sub New()
    End Sub 'New

    ''' <summary>
    ''' No connection is set here, so Connection must be assigned before any Execute call, because
    ''' each one reads m_connection.State first.
    ''' </summary>
    Public Sub New(ByVal cmdText As String)
        m_sCmdText = cmdText
    End Sub 'New

    Public Sub New(ByVal cmdText As String, ByVal connection As BtrvConnection)
        Me.New(cmdText)
        m_connection = connection
        ' Copied at construction; it is Nothing if the connection has not yet been opened, and in
        ' that case the Execute methods fetch it after opening.
        SQL = m_connection.SQL
    End Sub 'New

    Public Sub Cancel() Implements System.Data.IDbCommand.Cancel
    End Sub 'Cancel

    Public Property CommandText() As String Implements System.Data.IDbCommand.CommandText
        Get
            Return m_sCmdText
        End Get
        Set(ByVal Value As String)
            m_sCmdText = Value
        End Set
    End Property 'CommandText

    Public Property CommandTimeout() As Integer Implements System.Data.IDbCommand.CommandTimeout
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)
            If Value <> 0 Then
                Throw New System.NotSupportedException
            End If
        End Set
    End Property 'CommandTimeout

    Public Property CommandType() As CommandType Implements System.Data.IDbCommand.CommandType
        Get
            Return System.Data.CommandType.Text
        End Get
        Set(ByVal Value As CommandType)
            If Value <> System.Data.CommandType.Text Then
                Throw New System.NotSupportedException
            End If
        End Set
    End Property 'CommandType

    Public Property Connection() As IDbConnection Implements System.Data.IDbCommand.Connection
        Get
            Return m_connection
        End Get
        Set(ByVal Value As IDbConnection)
            ' Reassigning the same connection keeps SQL; a different one clears it so the next
            ' Execute takes the new connection's query object rather than running on the old one.
            If Not Value Is m_connection Then
                Transaction = Nothing
                SQL = Nothing
            End If
            ' CType throws InvalidCastException for any IDbConnection that is not a
            ' BtrvConnection; Nothing is accepted.
            m_connection = CType(Value, BtrvConnection)
        End Set
    End Property  'Connection

    Public Function CreateParameter() As IDbDataParameter Implements System.Data.IDbCommand.CreateParameter
        Return Nothing
    End Function 'CreateParameter

    Public Function ExecuteNonQuery() As Integer Implements System.Data.IDbCommand.ExecuteNonQuery
        If m_connection.State = System.Data.ConnectionState.Closed Then
            m_connection.Open()
        End If
        ' Must follow the Open call, because Open is what creates the connection's query object
        ' when it has none.
        If SQL Is Nothing Then SQL = m_connection.SQL
        Return SQL.ExecuteNonQuery(m_sCmdText)
    End Function 'ExecuteNonQuery

    Public Function ExecuteReader() As IDataReader Implements System.Data.IDbCommand.ExecuteReader
        If m_connection.State = System.Data.ConnectionState.Closed Then
            m_connection.Open()
        End If
        If SQL Is Nothing Then SQL = m_connection.SQL
        Try
            SQL.ExecuteSQL(m_sCmdText)
            Return New BtrvDataReader(Me)
        Catch ex As Exception
            ' Whatever the failure, the caller gets a plain Exception whose message is the
            ' connection query's ErrorMessage; the caught exception is not attached to it.
            Throw New System.Exception(m_connection.SQL.ErrorMessage)
        End Try

    End Function 'ExecuteReader

    ''' <summary>
    ''' The behavior flags are not consulted; the parameterless overload does the work.
    ''' </summary>
    Public Function ExecuteReader(ByVal behavior As CommandBehavior) As IDataReader Implements System.Data.IDbCommand.ExecuteReader
        If m_connection.State = System.Data.ConnectionState.Closed Then
            m_connection.Open()
        End If
        If SQL Is Nothing Then SQL = m_connection.SQL
        Return ExecuteReader()
    End Function 'ExecuteReader

    Public Function ExecuteScalar() As Object Implements System.Data.IDbCommand.ExecuteScalar
        If m_connection.State = System.Data.ConnectionState.Closed Then
            m_connection.Open()
        End If
        If SQL Is Nothing Then SQL = m_connection.SQL
        Return SQL.ExecuteScalar(m_sCmdText)
    End Function 'ExecuteScalar

    Public ReadOnly Property Parameters() As IDataParameterCollection Implements System.Data.IDbCommand.Parameters
        Get
            Return Nothing
        End Get
    End Property 'Parameters

    Public Sub Prepare() Implements System.Data.IDbCommand.Prepare
    End Sub 'Prepare

    Public Property Transaction() As IDbTransaction Implements System.Data.IDbCommand.Transaction
        Get
            Return Nothing
        End Get
        Set(ByVal Value As IDbTransaction)

        End Set
    End Property 'Transaction

    Public Property UpdatedRowSource() As UpdateRowSource Implements System.Data.IDbCommand.UpdatedRowSource
        Get
            Return m_updatedRowSource
        End Get
        Set(ByVal Value As UpdateRowSource)
            m_updatedRowSource = Value
        End Set
    End Property 'UpdatedRowSource

    Public ReadOnly Property QueryTime() As Single
        Get
            ' -1 is returned when there is no connection or the connection has no query object to
            ' ask for a timing.
            If m_connection IsNot Nothing AndAlso m_connection.SQL IsNot Nothing Then
                Return m_connection.SQL.QueryTime
            Else
                Return -1
            End If
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
