Namespace AgendamentoOnline
''' <summary>
''' One insurer an online agenda accepts: its code in the clinic (CodDoctors), its ANS registry
''' number and the name that number has in the ANS list.
''' </summary>
Public Class AgOnlineConvenioANS
    Public Property CodDoctors As Integer
    Public Property CodANS As Integer
    Public Property NomeConvenio As String
End Class
End Namespace
