' Carries one patient exam record. Its codes, dates and state are all kept as strings, alongside a
' download-permission flag and the PDF bytes.
Namespace Models
    Public Class mdlExamesPaciente
        Public Property ExamesPaciCodExamePaciente As String
        Public Property ExamesPaciCodCabLaudo As String
        Public Property ExamesPaciCodPaciente As String
        Public Property ExamesPaciDataConsulta As String
        Public Property ExamesPaciCodProcedimento As String
        Public Property ExamesPaciNomeProcedimento As String
        Public Property ExamesPaciEstado As String
        Public Property ExamesPaciTipo As String
        Public Property ExamesPaciDataHoraAlteracao As String
        Public Property ExamesPaciCodAnexo As String
        Public Property PermitirDownload As Boolean
        ''' <summary>
        ''' This is a public field, not a property, so it stays Nothing until it is assigned.
        ''' </summary>
        Public ExamesPaciArquivoPDF As Byte()

        Public Sub New()

        End Sub
    End Class
End Namespace
