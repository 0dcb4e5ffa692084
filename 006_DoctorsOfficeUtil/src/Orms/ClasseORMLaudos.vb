' Turns rows of a DataTable into typed records and can copy an existing record field by field.
' ObtemMembros returns the column names in the order the DataRow constructor reads them.
' ConverteDataTableToList passes each row through that constructor.
Namespace Orms
Public Class ClasseORMLaudos
    Inherits ClasseORMBase
    Public Property CodLaudo As Integer
    Public Property CodExamePaciente As Integer
    Public Property DataConsulta As String
    Public Property CodPaciente As Integer
    Public Property CodProcedimento As Short
    Public Property TipoResultado As String
    Public Property Status As Short
    Public Property DataHoraAlteracao As String
    Public Property Filler As String
    Public Property Laudo As String


    ''' <summary>
    ''' An index of -1 returns every name. Any other index returns a one-element array: 2 gives
    ''' {"DataConsulta"}, and an index below -1 or above 9 throws IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional ByVal IdxMembro As Int32 = -1) As String()
        Dim AllMembros() As String = {"CodLaudo", "CodExamePaciente", "DataConsulta", "CodPaciente", "CodProcedimento", "TipoResultado", "Status", "DataHoraAlteracao", "Filler", "Laudo"}
        If IdxMembro = -1 Then Return AllMembros

        Return {AllMembros(IdxMembro)}
    End Function

    Public Sub New()

    End Sub
    
    ''' <summary>
    ''' A missing column throws ArgumentException. A DBNull in an integer column makes
    ''' Convert.ToInt32 throw, while a DBNull text column becomes an empty string.
    ''' </summary>
    Public Sub New(ByVal r As DataRow)
        Me.CodLaudo = Convert.ToInt32(r("CodLaudo"))
        Me.CodExamePaciente = Convert.ToInt32(r("CodExamePaciente"))
        Me.DataConsulta = r("DataConsulta").ToString()
        Me.CodPaciente = Convert.ToInt32(r("CodPaciente"))
        ' The Int32 result is narrowed into a Short here, so a value outside -32768 to 32767
        ' throws OverflowException; Status has the same limit.
        Me.CodProcedimento = Convert.ToInt32(r("CodProcedimento"))
        Me.TipoResultado = r("TipoResultado").ToString()
        Me.Status = Convert.ToInt32(r("Status"))
        Me.DataHoraAlteracao = r("DataHoraAlteracao").ToString()
        Me.Filler = r("Filler").ToString()
        Me.Laudo = r("Laudo").ToString()
    End Sub

    Public Sub New(ByVal obj As ClasseORMLaudos)
        Me.CodLaudo = obj.CodLaudo
        Me.CodExamePaciente = obj.CodExamePaciente
        Me.DataConsulta = obj.DataConsulta
        Me.CodPaciente = obj.CodPaciente
        Me.CodProcedimento = obj.CodProcedimento
        Me.TipoResultado = obj.TipoResultado
        Me.Status = obj.Status
        Me.DataHoraAlteracao = obj.DataHoraAlteracao
        Me.Filler = obj.Filler
        Me.Laudo = obj.Laudo
    End Sub

    ''' <summary>
    ''' Reads no instance state, so any instance, even an empty one, can do the conversion. The list
    ''' keeps the table's row order, and an empty table gives an empty list.
    ''' </summary>
    Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMLaudos)
        Dim ListTables As New List(Of ClasseORMLaudos)
        For Each r As DataRow In dt.Rows
            Dim t As New ClasseORMLaudos(r)
            ListTables.Add(t)
        Next

        Return ListTables
    End Function

End Class
End Namespace
