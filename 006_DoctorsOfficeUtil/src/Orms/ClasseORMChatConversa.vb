' Maps a chat-conversation record between ADO.NET data and a typed object. The DataRow constructor
' reads each column by name into the matching property. ConverteDataTableToList applies that
' constructor to every row of a table, and the copy constructor clones an instance field by field.
' ObtemMembros returns the same names as strings, in declaration order, so the properties, the
' column names and that array must be changed together.
Namespace Orms
Public Class ClasseORMChatConversa
Inherits ClasseORMBase
Implements IClasseORM
Public Property IDChatConversa As Integer
Public Property IDUltimaMensagem As Integer
Public Property CodImagemConversa As Integer
Public Property StatusConversa As String
Public Property CodUsrAdmConversa As Integer
Public Property TipoConversa As String
Public Property NomeGrupo As String
Public Property DtUltimaMensagem As String
Public Property HoraUltimaMensagem As String
Public Property QntMensagens As Integer
Public Property FillerInt2 As Integer
Public Property FillerInt3 As Integer
Public Property StatusUltimaMensagem As String
Public Property Filler As String

Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
    Dim ArrMembros As String()
    ' Array order follows the property declarations, so ObtemMembros(4) returns
    ' {"CodUsrAdmConversa"}, and any index except -1 outside 0 to 13 throws
    ' IndexOutOfRangeException.
    ArrMembros = New String() {"IDChatConversa", "IDUltimaMensagem", "CodImagemConversa", "StatusConversa", "CodUsrAdmConversa", "TipoConversa", "NomeGrupo", "DtUltimaMensagem", "HoraUltimaMensagem", "QntMensagens", "FillerInt2", "FillerInt3", "StatusUltimaMensagem", "Filler"}
    ' -1 is the default and means all names; any other index still returns an array, holding one
    ' element.
    If IdxMembro = -1 Then
        Return ArrMembros
    Else
        Return New String() {ArrMembros(IdxMembro)}
    End If
End Function

Public Sub New()
End Sub

Public Sub New(ByVal r As DataRow)

    ' Numeric columns go through Convert.ToInt32, which throws on DBNull or on values outside
    ' Int32 range. Text columns use ToString, which turns DBNull into an empty string. A column
    ' missing from the row raises ArgumentException from the indexer.
    Me.IDChatConversa = Convert.ToInt32(r.Item("IDChatConversa"))
    Me.IDUltimaMensagem = Convert.ToInt32(r.Item("IDUltimaMensagem"))
    Me.CodImagemConversa = Convert.ToInt32(r.Item("CodImagemConversa"))
    Me.StatusConversa = r.Item("StatusConversa").ToString()
    Me.CodUsrAdmConversa = Convert.ToInt32(r.Item("CodUsrAdmConversa"))
    Me.TipoConversa = r.Item("TipoConversa").ToString()
    Me.NomeGrupo = r.Item("NomeGrupo").ToString()
    ' Date and time stay as text; if the column holds a DateTime, ToString formats it with the
    ' current culture.
    Me.DtUltimaMensagem = r.Item("DtUltimaMensagem").ToString()
    Me.HoraUltimaMensagem = r.Item("HoraUltimaMensagem").ToString()
    Me.QntMensagens = Convert.ToInt32(r.Item("QntMensagens"))
    Me.FillerInt2 = Convert.ToInt32(r.Item("FillerInt2"))
    Me.FillerInt3 = Convert.ToInt32(r.Item("FillerInt3"))
    Me.StatusUltimaMensagem = r.Item("StatusUltimaMensagem").ToString()
    Me.Filler = r.Item("Filler").ToString()
End Sub

''' <summary>
''' Passing Nothing fails at the first member read; copied strings are immutable, so the clone
''' shares no changeable state with the source.
''' </summary>
Public Sub New(ByVal obj As ClasseORMChatConversa)
    With obj
        Me.IDChatConversa = .IDChatConversa
        Me.IDUltimaMensagem = .IDUltimaMensagem
        Me.CodImagemConversa = .CodImagemConversa
        Me.StatusConversa = .StatusConversa
        Me.CodUsrAdmConversa = .CodUsrAdmConversa
        Me.TipoConversa = .TipoConversa
        Me.NomeGrupo = .NomeGrupo
        Me.DtUltimaMensagem = .DtUltimaMensagem
        Me.HoraUltimaMensagem = .HoraUltimaMensagem
        Me.QntMensagens = .QntMensagens
        Me.FillerInt2 = .FillerInt2
        Me.FillerInt3 = .FillerInt3
        Me.StatusUltimaMensagem = .StatusUltimaMensagem
        Me.Filler = .Filler
    End With
End Sub

''' <summary>
''' Reads no field of Me, so any instance, even one from New(), can convert a table; rows keep table
''' order, an empty table gives an empty list, and one bad row aborts the whole call.
''' </summary>
Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMChatConversa)
    Dim List As List(Of ClasseORMChatConversa)
    List = New List(Of ClasseORMChatConversa)
    For Each r As DataRow In dt.Rows
        Dim obj As ClasseORMChatConversa
        obj = New ClasseORMChatConversa(r)
        List.Add(obj)
    Next
    Return List
End Function
End Class
End Namespace
