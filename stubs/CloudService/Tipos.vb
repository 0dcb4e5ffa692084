' Stand-in for the data classes of the clinic's SOAP cloud service (the server side of
' DorreVex's ServicosDoctors.Servicos proxy): only the members the stand-in reads or sets,
' serialized in the XML namespace the proxy's classes declare.
Imports System.Xml
Imports System.Xml.Serialization

<XmlType([Namespace]:="http://www.servicos.example/")>
Public Class ClasseCliente
    Public NS As String
    Public TipoCliente As Integer
    Public StatusRetorno As Integer
    Public MsgRetorno As String
    Public PendenciaFinanceiro As Boolean
    Public ListaAgendasConfig As String
    Public Assinante As Boolean
    ' Whatever else the program sends goes back to it as it came.
    <XmlAnyElement()> Public Outros() As XmlElement
End Class

<XmlType([Namespace]:="http://www.servicos.example/")>
Public Class ClasseTarefa
    Public Protocolo As Integer
    Public Usuario As String = ""
    Public TipoComando As String = ""
    Public Comando As String = ""
    Public Parametros As String = ""
End Class

<XmlType([Namespace]:="http://www.servicos.example/")>
Public Class ClasseResultado
    Public Status As Integer
    Public TipoResultado As Integer
    Public Resultado As String
    <XmlElement(DataType:="base64Binary")> Public ResultadoByteArray() As Byte
End Class
