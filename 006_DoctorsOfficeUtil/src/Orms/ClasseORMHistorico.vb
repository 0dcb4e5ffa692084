' Declares the properties of a patient history entry, such as patient, consultation date,
' attribute and doctor codes. It exposes their names as strings through ObtemMembros, in
' declaration order.
Namespace Orms
Public Class ClasseORMHistorico
    Inherits ClasseORMBase

    Public Property CodPaciente As Integer
    Public Property DataConsulta As String
    Public Property Atributo As String
    Public Property Observacao As String
    Public Property PosicaoAtributo As String
    Public Property CodigoHistorico As String
    Public Property CodMedico As Short
    Public Property PosicaoAtributoHistorico As Byte
    Public Property PosicaoHistoricoDia As Byte
    Public Property Historico As String

    ''' <summary>
    ''' The default -1 returns all names; another index returns a one-element array, for example 9
    ''' gives {"Historico"}, and an index past the end raises IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional IdxMembro As Integer = -1) As String()
        Dim ListaMembros() As String =
            {
                "CodPaciente",
                "DataConsulta",
                "Atributo",
                "Observacao",
                "PosicaoAtributo",
                "CodigoHistorico",
                "CodMedico",
                "PosicaoAtributoHistorico",
                "PosicaoHistoricoDia",
                "Historico"
            }

        If IdxMembro = -1 Then
            Return ListaMembros
        End If

        Return New String() {ListaMembros(IdxMembro)}
    End Function

    Sub New()

    End Sub

    Sub New(r As DataRow)

    End Sub

    Sub New(obj As ClasseORMHistorico)

    End Sub

    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMHistorico)

    End Function
End Class
End Namespace
