' Groups the public details of an online schedule: its name, address parts, phone numbers,
' accepted service types and insurers, social links, extra text, confirmation message and photo.
Namespace Models
    Public Class mdlInfoAgendaOnline
        Public Property NomeAgenda As String
        Public Property Logradouro_END As String
        Public Property Numero_END As String
        Public Property Complemento_END As String
        Public Property Bairro_END As String
        Public Property Municipio_END As String
        Public Property UF_END As String
        Public Property CodIBGE_END As String
        Public Property CEP_END As String
        Public Property TpLogradouro_END As String
        Public Property Fone As String
        Public Property Celular As String
        Public Property PermissoesTpAtend As String
        Public Property ConveniosAtend As String
        Public Property Instagram As String
        Public Property Facebook As String
        Public Property Twitter As String
        Public Property Site As String
        Public Property TextoAdicional As String
        Public Property MsgConfirmacao As String
        Public Property NomeFoto As String
        ''' <summary>
        ''' This flag is kept next to the Foto bytes. This class never sets it, so it stays False
        ''' until assigned.
        ''' </summary>
        Public Property FotoAlterada As Boolean
        ''' <summary>
        ''' This is a public byte-array field, not a property, and it stays Nothing until it is
        ''' assigned.
        ''' </summary>
        Public Foto() As Byte
        Public Sub New()

        End Sub
    End Class
End Namespace
