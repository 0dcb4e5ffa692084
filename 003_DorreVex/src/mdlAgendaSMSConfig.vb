''' <summary>
''' Holds one agenda's SMS settings for appointment confirmation and for the waiting list, built
''' from the agenda name with both features off and both texts empty. Confirmations default to one
''' day ahead and to phone selector 0. The next search date is the construction moment plus one day,
''' so it keeps the time of day rather than starting at midnight.
''' </summary>
Public Class mdlAgendaSMSConfig
    Public Property NomeAgenda As String
    Public Property NomeMedico As String
    Public Property UsaSMSConfirmaAgenda As Boolean
    Public Property SMSConfirmaAgendaDiasAntes As Integer
    Public Property SMSConfirmaAgendaEnviarDiaUtil As Boolean
    Public Property SMSConfirmaAgendaExcluirAoCancelar As Boolean
    Public Property SMSConfirmaAgendaProximaDataBuscar As DateTime
    Public Property SMSConfirmaAgendaFoneAEnviar As Integer
    Public Property SMSConfirmaAgendaTextoOriginal As String
    Public Property UsaSMSListaEspera As Boolean
    Public Property SMSListaEsperaTextoOriginal As String


    Public Sub New(Nome As String)
        Me.NomeAgenda = Nome
        Me.NomeMedico = ""

        Me.UsaSMSConfirmaAgenda = False
        Me.SMSConfirmaAgendaDiasAntes = 1
        Me.SMSConfirmaAgendaEnviarDiaUtil = False
        Me.SMSConfirmaAgendaExcluirAoCancelar = False
        Me.SMSConfirmaAgendaTextoOriginal = ""
        Me.SMSConfirmaAgendaProximaDataBuscar = Now.AddDays(1)
        Me.SMSConfirmaAgendaFoneAEnviar = 0

        Me.UsaSMSListaEspera = False
        Me.SMSListaEsperaTextoOriginal = ""
    End Sub

End Class
