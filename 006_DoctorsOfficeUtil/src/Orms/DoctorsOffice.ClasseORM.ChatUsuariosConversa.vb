' Maps rows of a chat-user table to typed objects whose properties match the column names.
' ObtemMembros lists those names in declared order, and the DataRow constructor reads the columns
' under the same names. ConverteDataTableToList calls the DataRow constructor once per row. A new
' column must be added to the property list, the name array and both constructors together.
Imports System.Data

Namespace Orms
    Public Class ClasseORMChatUsuariosConversa
        Inherits ClasseORMBase
        Implements IClasseORM

#Region "Atributos públicos acessíveis via get/set"
        Public Property IDChatUsuariosConversa As Integer

        Public Property IDChatConversa() As Integer

        Public Property CodUsuario() As Integer

        Public Property NSUsuario() As String

        Public Property StatusConversa() As String

        Public Property AvisarNovasMensagens() As String

        Public Property QntMensagensNaoLidas() As Integer

        Public Property FillerInt2() As Integer

        Public Property FillerInt3() As Integer

        Public Property Filler() As String
#End Region

        ''' <summary>
        ''' With the default -1, all ten names come back. Any other value returns a one-element
        ''' array, so 3 gives {"NSUsuario"}, and a value outside 0 to 9 raises
        ''' IndexOutOfRangeException.
        ''' </summary>
        Public Function ObtemMembros(Optional IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
            Dim Membros() As String = {"IDChatUsuariosConversa", "IDChatConversa", "CodUsuario", "NSUsuario", "StatusConversa", "AvisarNovasMensagens", "QntMensagensNaoLidas", "FillerInt2", "FillerInt3", "Filler"}
            If IdxMembro = -1 Then
                Return Membros
            Else
                Return {Membros(IdxMembro)}
            End If
        End Function

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Each named column must exist, or the indexer throws. Integer columns go through
        ''' Convert.ToInt32, so a null cell throws InvalidCastException. String columns use ToString
        ''' and accept a null cell without error.
        ''' </summary>
        Public Sub New(r As DataRow)
            Me.IDChatUsuariosConversa = Convert.ToInt32(r("IDChatUsuariosConversa"))
            Me.IDChatConversa = Convert.ToInt32(r("IDChatConversa"))
            Me.CodUsuario = Convert.ToInt32(r("CodUsuario"))
            Me.NSUsuario = r("NSUsuario").ToString()
            Me.StatusConversa = r("StatusConversa").ToString()
            Me.AvisarNovasMensagens = r("AvisarNovasMensagens").ToString()
            Me.QntMensagensNaoLidas = Convert.ToInt32(r("QntMensagensNaoLidas"))
            Me.FillerInt2 = Convert.ToInt32(r("FillerInt2"))
            Me.FillerInt3 = Convert.ToInt32(r("FillerInt3"))
            Me.Filler = r("Filler").ToString()
        End Sub

        ''' <summary>
        ''' Copies the properties one by one, so a property not listed here is left at its default.
        ''' </summary>
        Public Sub New(obj As ClasseORMChatUsuariosConversa)
            Me.IDChatUsuariosConversa = obj.IDChatUsuariosConversa
            Me.IDChatConversa = obj.IDChatConversa
            Me.CodUsuario = obj.CodUsuario
            Me.NSUsuario = obj.NSUsuario
            Me.StatusConversa = obj.StatusConversa
            Me.AvisarNovasMensagens = obj.AvisarNovasMensagens
            Me.QntMensagensNaoLidas = obj.QntMensagensNaoLidas
            Me.FillerInt2 = obj.FillerInt2
            Me.FillerInt3 = obj.FillerInt3
            Me.Filler = obj.Filler
        End Sub

        ''' <summary>
        ''' Does not read the instance's own properties. Rows are converted in table order, an empty
        ''' table yields an empty list, and a single row that cannot be converted aborts the whole
        ''' call.
        ''' </summary>
        Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMChatUsuariosConversa)
            Dim lista As List(Of ClasseORMChatUsuariosConversa) = New List(Of ClasseORMChatUsuariosConversa)
            For Each r As DataRow In dt.Rows
                Dim obj As ClasseORMChatUsuariosConversa = New ClasseORMChatUsuariosConversa(r)
                lista.Add(obj)
            Next

            Return lista
        End Function
    End Class
End Namespace
