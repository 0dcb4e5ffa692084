''' <summary>
''' Unset properties stay Nothing, False or 0.
''' </summary>
Public Class mdlAgendaConfig

#Region "Propriedades"

    ''' <summary>
    ''' Auto-properties with no validation, so callers may store any string, including Nothing or
    ''' empty.
    ''' </summary>
    Public Property NomeAgenda As String
    Public Property DescricaoAgenda As String
    Public Property Especialidade As String
    Public Property DonoAgenda As String
    Public Property AgendaMedica As Boolean
    Public Property LINKPermitiAlterarAgendamento As Boolean
    ''' <summary>
    ''' No range check: zero or negative values are stored unchanged.
    ''' </summary>
    Public Property LINKHorasMaxPermitiAlterar As Integer

#End Region

End Class
