''' <summary>
''' Pairs a table path with its Btrieve table definition; ListaBtrieveTableInfo is a Hashtable with
''' no added members.
''' </summary>
Public Class BtrieveTableInfo
    Public Path As String
    Public TableDef As BtrvTableDef

    Public Sub New()

    End Sub

    Public Sub New(TablePath As String, BtTableDef As BtrvTableDef)
        Path = TablePath
        TableDef = BtTableDef
    End Sub
End Class
Public Class ListaBtrieveTableInfo
    Inherits Hashtable

End Class
