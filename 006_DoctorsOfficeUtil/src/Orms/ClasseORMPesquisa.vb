' Holds one record of twenty integer-code and text fields and moves it between three forms: a
' DataRow read by column name, a field-by-field copy of another instance, and a whole DataTable
' turned into a list by building one object per row. ObtemMembros exposes the same twenty names as
' a string array through IClasseORM. When a field is added or renamed, the property, its entry in
' the name list and the column name read from the row must all be changed together.
Namespace Orms

    Public Class ClasseORMPesquisa
        Inherits ClasseORMBase
        Implements IClasseORM
        Public Property CodPesquisa As Integer
        Public Property CodPaciente As Integer
        Public Property CodModeloPesquisa As Integer
        Public Property CodMedico As Integer
        Public Property CodAtendimento As Integer
        ''' <summary>
        ''' Date-time values are kept as text: the row constructor stores the column's ToString
        ''' result, so a DateTime column arrives formatted by the current culture.
        ''' </summary>
        Public Property DataHora As String
        Public Property Status As String
        Public Property ObsStatus As String
        Public Property DataHoraResposta As String
        Public Property DataHoraAgendamento As String
        Public Property NomeAgenda As String
        Public Property Codigoagendamento As Integer
        Public Property DataEnviar As String
        Public Property TiposEnvios As String
        Public Property FonesEnvio As String
        ''' <summary>
        ''' FillerInt1 and FillerInt2 are Int16, but their row values go through Convert.ToInt32, so
        ''' a stored value outside -32768..32767 fails when it is narrowed on assignment.
        ''' </summary>
        Public Property FillerInt1 As Int16
        Public Property FillerInt2 As Int16
        Public Property FillerInt3 As Integer
        Public Property Filler As String
        Public Property Mensagem As String

        Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
            ' A new array is built on each call, so a caller may change the returned array without
            ' affecting later calls.
            Dim resultado = New String() {
                "CodPesquisa",
                "CodPaciente",
                "CodModeloPesquisa",
                "CodMedico",
                "CodAtendimento",
                "DataHora",
                "Status",
                "ObsStatus",
                "DataHoraResposta",
                "DataHoraAgendamento",
                "NomeAgenda",
                "Codigoagendamento",
                "DataEnviar",
                "TiposEnvios",
                "FonesEnvio",
                "FillerInt1",
                "FillerInt2",
                "FillerInt3",
                "Filler",
                "Mensagem"
            }
            ' Passing -1 (the default) returns all twenty names in declared order.
            If IdxMembro = -1 Then
                Return resultado
            Else
                ' Any other index returns a one-element array: 0 gives {"CodPesquisa"} and 5 gives
                ' {"DataHora"}. An index below -1 or above 19 throws IndexOutOfRangeException.
                Return {resultado(IdxMembro)}
            End If
        End Function


        ''' <summary>
        ''' Integers start at 0 and strings at Nothing. This constructor also supplies an instance
        ''' on which ConverteDataTableToList can be called.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Every column named here must exist in the row, or ArgumentException is thrown. An
        ''' integer column holding DBNull makes Convert.ToInt32 throw InvalidCastException, while a
        ''' DBNull text column becomes an empty string.
        ''' </summary>
        Public Sub New(ByVal r As DataRow)
            Me.CodPesquisa = Convert.ToInt32(r.Item("CodPesquisa"))
            Me.CodPaciente = Convert.ToInt32(r.Item("CodPaciente"))
            Me.CodModeloPesquisa = Convert.ToInt32(r.Item("CodModeloPesquisa"))
            Me.CodMedico = Convert.ToInt32(r.Item("CodMedico"))
            Me.CodAtendimento = Convert.ToInt32(r.Item("CodAtendimento"))
            Me.DataHora = r.Item("DataHora").ToString
            Me.Status = r.Item("Status").ToString
            Me.ObsStatus = r.Item("ObsStatus").ToString
            Me.DataHoraResposta = r.Item("DataHoraResposta").ToString
            Me.DataHoraAgendamento = r.Item("DataHoraAgendamento").ToString
            Me.NomeAgenda = r.Item("NomeAgenda").ToString
            Me.Codigoagendamento = Convert.ToInt32(r.Item("Codigoagendamento"))
            Me.DataEnviar = r.Item("DataEnviar").ToString
            Me.TiposEnvios = r.Item("TiposEnvios").ToString
            Me.FonesEnvio = r.Item("FonesEnvio").ToString
            Me.FillerInt1 = Convert.ToInt32(r.Item("FillerInt1"))
            Me.FillerInt2 = Convert.ToInt32(r.Item("FillerInt2"))
            Me.FillerInt3 = Convert.ToInt32(r.Item("FillerInt3"))
            Me.Filler = r.Item("Filler").ToString
            Me.Mensagem = r.Item("Mensagem").ToString

        End Sub

        ''' <summary>
        ''' Copies each property, so later changes to either object's properties do not affect the
        ''' other. Passing Nothing throws NullReferenceException.
        ''' </summary>
        Public Sub New(ByVal obj As ClasseORMPesquisa)
            Me.CodPesquisa = obj.CodPesquisa
            Me.CodPaciente = obj.CodPaciente
            Me.CodModeloPesquisa = obj.CodModeloPesquisa
            Me.CodMedico = obj.CodMedico
            Me.CodAtendimento = obj.CodAtendimento
            Me.DataHora = obj.DataHora
            Me.Status = obj.Status
            Me.ObsStatus = obj.ObsStatus
            Me.DataHoraResposta = obj.DataHoraResposta
            Me.DataHoraAgendamento = obj.DataHoraAgendamento
            Me.NomeAgenda = obj.NomeAgenda
            Me.Codigoagendamento = obj.Codigoagendamento
            Me.DataEnviar = obj.DataEnviar
            Me.TiposEnvios = obj.TiposEnvios
            Me.FonesEnvio = obj.FonesEnvio
            Me.FillerInt1 = obj.FillerInt1
            Me.FillerInt2 = obj.FillerInt2
            Me.FillerInt3 = obj.FillerInt3
            Me.Filler = obj.Filler
            Me.Mensagem = obj.Mensagem

        End Sub

        ''' <summary>
        ''' Uses no instance state and keeps the table's row order; an empty table yields an empty
        ''' list. If one row fails conversion, the exception propagates and no list is returned.
        ''' </summary>
        Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMPesquisa)
            Dim resultado = New List(Of ClasseORMPesquisa)
            For Each r As DataRow In dt.Rows
                Dim item = New ClasseORMPesquisa(r)
                resultado.Add(item)
            Next
            Return resultado
        End Function

    End Class

End Namespace
