' Defines an abstract header of public fields that describe one agenda: its owner, doctor and
' registration, specialty codes, city and state.
Namespace AgendamentoOnline
''' <summary>
''' Being MustInherit, only a derived class can be created; AgOnlineDiasLivres keeps one in its
''' Header field.
''' </summary>
Public MustInherit Class AgOnlineHeader
    Public NS As String

    Public NomeAgenda As String
    Public DonoAgenda As String 'GrupoNome ou PacNome
    Public GrupoDono As String
    Public DescricaoPublica As String
    Public PossuiMedico As Boolean
    Public NomeMedico As String
    Public CRMCod As String
    Public CRMUF As String
    Public CBOs As String 'Separados por ","
    Public CBOsV2 As String

    Public EspecialidadeAgenda As String
    Public Cidade As String
    Public CidadeCod As Integer
    Public UF As String
    Public UFcod As Integer

End Class
End Namespace
