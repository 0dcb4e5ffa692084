' Reads a result row by row from the query object of the command that created it. Read asks
' SQL.GetNextRow to fill the Rows buffer, and the typed getters cast slot i of that buffer. Names,
' types, sizes and ordinals come from SQL.ListFields. The reader keeps no result data of its own
' beyond the current row, so it depends on the query object, which the command shares with its
' connection, staying on the statement the command ran. Only one result set is exposed.
Option Strict Off
Option Explicit On 

Imports System.Data

Public Class BtrvDataReader
    Implements IDataReader

    ''' <summary>
    ''' Current row; allocated once in the constructor and handed to GetNextRow on every Read.
    ''' </summary>
    Private Rows() As Object
    Private m_Command As BtrvCommand
    Private m_isClosed As Boolean

    ' Note: DataReader objects are created by calling ExecuteReader().
    '========================================================================
    Friend Sub New(ByVal dc As BtrvCommand)
        m_Command = dc
        m_isClosed = False
        ' Must run after the statement executes, since it sizes the buffer from the result's
        ' FieldCount. ReDim takes an upper bound, so FieldCount 4 gives slots 0 to 4, five in all.
        ReDim Rows(m_Command.SQL.FieldCount)
    End Sub

    Public Sub Close() Implements IDataReader.Close
        ' Only sets the flag: afterwards Read returns False, but the getters still return the last
        ' row read.
        m_isClosed = True
    End Sub

    ' Property: Depth
    ' Indicates the depth of nesting for the current row.
    '========================================================================
    Public ReadOnly Property Depth() As Integer Implements IDataReader.Depth
        Get
            Return 1
        End Get
    End Property

    Public Function GetSchemaTable() As DataTable Implements IDataReader.GetSchemaTable
        Return Nothing
    End Function

    Public ReadOnly Property IsClosed() As Boolean Implements IDataReader.IsClosed
        Get
            Return m_isClosed
        End Get
    End Property

    Public Function NextResult() As Boolean Implements IDataReader.NextResult
        ' Nothing converts to False, so there is never a second result set.
        Return Nothing
    End Function

    Public Function Read() As Boolean Implements IDataReader.Read
        If Not m_isClosed Then
            ' GetNextRow is given the row buffer, and its result is the reader's answer to whether
            ' a row is available.
            Return m_Command.SQL.GetNextRow(Rows)
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property RecordsAffected() As Integer Implements System.Data.IDataReader.RecordsAffected
        Get
            Return m_Command.SQL.RowsReaded
        End Get
    End Property

    Public ReadOnly Property FieldCount() As Integer Implements IDataReader.FieldCount
        Get
            Return m_Command.SQL.FieldCount
        End Get
    End Property


    Public Function GetBoolean(ByVal i As Integer) As Boolean Implements IDataReader.GetBoolean
        Return CType(Rows(i), Boolean)
    End Function


    Public Function GetByte(ByVal i As Integer) As Byte Implements IDataReader.GetByte
        Return CType(Rows(i), Byte)
    End Function


    Public Function GetBytes(ByVal i As Integer, ByVal fieldOffset As Long, ByVal buffer() As Byte, ByVal bufferoffset As Integer, ByVal length As Integer) As Long Implements IDataReader.GetBytes
        Return 0
    End Function


    Public Function GetChar(ByVal i As Integer) As Char Implements IDataReader.GetChar
        Return CType(Rows(i), Char)
    End Function

    Public Function GetChars(ByVal i As Integer, ByVal fieldoffset As Long, ByVal buffer() As Char, ByVal bufferoffset As Integer, ByVal length As Integer) As Long Implements IDataReader.GetChars
        Return Nothing
    End Function

    Public Function GetData(ByVal i As Integer) As System.Data.IDataReader Implements System.Data.IDataRecord.GetData
        Return Nothing
    End Function

    Public Function GetDataTypeName(ByVal i As Integer) As String Implements System.Data.IDataRecord.GetDataTypeName
        Return Nothing
    End Function

    Public Function GetDateTime(ByVal i As Integer) As Date Implements System.Data.IDataRecord.GetDateTime
        ' Nothing converts to Date's default value, so this returns that value for every column;
        ' the stored value is reachable through GetValue or Item.
        Return Nothing
    End Function

    Public Function GetDecimal(ByVal i As Integer) As Decimal Implements System.Data.IDataRecord.GetDecimal
        Return CType(Rows(i), Decimal)
    End Function

    Public Function GetDouble(ByVal i As Integer) As Double Implements System.Data.IDataRecord.GetDouble
        Return CType(Rows(i), Double)
    End Function

    Public Function GetFieldType(ByVal i As Integer) As System.Type Implements System.Data.IDataRecord.GetFieldType
        ' The type comes from the field list, not from the value in the current row.
        Return (m_Command.SQL.ListFields.Item(i).FieldType)
    End Function


    Public Function GetFieldSize(ByVal i As Integer) As Integer
        ' Fields of type TReverseDate or TDoubleDate report a size of 10 whatever their stored
        ' FieldSize; every other field reports its FieldSize.
        If m_Command.SQL.ListFields.Item(i).BtrieveFieldType = TBtrieveFieldType.TReverseDate Or m_Command.SQL.ListFields.Item(i).BtrieveFieldType = TBtrieveFieldType.TDoubleDate Then
            Return 10
        Else
            Return m_Command.SQL.ListFields.Item(i).FieldSize
        End If
    End Function

    Public Function GetFloat(ByVal i As Integer) As Single Implements System.Data.IDataRecord.GetFloat
        Return CType(Rows(i), Single)
    End Function

    Public Function GetGuid(ByVal i As Integer) As System.Guid Implements System.Data.IDataRecord.GetGuid
        Return Nothing
    End Function

    Public Function GetInt16(ByVal i As Integer) As Short Implements System.Data.IDataRecord.GetInt16
        Return CType(Rows(i), Short)
    End Function

    Public Function GetInt32(ByVal i As Integer) As Integer Implements System.Data.IDataRecord.GetInt32
        Return CType(Rows(i), Integer)
    End Function

    Public Function GetInt64(ByVal i As Integer) As Long Implements System.Data.IDataRecord.GetInt64
        Return CType(Rows(i), Long)
    End Function


    Public Function GetName(ByVal i As Integer) As String Implements System.Data.IDataRecord.GetName
        Return m_Command.SQL.ListFields.Item(i).Caption
    End Function

    ''' <summary>
    ''' Find's result is returned as is, so an unknown name gives Find's negative not-found value
    ''' instead of an exception.
    ''' </summary>
    Public Function GetOrdinal(ByVal name As String) As Integer Implements System.Data.IDataRecord.GetOrdinal
        ' Upper-cased, as Item(name) does, since the field list holds upper-case names.
        Return m_Command.SQL.ListFields.Find(name.ToUpper)
    End Function

    Public Function GetString(ByVal i As Integer) As String Implements System.Data.IDataRecord.GetString
        Return CType(Rows(i), String)
    End Function


    Public Function GetValue(ByVal i As Integer) As Object Implements System.Data.IDataRecord.GetValue
        Return Rows(i)
    End Function


    Public Function GetValues(ByVal values() As Object) As Integer Implements System.Data.IDataRecord.GetValues
        ' Copies the shorter of the two lengths and returns that count. With 4 slots in Rows and
        ' 10 in values, 4 are copied and 4 is returned.
        Dim Copiados As Integer = Math.Min(Rows.Length, values.Length)
        ' Rows has FieldCount + 1 slots, so up to FieldCount + 1 values are copied.
        Array.Copy(Me.Rows, values, Copiados)
        Return Copiados
    End Function


    Public Function IsDBNull(ByVal i As Integer) As Boolean Implements System.Data.IDataRecord.IsDBNull
        ' Tests for Nothing, not DBNull.Value, so a slot holding DBNull.Value reports False.
        Return Rows(i) Is Nothing
    End Function


    Default Public ReadOnly Property Item(ByVal i As Integer) As Object Implements System.Data.IDataRecord.Item
        Get
            Return Rows(i)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal name As String) As Object Implements System.Data.IDataRecord.Item
        Get
            Dim col As Integer
            ' Uses the same upper-casing as GetOrdinal. A name not found yields Nothing instead of
            ' throwing, unlike Item(i), which throws IndexOutOfRangeException for an index outside
            ' Rows.
            col = m_Command.SQL.ListFields.Find(name.ToUpper)
            If col >= 0 Then
                Return Rows(col)
            Else
                Return Nothing
            End If
        End Get
    End Property


    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
