''' <summary>
''' Keeps up to 501 tables in a fixed array, with a Hashtable mapping each upper-cased name to its
''' slot, so name lookups ignore case. Add appends at the count. Name lookups and Find return
''' Nothing or -1 for unknown names. Remove closes and disposes a table, shifts later slots down and
''' renumbers the stored indexes. Clear closes and disposes every table and resets both structures.
''' </summary>
Public Class SQLTableCollection


#Region "Colección de tablas clonadas"

#Region "Exclusivos de la colección"

    ''' <summary>
    ''' Slots 0 to 500; those below mvarCount hold tables in insertion order.
    ''' </summary>
    Dim Tables(500) As PribeVio.IBtrvTable
    Dim Names As New Hashtable
    Dim mvarCount As Integer

    ''' <summary>
    ''' The table is stored before the name is added. A name already present in any case makes
    ''' Hashtable.Add throw, and the count then stays put.
    ''' </summary>
    Public Sub Add(ByVal TableName As String, ByVal Table As PribeVio.IBtrvTable)
        Tables(mvarCount) = Table
        Names.Add(TableName.ToUpper, mvarCount)
        mvarCount = mvarCount + 1
    End Sub

#End Region

    'Funciones exclusivas de la colección de tablas
#Region "Exclusivos de la colección"

    Public ReadOnly Property Count() As Integer
        Get
            Count = mvarCount
        End Get
    End Property

    Default Public Property Item(ByVal TableIndex As Integer) As PribeVio.IBtrvTable
        Get

            ' Indexes at or past the count give Nothing rather than a stale slot.
            If TableIndex < mvarCount Then
                Item = Tables(TableIndex)
            Else
                Item = Nothing
            End If

        End Get
        Set(ByVal Value As PribeVio.IBtrvTable)

            Tables(TableIndex) = Value

        End Set
    End Property

    Default Public Property Item(ByVal TableName As String) As PribeVio.IBtrvTable
        Get
            Dim tempiIndex As Object = Nothing
            ' A Nothing name makes ToUpper throw; the empty Catch treats it as not found.
            Try
                tempiIndex = Names.Item(TableName.ToUpper)
            Catch
            End Try
            If Not tempiIndex Is Nothing Then
                Item = Tables(CInt(tempiIndex))
            Else
                Item = Nothing
            End If
        End Get
        Set(ByVal Value As PribeVio.IBtrvTable)
            ' An unregistered name would give Nothing, read as slot 0, overwriting the first table.
            If Names.Item(TableName.ToUpper) Is Nothing Then Throw New ArgumentException("Tabela não registrada: " & TableName, "TableName")
            Tables(CInt(Names.Item(TableName.ToUpper))) = Value
        End Set
    End Property

    Public Function Find(ByVal TableName As String) As Integer
        Dim tempiIndex As Object = Nothing
        Try
            tempiIndex = Names.Item(TableName.ToUpper)
        Catch
        End Try
        If Not tempiIndex Is Nothing Then
            Find = CInt(tempiIndex)
        Else
            Find = -1
        End If
    End Function

    Sub Clear()
        Dim X As Integer

        ' Open tables are closed before being disposed.
        For X = 0 To mvarCount - 1
            If Not Tables(X) Is Nothing Then
                If Tables(X).IsOpen Then Tables(X).Close()
                Tables(X).Dispose()
                Tables(X) = Nothing
            End If
        Next

        mvarCount = 0

        Names.Clear()
    End Sub

    Function Remove(ByVal TableIndex As Integer) As Boolean
        Dim X As Integer

        If TableIndex < mvarCount Then
            ' After the decrement, mvarCount is the last used slot. For example, with count 3,
            ' removing 0 copies 1→0 and 2→1, then clears slot 2.
            mvarCount -= 1

            If Not Tables(TableIndex) Is Nothing Then
                If Tables(TableIndex).IsOpen Then Tables(TableIndex).Close()
                Tables(TableIndex).Dispose()
                Tables(TableIndex) = Nothing
            End If

            For X = TableIndex To mvarCount - 1
                Tables(X) = Tables(X + 1)
            Next
            Tables(mvarCount) = Nothing

            ' This loops over a copy of the keys because entries are removed or rewritten inside
            ' it. The removed slot's name is dropped, and names above it move down by one.
            For Each Key As Object In New ArrayList(Names.Keys)
                If CInt(Names(Key)) = TableIndex Then
                    Names.Remove(Key)
                ElseIf CInt(Names(Key)) > TableIndex Then
                    Names(Key) = CInt(Names(Key)) - 1
                End If
            Next

            Remove = True
        Else
            Remove = False
        End If

    End Function

    Function Remove(ByVal TableName As String) As Boolean
        Dim i As Object = Nothing
        Try
            i = Names.Item(TableName.ToUpper)
        Catch
        End Try
        If Not i Is Nothing Then
            ' Remove by index would also drop this key, so removing it first changes nothing.
            Names.Remove(TableName.ToUpper)
            Remove = Remove(CInt(i))
        Else
            Remove = False
        End If
    End Function

#End Region

    Sub New()
    End Sub



#End Region
End Class
