' Holds one user's per-message chat record, linked to a message by IDChatMensagem and to a user by
' CodUsuario, and moves it between DataRow form and a typed object. Rows become objects through
' the DataRow constructor, whole tables through ConverteDataTableToList, and copies through the
' copy constructor, while ObtemMembros lists the column names in the same order as the properties.
Namespace Orms
Public Class ClasseORMChatInfoMensagemUsuario
Inherits ClasseORMBase
Implements IClasseORM
Public Property IDChatInfoMensagemUsuario As Integer
Public Property IDChatMensagem As Integer
Public Property CodUsuario As Integer
Public Property StatusMensagem As String
Public Property DataEntregue As String
Public Property HoraEntregue As String
Public Property DataVista As String
Public Property HoraVista As String
Public Property Eliminada As String
Public Property CodUsuarioOrigem As Integer
Public Property FillerInt2 As Integer
Public Property Filler As String

Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
    Dim ArrMembros As String()
    ' Twelve names, indices 0 to 11: ObtemMembros(8) gives {"Eliminada"}, while 12 or any other
    ' out-of-range value except -1 throws IndexOutOfRangeException.
    ArrMembros = New String() {"IDChatInfoMensagemUsuario", "IDChatMensagem", "CodUsuario", "StatusMensagem", "DataEntregue", "HoraEntregue", "DataVista", "HoraVista", "Eliminada", "CodUsuarioOrigem", "FillerInt2", "Filler"}
    If IdxMembro = -1 Then
        Return ArrMembros
    Else
        Return New String() {ArrMembros(IdxMembro)}
    End If
End Function

Public Sub New()
End Sub

Public Sub New(ByVal r As DataRow)

    ' Integer fields throw on DBNull or non-numeric text, whereas string fields such as DataVista
    ' become an empty string when the column is DBNull, so an unset date reads as "".
    Me.IDChatInfoMensagemUsuario = Convert.ToInt32(r.Item("IDChatInfoMensagemUsuario"))
    Me.IDChatMensagem = Convert.ToInt32(r.Item("IDChatMensagem"))
    Me.CodUsuario = Convert.ToInt32(r.Item("CodUsuario"))
    Me.StatusMensagem = r.Item("StatusMensagem").ToString()
    ' Delivery and view dates and times are stored as separate strings, formatted by the current
    ' culture if the source column holds DateTime values.
    Me.DataEntregue = r.Item("DataEntregue").ToString()
    Me.HoraEntregue = r.Item("HoraEntregue").ToString()
    Me.DataVista = r.Item("DataVista").ToString()
    Me.HoraVista = r.Item("HoraVista").ToString()
    Me.Eliminada = r.Item("Eliminada").ToString()
    Me.CodUsuarioOrigem = Convert.ToInt32(r.Item("CodUsuarioOrigem"))
    Me.FillerInt2 = Convert.ToInt32(r.Item("FillerInt2"))
    Me.Filler = r.Item("Filler").ToString()
End Sub

''' <summary>
''' Field-by-field clone; Nothing as argument raises NullReferenceException, and the result is
''' independent of the source.
''' </summary>
Public Sub New(ByVal obj As ClasseORMChatInfoMensagemUsuario)
    With obj
        Me.IDChatInfoMensagemUsuario = .IDChatInfoMensagemUsuario
        Me.IDChatMensagem = .IDChatMensagem
        Me.CodUsuario = .CodUsuario
        Me.StatusMensagem = .StatusMensagem
        Me.DataEntregue = .DataEntregue
        Me.HoraEntregue = .HoraEntregue
        Me.DataVista = .DataVista
        Me.HoraVista = .HoraVista
        Me.Eliminada = .Eliminada
        Me.CodUsuarioOrigem = .CodUsuarioOrigem
        Me.FillerInt2 = .FillerInt2
        Me.Filler = .Filler
    End With
End Sub

''' <summary>
''' Uses no instance state; each row passes through the DataRow constructor in table order, and an
''' empty table returns an empty list.
''' </summary>
Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMChatInfoMensagemUsuario)
    Dim List As List(Of ClasseORMChatInfoMensagemUsuario)
    List = New List(Of ClasseORMChatInfoMensagemUsuario)
    For Each r As DataRow In dt.Rows
        Dim obj As ClasseORMChatInfoMensagemUsuario
        obj = New ClasseORMChatInfoMensagemUsuario(r)
        List.Add(obj)
    Next
    Return List
End Function
End Class
End Namespace
