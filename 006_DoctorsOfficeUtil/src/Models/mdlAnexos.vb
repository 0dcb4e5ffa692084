' Maps an attachment row from a DataRow into trimmed text and integer properties. Callers can then
' add patient and professional details from separate rows through the two Fill functions. The row
' constructor lets bad input throw, while the Fill functions catch every error and report success
' as a Boolean, so callers must check their result. Dates and times stay as text exactly as read
' from the row.
Namespace Models
Public Class mdlAnexos

    Property IdSeq As Integer
    Public Property Status As String
    Public Property TituloAnexo As String
    Public Property ExtensaoAnexo As String
    Public Property TipoAnexo As Short
    Public Property NomeArquivo As String
    Public Property CaminhoArquivo As String
    Public Property Permissao As String
    Public Property CodDonoAnexo As Integer
    Public Property CodPaciente As Integer
    Public Property ChaveHistorico As String
    Public Property Assinado As String
    Public Property NomeCertificado As String
    Public Property DataAssinatura As String
    Public Property HoraAssinatura As String
    Public Property DocumentoAssinante As String
    Public Property CodUsuarioAssinou As Integer
    Public Property Medico As String
    Public Property DataInsercao As String
    Public Property HoraInsercao As String
    Public Property DataAlteracao As String
    Public Property HoraAlteracao As String
    Public Property UsrInsercao As String
    Public Property UsrAlteracao As String
    Public Property EnviadoEmail As String
    Public Property Compartilhado As String
    Public Property Impresso As String
    Public Property AcessadoOnline As String
    Public Property FlagAnexo As String
    Public Property CodAcesso As String
    Public Property InseridoHistorico As String
    Public Property MedicamentosDispensados As String
    Public Property SenhaITI As String
    Public Property Resumo As String


#Region "PACIENTE"

    Public Property NomePaciente As String
    Public Property Fone As String
    Public Property Nascimento As String
    Public Property CodConvenio As String
    Public Property NomeConvenio As String
    Public Property Matricula As String
    Public Property CPF As String

#End Region

#Region "PROFISSIONAL"

    Public Property CodProfissional As Integer
    Public Property NomeProfissional As String
    Public Property CRM As String
    Public Property SiglaConselho As String

#End Region

#Region "FOTO PROF / PAC"

    Public Property CodImagemProfissional As Integer
    Public Property CodImagemPaciente As Integer

