''' <summary>
''' Two holders: a table path with its definition, and a Hashtable-based list type adding nothing.
''' </summary>
Public Class BtrieveTableInfo
    Public Path As String
    Public TableDef As BtrvTableDef

    Sub New()
    End Sub

    Sub New(ByVal TablePath As String, ByVal BtTableDef As BtrvTableDef)
        Path = TablePath
        TableDef = BtTableDef
    End Sub
End Class

Public Class ListaBtrieveTableInfo
    Inherits Hashtable

End Class
