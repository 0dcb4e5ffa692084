''' <summary>
''' Holds up to 101 tables in a fixed array, in the order they were added, with a Hashtable mapping
''' each upper-cased name to its slot so that name lookups ignore case. mvarCount marks how many
''' leading slots are in use. Removing or clearing closes any open table, then disposes it. Remove
''' also shifts later slots down and renumbers the name map to keep both in step.
''' </summary>
Public Class SQLTableCollection
    Dim Tables(100) As IBtrvTable
    Dim Names As New Hashtable
    Dim mvarCount As Integer
    Public Sub Add(ByVal TableName As String, ByVal Table As IBtrvTable)
        Tables(mvarCount) = Table
        ' Keys are upper-cased here and at every lookup; a name already registered makes
        ' Hashtable.Add throw.
        Names.Add(TableName.ToUpper, mvarCount)
        mvarCount += 1
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            'propiedad utilizada para recuperar el número de objetos de la colección
            Count = mvarCount
        End Get
    End Property
    Default Public Property Item(ByVal TableIndex As Integer) As IBtrvTable
        Get
            ' Slots at or past the count read as Nothing rather than returning stale entries.
            If TableIndex < mvarCount Then
                Item = Tables(TableIndex)
            Else
                Item = Nothing
            End If
        End Get
        Set(ByVal Value As IBtrvTable)
            Tables(TableIndex) = Value
        End Set
    End Property
    Default Public Property Item(ByVal TableName As String) As IBtrvTable
        Get
            Dim Index As Object = Nothing
            Try
                ' A missing name yields Nothing; the Try swallows the exception that a Nothing
                ' name raises on ToUpper.
                Index = Names.Item(TableName.ToUpper)
            Catch
            End Try
            If Index IsNot Nothing Then
                Return Tables(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As IBtrvTable)
            Dim Index As Object = Names.Item(TableName.ToUpper)
            If Index Is Nothing Then
                Throw New ArgumentException("Table not registered: " & TableName, "TableName")
            End If
            Tables(CInt(Index)) = Value
        End Set
    End Property
    Public Function Find(ByVal TableName As String) As Integer
        Dim Index As Object = Nothing
        Try
            Index = Names.Item(TableName.ToUpper)
        Catch
        End Try
        If Index IsNot Nothing Then
            ' Gives the slot number, or -1 when the name is unregistered.
            Return Index
        Else
            Return -1
        End If
    End Function
    Public Sub Clear()
        Dim count As Integer
        For count = 0 To mvarCount - 1
            If Tables(count) IsNot Nothing Then
                If Tables(count).IsOpen Then
                    Tables(count).Close()
                End If
                Tables(count).Dispose()
                Tables(count) = Nothing
            End If
        Next count
        mvarCount = 0
        Names.Clear()
    End Sub

    Public Function Remove(ByVal TableIndex As Integer) As Boolean
        If TableIndex < mvarCount Then
            ' Count drops first so the shift loop stops at the new last slot.
            mvarCount -= 1
            If Tables(TableIndex) IsNot Nothing Then
                If Tables(TableIndex).IsOpen Then
                    Tables(TableIndex).Close()
                End If
                Tables(TableIndex).Dispose()
                Tables(TableIndex) = Nothing
            End If
            ' With three tables, removing slot 0 makes the count 2; slots 1 and 2 move to 0 and 1,
            ' and slot 2 is cleared below.
            For i As Integer = TableIndex To mvarCount - 1
                Tables(i) = Tables(i + 1)
            Next
            ' Keys are copied because a Hashtable can't be changed while its keys are being
            ' enumerated.
            For Each Key As Object In New ArrayList(Names.Keys)
                Dim Slot As Integer = CInt(Names(Key))
                If Slot = TableIndex Then
                    Names.Remove(Key)
                ElseIf Slot > TableIndex Then
                    Names(Key) = Slot - 1
                End If
            Next
            Tables(mvarCount) = Nothing
            Return True
        End If
        Return False
    End Function

    Public Function Remove(ByVal TableName As String) As Boolean
        Dim Index As Object = Nothing
        Try
            Index = Names.Item(TableName.ToUpper)
        Catch
        End Try
        If Index IsNot Nothing Then
            Names.Remove(TableName.ToUpper)
            Return Remove(CInt(Index))
        End If
        Return False
    End Function
End Class
