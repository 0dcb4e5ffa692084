' Maps rows holding three integer identifiers or counters, a table name, four key strings and
' filler columns onto typed objects. The DataRow constructor reads each property from the column
' of the same name. ConverteDataTableToList builds one instance per row in table order. The copy
' constructor duplicates an existing instance. ObtemMembros lists the eleven property names in
' declaration order, matching the columns the DataRow constructor reads.
Imports PribeVio.Generics

Namespace Orms
Public Class ClasseORMVirtualTable
    Inherits ClasseORMBase
    Implements IClasseORM

#Region "Propriedades"

    Public Property IdSeq As Int32
    Public Property Tabela As String
    Public Property UltimoCodigo As Int32
    Public Property Chave1 As String
    Public Property Chave2 As String
    Public Property Chave3 As String
    Public Property Chave4 As String
    Public Property FillerStr As String
    Public Property FillerInt1 As Int32
    Public Property FillerInt2 As Int32
    Public Property FillerInt3 As Int32

#End Region
#Region "Metodos Interface"

    ''' <summary>
    ''' -1 returns all eleven names, and any other value returns only the name at that zero-based
    ''' index. For example, 2 gives {"UltimoCodigo"}, while 11 or any negative other than -1 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional IdxMembro As Int32 = -1) As String() Implements IClasseORM.ObtemMembros
        Dim allMembers() As String = { _
                                        "IdSeq", _
                                        "Tabela", _
                                        "UltimoCodigo", _
                                        "Chave1", _
                                        "Chave2", _
                                        "Chave3", _
                                        "Chave4", _
                                        "FillerStr", _
                                        "FillerInt1", _
                                        "FillerInt2", _
                                        "FillerInt3" _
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
    ''' <summary>
    ''' Integer columns go through Convert.ToInt32, so DBNull in IdSeq, UltimoCodigo or any
    ''' FillerInt column throws InvalidCastException. String columns become empty strings on DBNull,
    ''' and a missing column throws ArgumentException.
    ''' </summary>
    Public Sub New(ByVal r As DataRow)

        Me.IdSeq = Convert.ToInt32(r("IdSeq"))

        Me.Tabela = r("Tabela").ToString()

        Me.UltimoCodigo = Convert.ToInt32(r("UltimoCodigo"))

        Me.Chave1 = r("Chave1").ToString()

        Me.Chave2 = r("Chave2").ToString()

        Me.Chave3 = r("Chave3").ToString()

        Me.Chave4 = r("Chave4").ToString()

        Me.FillerStr = r("FillerStr").ToString()

        Me.FillerInt1 = Convert.ToInt32(r("FillerInt1"))

        Me.FillerInt2 = Convert.ToInt32(r("FillerInt2"))

        Me.FillerInt3 = Convert.ToInt32(r("FillerInt3"))

    End Sub
    ''' <summary>
    ''' Every member is an Int32 or an immutable string, so after copying, changing a property on
    ''' one instance does not affect the other. Passing Nothing throws NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal obj As ClasseORMVirtualTable)

        Me.IdSeq = obj.IdSeq

        Me.Tabela = obj.Tabela

        Me.UltimoCodigo = obj.UltimoCodigo

        Me.Chave1 = obj.Chave1

        Me.Chave2 = obj.Chave2

        Me.Chave3 = obj.Chave3

        Me.Chave4 = obj.Chave4

        Me.FillerStr = obj.FillerStr

        Me.FillerInt1 = obj.FillerInt1

        Me.FillerInt2 = obj.FillerInt2

        Me.FillerInt3 = obj.FillerInt3

    End Sub
#End Region
#Region "Converte Lista"

    ''' <summary>
    ''' Reads no state of the instance it is called on, so an instance made with New() works as the
    ''' converter. A single bad row aborts the conversion.
    ''' </summary>
    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMVirtualTable)
        Dim lst As List(Of ClasseORMVirtualTable) = New List(Of ClasseORMVirtualTable)

        For Each r As DataRow In dt.Rows
            Dim obj As ClasseORMVirtualTable = New ClasseORMVirtualTable(r)
            lst.Add(obj)
        Next

        Return lst
    End Function

#End Region
End Class
End Namespace
