' Holds one record of 22 typed fields read from a DataRow, copied from another record or built in
' bulk from a DataTable. The property list, the name array in ObtemMembros and the column names
' read by the DataRow constructor share one order and one set of names, so adding or renaming a
' column means changing all three. ConverteDataTableToList creates one object per row through the
' DataRow constructor. The copy constructor clones an existing object field by field.
Option Explicit On

Namespace Orms

Public Class ClasseORMVisitas
    Inherits ClasseORMBase
    Implements IClasseORM

    ''' <summary>
    ''' Returns all 22 column names in property order when IdxMembro is -1. Otherwise it returns a
    ''' one-element array with the name at that zero-based index, so 9 gives {"ValorTotal"}. Any
    ''' other index outside 0 to 21 raises IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros

        Dim membros As String() = {"CodPaciente", "DataConsulta", "CodConvenio", "CodConsulta", _
                                    "CodMedico", "HoraConsulta", "DeveGuia", "TipoConsulta", "Guia", _
                                    "ValorTotal", "ValorPago", "Atendente", "Tipo", "Autorizado", _
                                    "HoraAtendimento", "HoraMarcada", "DataEntrega", "UsrInsercao", _
                                    "CodCabDespesa", "DtInsercao", "CodObservacao", "VersaoSincronismo"}

        If IdxMembro = -1 Then
            Return membros
        Else
            Return New String() {membros(IdxMembro)}
        End If

    End Function

    Public Property CodPaciente As Integer
    Public Property DataConsulta As String
    Public Property CodConvenio As Short
    Public Property CodConsulta As Short
    Public Property CodMedico As Short
    Public Property HoraConsulta As String
    Public Property DeveGuia As String
    Public Property TipoConsulta As String
    Public Property Guia As String
    Public Property ValorTotal As Single
    Public Property ValorPago As Single
    Public Property Atendente As String
    Public Property Tipo As String
    Public Property Autorizado As String
    Public Property HoraAtendimento As String
    Public Property HoraMarcada As String
    Public Property DataEntrega As String
    Public Property UsrInsercao As String
    Public Property CodCabDespesa As Integer
    Public Property DtInsercao As Integer
    Public Property CodObservacao As Integer
    Public Property VersaoSincronismo As Short

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads each column by name, so the row's table must have every one of these columns. Text
    ''' fields use ToString, so a DBNull cell becomes an empty string. Numeric fields go through
    ''' Convert, which throws on DBNull. Short properties receive Int32 values, so anything outside
    ''' -32768 to 32767 raises OverflowException when assigned.
    ''' </summary>
    Public Sub New(r As DataRow)
        Me.CodPaciente = Convert.ToInt32(r("CodPaciente"))
        Me.DataConsulta = r("DataConsulta").ToString
        Me.CodConvenio = Convert.ToInt32(r("CodConvenio"))
        Me.CodConsulta = Convert.ToInt32(r("CodConsulta"))
        Me.CodMedico = Convert.ToInt32(r("CodMedico"))
        Me.HoraConsulta = r("HoraConsulta").ToString
        Me.DeveGuia = r("DeveGuia").ToString
        Me.TipoConsulta = r("TipoConsulta").ToString
        Me.Guia = r("Guia").ToString
        Me.ValorTotal = Convert.ToSingle(r("ValorTotal"))
        Me.ValorPago = Convert.ToSingle(r("ValorPago"))
        Me.Atendente = r("Atendente").ToString
        Me.Tipo = r("Tipo").ToString
        Me.Autorizado = r("Autorizado").ToString
        Me.HoraAtendimento = r("HoraAtendimento").ToString
        Me.HoraMarcada = r("HoraMarcada").ToString
        Me.DataEntrega = r("DataEntrega").ToString
        Me.UsrInsercao = r("UsrInsercao").ToString
        Me.CodCabDespesa = Convert.ToInt32(r("CodCabDespesa"))
        Me.DtInsercao = Convert.ToInt32(r("DtInsercao"))
        Me.CodObservacao = Convert.ToInt32(r("CodObservacao"))
        Me.VersaoSincronismo = Convert.ToInt32(r("VersaoSincronismo"))
    End Sub

    ''' <summary>
    ''' Copies every property from obj. All of them are value types or strings, so the new object
    ''' shares no mutable state with the source.
    ''' </summary>
    Public Sub New(obj As ClasseORMVisitas)
        Me.CodPaciente = obj.CodPaciente
        Me.DataConsulta = obj.DataConsulta
        Me.CodConvenio = obj.CodConvenio
        Me.CodConsulta = obj.CodConsulta
        Me.CodMedico = obj.CodMedico
        Me.HoraConsulta = obj.HoraConsulta
        Me.DeveGuia = obj.DeveGuia
        Me.TipoConsulta = obj.TipoConsulta
        Me.Guia = obj.Guia
        Me.ValorTotal = obj.ValorTotal
        Me.ValorPago = obj.ValorPago
        Me.Atendente = obj.Atendente
        Me.Tipo = obj.Tipo
        Me.Autorizado = obj.Autorizado
        Me.HoraAtendimento = obj.HoraAtendimento
        Me.HoraMarcada = obj.HoraMarcada
        Me.DataEntrega = obj.DataEntrega
        Me.UsrInsercao = obj.UsrInsercao
        Me.CodCabDespesa = obj.CodCabDespesa
        Me.DtInsercao = obj.DtInsercao
        Me.CodObservacao = obj.CodObservacao
        Me.VersaoSincronismo = obj.VersaoSincronismo
    End Sub

    ''' <summary>
    ''' Builds one object per row in the table's row order, and an empty table gives an empty list.
    ''' A row that fails in the DataRow constructor aborts the whole call. The instance's own fields
    ''' are not used.
    ''' </summary>
    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMVisitas)
        Dim l As List(Of ClasseORMVisitas) = New List(Of ClasseORMVisitas)

        For Each r As DataRow In dt.Rows
            Dim orm As ClasseORMVisitas = New ClasseORMVisitas(r)
            l.Add(orm)
        Next

        Return l
    End Function

End Class

End Namespace
