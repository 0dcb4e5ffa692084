' Holds one row of the clinic table as typed properties, following the same pattern as the other
' ORM classes. ObtemMembros provides the name list, and there is a DataRow constructor, a copy
' constructor and a table-to-list converter that calls the DataRow constructor for each row.
Imports System.Data

Namespace Orms
    Public Class ClasseORMClinica
        Inherits ClasseORMBase
        Implements IClasseORM

#Region "Atributos públicos acessíveis via get/set"
        Public Property CodPaciente As Integer

        Public Property Formato() As String

        Public Property Atributo() As String

        Public Property CodMedico() As Short

        Public Property DataConsulta() As String

        Public Property Observacao() As String

        Public Property Historico() As String
#End Region

        ''' <summary>
        ''' Index -1 returns all seven names, 6 returns {"Historico"}, and 7 or more throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Public Function ObtemMembros(Optional IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
            Dim Membros() As String = {"CodPaciente", "Formato", "Atributo", "CodMedico", "DataConsulta", "Observacao", "Historico"}
            If IdxMembro = -1 Then
                Return Membros
            Else
                Return {Membros(IdxMembro)}
            End If
        End Function

        Public Sub New()
        End Sub

        Public Sub New(r As DataRow)
            Me.CodPaciente = Convert.ToInt32(r("CodPaciente"))
            Me.Formato = r("Formato").ToString()
            Me.Atributo = r("Atributo").ToString()
            ' The value is read as Integer and then narrowed with CShort. A stored 40000 passes
            ' Convert.ToInt32 but raises OverflowException here, because Short stops at 32767.
            Me.CodMedico = CShort(Convert.ToInt32(r("CodMedico")))
            Me.DataConsulta = r("DataConsulta").ToString()
            Me.Observacao = r("Observacao").ToString()
            Me.Historico = r("Historico").ToString()
        End Sub

        Public Sub New(obj As ClasseORMClinica)
            Me.CodPaciente = obj.CodPaciente
            Me.Formato = obj.Formato
            Me.Atributo = obj.Atributo
            Me.CodMedico = obj.CodMedico
            Me.DataConsulta = obj.DataConsulta
            Me.Observacao = obj.Observacao
            Me.Historico = obj.Historico
        End Sub

        ''' <summary>
        ''' Produces one object per row, in row order. A null CodPaciente or CodMedico cell throws
        ''' InvalidCastException, and then no list is returned.
        ''' </summary>
        Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMClinica)
            Dim lista As List(Of ClasseORMClinica) = New List(Of ClasseORMClinica)
            For Each r As DataRow In dt.Rows
                Dim obj As ClasseORMClinica = New ClasseORMClinica(r)
                lista.Add(obj)
            Next

            Return lista
        End Function
    End Class
End Namespace
