Imports System
Imports System.Data

''' <summary>
''' Chooses provider-specific connections, commands and adapters from the shared DBType, and routes
''' FillDataSet to a database or a web service by the Conectado flag.
''' </summary>
Public Class GenericDataAccess
#Region "Propriedades"
    Enum DBTypes
        SqlServer
        Oracle
        Btrieve
        OleDb
        FireBird
        MySQL
    End Enum
    Public Shared DBType As DBTypes = DBTypes.Btrieve
    Public Shared Conectado As Boolean = True
#End Region

#Region "Construtor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

    ''' <summary>
    ''' Only Btrieve yields a connection; every other DBType gives Nothing.
    ''' </summary>
    Public Shared Function GetConnection(ByVal pConnection As String) As IDbConnection
        Select Case DBType
            Case DBTypes.Btrieve
                Return New BtrvConnection(pConnection)
        End Select
        Return Nothing
    End Function

    Public Shared Function GetConnectionString() As String
        Select Case DBType
            Case DBTypes.SqlServer
                Return ""
            Case DBTypes.Oracle
                Return ""
            Case DBTypes.Btrieve
                Return ""
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' The connection is cast to the provider's concrete class, so a connection of another kind
    ''' throws InvalidCastException. Oracle and the remaining types give Nothing.
    ''' </summary>
    Public Shared Function GetDataAdapter(ByVal SQL As String, ByVal Connection As IDbConnection) As IDataAdapter
        Select Case DBType
            Case DBTypes.SqlServer
                Return New System.Data.SqlClient.SqlDataAdapter(SQL, CType(Connection, System.Data.SqlClient.SqlConnection))
            Case DBTypes.Oracle
                Return Nothing
            Case DBTypes.Btrieve
                Return New BtrvDataAdapter(SQL, CType(Connection, BtrvConnection))
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Relies on GetConnection, so with any DBType but Btrieve the connection passed on is Nothing.
    ''' </summary>
    Public Shared Function GetDataAdapter(ByVal SQL As String, ByVal pConnection As String) As IDataAdapter
        Dim Connection As IDbConnection = GetConnection(pConnection)
        Return GetDataAdapter(SQL, Connection)
    End Function

    Public Shared Function GetCommand(ByVal SQL As String, ByVal Connection As IDbConnection) As IDbCommand
        Select Case DBType
            Case DBTypes.SqlServer
                Return New System.Data.SqlClient.SqlCommand(SQL, Connection)
            Case DBTypes.Btrieve
                Return New BtrvCommand(SQL, Connection)
            Case DBTypes.Oracle
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' DS is ByRef, so a DataSet created here reaches the caller. When disconnected, the call
    ''' passes to the string overload, whose disconnected branch uses the web service, so the two
    ''' overloads do not recurse into each other while Conectado is unchanged.
    ''' </summary>
    Public Shared Sub FillDataSet(ByVal SQL As String, ByVal Connection As IDbConnection, ByRef DS As DataSet)
        If Conectado Then
            Dim da As IDbDataAdapter = GetDataAdapter(SQL, Connection)
            If DS Is Nothing Then DS = New DataSet
            da.Fill(DS)
        Else
            FillDataSet(SQL, Connection.ConnectionString, DS)
        End If
    End Sub

    Public Shared Sub FillDataSet(ByVal SQL As String, ByVal ConnectionString As String, ByRef DS As DataSet)
        If GenericDataAccess.Conectado Then
            Dim Connection As IDbConnection = GetConnection(ConnectionString)
            FillDataSet(SQL, Connection, DS)
        Else
            ' With no DataSet the service result is used as it is; otherwise it is merged into the
            ' caller's tables.
            If DS Is Nothing Then
                DS = FillDataSetWebService(SQL, ConnectionString)
            Else
                DS.Merge(FillDataSetWebService(SQL, ConnectionString))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends the SQL text to the service's GetDataSet and returns its DataSet; the connection
    ''' string is not sent.
    ''' </summary>
    Private Shared Function FillDataSetWebService(ByVal SQL As String, ByVal ConnectionString As String) As DataSet
        Dim Service As New PribeVio.Doctors.Service1
        Return Service.GetDataSet(SQL, "4245")
    End Function
End Class
