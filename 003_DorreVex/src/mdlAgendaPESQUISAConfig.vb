' Holds one agenda's survey-sending settings, built from the agenda name with everything else
' switched off or empty. The allowed attendance-type list starts as an empty list rather than
' Nothing, so callers can add to it directly.
Imports DoctorsOffice.Util.Orms

Public Class mdlAgendaPESQUISAConfig
    Public Property NomeAgenda As String
    Public Property NomeMedico As String
    Public Property UsaPesquisaAgenda As Boolean
    Public Property PesquisaAgendaEnviarDiaUtil As Boolean
    Public Property PesquisaAgendaProximaDataBuscar As DateTime
    Public Property PesquisaAgendaTextoOriginal As String
    Public Property PesquisaTipoAtendimentosPermitidos As List(Of ClasseORMPesquisaTipoAtend)
    Public Property PesquisaPermiteEnvioWPP As Integer
    Public Property PesquisaPermiteEnvioSMS As Integer
    Public Property PesquisaPermiteEnvioEMAIL As Integer
    Public Property PesquisaAgendaFoneAEnviar As Integer

    Public Sub New(Nome As String)
        Me.NomeAgenda = Nome
        Me.NomeMedico = ""

        Me.UsaPesquisaAgenda = False
        Me.PesquisaTipoAtendimentosPermitidos = New List(Of ClasseORMPesquisaTipoAtend)
        Me.PesquisaAgendaEnviarDiaUtil = False
        Me.PesquisaAgendaTextoOriginal = ""
        ' Now keeps the time of day, so the first search date is exactly 24 hours after
        ' construction, not the next midnight.
        Me.PesquisaAgendaProximaDataBuscar = Now.AddDays(1)
        Me.PesquisaPermiteEnvioWPP = 0
        Me.PesquisaPermiteEnvioSMS = 0
        Me.PesquisaPermiteEnvioEMAIL = 0
        Me.PesquisaAgendaFoneAEnviar = 0
    End Sub

End Class
