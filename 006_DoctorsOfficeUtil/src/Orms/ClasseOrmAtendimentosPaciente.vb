' Maps a ten-column table onto typed properties. ObtemMembros gives the column names in property
' order, the DataRow constructor reads each of those columns by name, and ConverteDataTableToList
' runs that constructor once per row. The copy constructor duplicates an instance field by field.
Namespace Orms
Public Class ClasseORMAtendimentosPaciente
    Inherits ClasseORMBase

    Public Property CodAtendPaciente As Integer
    Public Property TipoVinculo As String
    Public Property CodItemVinculo As Integer
    Public Property CodTipoAtendimento As Integer
    Public Property CodPaciente As Integer
    Public Property DataAtendimento As String
    Public Property CodConvenio As Integer
    Public Property Medico As String
    Public Property Filler As String
    Public Property Filler2 As Integer

    ''' <summary>
    ''' The default -1 returns all ten names; any other value returns a one-element array, e.g. 2
    ''' gives {"CodItemVinculo"}, and a value outside 0 to 9 throws IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String()
        Dim vet As String() = {"CodAtendPaciente", _
                               "TipoVinculo", _
                               "CodItemVinculo", _
                               "CodTipoAtendimento", _
                               "CodPaciente", _
                               "DataAtendimento", _
                               "CodConvenio", _
                               "Medico", _
                               "Filler", _
                               "Filler2"}
        If IdxMembro = -1 Then Return vet Else Return New String() {vet(IdxMembro)}
    End Function

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each column must exist in the row or the lookup throws; DBNull in an integer column makes
    ''' Convert.ToInt32 throw, while DBNull in a text column becomes an empty string.
    ''' </summary>
    Public Sub New(ByVal r As DataRow)
        CodAtendPaciente = Convert.ToInt32(r("CodAtendPaciente"))
        TipoVinculo = r("TipoVinculo").ToString()
        CodItemVinculo = Convert.ToInt32(r("CodItemVinculo"))
        CodTipoAtendimento = Convert.ToInt32(r("CodTipoAtendimento"))
        CodPaciente = Convert.ToInt32(r("CodPaciente"))
        DataAtendimento = r("DataAtendimento").ToString()
        CodConvenio = Convert.ToInt32(r("CodConvenio"))
        Medico = r("Medico").ToString()
        Filler = r("Filler").ToString()
        Filler2 = Convert.ToInt32(r("Filler2"))
    End Sub

    Public Sub New(ByVal obj As ClasseORMAtendimentosPaciente)
        Me.CodAtendPaciente = obj.CodAtendPaciente
        Me.TipoVinculo = obj.TipoVinculo
        Me.CodItemVinculo = obj.CodItemVinculo
        Me.CodTipoAtendimento = obj.CodTipoAtendimento
        Me.CodPaciente = obj.CodPaciente
        Me.DataAtendimento = obj.DataAtendimento
        Me.CodConvenio = obj.CodConvenio
        Me.Medico = obj.Medico
        Me.Filler = obj.Filler
        Me.Filler2 = obj.Filler2
    End Sub

    ''' <summary>
    ''' Reads nothing from the instance it is called on; objects follow table row order, and an
    ''' empty table yields an empty list.
    ''' </summary>
    Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMAtendimentosPaciente)
        Dim lst As New List(Of ClasseORMAtendimentosPaciente)
        For Each r As DataRow In dt.Rows
            Dim obj As New ClasseORMAtendimentosPaciente(r)
            lst.Add(obj)
        Next
        Return lst
    End Function

End Class
End Namespace
