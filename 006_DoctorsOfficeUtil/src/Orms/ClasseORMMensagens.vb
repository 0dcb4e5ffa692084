' Turns DataTable rows into typed objects with twenty properties, reading each column by a name
' equal to its property name. ConverteDataTableToList runs the DataRow constructor once per row.
' ObtemMembros returns the same names in declaration order, so a column, its property and its
' array entry must be renamed together. A copy constructor clones an existing instance property by
' property.
Imports System.Data

Namespace Orms
Public Class ClasseORMMensagens
    Inherits ClasseORMBase
    Implements IClasseORM
#Region "Varíaveis Públicas"                                    '*** 20150916111356 ***
	Public Property IDSeq As Integer
	Public Property Destino As String
	Public Property TipoDestino As String
	Public Property Origem As String
	Public Property HoraEnvio As String
	Public Property HoraMarcada As String
	Public Property DataEnvio As String
	Public Property Urgente As String
	Public Property ValidaSomenteHoje As String
	Public Property ReceberRecibo As String
	Public Property MinutosValidos As Short
	Public Property EstacaoOrigem As String
	Public Property DataMensagem As String
	Public Property HoraMensagem As String
	Public Property TipoMensagem As String
	Public Property Lida As String
	Public Property TipoTexto As String
	Public Property IDEspera As Integer
	Public Property Filler As String
	Public Property Mensagem As String

#End Region

#Region "Interface IClasseORM"                                  '*** 20150916111356 ***
    ''' <summary>
    ''' With the default -1 it returns all twenty names. Any other index returns a one-element
    ''' array: 10 gives {"MinutosValidos"}, and an index outside 0 to 19 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
        Dim Membros() As String = New String(){"IDSeq", "Destino", "TipoDestino", "Origem", "HoraEnvio", "HoraMarcada", "DataEnvio", "Urgente", "ValidaSomenteHoje", "ReceberRecibo", "MinutosValidos", "EstacaoOrigem", "DataMensagem", "HoraMensagem", "TipoMensagem", "Lida", "TipoTexto", "IDEspera", "Filler", "Mensagem"}
        If IdxMembro = -1 Then
            Return Membros
        Else : Return New String(){Membros(IdxMembro)}
        End If
    End Function
#End Region

#Region "Métodos Públicos"                                      '*** 20150916111356 ***
#Region "Construtores"
    ''' <summary>
    ''' Leaves numeric properties at 0 and string properties at Nothing.
    ''' </summary>
    Sub New()
	End Sub

	''' <summary>
	''' A column missing from the row throws ArgumentException. A DBNull value becomes an empty
	''' string in the string properties but makes Convert.ToInt32 throw for IDSeq, MinutosValidos
	''' and IDEspera.
	''' </summary>
	Sub New (r As DataRow)
		Me.IDSeq = Convert.ToInt32(r("IDSeq"))
		Me.Destino = r("Destino").ToString()
		Me.TipoDestino = r("TipoDestino").ToString()
		Me.Origem = r("Origem").ToString()
		Me.HoraEnvio = r("HoraEnvio").ToString()
		Me.HoraMarcada = r("HoraMarcada").ToString()
		Me.DataEnvio = r("DataEnvio").ToString()
		Me.Urgente = r("Urgente").ToString()
		Me.ValidaSomenteHoje = r("ValidaSomenteHoje").ToString()
		Me.ReceberRecibo = r("ReceberRecibo").ToString()
		' The Int32 result is narrowed to Short on assignment, so a stored value outside -32768 to
		' 32767 fails here.
		Me.MinutosValidos = Convert.ToInt32(r("MinutosValidos"))
		Me.EstacaoOrigem = r("EstacaoOrigem").ToString()
		Me.DataMensagem = r("DataMensagem").ToString()
		Me.HoraMensagem = r("HoraMensagem").ToString()
		Me.TipoMensagem = r("TipoMensagem").ToString()
		Me.Lida = r("Lida").ToString()
		Me.TipoTexto = r("TipoTexto").ToString()
		Me.IDEspera = Convert.ToInt32(r("IDEspera"))
		Me.Filler = r("Filler").ToString()
		Me.Mensagem = r("Mensagem").ToString()
	End Sub

    ''' <summary>
    ''' The copied strings are immutable, so the new object shares no mutable state with the source;
    ''' a Nothing argument throws NullReferenceException.
    ''' </summary>
    Sub New(obj As ClasseORMMensagens)
        Me.IDSeq = obj.IDSeq
        Me.Destino = obj.Destino
        Me.TipoDestino = obj.TipoDestino
        Me.Origem = obj.Origem
        Me.HoraEnvio = obj.HoraEnvio
        Me.HoraMarcada = obj.HoraMarcada
        Me.DataEnvio = obj.DataEnvio
        Me.Urgente = obj.Urgente
        Me.ValidaSomenteHoje = obj.ValidaSomenteHoje
        Me.ReceberRecibo = obj.ReceberRecibo
        Me.MinutosValidos = obj.MinutosValidos
        Me.EstacaoOrigem = obj.EstacaoOrigem
        Me.DataMensagem = obj.DataMensagem
        Me.HoraMensagem = obj.HoraMensagem
        Me.TipoMensagem = obj.TipoMensagem
        Me.Lida = obj.Lida
        Me.TipoTexto = obj.TipoTexto
        Me.IDEspera = obj.IDEspera
        Me.Filler = obj.Filler
        Me.Mensagem = obj.Mensagem
    End Sub
#End Region

#Region "Métodos Públicos"
    ''' <summary>
    ''' Reads no state of the instance it is called on and builds one object per row in table order,
    ''' so an empty table yields an empty list.
    ''' </summary>
    Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMMensagens)
        ConverteDataTableToList = New List(Of ClasseORMMensagens)
        For Each r As DataRow In dt.Rows
            Dim obj As New ClasseORMMensagens(r)
            ConverteDataTableToList.Add(obj)
        Next
    End Function
#End Region
#End Region
End Class
End Namespace
