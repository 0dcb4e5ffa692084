' Plain data holder with no behaviour of its own, pairing integer codes with display text, dates
' and times kept as strings, and an attachment held as raw bytes.
Namespace Models
Public Class mdlLaudoOnline
    Public Property CodExamePaciente As Integer
    Public Property CodCabLaudo As Integer
    Public Property CodPaciente As Integer
    Public Property CodProcedimento As Integer
    Public Property CodLaudo As Integer
    Public Property NomeMedico As String
    Public Property NomeSolicitante As String
    Public Property NomeUsuario As String
    ''' <summary>
    ''' Dates and times are stored as text with no parsing or checking here, so their format is
    ''' whatever the code filling them supplies.
    ''' </summary>
    Public Property CabLaudoDtLancamento As String
    Public Property CabLaudoDtEntrega As String
    Public Property CabLaudoHoraEntrega As String
    Public Property CabLaudoStatus As Integer
    Public Property ExamPaciEstado As Integer
    Public Property ExamPaciDtConsulta As String
    Public Property PacienteNome As String
    Public Property PacienteSexo As String
    Public Property PacienteConvenio As String
    Public Property PacienteDtNascimento As String
    ''' <summary>
    ''' Age is a separate value and is not worked out from PacienteDtNascimento in this class.
    ''' </summary>
    Public Property PacienteIdade As Integer
    Public Property LaudoStatus As String
    Public Property LaudoDtConsulta As String
    Public Property LaudoTipoResultado As String
    Public Property LaudoDtHoraAlteracao As String
    Public Property LaudoTexto As String
    Public Property ProcedimentoNome As String
    Public Property CodAnexo As Integer
    Public Property Anexo As Byte()
End Class
End Namespace
