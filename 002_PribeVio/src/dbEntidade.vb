''' <summary>
''' Base class for entities saved and loaded by DataLayer. Save calls Insert or Update according to
''' SaveStatus, and DataLayer sets Modo to Interno while it reads or writes properties.
''' GetChieldObject fills a dbRelation property from its related table.
''' </summary>
<Serializable()> Public Class dbEntidade
    Enum Modos
        Interno
        Apresentação
    End Enum
    Enum SaveMode
        Insert
        Update
    End Enum
    Public Modo As Modos = Modos.Apresentação
    Public SaveStatus As SaveMode = SaveMode.Insert
    ''' <summary>
    ''' For each dbRelation on the named property, reads this object's FieldName property and
    ''' queries TableName for RelationField equal to that value: FieldName ClienteId holding 7 with
    ''' RelationField Id gives the filter Id=7. The first object found is assigned and True
    ''' returned; no relation or no rows gives False.
    ''' </summary>
    Public Function GetChieldObject(ByVal PropertyName As String) As Boolean
        Dim o As Reflection.PropertyInfo = Me.GetType.GetProperty(PropertyName)
        Dim properties() As Reflection.PropertyInfo = Me.GetType.GetProperties
        Dim attributes() As Object = o.GetCustomAttributes(False)
        For Each item As Object In attributes
            If TypeOf item Is dbRelation Then
                Dim chieldField As String = CType(item, dbRelation).FieldName
                Dim relationField As String = CType(item, dbRelation).RelationField
                Dim chieldProperty As Reflection.PropertyInfo
                chieldProperty = Me.GetType.GetProperty(chieldField)
                Dim Coll As dbCollection
                Coll = PribeVio.DataLayer.ExecuteQuery(relationField & "=" & chieldProperty.GetValue(Me, Nothing).ToString(), CType(item, dbRelation).TableName, o.PropertyType)
                If Not Coll Is Nothing Then
                    If Coll.Count > 0 Then
                        If Not Coll(0) Is Nothing Then
                            o.SetValue(Me, Coll(0), Nothing)
                            Return True
                        End If
                    End If
                End If
            End If
        Next
        Return False
    End Function
    Public Sub Save(Optional ByVal Tabela As String = "")
        Select Case Me.SaveStatus
            Case SaveMode.Insert
                PribeVio.DataLayer.Insert(Me, Tabela)
            Case SaveMode.Update
                PribeVio.DataLayer.Update(Me, Tabela)
        End Select
    End Sub
    Public Sub LoadByID(ByVal Value As Object)

    End Sub
End Class
