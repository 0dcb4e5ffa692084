' Holds a summary of one online agenda: its owner, the doctor's profile, the clinic's contacts,
' its location, the accepted insurance plans and the upcoming free slots. The constructor sets
' every string to an empty string, every number to zero and both lists to empty lists, so code
' reading a new object need not check for Nothing.
Namespace AgendamentoOnline
Public Class AgOnlineResumido
    Public Property NumeroSerie As String
    Public Property AgendaNome As String
    Public Property AgendaDono As String 'GrupoNome ou PacNome
    Public Property IsAgendaMedico As Boolean 'True - Agenda de médico, False - Agenda de grupo
    Public Property MedicoNome As String
    Public Property MedicoEspecCodCBO As Integer
    Public Property MedicoEspecDesc As String
    Public Property MedicoCRM As String
    Public Property MedicoLinkCurriculo As String
    Public Property MedicoCurriculoResumo As String
    Public Property MedicoCurriculoCompletoCod As Integer
    Public Property MedicoCodImagem As Integer
    Public Property MedicoSexo As String
    Public Property ClinicaNome As String
    Public Property ClinicaEndereco As String
    Public Property ClinicaFones As String
    Public Property ClinicaLinkMapa As String
    Public Property CidadeCod As Integer
    Public Property CidadeDesc As String
    Public Property UFCod As Integer
    Public Property UFDesc As String
    Public Property Convenios As List(Of AgOnlineConvenioANS)
    Public Property ProximoDiaHora As DateTime
    ''' <summary>
    ''' Each entry is a DataLivre, which gives short and long day names and how many days ahead its
    ''' date falls.
    ''' </summary>
    Public Property ProximosHorarios As List(Of DataLivre)
    Public Property ExtraInfo As String

    Public Sub New()
        NumeroSerie = ""
        AgendaNome = ""
        AgendaDono = ""
        MedicoNome = ""
        MedicoEspecCodCBO = 0
        MedicoEspecDesc = ""
        MedicoCRM = ""
        MedicoLinkCurriculo = ""
        MedicoCurriculoResumo = ""
        MedicoCurriculoCompletoCod = 0
        MedicoCodImagem = 0
        MedicoSexo = ""
        ClinicaNome = ""
        ClinicaEndereco = ""
        ClinicaFones = ""
        ClinicaLinkMapa = ""
        CidadeCod = 0
        CidadeDesc = ""
        UFCod = 0
        UFDesc = ""
        Convenios = New List(Of AgOnlineConvenioANS)
        ' This starts at the current date and time rather than a marker value, so an unset value
        ' looks like a real slot time.
        ProximoDiaHora = Now
        ProximosHorarios = New List(Of DataLivre)
        ExtraInfo = ""

    End Sub
End Class
End Namespace
