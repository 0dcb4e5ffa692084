Namespace Models
''' <summary>
''' One exam report header of a patient with its exams, as the remote server sends it (JSON).
''' </summary>
Public Class mdlLaudos
    Public Property CodCabLaudo As Integer
    Public Property CodPaciente As Integer
    Public Property NomeMedico As String
    Public Property NomeSolicitante As String
    Public Property NomeUsuario As String
    ''' <summary>
    ''' Dates and times in this class are kept as String, so any format check or conversion is left
    ''' to the code that reads them.
    ''' </summary>
    Public Property CabLaudoDtLancamento As String
    Public Property CabLaudoDtDigitacao As String
    ''' <summary>
    ''' CabLaudoLancadoDespesas and CabLaudoStatus are Integer, while flags such as
    ''' CabLaudoEtiquetaImpressa and CabLaudoEMailEnviado are String.
    ''' </summary>
    Public Property CabLaudoLancadoDespesas As Integer
    Public Property CabLaudoDtEntrega As String
    Public Property CabLaudoHoraEntrega As String
    Public Property CabLaudoDtPegou As String
    Public Property CabLaudoHoraPegou As String
    Public Property CabLaudoStatus As Integer
    Public Property CabLaudoUsrAlteracao As String
    Public Property CabLaudoQuemPegouResultado As String
    Public Property CabLaudoParentescoPegou As String
    Public Property CabLaudoDataHoraAlteracao As String
    Public Property CabLaudoEtiquetaImpressa As String
    Public Property CabLaudoEMailEnviado As String
    Public Property CabLaudoObs As String
    Public Property NomePaciente As String
    Public Property DtNascimentoPaciente As String
    Public Property SexoPaciente As String
    Public Property Convenio As String
    ''' <summary>
    ''' The list is created with each new instance, so a header built without exams starts with an
    ''' empty list rather than Nothing.
    ''' </summary>
    Public Property ExamesPaci As New List(Of mdlExamesPaciente)
End Class
End Namespace
