' Turns rows of a patient-data table into ClasseORMDadosPaciente objects, pairing each property
' with a column of the same name. ObtemMembros lists those twelve names in declaration order, the
' DataRow constructor reads them, and ConverteDataTableToList applies that constructor to each
' row. The copy constructor duplicates an existing instance property by property.
Imports System.Data

Namespace Orms
    Public Class ClasseORMDadosPaciente
        Inherits ClasseORMBase
        Implements IClasseORM

#Region "Atributos públicos acessíveis via get/set"
        Public Property CodDadoPaciente As Integer

        Public Property CodPaciente() As Integer

        Public Property Tipo() As Integer

        Public Property Usuario() As String

        Public Property Data() As String

        Public Property Hora() As String

        Public Property Status() As Integer

        Public Property Info() As String

        Public Property FillerInt() As Integer

        Public Property FillerStr() As String

        Public Property Atributo() As String

        Public Property Valor() As String
#End Region

        ''' <summary>
        ''' With the default -1, all twelve names come back. Index 10 returns {"Atributo"}, and any
        ''' index outside 0 to 11 throws IndexOutOfRangeException.
        ''' </summary>
        Public Function ObtemMembros(Optional IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
            Dim Membros() As String = {"CodDadoPaciente", "CodPaciente", "Tipo", "Usuario", "Data", "Hora", "Status", "Info", "FillerInt", "FillerStr", "Atributo", "Valor"}
            If IdxMembro = -1 Then
                Return Membros
            Else
                Return {Membros(IdxMembro)}
            End If
        End Function

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Data and Hora are kept as the cell's ToString text, so their format depends on the
        ''' column's type and the current culture. The five integer columns go through
        ''' Convert.ToInt32 and throw InvalidCastException on a null cell.
        ''' </summary>
        Public Sub New(r As DataRow)
            Me.CodDadoPaciente = Convert.ToInt32(r("CodDadoPaciente"))
            Me.CodPaciente = Convert.ToInt32(r("CodPaciente"))
            Me.Tipo = Convert.ToInt32(r("Tipo"))
            Me.Usuario = r("Usuario").ToString()
            Me.Data = r("Data").ToString()
            Me.Hora = r("Hora").ToString()
            Me.Status = Convert.ToInt32(r("Status"))
            Me.Info = r("Info").ToString()
            Me.FillerInt = Convert.ToInt32(r("FillerInt"))
            Me.FillerStr = r("FillerStr").ToString()
            Me.Atributo = r("Atributo").ToString()
            Me.Valor = r("Valor").ToString()
        End Sub

        ''' <summary>
        ''' Needs a non-null obj. All twelve properties are copied, so a new property must also be
        ''' added here.
        ''' </summary>
        Public Sub New(obj As ClasseORMDadosPaciente)
            Me.CodDadoPaciente = obj.CodDadoPaciente
            Me.CodPaciente = obj.CodPaciente
            Me.Tipo = obj.Tipo
            Me.Usuario = obj.Usuario
            Me.Data = obj.Data
            Me.Hora = obj.Hora
            Me.Status = obj.Status
            Me.Info = obj.Info
            Me.FillerInt = obj.FillerInt
            Me.FillerStr = obj.FillerStr
            Me.Atributo = obj.Atributo
            Me.Valor = obj.Valor
        End Sub

        ''' <summary>
        ''' An empty table gives an empty list. Row order is preserved, and one failing row stops
        ''' the whole conversion.
        ''' </summary>
        Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMDadosPaciente)
            Dim lista As List(Of ClasseORMDadosPaciente) = New List(Of ClasseORMDadosPaciente)
            For Each r As DataRow In dt.Rows
                Dim obj As ClasseORMDadosPaciente = New ClasseORMDadosPaciente(r)
                lista.Add(obj)
            Next

            Return lista
        End Function
    End Class
End Namespace
