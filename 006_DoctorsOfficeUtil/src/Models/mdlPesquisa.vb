' Builds a record in one of three ways: empty, from a ClasseORMModeloPesquisa, or from a DataRow.
Imports DoctorsOffice.Util.Orms

Namespace Models

    Public Class mdlPesquisa
        Public Property CodPesquisa As Integer
        Public Property CodModeloPesquisa As Integer
        Public Property NomeModelo As String
        Public Property Status As String
        Public Property TipoModelo As Short
        Public Property LstItensModeloPesquisaJSON As String
        Public Property NomeMedico As String
        Public Property NomePaciente As String
        Public Property CodigoPaciente As Integer
        Public Property DescricaoTipoAtendimento As String
        Public Property DataAgendamento As String
        Public Property NomeAgenda As String

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies the values exactly as given, without trimming them.
        ''' </summary>
        Public Sub New(ObjModeloPesquisa As ClasseORMModeloPesquisa)
            Me.CodModeloPesquisa = ObjModeloPesquisa.CodModeloPesquisa
            Me.NomeModelo = ObjModeloPesquisa.NomeModelo
            Me.Status = ObjModeloPesquisa.Status
            Me.TipoModelo = ObjModeloPesquisa.TipoModelo
        End Sub

        ''' <summary>
        ''' Text columns are trimmed, and ToString turns DBNull into an empty string. A DBNull or
        ''' non-numeric value in either numeric column makes Convert throw.
        ''' </summary>
        Public Sub New(r As DataRow)
            Me.CodModeloPesquisa = Convert.ToInt32(r("CodModeloPesquisa"))
            Me.NomeModelo = r("NomeModelo").ToString.Trim
            Me.Status = r("Status").ToString.Trim
            Me.TipoModelo = Convert.ToInt16(r("TipoModelo"))
        End Sub
    End Class

End Namespace
