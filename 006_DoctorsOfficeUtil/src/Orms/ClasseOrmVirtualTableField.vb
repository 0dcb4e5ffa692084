' Maps rows that tie a field name, a field type, a key value and a value to a table id and a
' record id onto typed objects. Each property is read from the column of the same name, and
' ConverteDataTableToList does this for every row in order. ObtemMembros returns the seven
' property names in declaration order.
Imports PribeVio.Generics

Namespace Orms
Public Class ClasseORMVirtualTableField
    Inherits ClasseORMBase
    Implements IClasseORM

#Region "Propriedades"

    Public Property IdSeq As Int32
    Public Property IdTabelaVirtual As Int32
    Public Property IdRegistro As Int32
    Public Property TipoCampo As String
    Public Property Campo As String
    Public Property ValorChave As String
    Public Property Valor As String

#End Region
#Region "Metodos Interface"

    ''' <summary>
    ''' -1 returns all seven names, and any other value returns only the name at that zero-based
    ''' index. For example, 3 gives {"TipoCampo"}, while 7 or above throws IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional IdxMembro As Int32 = -1) As String() Implements IClasseORM.ObtemMembros
        Dim allMembers() As String = { _
                                        "IdSeq", _
                                        "IdTabelaVirtual", _
                                        "IdRegistro", _
                                        "TipoCampo", _
                                        "Campo", _
                                        "ValorChave", _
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
    ''' <summary>
    ''' The three integer columns throw InvalidCastException on DBNull. The text columns, including
    ''' Valor, come back as empty strings on DBNull, so a null and an empty value cannot be told
    ''' apart afterwards.
    ''' </summary>
    Public Sub New(ByVal r As DataRow)

        Me.IdSeq = Convert.ToInt32(r("IdSeq"))

        Me.IdTabelaVirtual = Convert.ToInt32(r("IdTabelaVirtual"))

        Me.IdRegistro = Convert.ToInt32(r("IdRegistro"))

        Me.TipoCampo = r("TipoCampo").ToString()

        Me.Campo = r("Campo").ToString()

        Me.ValorChave = r("ValorChave").ToString()

        Me.Valor = r("Valor").ToString()

    End Sub
    Public Sub New(ByVal obj As ClasseORMVirtualTableField)

        Me.IdSeq = obj.IdSeq

        Me.IdTabelaVirtual = obj.IdTabelaVirtual

        Me.IdRegistro = obj.IdRegistro

        Me.TipoCampo = obj.TipoCampo

        Me.Campo = obj.Campo

        Me.ValorChave = obj.ValorChave

        Me.Valor = obj.Valor

    End Sub
#End Region
#Region "Converte Lista"

    ''' <summary>
    ''' Result order follows dt.Rows, and an empty table gives an empty list.
    ''' </summary>
    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMVirtualTableField)
        Dim lst As List(Of ClasseORMVirtualTableField) = New List(Of ClasseORMVirtualTableField)

        For Each r As DataRow In dt.Rows
            Dim obj As ClasseORMVirtualTableField = New ClasseORMVirtualTableField(r)
            lst.Add(obj)
        Next

        Return lst
    End Function

#End Region
End Class
End Namespace
