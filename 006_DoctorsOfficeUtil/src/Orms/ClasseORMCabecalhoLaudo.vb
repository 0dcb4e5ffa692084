' Turns a report header row into a typed object in the same way. The DataRow constructor converts
' each named column, ConverteDataTableToList repeats it for a whole table, and ObtemMembros
' exposes the same column names in order. Six properties declared after Obs sit outside all of
' these paths, so only callers set them.
Option Strict On
Option Explicit On
Imports System.Collections.Generic
Imports System.Data


Imports PESQLData.PESQLData

Namespace Orms
    Public Class ClasseORMCabecalhoLaudo
        Inherits ClasseORMBase

        ''' <summary>
        ''' -1 returns all 15 names, and 0 to 14 returns just that one name, so 12 gives {"Status"}.
        ''' Any other value throws IndexOutOfRangeException.
        ''' </summary>
        Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String()
            Dim l As String() = New String() {
                "CodCabLaudo",
                "CodPaciente",
                "Medico",
                "Solicitante",
                "Usuario",
                "DtLancamento",
                "DtDigitacao",
                "LancadoDespesas",
                "DtEntrega",
                "HoraEntrega",
                "DtPegou",
                "HoraPegou",
                "Status",
                "Filler",
                "Obs"
            }
            If (IdxMembro = -1) Then Return l
            Return New String() {l(IdxMembro)}
        End Function

        Public Sub New()
        End Sub

        ''' <summary>
        ''' CodCabLaudo, CodPaciente, LancadoDespesas and Status throw on DBNull. The two Short
        ''' fields also throw OverflowException for values outside -32768 to 32767, such as 40000.
        ''' The text columns read DBNull as an empty string, and a missing column raises
        ''' ArgumentException.
        ''' </summary>
        Public Sub New(ByVal r As DataRow)
            Me.CodCabLaudo = Convert.ToInt32(r("CodCabLaudo"))
            Me.CodPaciente = Convert.ToInt32(r("CodPaciente"))
            Me.Medico = r("Medico").ToString()
            Me.Solicitante = r("Solicitante").ToString()
            Me.Usuario = r("Usuario").ToString()
            Me.DtLancamento = r("DtLancamento").ToString()
            Me.DtDigitacao = r("DtDigitacao").ToString()
            Me.LancadoDespesas = CShort(Convert.ToInt32(r("LancadoDespesas")))
            Me.DtEntrega = r("DtEntrega").ToString()
            Me.HoraEntrega = r("HoraEntrega").ToString()
            Me.DtPegou = r("DtPegou").ToString()
            Me.HoraPegou = r("HoraPegou").ToString()
            Me.Status = CShort(Convert.ToInt32(r("Status")))
            Me.Filler = r("Filler").ToString()
            Me.Obs = r("Obs").ToString()
        End Sub

        ''' <summary>
        ''' Copies only the fifteen fields that ObtemMembros lists, so the six properties after Obs
        ''' stay Nothing in the copy whatever obj holds.
        ''' </summary>
        Public Sub New(ByVal obj As ClasseORMCabecalhoLaudo)
            Me.CodCabLaudo = obj.CodCabLaudo
            Me.CodPaciente = obj.CodPaciente
            Me.Medico = obj.Medico
            Me.Solicitante = obj.Solicitante
            Me.Usuario = obj.Usuario
            Me.DtLancamento = obj.DtLancamento
            Me.DtDigitacao = obj.DtDigitacao
            Me.LancadoDespesas = obj.LancadoDespesas
            Me.DtEntrega = obj.DtEntrega
            Me.HoraEntrega = obj.HoraEntrega
            Me.DtPegou = obj.DtPegou
            Me.HoraPegou = obj.HoraPegou
            Me.Status = obj.Status
            Me.Filler = obj.Filler
            Me.Obs = obj.Obs
        End Sub

        Public Property CodCabLaudo As Integer

        Public Property CodPaciente As Integer

        Public Property Medico As String

        Public Property Solicitante As String

        Public Property Usuario As String

        Public Property DtLancamento As String

        Public Property DtDigitacao As String

        Public Property LancadoDespesas As Short

        Public Property DtEntrega As String

        Public Property HoraEntrega As String

        Public Property DtPegou As String

        Public Property HoraPegou As String

        Public Property Status As Short

        Public Property Filler As String

        Public Property Obs As String
        ''' <summary>
        ''' UsrAlteracao through EMailEnviado are absent from ObtemMembros, and neither constructor
        ''' fills them. After loading from a DataRow or copying, they remain Nothing until assigned.
        ''' </summary>
        Public Property UsrAlteracao As String
        Public Property QuemPegouResultado As String
        Public Property ParentescoPegou As String
        Public Property DataHoraAlteracao As String
        Public Property EtiquetaImpressa As String
        Public Property EMailEnviado As String

        ''' <summary>
        ''' Builds one instance per row in row order, and an empty table gives an empty list. Any
        ''' row that fails conversion aborts the whole call.
        ''' </summary>
        Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMCabecalhoLaudo)
            Dim l As New List(Of ClasseORMCabecalhoLaudo)
            Dim s As ClasseORMCabecalhoLaudo
            For Each r As DataRow In dt.Rows
                s = New ClasseORMCabecalhoLaudo(r)
                l.Add(s)
            Next
            Return l
        End Function


    End Class

End Namespace
