' Maps a medication-info record of three columns between a DataTable row and a typed object,
' following the same pattern as the other ORM classes: ObtemMembros lists the column names, the
' DataRow constructor reads them, and ConverteDataTableToList applies that constructor to every
' row.
Imports System.Collections.Generic
Imports PribeVio

Namespace Orms
Public Class ClasseORMInfoMed
    Inherits ClasseORMBase
    Implements DoctorsOffice.Util.Orms.IClasseORM
    Public Property CodMedicamento As Short
    Public Property Tipo As Short
    Public Property Descricao As String

    Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
        Dim v() As String = {"CodMedicamento", "Tipo", "Descricao"}
        If IdxMembro = -1 Then
            Return v
        Else
            ' Valid indexes are 0..2; anything else besides -1 throws IndexOutOfRangeException.
            Return New String() {v(IdxMembro)}
        End If
    End Function

    Public Sub New()

    End Sub

    Public Function ConverteDataTableToList(dt As DataTable) As List(Of DoctorsOffice.Util.Orms.ClasseORMInfoMed)
        Dim lst As New List(Of DoctorsOffice.Util.Orms.ClasseORMInfoMed)
        For Each dr As DataRow In dt.Rows
            Dim obj As New DoctorsOffice.Util.Orms.ClasseORMInfoMed(dr)
            lst.Add(obj)
        Next
        Return lst
    End Function
    Public Sub New(ByVal r As DataRow)
        ' Convert.ToInt32 yields an Integer that is narrowed to Short on assignment, so a stored
        ' value outside -32768..32767 throws OverflowException here.
        Me.CodMedicamento = Convert.ToInt32(r("CodMedicamento"))
        Me.Tipo = Convert.ToInt32(r("Tipo"))
        Me.Descricao = r("Descricao").ToString
    End Sub
    Public Sub New(ByVal obj As DoctorsOffice.Util.Orms.ClasseORMInfoMed)
        Me.CodMedicamento = obj.CodMedicamento
        Me.Tipo = obj.Tipo
        Me.Descricao = obj.Descricao
    End Sub

End Class
End Namespace
