''' <summary>
''' Carries one conversation's customer, address, phone, reseller, license-count and message values
''' as auto-implemented properties with no validation or behavior, so unassigned strings stay
''' Nothing and unassigned integers stay zero until a caller sets them.
''' </summary>
Public Class mdlBotZapConversa

    Public Property Status As Integer
    Public Property NSCliente As String
    Public Property CodCliente As Integer
    Public Property Nome As String
    Public Property Endereco As String
    Public Property Cidade As String
    Public Property Estado As String
    Public Property CEP As String
    Public Property Fone As String
    Public Property CodMedico As Integer
    Public Property CodRevenda As Integer
    Public Property NomeRevenda As String
    Public Property FoneRevenda As String
    Public Property Assinante As String
    Public Property SituacaoFicha As Integer
    Public Property ClienteTemPendencia As String
    Public Property VersaoDoctors As String
    Public Property QtLicencas As Integer
    Public Property Mensagem As String

End Class
