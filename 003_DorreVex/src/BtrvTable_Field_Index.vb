Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices

''' <summary>
''' Collection of BTrieve fields
''' </summary>
''' <remarks></remarks>
Public Class BtrieveFields
    Inherits KeyedCollection(Of String, BtrieveField)

    ''' <summary>
    ''' Gets the Index number of a field
    ''' </summary>
    ''' <param name="FieldName">Field name</param>
    ''' <returns>The index number. If -1, invalid name</returns>
    ''' <remarks></remarks>
    Public Function GetIndex(ByVal FieldName As String) As Integer
        ' Linear scan in collection order. Returns the zero-based position of the field whose Name
        ' equals FieldName, or -1.
        Dim i As Integer
        For Each field As BtrieveField In Me
            If FieldName = field.Name Then
                Return i
            End If
            i = i + 1
        Next

        Return -1
    End Function


    ' Provides for the "KeyedCollection"
    Protected Overrides Function GetKeyForItem(ByVal item As BtrieveField) As String
        ' Name is the collection key, so names must be unique. Renaming a field after adding it
        ' leaves the lookup on the old key.
        Return item.Name
    End Function
End Class


''' <summary>
''' Collection of BTrieve indexes
''' </summary>
''' <remarks></remarks>
Public Class BtrieveIndexes
    Inherits KeyedCollection(Of String, BtrieveIndex)

    ''' <summary>
    ''' Gets the Index number of a field
    ''' </summary>
    ''' <param name="FieldName">Field name</param>
    ''' <returns>The index number if field name valid. -1 if same field name multiple times. -99 if invalid name</returns>
    ''' <remarks>FieldNames may be repeated on multiple indexes, so, it is valid to ask for
    ''' index if we are searching only for the first field of those multiple indexes</remarks>
    Public Function GetIndex(ByVal FieldName As String) As Integer
        ' Looks only at the first field of each index. Returns the position of the index whose
        ' first field is FieldName, or -1 when several indexes start with it. Returns -99 when no
        ' index matches, or when an index with
        ' no fields comes first.
        Dim Indexes As Dictionary(Of String, Integer)
        Dim Index As BtrieveIndex
        Dim i As Integer
        Dim Result As Integer

        Indexes = New Dictionary(Of String, Integer)
        For Each Index In Me
            If Index.Fields.Length > 0 Then
                If Indexes.ContainsKey(Index.Fields(0)) Then
                    Result = Indexes(Index.Fields(0))
                Else
                    Result = -99 'Ainda não achamos este valor. Poderia estar na lista com

                End If
                If FieldName = Index.Fields(0) Then
                    If Result <> -99 AndAlso Result <> i Then
                        Return -1 'Result é maior que -1, significando que foi ocupado por um valor válido
                    End If
                End If
                If Not Indexes.ContainsKey(Index.Fields(0)) OrElse Indexes(Index.Fields(0)) <> -1 Then
                    If Result = -99 Then
                        Indexes.Add(Index.Fields(0), i)
                    Else
                        Indexes(Index.Fields(0)) = -1
                    End If
                End If

            Else
                If Indexes.ContainsKey(FieldName) Then
                    Return Indexes(FieldName)
                End If
                Return -99 'Desconhecido. Pode ser válido, se estiver mais à frente
            End If
            i = i + 1

        Next

        If Indexes.ContainsKey(FieldName) Then
            Return Indexes(FieldName)
        End If
        Return -99
    End Function


    ' Provides for the "KeyedCollection"
    Protected Overrides Function GetKeyForItem(ByVal item As BtrieveIndex) As String
        Return item.Name
    End Function
End Class
