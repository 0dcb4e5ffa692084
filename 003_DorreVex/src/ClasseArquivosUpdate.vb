''' <summary>
''' Holds one file's name, date, version and an exclusive-directory flag, false by default.
''' </summary>
Public Class ClasseArquivosUpdate
    Public NomeArquivo As String
    Public DataArquivo As DateTime
    Public VersaoArquivo As String
    Public IsDirExclusivo As Boolean = False
End Class
