''' <summary>
''' Plain data holder that describes one field through public variables and has no behaviour of its
''' own.
''' </summary>
Public Class BtrieveField
    Public Name As String
    Public Caption As String
    Public Size As Integer
    Public Type As System.Type
    Public BtrieveType As TBtrieveFieldType
    Public OffSet As Integer
    Public Index As Integer
    Public SizeDisplay As Integer
    Public Flags As Integer
    Public Chave As Short
End Class
