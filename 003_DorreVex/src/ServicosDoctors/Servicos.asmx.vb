Namespace ServicosDoctors

Partial Public Class Servicos
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

#Region "Eventos assíncronos"

#End Region

End Class

End Namespace
