' Turns database rows describing a patient into flat objects with one property per column, and
' copies those objects. ConverteDataTableToList walks the rows of a DataTable and builds one
' object per row through the DataRow constructor, so the column names read there are the columns
' every source table must supply. The copy constructor duplicates an existing object property by
' property. Dates, times and flags are kept as the text the row produces, while codes become
' Short, the key becomes Integer and money amounts become Single.
Namespace CALROLIA.Model
    Public Class ormPaciente
        Inherits mdlBase
        Implements DorreVex.ImdlDoctors(Of ormPaciente)


#Region "Implements ImdlDoctors(Of ormPaciente)"
        ''' <summary>
        ''' Objects are added in dt.Rows order, so list index matches row index, and an empty table
        ''' yields an empty list. If any row fails conversion in the DataRow constructor, the
        ''' exception escapes and no partial list is returned.
        ''' </summary>
        Public Overloads Function ConverteDataTableToList(ByVal dt As DataTable) As System.Collections.Generic.List(Of ormPaciente) Implements ImdlDoctors(Of ormPaciente).ConverteDataTableToList
            Dim olList As New List(Of ormPaciente)
            Dim r As DataRow
            For Each r In dt.Rows
                Dim ol As New ormPaciente(r)
                olList.Add(ol)
            Next

            Return olList
        End Function


#End Region


        ''' <summary>
        ''' Leaves every property at its default, so strings are Nothing and numbers are zero until
        ''' set.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Every column named below must exist in the row, or the indexer throws. Columns read with
        ''' ToString accept DBNull and turn it into an empty string. Columns passed to
        ''' Convert.ToInt32, ToInt16 or ToSingle throw InvalidCastException on DBNull.
        ''' </summary>
        Public Sub New(ByVal r As DataRow)
            Me.CodPaciente = Convert.ToInt32(r("CodPaciente"))
            Me.Nome = r("Nome").ToString
            ' The date is stored as ToString output, so a DateTime column becomes text in the
            ' current culture's format rather than a fixed pattern.
            Me.DtEntrada = r("DtEntrada").ToString
            Me.DtUltimaConsulta = r("DtUltimaConsulta").ToString
            Me.DtRetorno = r("DtRetorno").ToString
            Me.DtNascimento = r("DtNascimento").ToString
            Me.AnoNascimento = r("AnoNascimento").ToString
            Me.MesDiaNascimento = r("MesDiaNascimento").ToString
            ' Convert.ToInt16 rounds fractional inputs to the nearest even value, so 2.5 becomes 2
            ' and 3.5 becomes 4. Values above 32767 throw OverflowException.
            Me.CodMedico = Convert.ToInt16(r("CodMedico"))
            ' Unlike the ToString columns, CStr throws InvalidCastException on DBNull, so this
            ' column must never be null in the source.
            Me.NomeFonetico = CStr(r("NomeFonetico"))
            Me.Sexo = r("Sexo").ToString
            Me.Cor = Convert.ToInt16(r("Cor"))
            Me.EstadoCivil = Convert.ToInt16(r("EstadoCivil"))
            Me.Endereco = r("Endereco").ToString
            Me.Estado = r("Estado").ToString
            Me.Cidade = r("Cidade").ToString
            Me.CEP = r("CEP").ToString
            Me.Fone = r("Fone").ToString
            Me.TipoFone = r("TipoFone").ToString
            Me.Profissao = r("Profissao").ToString
            Me.Procedencia = r("Procedencia").ToString
            Me.Naturalidade = r("Naturalidade").ToString
            Me.Pai = r("Pai").ToString
            Me.Mae = r("Mae").ToString
            Me.Conjuge = r("Conjuge").ToString
            Me.ProfConjuge = r("ProfConjuge").ToString
            ' Flags such as this one are kept as text; a Boolean column renders as "True" or
            ' "False" rather than being stored as a Boolean.
            Me.TemLembrete = r("TemLembrete").ToString
            Me.TemObs = r("TemObs").ToString
            Me.Medico = r("Medico").ToString
            Me.NomeUsrMedico = r("NomeUsrMedico").ToString
            Me.FoneIndicacao = r("FoneIndicacao").ToString
            Me.CodConvenio = Convert.ToInt16(r("CodConvenio"))
            ' Single keeps about seven significant digits, so an amount of 12345678.9 is held as
            ' 12345679.
            Me.ValorPagar = Convert.ToSingle(r("ValorPagar"))
            Me.ValorPago = Convert.ToSingle(r("ValorPago"))
            Me.HoraMarcada = r("HoraMarcada").ToString
            Me.NVisitas = Convert.ToInt16(r("NVisitas"))
            Me.UltimoAtendimento = r("UltimoAtendimento").ToString
            Me.FoneAdicional = r("FoneAdicional").ToString
            Me.TipoFoneAdicional = r("TipoFoneAdicional").ToString
            Me.RecadoCom = r("RecadoCom").ToString
            Me.PacienteInternado = r("PacienteInternado").ToString
            Me.TemFoto = r("TemFoto").ToString
            Me.TemInfoClinicas = r("TemInfoClinicas").ToString
            Me.CodigoPrimeiroMedico = Convert.ToInt16(r("CodigoPrimeiroMedico"))
            Me.EspecialidadeFicha = Convert.ToInt16(r("EspecialidadeFicha"))
            Me.EnviarMalaDireta = r("EnviarMalaDireta").ToString
            Me.FotoFicha = Convert.ToInt16(r("FotoFicha"))
            Me.UltimaAlteracao = r("UltimaAlteracao").ToString
            Me.StatusFinanceiro = r("StatusFinanceiro").ToString
            Me.Filler = r("Filler").ToString
        End Sub
        ''' <summary>
        ''' Only the properties declared in this class are copied. Because each of them is a value
        ''' type or an immutable string, the copy shares no mutable state with obj. Passing Nothing
        ''' throws NullReferenceException on the first read.
        ''' </summary>
        Public Sub New(ByVal obj As ormPaciente)
            Me.CodPaciente = obj.CodPaciente
            Me.Nome = obj.Nome
            Me.DtEntrada = obj.DtEntrada
            Me.DtUltimaConsulta = obj.DtUltimaConsulta
            Me.DtRetorno = obj.DtRetorno
            Me.DtNascimento = obj.DtNascimento
            Me.AnoNascimento = obj.AnoNascimento
            Me.MesDiaNascimento = obj.MesDiaNascimento
            Me.CodMedico = obj.CodMedico
            Me.NomeFonetico = obj.NomeFonetico
            Me.Sexo = obj.Sexo
            Me.Cor = obj.Cor
            Me.EstadoCivil = obj.EstadoCivil
            Me.Endereco = obj.Endereco
            Me.Estado = obj.Estado
            Me.Cidade = obj.Cidade
            Me.CEP = obj.CEP
            Me.Fone = obj.Fone
            Me.TipoFone = obj.TipoFone
            Me.Profissao = obj.Profissao
            Me.Procedencia = obj.Procedencia
            Me.Naturalidade = obj.Naturalidade
            Me.Pai = obj.Pai
            Me.Mae = obj.Mae
            Me.Conjuge = obj.Conjuge
            Me.ProfConjuge = obj.ProfConjuge
            Me.TemLembrete = obj.TemLembrete
            Me.TemObs = obj.TemObs
            Me.Medico = obj.Medico
            Me.NomeUsrMedico = obj.NomeUsrMedico
            Me.FoneIndicacao = obj.FoneIndicacao
            Me.CodConvenio = obj.CodConvenio
            Me.ValorPagar = obj.ValorPagar
            Me.ValorPago = obj.ValorPago
            Me.HoraMarcada = obj.HoraMarcada
            Me.NVisitas = obj.NVisitas
            Me.UltimoAtendimento = obj.UltimoAtendimento
            Me.FoneAdicional = obj.FoneAdicional
            Me.TipoFoneAdicional = obj.TipoFoneAdicional
            Me.RecadoCom = obj.RecadoCom
            Me.PacienteInternado = obj.PacienteInternado
            Me.TemFoto = obj.TemFoto
            Me.TemInfoClinicas = obj.TemInfoClinicas
            Me.CodigoPrimeiroMedico = obj.CodigoPrimeiroMedico
            Me.EspecialidadeFicha = obj.EspecialidadeFicha
            Me.EnviarMalaDireta = obj.EnviarMalaDireta
            Me.FotoFicha = obj.FotoFicha
            Me.UltimaAlteracao = obj.UltimaAlteracao
            Me.StatusFinanceiro = obj.StatusFinanceiro
            Me.Filler = obj.Filler
        End Sub
        ''' <summary>
        ''' This is the only Integer key. Every other code below is Short and is limited to 32767.
        ''' </summary>
        Public Property CodPaciente As Integer
        Public Property Nome As String
        Public Property DtEntrada As String
        Public Property DtUltimaConsulta As String
        Public Property DtRetorno As String
        Public Property DtNascimento As String
        Public Property AnoNascimento As String
        Public Property MesDiaNascimento As String
        Public Property CodMedico As Short
        Public Property NomeFonetico As String
        Public Property Sexo As String
        Public Property Cor As Short
        Public Property EstadoCivil As Short
        Public Property Endereco As String
        Public Property Estado As String
        Public Property Cidade As String
        Public Property CEP As String
        Public Property Fone As String
        Public Property TipoFone As String
        Public Property Profissao As String
        Public Property Procedencia As String
        Public Property Naturalidade As String
        Public Property Pai As String
        Public Property Mae As String
        Public Property Conjuge As String
        Public Property ProfConjuge As String
        ''' <summary>
        ''' Filled from ToString in the DataRow constructor, so this holds an empty string, not
        ''' Nothing, when the column is DBNull.
        ''' </summary>
        Public Property TemLembrete As String
        Public Property TemObs As String
        Public Property Medico As String
        Public Property NomeUsrMedico As String
        Public Property FoneIndicacao As String
        Public Property CodConvenio As Short
        ''' <summary>
        ''' ValorPagar and ValorPago are independent values, and this class neither checks nor
        ''' derives one from the other.
        ''' </summary>
        Public Property ValorPagar As Single
        Public Property ValorPago As Single
        Public Property HoraMarcada As String
        Public Property NVisitas As Short
        Public Property UltimoAtendimento As String
        Public Property FoneAdicional As String
        Public Property TipoFoneAdicional As String
        Public Property RecadoCom As String
        Public Property PacienteInternado As String
        Public Property TemFoto As String
        Public Property TemInfoClinicas As String
        Public Property CodigoPrimeiroMedico As Short
        Public Property EspecialidadeFicha As Short
        Public Property EnviarMalaDireta As String
        Public Property FotoFicha As Short
        Public Property UltimaAlteracao As String
        Public Property StatusFinanceiro As String
        ''' <summary>
        ''' The last column read by the DataRow constructor and the last copied by the copy
        ''' constructor. A new property must be added to both constructors, or it stays at its
        ''' default.
        ''' </summary>
        Public Property Filler As String
    End Class


End Namespace
