' Holds the call panel's settings as plain auto-implemented properties with no validation or logic
' of its own. Colors and font sizes are kept as strings, so any parsing is left to the code that
' reads them.
Imports DoctorsOffice.Util

Public Class ParametrosConfig
    Public Property TipoPainel As CfgGlobal.EnumTipoPainel
    Public Property DiretorioAplicacao As String
    Public Property NomeEstacao As String
    Public Property DiretorioDoctors As String
    Public Property DiretorioTemplates As String
    Public Property DiretorioVideos As String
    Public Property TemplateAtual As String
    ''' <summary>
    ''' This initializer runs at construction, so 5 is kept unless assigned later. Every other
    ''' Integer starts at 0 and every String at Nothing.
    ''' </summary>
    Public Property TemplateMaxSlots As Integer = 5
    Public Property CaminhoLogo As String
    Public Property BackgroundImagemPainel As String
    Public Property ResolucaoTV As String
    Public Property IntervaloAtualizacao As Integer
    Public Property DiretorioSons As String
    Public Property SomEmUso As String
    Public Property SomIntervaloEntreRepeticao As Integer
    Public Property SomQtdeToquesPorChamada As Integer
    Public Property AbreviarNomes As Boolean
    ''' <summary>
    ''' This class does not link this flag to QtdeBlocosDeNoticias, so either can be set regardless
    ''' of the other.
    ''' </summary>
    Public Property UtilizaBlocoDeNoticias As Boolean
    Public Property QtdeBlocosDeNoticias As Integer
    Public Property IntervaloEntreChamadas As Integer
    Public Property NoticiasCategoria As String

    Public Property FundoColorChamadaAtual As String
    Public Property FontSizeChamadaAtual As String
    Public Property FontColorChamadaAtual As String
    Public Property FontSizeGuicheAtual As String
    Public Property FontColorGuicheAtual As String
    Public Property FontSizeHoraChamadaAtual As String
    Public Property FontColorHoraChamadaAtual As String

    ''' <summary>
    ''' This group mirrors the ChamadaAtual group one for one, with seven matching properties.
    ''' </summary>
    Public Property FundoColorChamadaAnterior As String
    Public Property FontSizeChamadaAnterior As String
    Public Property FontColorChamadaAnterior As String
    Public Property FontSizeGuicheAnterior As String
    Public Property FontColorGuicheAnterior As String
    Public Property FontSizeHoraChamadaAnterior As String
    Public Property FontColorHoraChamadaAnterior As String

    ''' <summary>
    ''' The news title and text each get only a size and color pair, with no background property.
    ''' </summary>
    Public Property FontSizeTituloNews As String
    Public Property FontColorTituloNews As String

    Public Property FontSizeTextoNews As String
    Public Property FontColorTextoNews As String

End Class
