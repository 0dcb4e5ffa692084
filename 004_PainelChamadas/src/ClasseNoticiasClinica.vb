''' <summary>
''' Behaviourless data holder for a news item: identifiers, source, title, activation and pinning
''' flags, image origin and content, text, creation text and end date.
''' </summary>
Public Class ClasseNoticiasClinica

  Public Property IDNoticia As String
  Public Property IsFromClinica As Boolean
  Public Property Fonte As String
  Public Property Titulo As String
  Public Property Ativada As Boolean
  Public Property Paineis As String

  Public Property Fixar As Boolean
  Public Property FixarOnde As Integer

  Public Property OrigemImagem As Integer
  Public Property Imagem As String
  Public Property Texto As String

  Public Property DtCriacao As String
  Public Property DtEncerrar As Date

End Class
