' Maps a patient-exam record between a DataRow and typed properties, and lists the property names
' as strings. A row enters through the DataRow constructor, and ConverteDataTableToList applies
' that constructor to each row of a table in order. The copy constructor duplicates an existing
' instance. ObtemMembros returns the names either all at once or one at a time through an index.
Namespace Orms
Public Class ClasseORMExamesPaciente
    Inherits ClasseORMBase

    Public Property CodExamePaciente As Integer
    Public Property CodCabLaudo As Integer
    Public Property CodPaciente As Integer
    Public Property DataConsulta As String
    Public Property CodProcedimento As Short
    Public Property Estado As Short
    Public Property Tipo As String
    Public Property DataHoraAlteracao As String
    Public Property CodAnexo As Integer
    Public Property Filler As String

    ''' <summary>
    ''' Passing -1 (the default) returns the whole name array; any other value returns a one-element
    ''' array, for example 2 gives {"CodPaciente"}, and an index outside the array raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional IdxMembro As Integer = -1) As String()
        Dim ListaMembros() As String =
            {
                "CodExamePaciente",
                "CodCabLaudo",
                "CodPaciente",
                "DataConsulta",
                "CodProcedimento",
                "Estado",
                "Tipo",
                "DataHoraAlteracao",
                "Filler"
            }

        If IdxMembro = -1 Then
            Return ListaMembros
        End If

        Return New String() {ListaMembros(IdxMembro)}
    End Function

    Sub New()

    End Sub

    ''' <summary>
    ''' Numeric columns go through Convert.ToInt32, so a DBNull value throws, while text columns use
    ''' ToString, so DBNull becomes an empty string.
    ''' </summary>
    Sub New(r As DataRow)
        CodExamePaciente = Convert.ToInt32(r("CodExamePaciente"))
        CodCabLaudo = Convert.ToInt32(r("CodCabLaudo"))
        CodPaciente = Convert.ToInt32(r("CodPaciente"))
        DataConsulta = r("DataConsulta").ToString
        CodProcedimento = Convert.ToInt32(r("CodProcedimento"))
        Estado = Convert.ToInt32(r("Estado"))
        Tipo = r("Tipo").ToString
        DataHoraAlteracao = r("DataHoraAlteracao").ToString
        Filler = r("Filler").ToString
    End Sub

    Sub New(obj As ClasseORMExamesPaciente)
        CodExamePaciente = obj.CodExamePaciente
        CodCabLaudo = obj.CodCabLaudo
        CodPaciente = obj.CodPaciente
        DataConsulta = obj.DataConsulta
        CodProcedimento = obj.CodProcedimento
        Estado = obj.Estado
        Tipo = obj.Tipo
        DataHoraAlteracao = obj.DataHoraAlteracao
        Filler = obj.Filler
    End Sub

    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMExamesPaciente)
        Dim recs As New List(Of ClasseORMExamesPaciente)

        Dim t As ClasseORMExamesPaciente
        For Each r As DataRow In dt.Rows
            t = New ClasseORMExamesPaciente(r)
            recs.Add(t)
        Next

        Return recs
    End Function
End Class
End Namespace
