' Maps an observation row to an object and converts a whole DataTable into a list in row order.
' Several column names differ from the property names they fill.
Imports CALROLIA.Model.Util

Namespace CALROLIA.Model
Public Class mdlObsGeral
    Inherits mdlBase
    Implements ImdlDoctors(Of mdlObsGeral)

#Region "Atributos"
    Public Property CodObsGeral As Integer
    Public Property Tipo As String
    Public Property UltimaAlteracao As String
    Public Property Filler As String
    Public Property Observacao As String

#End Region

#Region "Construtores"

    Public Sub New()

    End Sub

    Public Sub New(r As DataRow)
        ' The columns CodObs, TipoObs and Obs fill CodObsGeral, Tipo and Observacao.
        CodObsGeral = Convert.ToInt32(r("CodObs"))
        Tipo = r("TipoObs").ToString().Trim()
        UltimaAlteracao = r("UltimaAlteracao").ToString().Trim
        Filler = r("Filler").ToString().Trim()
        ' Unlike the other text fields, the observation text is not trimmed, so its leading and
        ' trailing whitespace is kept.
        Observacao = r("Obs").ToString
    End Sub

#End Region

    Public Function ConverteDataTableToList(ByVal dt As System.Data.DataTable) As System.Collections.Generic.List(Of mdlObsGeral) Implements ImdlDoctors(Of mdlObsGeral).ConverteDataTableToList
        Dim lstUsuario As New List(Of mdlObsGeral)
        ' An empty table gives an empty list.
        For Each row As DataRow In dt.Rows
            Dim Usu = New mdlObsGeral(row)
            lstUsuario.Add(Usu)
        Next
        Return lstUsuario
    End Function

End Class
End Namespace
