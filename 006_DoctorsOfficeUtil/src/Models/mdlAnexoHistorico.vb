' Holds an attachment type code plus text and file bytes.
Namespace Models
Public Class mdlAnexoHistorico

    Public Property TipoAnexo As Integer
    Public TextoAnexo As Byte()
    Public ArquivoAnexo As Byte()

End Class
End Namespace
