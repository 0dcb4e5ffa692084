' Turns database rows into typed value objects and exposes their member names in a fixed order.
' The DataRow constructor reads each property from the column of the same name.
' ConverteDataTableToList applies that constructor to every row of a DataTable, keeping row order.
' The copy constructor duplicates an instance field by field. ObtemMembros returns the property
' names in declaration order, the same names the DataRow constructor reads as columns.
Imports PribeVio.Generics

Namespace Orms
Public Class ClasseORMValor
    Inherits ClasseORMBase
    Implements IClasseORM

#Region "Propriedades"

    Public Property CodValorUnico As Int32
    Public Property CodAtributo As Int16
    Public Property CodValor As String
    Public Property Abreviatura As String
    Public Property Fonetico As String
    Public Property TeclaAtalho As String
    Public Property UsaAutoComplete As Int16
    Public Property Filler As String
    Public Property FillerInt As Int16
    Public Property Valor As String
#End Region
#Region "Metodos Interface"

    ''' <summary>
    ''' Passing -1 returns all ten names. Any other value is taken as a zero-based index and returns
    ''' a one-element array, so ObtemMembros(2) gives {"CodValor"}. An index of 10, or a negative
    ''' other than -1, throws IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional IdxMembro As Int32 = -1) As String() Implements IClasseORM.ObtemMembros
        Dim allMembers() As String = { _
                                        "CodValorUnico", _
                                        "CodAtributo", _
                                        "CodValor", _
                                        "Abreviatura", _
                                        "Fonetico", _
                                        "TeclaAtalho", _
                                        "UsaAutoComplete", _
                                        "Filler", _
                                        "FillerInt", _
                                        "Valor" _
                                        }

        If IdxMembro = -1 Then
            Return allMembers
        Else
            Return New String() {allMembers(IdxMembro)}
        End If
    End Function
#End Region
#Region "Construtores"

    Public Sub New()

    End Sub

    Public Sub New(ByVal r As DataRow)

        Me.CodValorUnico = Convert.ToInt32(r("CodValorUnico"))

        ' The column is read as Int32 and then narrowed to Int16. A value outside -32768..32767
        ' throws OverflowException, and DBNull throws InvalidCastException. The string columns
        ' instead turn DBNull into an empty string. UsaAutoComplete and FillerInt follow the same
        ' narrowing rule.
        Me.CodAtributo = CShort(Convert.ToInt32(r("CodAtributo")))

        Me.CodValor = r("CodValor").ToString()

        Me.Abreviatura = r("Abreviatura").ToString()

        Me.Fonetico = r("Fonetico").ToString()

        Me.TeclaAtalho = r("TeclaAtalho").ToString()

        Me.UsaAutoComplete = CShort(Convert.ToInt32(r("UsaAutoComplete")))

        Me.Filler = r("Filler").ToString()

        Me.FillerInt = CShort(Convert.ToInt32(r("FillerInt")))

        Me.Valor = r("Valor").ToString()

    End Sub
    Public Sub New(ByVal obj As ClasseORMValor)

        Me.CodValorUnico = obj.CodValorUnico

        Me.CodAtributo = obj.CodAtributo

        Me.CodValor = obj.CodValor

        Me.Abreviatura = obj.Abreviatura

        Me.Fonetico = obj.Fonetico

        Me.TeclaAtalho = obj.TeclaAtalho

        Me.UsaAutoComplete = obj.UsaAutoComplete

        Me.Filler = obj.Filler

        Me.FillerInt = obj.FillerInt

        Me.Valor = obj.Valor

    End Sub
#End Region
#Region "Converte Lista"

    ''' <summary>
    ''' An empty table yields an empty list. If any row fails conversion, the whole call throws and
    ''' no partial list is returned.
    ''' </summary>
    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMValor)
        Dim lst As List(Of ClasseORMValor) = New List(Of ClasseORMValor)

        For Each r As DataRow In dt.Rows
            Dim obj As ClasseORMValor = New ClasseORMValor(r)
            lst.Add(obj)
        Next

        Return lst
    End Function

#End Region
End Class
End Namespace
