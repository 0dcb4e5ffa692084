Namespace Global.DoctorsOffice.Util.Models
''' <summary>
''' One medicine as the prescription commands send it: the fields of the Medicamentos table plus
''' the type and text of its InfoMedicamento row.
''' </summary>
Public Class mdlMedicamento
    Public Property CodMedicamento As Short
    Public Property NomeMedicamento As String
    Public Property TipoMedicamento As String
    Public Property NomeComercial1 As String
    Public Property NomeComercial2 As String
    Public Property NomeComercial3 As String
    Public Property TipoUso As Short
    Public Property DoseKg As String
    Public Property Outros As String
    Public Property UsarReceituarioEspecial As String
    Public Property Descricao As String
    Public Property InfoMedTipo As Short
    Public Property InfoMedDescricao As String
    Public Property ExtraInfos As String
End Class
End Namespace
