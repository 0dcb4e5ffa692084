''' <summary>
''' Classe que representa os horários de um dia
''' </summary>
Public Class ClasseDiaAgenda
    Public Agenda As String
    Public Data As String
    Public DiaBloqueado As Boolean
    Public Feriado As Boolean
    Public DescricaoFeriado As String
    Public Mensagem As String

    ''' <summary>
    ''' Collection here is the 1-based Microsoft.VisualBasic.Collection; these fields stay Nothing
    ''' until a caller assigns them.
    ''' </summary>
    Public Horarios, HorariosLivres As Collection
    Public Agendamentos As Collection

End Class

''' <summary>
''' Classe que representa um horário disponível na agenda
''' </summary>
Public Class ClasseHorarioAgenda
    Public Agenda As String
    Public Data As String
    Public Hora As String
End Class
