''' <summary>
''' Marks a property with a field name, a display name and a Key flag; DataLayer.Update uses Key to
''' choose its WHERE column.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> Public Class dbAttribute
    Inherits System.Attribute
    Public ReadOnly FieldName As String
    Public ReadOnly DisplayName As String
    Public ReadOnly Key As Boolean = False
    Sub New(ByVal pFieldName As String, ByVal pDisplayName As String, ByVal pKey As Boolean)
        FieldName = pFieldName
        DisplayName = pDisplayName
        Key = pKey
    End Sub
End Class
