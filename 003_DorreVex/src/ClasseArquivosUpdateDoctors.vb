' Describes one update file through string properties and can reorder its date text into a
' year-month-day string.
Imports DoctorsOffice.Util
Public Class ClasseArquivosUpdateDoctors
    Public Property NomeArquivoNovo As String
    Public Property ArquivoComparar As String
    Public Property DataNovoArquivo As String
    Public Property Tamanho As String
    Public Property Destino As String
    Public Property UrlDownload As String
    Public Property AcaoNovoArquivo As String
    Public Property ParametrosAcao As String
    Public Property DescricaoNovoArquivo As String
    Public Property FecharSistema As String
    Public Property IsCriticalUpdate As Boolean
    Public Property ArquivoCompararFullPath As String
    Public Property DiretorioSalvar As String
    
    Public Function GetDataNovoArquivoInvertida() As String
        Try

            ' Reads the text as day, month and year at fixed positions (dd/MM/yyyy). Characters 6
            ' to 9, then 3 to 4, then 0 to 1 give yyyyMMdd.
            Return DataNovoArquivo.Substring(6, 4) & DataNovoArquivo.Substring(3, 2) & DataNovoArquivo.Substring(0, 2)
        Catch ex As Exception
            ' Text that is Nothing or shorter than ten characters throws inside the Try, so the
            ' method returns an empty string.
            Return ""
        End Try
    End Function

End Class
