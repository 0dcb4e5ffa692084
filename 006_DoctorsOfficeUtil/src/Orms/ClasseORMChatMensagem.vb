' Represents one chat message row, including its conversation, sender, station, reply link,
' attachment and text, and converts it between DataRow form and a typed object. Unlike the other
' chat records, its identifiers and filler numbers are Long and are read with Convert.ToInt64.
' Tables are turned into lists row by row through the DataRow constructor, and ObtemMembros gives
' the column names in declaration order.
Namespace Orms
Public Class ClasseORMChatMensagem
Inherits ClasseORMBase
Implements IClasseORM
Public Property IDChatMensagem As Long
Public Property IDChatConversa As Long
Public Property CodUsuarioOrigem As Long
Public Property EstacaoOrigem As String
Public Property TipoMensagem As Integer
Public Property DataMensagem As String
Public Property HoraMensagem As String
Public Property Urgente As String
Public Property ReceberRecibo As String
Public Property IDMensagemResposta As Integer
Public Property CodItemAnexado As Long
Public Property TipoItemAnexado As String
Public Property FillerInt1 As Long
Public Property FillerInt2 As Long
Public Property FillerInt3 As Long
Public Property StatusMensagem As String
Public Property Filler As String
Public Property Mensagem As String

Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
    Dim ArrMembros As String()
    ' Eighteen names, indices 0 to 17, with "Mensagem" last at 17; ObtemMembros(17) returns
    ' {"Mensagem"}.
    ArrMembros = New String() {"IDChatMensagem", "IDChatConversa", "CodUsuarioOrigem", "EstacaoOrigem", "TipoMensagem", "DataMensagem", "HoraMensagem", "Urgente", "ReceberRecibo", "IDMensagemResposta", "CodItemAnexado", "TipoItemAnexado", "FillerInt1", "FillerInt2", "FillerInt3", "StatusMensagem", "Filler", "Mensagem"}
    If IdxMembro = -1 Then
        Return ArrMembros
    Else
        Return New String() {ArrMembros(IdxMembro)}
    End If
End Function

Public Sub New()
End Sub

Public Sub New(ByVal r As DataRow)

    ' Convert.ToInt64 throws on DBNull or non-numeric values, so every numeric column must hold a
    ' number.
    Me.IDChatMensagem = Convert.ToInt64(r.Item("IDChatMensagem"))
    Me.IDChatConversa = Convert.ToInt64(r.Item("IDChatConversa"))
    Me.CodUsuarioOrigem = Convert.ToInt64(r.Item("CodUsuarioOrigem"))
    Me.EstacaoOrigem = r.Item("EstacaoOrigem").ToString()
    ' TipoMensagem is Integer, so the Int64 result is narrowed implicitly; a stored value outside
    ' Int32 range fails here with OverflowException, and the same holds for IDMensagemResposta
    ' below.
    Me.TipoMensagem = Convert.ToInt64(r.Item("TipoMensagem"))
    Me.DataMensagem = r.Item("DataMensagem").ToString()
    Me.HoraMensagem = r.Item("HoraMensagem").ToString()
    Me.Urgente = r.Item("Urgente").ToString()
    Me.ReceberRecibo = r.Item("ReceberRecibo").ToString()
    Me.IDMensagemResposta = Convert.ToInt64(r.Item("IDMensagemResposta"))
    Me.CodItemAnexado = Convert.ToInt64(r.Item("CodItemAnexado"))
    Me.TipoItemAnexado = r.Item("TipoItemAnexado").ToString()
    Me.FillerInt1 = Convert.ToInt64(r.Item("FillerInt1"))
    Me.FillerInt2 = Convert.ToInt64(r.Item("FillerInt2"))
    Me.FillerInt3 = Convert.ToInt64(r.Item("FillerInt3"))
    Me.StatusMensagem = r.Item("StatusMensagem").ToString()
    Me.Filler = r.Item("Filler").ToString()
    ' The message text is read last; a DBNull body becomes an empty string rather than Nothing.
    Me.Mensagem = r.Item("Mensagem").ToString()
End Sub

''' <summary>
''' Copies all eighteen properties; Nothing as argument raises NullReferenceException.
''' </summary>
Public Sub New(ByVal obj As ClasseORMChatMensagem)
    With obj
        Me.IDChatMensagem = .IDChatMensagem
        Me.IDChatConversa = .IDChatConversa
        Me.CodUsuarioOrigem = .CodUsuarioOrigem
        Me.EstacaoOrigem = .EstacaoOrigem
        Me.TipoMensagem = .TipoMensagem
        Me.DataMensagem = .DataMensagem
        Me.HoraMensagem = .HoraMensagem
        Me.Urgente = .Urgente
        Me.ReceberRecibo = .ReceberRecibo
        Me.IDMensagemResposta = .IDMensagemResposta
        Me.CodItemAnexado = .CodItemAnexado
        Me.TipoItemAnexado = .TipoItemAnexado
        Me.FillerInt1 = .FillerInt1
        Me.FillerInt2 = .FillerInt2
        Me.FillerInt3 = .FillerInt3
        Me.StatusMensagem = .StatusMensagem
        Me.Filler = .Filler
        Me.Mensagem = .Mensagem
    End With
End Sub

''' <summary>
''' Does not touch Me, so a throwaway instance can convert any table; rows keep table order, and one
''' row failing conversion aborts the whole list.
''' </summary>
Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMChatMensagem)
    Dim List As List(Of ClasseORMChatMensagem)
    List = New List(Of ClasseORMChatMensagem)
    For Each r As DataRow In dt.Rows
        Dim obj As ClasseORMChatMensagem
        obj = New ClasseORMChatMensagem(r)
        List.Add(obj)
    Next
    Return List
End Function
End Class
End Namespace
