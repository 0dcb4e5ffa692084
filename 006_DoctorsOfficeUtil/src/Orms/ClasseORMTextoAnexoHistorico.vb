' Maps rows with the columns CodPaciente, DataConsulta, Atributo, PosicaoHistorico and Texto into
' typed properties, following the same pattern as the other ORM classes. ObtemMembros names the
' five columns in property order, the DataRow constructor reads them, and ConverteDataTableToList
' builds one instance per row.
Imports PEUtil

Namespace Orms
Public Class ClasseORMTextoAnexoHistorico
    Inherits ClasseORMBase
    Implements IClasseORM

    Public Property CodPaciente As Int32
    Public Property DataConsulta As String
    Public Property Atributo As String
    Public Property PosicaoHistorico As String
    Public Property Texto As String

    ''' <summary>
    ''' -1 returns all five names. 0 to 4 returns one name, so 4 gives {"Texto"}. Any other index
    ''' throws.
    ''' </summary>
    Public Function ObtemMembros(Optional IdxMembro As Int32 = -1) As String() Implements IClasseORM.ObtemMembros
        Dim membros As String() = New String() _
            {"CodPaciente",
             "DataConsulta",
             "Atributo",
             "PosicaoHistorico",
             "Texto"}
        If IdxMembro = -1 Then Return membros
        Return New String() {membros(IdxMembro)}
    End Function

    Public Sub New()

    End Sub

    ''' <summary>
    ''' CodPaciente is the only numeric column, so it is the one place where DBNull throws. The
    ''' string columns turn DBNull into an empty string.
    ''' </summary>
    Public Sub New(r As DataRow)
        CodPaciente = Convert.ToInt32(r("CodPaciente"))
        DataConsulta = r("DataConsulta").ToString()
        Atributo = r("Atributo").ToString()
        PosicaoHistorico = r("PosicaoHistorico").ToString()
        Texto = r("Texto").ToString()
    End Sub

    Public Sub New(obj As ClasseORMTextoAnexoHistorico)
        CodPaciente = obj.CodPaciente
        DataConsulta = obj.DataConsulta
        Atributo = obj.Atributo
        PosicaoHistorico = obj.PosicaoHistorico
        Texto = obj.Texto
    End Sub

    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMTextoAnexoHistorico)
        Dim l As New List(Of ClasseORMTextoAnexoHistorico)
        For Each r As DataRow In dt.Rows
            Dim obj As New ClasseORMTextoAnexoHistorico(r)
            l.Add(obj)
        Next
        Return l
    End Function

End Class
End Namespace
