' Turns a notice row from a data table into a typed object. The DataRow constructor reads each
' named column: it converts the numeric columns to Integer or Short and the rest to text.
' ConverteDataTableToList repeats that constructor for every row of a table to build a list.
' ObtemMembros returns the same column names in a fixed order, so a column added to the
' constructor also has to be added there to keep the two in step. The copy constructor duplicates
' every property of another instance.
Option Strict On
Option Explicit On
Imports System.Collections.Generic
Imports System.Data


Imports PESQLData.PESQLData

Namespace Orms
    Public Class ClasseORMAvisos
        Inherits ClasseORMBase

        ''' <summary>
        ''' Returns all 25 names when IdxMembro is -1, which is the default. Otherwise it returns a
        ''' one-element array holding the name at that zero-based position, so 4 yields
        ''' {"HoraEnvio"}. Any other value outside 0 to 24, including -2, throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String()
            Dim l As String() = New String() {
                "CodMensagem",
                "Destino",
                "TipoDestino",
                "Origem",
                "HoraEnvio",
                "HoraMarcada",
                "DataEnvio",
                "Importante",
                "ValidaSomenteHoje",
                "ReceberRecibo",
                "TempoValidade",
                "EstacaoOrigem",
                "DataValidadeAviso",
                "HoraMensagem",
                "TipoMensagem",
                "Lida",
                "DataLida",
                "HoraLida",
                "Todos",
                "Permanente",
                "Assunto",
                "Protocolo",
                "Eliminado",
                "Filler",
                "Mensagem"
            }
            If (IdxMembro = -1) Then Return l
            Return New String() {l(IdxMembro)}
        End Function

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Each column is looked up by name, so the row must contain every listed column or an
        ''' ArgumentException is raised. In the text fields DBNull becomes an empty string, and a
        ''' date or time value becomes text in the current culture's format.
        ''' </summary>
        Public Sub New(ByVal r As DataRow)
            Me.CodMensagem = Convert.ToInt32(r("CodMensagem"))
            Me.Destino = r("Destino").ToString()
            Me.TipoDestino = r("TipoDestino").ToString()
            Me.Origem = r("Origem").ToString()
            Me.HoraEnvio = r("HoraEnvio").ToString()
            Me.HoraMarcada = r("HoraMarcada").ToString()
            Me.DataEnvio = r("DataEnvio").ToString()
            Me.Importante = r("Importante").ToString()
            Me.ValidaSomenteHoje = r("ValidaSomenteHoje").ToString()
            Me.ReceberRecibo = r("ReceberRecibo").ToString()
            Me.TempoValidade = CShort(Convert.ToInt32(r("TempoValidade")))
            Me.EstacaoOrigem = r("EstacaoOrigem").ToString()
            Me.DataValidadeAviso = r("DataValidadeAviso").ToString()
            Me.HoraMensagem = r("HoraMensagem").ToString()
            Me.TipoMensagem = r("TipoMensagem").ToString()
            Me.Lida = r("Lida").ToString()
            Me.DataLida = r("DataLida").ToString()
            Me.HoraLida = r("HoraLida").ToString()
            Me.Todos = CShort(Convert.ToInt32(r("Todos")))
            Me.Permanente = CShort(Convert.ToInt32(r("Permanente")))
            Me.Assunto = r("Assunto").ToString()
            Me.Protocolo = Convert.ToInt32(r("Protocolo"))
            Me.Eliminado = r("Eliminado").ToString()
            Me.Filler = r("Filler").ToString()
            Me.Mensagem = r("Mensagem").ToString()
        End Sub

        ''' <summary>
        ''' Copies every property one by one. Strings are immutable, so the new instance shares no
        ''' changeable state with obj. A Nothing argument throws NullReferenceException.
        ''' </summary>
        Public Sub New(ByVal obj As ClasseORMAvisos)
            Me.CodMensagem = obj.CodMensagem
            Me.Destino = obj.Destino
            Me.TipoDestino = obj.TipoDestino
            Me.Origem = obj.Origem
            Me.HoraEnvio = obj.HoraEnvio
            Me.HoraMarcada = obj.HoraMarcada
            Me.DataEnvio = obj.DataEnvio
            Me.Importante = obj.Importante
            Me.ValidaSomenteHoje = obj.ValidaSomenteHoje
            Me.ReceberRecibo = obj.ReceberRecibo
            Me.TempoValidade = obj.TempoValidade
            Me.EstacaoOrigem = obj.EstacaoOrigem
            Me.DataValidadeAviso = obj.DataValidadeAviso
            Me.HoraMensagem = obj.HoraMensagem
            Me.TipoMensagem = obj.TipoMensagem
            Me.Lida = obj.Lida
            Me.DataLida = obj.DataLida
            Me.HoraLida = obj.HoraLida
            Me.Todos = obj.Todos
            Me.Permanente = obj.Permanente
            Me.Assunto = obj.Assunto
            Me.Protocolo = obj.Protocolo
            Me.Eliminado = obj.Eliminado
            Me.Filler = obj.Filler
            Me.Mensagem = obj.Mensagem
        End Sub

        Public Property CodMensagem As Integer

        Public Property Destino As String

        Public Property TipoDestino As String

        Public Property Origem As String

        Public Property HoraEnvio As String

        Public Property HoraMarcada As String

        Public Property DataEnvio As String

        Public Property Importante As String

        Public Property ValidaSomenteHoje As String

        Public Property ReceberRecibo As String

        Public Property TempoValidade As Short

        Public Property EstacaoOrigem As String

        Public Property DataValidadeAviso As String

        Public Property HoraMensagem As String

        Public Property TipoMensagem As String

        Public Property Lida As String

        Public Property DataLida As String

        Public Property HoraLida As String

        Public Property Todos As Short

        Public Property Permanente As Short

        Public Property Assunto As String

        Public Property Protocolo As Integer

        Public Property Eliminado As String

        Public Property Filler As String

        Public Property Mensagem As String

        ''' <summary>
        ''' Uses no state of the instance it is called on. It returns one object per row in table
        ''' order, and an empty list for a table with no rows. A conversion failure in any single
        ''' row aborts the whole call.
        ''' </summary>
        Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMAvisos)
            Dim l As New List(Of ClasseORMAvisos)
            Dim s As ClasseORMAvisos
            For Each r As DataRow In dt.Rows
                s = New ClasseORMAvisos(r)
                l.Add(s)
            Next
            Return l
        End Function


    End Class

End Namespace
