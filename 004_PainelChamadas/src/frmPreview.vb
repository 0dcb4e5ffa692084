' Holds the folder paths, the current template and the CefSharp browser settings for a preview
' form; every field except the templates folder starts as Nothing.
Imports DoctorsOffice.Util.Util
Imports DoctorsOffice.Util.DOMensagem
Imports CefSharp
Imports CefSharp.WinForms
Imports CefSharp.Enums
Public Class frmPreview

    Public DiretorioSistema As String
    Public DiretorioPainel As String

#Region " Variaveis Muppets"
    Private settings As CefSettings
#End Region
    Public TemplateAtual As String
    ''' <summary>
    ''' Starts as a fixed absolute folder, but callers can overwrite it because the field is public.
    ''' </summary>
    Public CaminhoTemplates As String = "C:\Projetos\DotNET\DoctorsOffice\Windows\PainelChamadas\PainelChamadas\Templates"
End Class
