' Holds a short patient record as plain properties, with the birth date kept as a string rather
' than a date.
Namespace AgendamentoOnline
Public Class AgOnlinePacienteResumo
    Public Property Codigo As Integer
    Public Property CPF As String
    Public Property Nome As String
    Public Property FoneCel As String
    Public Property FoneExtra As String
    Public Property Email As String
    Public Property DtNascimento As String

End Class
End Namespace
