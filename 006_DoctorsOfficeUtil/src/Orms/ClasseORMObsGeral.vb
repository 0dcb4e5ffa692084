' Converts rows of a notes table into typed records and can duplicate a record. ObtemMembros lists
' the five columns in the order the DataRow constructor reads them. ConverteDataTableToList
' applies that constructor to each row.
Namespace Orms
Public Class ClasseORMObsGeral
    Inherits ClasseORMBase
    Public Property CodObs As Integer
    Public Property TipoObs As String
    Public Property UltimaAlteracao As String
    Public Property Filler As String
    Public Property Obs As String


    ''' <summary>
    ''' -1 returns all five names. Index 4 returns {"Obs"}, and anything below -1 or above 4 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional ByVal IdxMembro As Int32 = -1) As String()
        Dim AllMembros() As String = {"CodObs", "TipoObs", "UltimaAlteracao", "Filler", "Obs"}
        If IdxMembro = -1 Then Return AllMembros

        Return {AllMembros(IdxMembro)}
    End Function

    Public Sub New()

    End Sub
    
    ''' <summary>
    ''' CodObs must be a non-null integer or Convert.ToInt32 throws. The other columns turn DBNull
    ''' into an empty string.
    ''' </summary>
    Public Sub New(ByVal r As DataRow)
        Me.CodObs = Convert.ToInt32(r("CodObs"))
        Me.TipoObs = r("TipoObs").ToString()
        Me.UltimaAlteracao = r("UltimaAlteracao").ToString()
        Me.Filler = r("Filler").ToString()
        Me.Obs = r("Obs").ToString()
    End Sub

    Public Sub New(ByVal obj As ClasseORMObsGeral)
        Me.CodObs = obj.CodObs
        Me.TipoObs = obj.TipoObs
        Me.UltimaAlteracao = obj.UltimaAlteracao
        Me.Filler = obj.Filler
        Me.Obs = obj.Obs
    End Sub

    Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMObsGeral)
        Dim ListTables As New List(Of ClasseORMObsGeral)
        For Each r As DataRow In dt.Rows
            Dim t As New ClasseORMObsGeral(r)
            ListTables.Add(t)
        Next

        Return ListTables
    End Function

End Class
End Namespace