#End Region

    'Usado pelo servidor
    Public Property ExtraInfos As String

    ''' <summary>
    ''' Leaves every property at its default so callers can populate the object member by member.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Expects every named column to exist in the row's table, since a missing column makes the
    ''' indexer throw. Text columns holding DBNull become empty strings because DBNull converts to
    ''' an empty string. Integer columns do not get that treatment: DBNull or an empty value in
    ''' IdSeq or a code column makes Convert.ToInt32 throw, and the object is not built.
    ''' </summary>
    Public Sub New(r As DataRow)
        Me.IdSeq = Convert.ToInt32(r("IdSeq"))
        Me.Status = r("Status").ToString.Trim
        Me.TituloAnexo = r("TituloAnexo").ToString.Trim
        Me.ExtensaoAnexo = r("ExtensaoAnexo").ToString.Trim
        ' The Integer result is narrowed into the Short property, so a value outside -32768 to
        ' 32767 raises an overflow error.
        Me.TipoAnexo = Convert.ToInt32(r("TipoAnexo").ToString.Trim)
        Me.NomeArquivo = r("NomeArquivo").ToString.Trim
        Me.CaminhoArquivo = r("CaminhoArquivo").ToString.Trim
        Me.Permissao = r("Permissao").ToString.Trim
        Me.CodDonoAnexo = Convert.ToInt32(r("CodDonoAnexo").ToString.Trim)
        Me.CodPaciente = Convert.ToInt32(r("CodPaciente").ToString.Trim)
        Me.ChaveHistorico = r("ChaveHistorico").ToString.Trim
        Me.Assinado = r("Assinado").ToString.Trim
        Me.NomeCertificado = r("NomeCertificado").ToString.Trim
        Me.DataAssinatura = r("DataAssinatura").ToString.Trim
        Me.HoraAssinatura = r("HoraAssinatura").ToString.Trim
        Me.DocumentoAssinante = r("DocumentoAssinante").ToString.Trim
        Me.CodUsuarioAssinou = Convert.ToInt32(r("CodUsuarioAssinou").ToString.Trim)
        Me.Medico = r("Medico").ToString.Trim
        Me.DataInsercao = r("DataInsercao").ToString.Trim
        Me.HoraInsercao = r("HoraInsercao").ToString.Trim
        ' The column names read here are DataAteracao and HoraAteracao, which must match the
        ' source table's names exactly.
        Me.DataAlteracao = r("DataAteracao").ToString.Trim
        Me.HoraAlteracao = r("HoraAteracao").ToString.Trim
        Me.UsrInsercao = r("UsrInsercao").ToString.Trim
        Me.UsrAlteracao = r("UsrAlteracao").ToString.Trim
        Me.EnviadoEmail = r("EnviadoEmail").ToString.Trim
        Me.Compartilhado = r("Compartilhado").ToString.Trim
        Me.Impresso = r("Impresso").ToString.Trim
        Me.AcessadoOnline = r("AcessadoOnline").ToString.Trim
        Me.FlagAnexo = r("FlagAnexo").ToString.Trim
        Me.CodAcesso = r("CodAcesso").ToString.Trim
        Me.Resumo = r("Resumo").ToString.Trim
        ' For these three columns a Nothing value leaves the property Nothing instead of throwing,
        ' while DBNull still yields an empty string.
        Me.InseridoHistorico = r("InseridoHistorico")?.ToString.Trim
        Me.MedicamentosDispensados = r("MedicamentosDispensados")?.ToString.Trim
        Me.SenhaITI = r("SenhaITI")?.ToString.Trim
    End Sub

    ''' <summary>
    ''' Fills the patient section from a patient row and returns True, or returns False on any
    ''' exception. Properties assigned before the failing column keep their new values, so a False
    ''' result can leave the object partly filled.
    ''' </summary>
    Public Function FillCamposPaciente(r As DataRow) As Boolean
        Try
            Me.NomePaciente = r("Nome").ToString.Trim
            ' The code is parsed to an integer and stored back as text, so "007" becomes "7". A
            ' non-numeric code makes the function return False.
            Me.CodConvenio = Convert.ToInt32(r("CodConvenio").ToString.Trim)
            Me.NomeConvenio = r("NomeConvenio").ToString.Trim
            Me.Matricula = r("Matricula").ToString.Trim
            Me.CPF = r("CPF").ToString.Trim
            ' The birth date is the year text followed by the month-day text, e.g. "1985" and
            ' "0312" give "19850312", with no separator or validation added.
            Me.Nascimento = r("AnoNascimento").ToString.Trim & r("MesDiaNascimento").ToString.Trim
            Me.CodImagemPaciente = Convert.ToInt32(r("FotoFicha").ToString.Trim)
            ' FoneSMS picks which number becomes Fone: "2" takes FoneAdicional, "3" takes
            ' FoneAdicional2, and any other value, including empty, falls back to Fone.
            Select Case r("FoneSMS").ToString.Trim
                Case "2"
                    Me.Fone = r("FoneAdicional").ToString.Trim
                Case "3"
                    Me.Fone = r("FoneAdicional2").ToString.Trim
                Case Else
                    Me.Fone = r("Fone").ToString.Trim
            End Select
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Works like FillCamposPaciente but for the professional section. The photo code comes from
    ''' the caller rather than the row, and it is assigned only if the earlier columns read without
    ''' error.
    ''' </summary>
    Public Function FillCamposProfissional(ByVal r As DataRow, CodigoFoto As Integer) As Boolean
        Try
            Me.CodProfissional = Convert.ToInt32(r("CodProfissional").ToString.Trim)
            Me.NomeProfissional = r("NomeProfissional").ToString.Trim
            Me.CRM = r("CRM").ToString.Trim
            Me.SiglaConselho = r("SiglaConselho").ToString.Trim
            Me.CodImagemProfissional = CodigoFoto
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
End Namespace
