''' <summary>
''' Marks an entity property as a related object: GetChieldObject matches this entity's FieldName
''' property against RelationField in TableName, and Insert and Update skip such properties.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> Public Class dbRelation
    Inherits System.Attribute
    Public ReadOnly FieldName As String
    Public ReadOnly RelationField As String
    Public ReadOnly TableName As String
    Sub New(ByVal pFieldName As String, ByVal pRelationField As String, ByVal pTableName As String)
        FieldName = pFieldName
        RelationField = pRelationField
        TableName = pTableName
    End Sub
End Class
