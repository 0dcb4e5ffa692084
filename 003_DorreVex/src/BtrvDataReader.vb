''' <summary>
''' Reads the current result of a BtrvCommand's query one row at a time into a single object array.
''' The typed getters, the indexers and GetValues all serve values from that array. Read asks the
''' query for the next row. Field names, types, sizes and counts come from the query's field list
''' and counters. Every getter reads the same shared buffer, so values must be taken before the next
''' Read. Close only marks the reader closed.
''' </summary>
Public Class BtrvDataReader
    Implements System.Data.IDataReader


    ''' <summary>
    ''' Holds one slot for each index from 0 to the query's FieldCount, because ReDim takes an upper
    ''' bound. It is sized once when the reader is built.
    ''' </summary>
    Private Rows() As Object
    Private m_Command As BtrvCommand
    Private m_isClosed As Boolean

    Friend Sub New(ByVal dc As BtrvCommand)
        m_Command = dc
        m_isClosed = False
        ' The query must already have executed, as ExecuteReader ensures, because its field count
        ' is read here.
        ReDim Rows(m_Command.SQL.FieldCount)
    End Sub

    Public Sub Close() Implements System.Data.IDataReader.Close
        ' Only sets the flag. The query and its rows are left as they are, and Read returns False
        ' from now on.
        m_isClosed = True
    End Sub

    Public ReadOnly Property Depth() As Integer Implements System.Data.IDataReader.Depth
        Get
            Return 1
        End Get
    End Property

    Public Function GetSchemaTable() As System.Data.DataTable Implements System.Data.IDataReader.GetSchemaTable
        Return Nothing
    End Function

    Public ReadOnly Property IsClosed() As Boolean Implements System.Data.IDataReader.IsClosed
        Get
            Return m_isClosed
        End Get
    End Property

    Public Function NextResult() As Boolean Implements System.Data.IDataReader.NextResult
        Return False
    End Function

    Public Function Read() As Boolean Implements System.Data.IDataReader.Read
        Dim retVal As Boolean
        ' AndAlso skips GetNextRow once the reader is closed.
        retVal = (m_isClosed = False AndAlso m_Command.SQL.GetNextRow(Rows))
        Return retVal
    End Function

    Public ReadOnly Property RecordsAffected() As Integer Implements System.Data.IDataReader.RecordsAffected
        Get
            ' Reports the query's read-row count, not a count of changed rows.
            Return m_Command.SQL.RowsReaded
        End Get
    End Property

    Public ReadOnly Property FieldCount() As Integer Implements System.Data.IDataReader.FieldCount
        Get
            Return m_Command.SQL.FieldCount
        End Get
    End Property

    ''' <summary>
    ''' CType follows Visual Basic conversion rules, so a numeric slot converts too: nonzero gives
    ''' True.
    ''' </summary>
    Public Function GetBoolean(ByVal i As Integer) As Boolean Implements System.Data.IDataReader.GetBoolean
        Return CType(Rows(i), Boolean)
    End Function

    Public Function GetByte(ByVal i As Integer) As Byte Implements System.Data.IDataReader.GetByte
        Return CType(Rows(i), Byte)
    End Function

    Public Function GetBytes(ByVal i As Integer, ByVal fieldOffset As Long, _
            ByVal buffer() As Byte, ByVal bufferoffset As Integer, _
            ByVal length As Integer) As Long Implements System.Data.IDataReader.GetBytes
        Return 0
    End Function

    Public Function GetChar(ByVal i As Integer) As Char Implements System.Data.IDataReader.GetChar
        Return CType(Rows(i), Char)
    End Function

    Public Function GetChars(ByVal i As Integer, ByVal fieldoffset As Long, _
         ByVal buffer() As Char, ByVal bufferoffset As Integer, _
         ByVal length As Integer) As Long Implements System.Data.IDataReader.GetChars
        Return 0
    End Function

    Public Function GetData(ByVal i As Integer) As System.Data.IDataReader Implements System.Data.IDataReader.GetData
        Return Nothing
    End Function

    Public Function GetDataTypeName(ByVal i As Integer) As String Implements System.Data.IDataReader.GetDataTypeName
        Return Nothing
    End Function

    Public Function GetDateTime(ByVal i As Integer) As Date Implements System.Data.IDataReader.GetDateTime
        Return Nothing
    End Function

    Public Function GetDecimal(ByVal i As Integer) As Decimal Implements System.Data.IDataReader.GetDecimal
        Return CDec(Rows(i))
    End Function

    Public Function GetDouble(ByVal i As Integer) As Double Implements System.Data.IDataReader.GetDouble
        Return CDbl(Rows(i))
    End Function

    Public Function GetFieldType(ByVal i As Integer) As System.Type Implements System.Data.IDataReader.GetFieldType
        Return m_Command.SQL.ListFields(i).FieldType
    End Function

    Public Function GetFieldSize(ByVal i As Integer) As Integer
        ' Both date kinds report a width of 10 whatever their stored size; every other field
        ' reports the field list's size.
        If m_Command.SQL.ListFields(i).BtrieveFieldType = TBtrieveFieldType.TReverseDate Or m_Command.SQL.ListFields(i).BtrieveFieldType = TBtrieveFieldType.TDoubleDate Then
            Return 10
        End If
        Return m_Command.SQL.ListFields(i).FieldSize
    End Function

    Public Function GetFloat(ByVal i As Integer) As Single Implements System.Data.IDataReader.GetFloat
        Return CSng(Rows(i))
    End Function

    Public Function GetGuid(ByVal i As Integer) As System.Guid Implements System.Data.IDataReader.GetGuid
        Return Nothing
    End Function

    Public Function GetInt16(ByVal i As Integer) As Short Implements System.Data.IDataReader.GetInt16
        Return CShort(Rows(i))
    End Function

    Public Function GetInt32(ByVal i As Integer) As Integer Implements System.Data.IDataReader.GetInt32
        ' CInt rounds half to even, so 2.5 gives 2 and 3.5 gives 4; a value outside Integer range
        ' throws OverflowException.
        Return CInt(Rows(i))
    End Function

    Public Function GetInt64(ByVal i As Integer) As Long Implements System.Data.IDataReader.GetInt64
        Return CLng(Rows(i))
    End Function

    Public Function GetName(ByVal i As Integer) As String Implements System.Data.IDataReader.GetName
        Return m_Command.SQL.ListFields(i).Caption
    End Function

    ''' <summary>
    ''' Unlike the string Item indexer, the result of Find is returned as is, with no check for a
    ''' missing name.
    ''' </summary>
    Public Function GetOrdinal(ByVal name As String) As Integer Implements System.Data.IDataReader.GetOrdinal
        ' Upper-cased first, as the string Item indexer does: the field list holds upper-case names.
        Return m_Command.SQL.ListFields.Find(name.ToUpper)
    End Function

    Public Function GetString(ByVal i As Integer) As String Implements System.Data.IDataReader.GetString
        Return CStr(Rows(i))
    End Function

    Public Function GetValue(ByVal i As Integer) As Object Implements System.Data.IDataReader.GetValue
        Return Rows(i)
    End Function

    Public Function GetValues(ByVal values() As Object) As Integer Implements System.Data.IDataReader.GetValues
        ' Copies the smaller of the two lengths and returns that count. For example, 5 fields
        ' (6 slots) into a 10-element array copies 6 and returns 6.
        Dim Copiados As Integer = Math.Min(Rows.Length, values.Length)
        Array.Copy(Rows, values, Copiados)
        Return Copiados
    End Function

    Public Function IsDBNull(ByVal i As Integer) As Boolean Implements System.Data.IDataReader.IsDBNull
        ' A field counts as null only when its slot holds Nothing; a DBNull.Value stored there
        ' reads as not null.
        Return (Rows(i) Is Nothing)
    End Function

    Public ReadOnly Property Item(ByVal i As Integer) As Object Implements System.Data.IDataReader.Item
        Get
            Return Rows(i)
        End Get
    End Property


    Public ReadOnly Property Item(ByVal name As String) As Object Implements System.Data.IDataReader.Item
        Get
            Dim ord As Integer
            ord = m_Command.SQL.ListFields.Find(name.ToUpper)
            ' A negative ordinal from Find yields Nothing rather than an exception.
            If ord >= 0 Then
                Return Rows(ord)
            End If
            Return Nothing
        End Get
    End Property

    Public Sub Dispose() Implements System.Data.IDataReader.Dispose
    End Sub

End Class
