Imports System.Web
Imports PribeVio

Namespace Orms
    Public Class ClasseORMFluxoZap
        Inherits ClasseORMBase
        Implements IClasseORM

        Public Property Fone As String
        Public Property Atributo As String
        Public Property Tipo As String
        Public Property FillerInt As Integer
        Public Property Filler As String
        Public Property Valor As String

        ''' <summary>
        ''' The default -1 returns all six names in order. Index 5 gives {"Valor"}, and any index
        ''' outside -1..5 throws IndexOutOfRangeException.
        ''' </summary>
        Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros

            Dim ao_membros As String() = {
                "Fone",
                "Atributo",
                "Tipo",
                "FillerInt",
                "Filler",
                "Valor"
                }

            If (IdxMembro = -1) Then
                Return ao_membros
            End If

            Return {ao_membros(IdxMembro)}

        End Function

        Public Sub New()

        End Sub

        ''' <summary>
        ''' A missing column throws ArgumentException. A DBNull in FillerInt throws
        ''' InvalidCastException, while a DBNull in the text columns becomes an empty string.
        ''' </summary>
        Public Sub New(ByVal r As DataRow)

            Fone = r("Fone").ToString()
            Atributo = r("Atributo").ToString()
            Tipo = r("Tipo").ToString()
            FillerInt = Convert.ToInt32(r("FillerInt"))
            Filler = r("Filler").ToString()
            Valor = r("Valor").ToString()

        End Sub

        Public Sub New(ByVal obj As ClasseORMFluxoZap)

            Fone = obj.Fone
            Atributo = obj.Atributo
            Tipo = obj.Tipo
            FillerInt = obj.FillerInt
            Filler = obj.Filler
            Valor = obj.Valor

        End Sub

        ''' <summary>
        ''' Uses no instance state and keeps the table's row order. The first failing row aborts the
        ''' whole conversion.
        ''' </summary>
        Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMFluxoZap)
            Dim ao_return As New List(Of ClasseORMFluxoZap)
            For Each r As DataRow In dt.Rows
                Dim o As New ClasseORMFluxoZap(r)
                ao_return.Add(o)
            Next
            Return ao_return
        End Function

    End Class
End Namespace
