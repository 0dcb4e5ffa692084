' Maps rows carrying a table id, a record id, four key values, insertion and change stamps and a
' filler column onto typed objects. Each property is read from the column of the same name.
' ConverteDataTableToList repeats that for every row of a DataTable, and the copy constructor
' clones an instance. ObtemMembros yields the fourteen property names in the order they are
' declared, which is also the order the constructors assign them.
Imports PribeVio.Generics

Namespace Orms
Public Class ClasseORMVirtualTableRecord
    Inherits ClasseORMBase
    Implements IClasseORM

#Region "Propriedades"

    Public Property IdSeq As Int32
    Public Property IdTabelaVirtual As Int32
    Public Property IdRegistro As Int32
    Public Property ValorChave1 As String
    Public Property ValorChave2 As String
    Public Property ValorChave3 As String
    Public Property ValorChave4 As String
    Public Property DataInsercao As String
    Public Property HoraInsercao As String
    Public Property DataAteracao As String
    Public Property HoraAteracao As String
    Public Property UsrInsercao As String
    Public Property UsrAteracao As String
    Public Property Filler As String

#End Region
#Region "Metodos Interface"

    ''' <summary>
    ''' -1 returns all fourteen names. Other values index the array from zero, so 7 gives
    ''' {"DataInsercao"} and 13 gives {"Filler"}. Anything from 14 up, or a negative other than -1,
    ''' throws IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional IdxMembro As Int32 = -1) As String() Implements IClasseORM.ObtemMembros
        Dim allMembers() As String = { _
                                        "IdSeq", _
                                        "IdTabelaVirtual", _
                                        "IdRegistro", _
                                        "ValorChave1", _
                                        "ValorChave2", _
                                        "ValorChave3", _
                                        "ValorChave4", _
                                        "DataInsercao", _
                                        "HoraInsercao", _
                                        "DataAteracao", _
                                        "HoraAteracao", _
                                        "UsrInsercao", _
                                        "UsrAteracao", _
                                        "Filler" _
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
    ''' Only IdSeq, IdTabelaVirtual and IdRegistro are numeric, and they throw InvalidCastException
    ''' on DBNull. Every other column, including the dates, hours and users, is stored as text via
    ''' ToString. If a date column is a DateTime, the stored text therefore follows the current
    ''' culture's format, and DBNull becomes an empty string.
    ''' </summary>
    Public Sub New(ByVal r As DataRow)

        Me.IdSeq = Convert.ToInt32(r("IdSeq"))

        Me.IdTabelaVirtual = Convert.ToInt32(r("IdTabelaVirtual"))

        Me.IdRegistro = Convert.ToInt32(r("IdRegistro"))

        Me.ValorChave1 = r("ValorChave1").ToString()

        Me.ValorChave2 = r("ValorChave2").ToString()

        Me.ValorChave3 = r("ValorChave3").ToString()

        Me.ValorChave4 = r("ValorChave4").ToString()

        Me.DataInsercao = r("DataInsercao").ToString()

        Me.HoraInsercao = r("HoraInsercao").ToString()

        Me.DataAteracao = r("DataAteracao").ToString()

        Me.HoraAteracao = r("HoraAteracao").ToString()

        Me.UsrInsercao = r("UsrInsercao").ToString()

        Me.UsrAteracao = r("UsrAteracao").ToString()

        Me.Filler = r("Filler").ToString()

    End Sub
    ''' <summary>
    ''' Property-by-property copy. The string members are immutable, so the two instances stay
    ''' independent afterwards. A Nothing argument throws NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal obj As ClasseORMVirtualTableRecord)

        Me.IdSeq = obj.IdSeq

        Me.IdTabelaVirtual = obj.IdTabelaVirtual

        Me.IdRegistro = obj.IdRegistro

        Me.ValorChave1 = obj.ValorChave1

        Me.ValorChave2 = obj.ValorChave2

        Me.ValorChave3 = obj.ValorChave3

        Me.ValorChave4 = obj.ValorChave4

        Me.DataInsercao = obj.DataInsercao

        Me.HoraInsercao = obj.HoraInsercao

        Me.DataAteracao = obj.DataAteracao

        Me.HoraAteracao = obj.HoraAteracao

        Me.UsrInsercao = obj.UsrInsercao

        Me.UsrAteracao = obj.UsrAteracao

        Me.Filler = obj.Filler

    End Sub
#End Region
#Region "Converte Lista"

    ''' <summary>
    ''' Uses no state of the calling instance. An empty table returns an empty list, and one failing
    ''' row stops the whole conversion with an exception.
    ''' </summary>
    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMVirtualTableRecord)
        Dim lst As List(Of ClasseORMVirtualTableRecord) = New List(Of ClasseORMVirtualTableRecord)

        For Each r As DataRow In dt.Rows
            Dim obj As ClasseORMVirtualTableRecord = New ClasseORMVirtualTableRecord(r)
            lst.Add(obj)
        Next

        Return lst
    End Function

#End Region
End Class
End Namespace
