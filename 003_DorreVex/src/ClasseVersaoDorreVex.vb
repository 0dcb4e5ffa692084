''' <summary>
''' Holds the program's version text as a compile-time string constant.
''' </summary>
Public Class ClasseVersaoDorreVex
    Public Const cVersaoDorreVex As String = "4.10"
End Class
