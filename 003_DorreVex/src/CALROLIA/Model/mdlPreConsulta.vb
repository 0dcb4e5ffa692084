' Holds one pre-consultation record as eight string properties, copied field by field from an ORM
' object or a DataRow, or set to empty strings; no value is converted further or validated.
Imports DoctorsOffice.Util.Orms

Namespace CALROLIA.Model
Public Class mdlPreConsulta

#Region "Constructors"

    Public Property CODPACIENTE As String
    Public Property DATACONSULTA As String
    Public Property ATRIBUTO As String
    Public Property OBSERVACAO As String
    Public Property POSLINHA As String
    Public Property POSICAOPRECONSULTADIA As String
    Public Property CODMEDICO As String
    Public Property PRECONS As String

    ''' <summary>
    ''' Starts every property as an empty string rather than Nothing, so callers can compare or
    ''' concatenate them without null checks.
    ''' </summary>
    Public Sub New()
        CODPACIENTE = ""
        DATACONSULTA = ""
        ATRIBUTO = ""
        OBSERVACAO = ""
        POSLINHA = ""
        POSICAOPRECONSULTADIA = ""
        CODMEDICO = ""
        PRECONS = ""
    End Sub

    Public Sub New(ormPreConsulta As ClasseORMPreConsulta)
        CODPACIENTE = ormPreConsulta.CodPaciente
        DATACONSULTA = ormPreConsulta.DataConsulta
        ATRIBUTO = ormPreConsulta.Atributo
        OBSERVACAO = ormPreConsulta.Observacao
        POSLINHA = ormPreConsulta.PosLinha
        POSICAOPRECONSULTADIA = ormPreConsulta.PosicaoPreConsultaDia
        CODMEDICO = ormPreConsulta.CodMedico
        PRECONS = ormPreConsulta.PreCons
    End Sub

    ''' <summary>
    ''' Each named column must exist in the row, and its value is converted implicitly to String, so
    ''' a DBNull value throws instead of becoming an empty string.
    ''' </summary>
    Public Sub New(rowPreConsulta As DataRow)
        CODPACIENTE = rowPreConsulta("CODPACIENTE")
        DATACONSULTA = rowPreConsulta("DATACONSULTA")
        ATRIBUTO = rowPreConsulta("ATRIBUTO")
        OBSERVACAO = rowPreConsulta("OBSERVACAO")
        POSLINHA = rowPreConsulta("POSLINHA")
        POSICAOPRECONSULTADIA = rowPreConsulta("POSICAOPRECONSULTADIA")
        CODMEDICO = rowPreConsulta("CODMEDICO")
        PRECONS = rowPreConsulta("PRECONS")
    End Sub

#End Region

End Class
End Namespace
