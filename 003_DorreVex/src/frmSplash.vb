''' <summary>
''' Shown by Principal.Main while the program starts; Main closes it.
''' </summary>
Public Class frmSplash

End Class
