''' <summary>
''' Returns the fixed version text held in a private shared field.
''' </summary>
Public Class ClasseVersao

  Private Shared cVersaoAtual As String = "0.4"

  Public Shared Function getVersaoPainelChamadas() As String

    Return cVersaoAtual

  End Function

End Class
