' Holds one patient record as a flat set of properties and builds it from a DataRow, from another
' instance, or empty. ConverteDataTableToList turns each row of a table into an instance through
' the DataRow constructor. Most properties share their column's name, but CodigoMedico, Doutor and
' TemInformacoesClinicas are read from the columns CodMedico, NomeUsrMedico and TemInfoClinicas.
' The CodMedico and NomeUsrMedico properties expose the same values under those column names.
' ObtemMembros returns property names, so a caller gets "CodigoMedico", not the column name.
Imports PribeVio

Namespace Orms
Public Class ClasseORMPacientes
    Inherits ClasseORMBase
    Public Property CodPaciente As Integer
    Public Property Nome As String
    ''' <summary>
    ''' Date and time values are kept as the text that the row value's ToString produces, so their
    ''' format follows the stored value and the current culture, not a fixed pattern.
    ''' </summary>
    Public Property DtEntrada As String
    Public Property DtUltimaConsulta As String
    Public Property DtRetorno As String
    Public Property DtNascimento As String
    ''' <summary>
    ''' The DataRow constructor converts this to Int32 and then narrows it into a Short, so a column
    ''' value outside the Short range fails there with an overflow.
    ''' </summary>
    Public Property CodigoMedico As Short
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
    Public Property TemLembrete As String
    Public Property TemObs As String
    Public Property Medico As String
    Public Property Doutor As String
    Public Property FoneIndicacao As String
    Public Property CodConvenio As Short
    ''' <summary>
    ''' Read with Convert.ToSingle, so a decimal column loses precision beyond about seven
    ''' significant digits.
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
    Public Property TemInformacoesClinicas As String
    Public Property CodigoPrimeiroMedico As Short
    Public Property EspecialidadeFicha As Short
    Public Property EnviarMalaDireta As String
    Public Property FotoFicha As Short
    ''' <summary>
    ''' Neither constructor sets this or MesDiaNascimento, and ObtemMembros does not list them, so
    ''' they stay Nothing unless set directly.
    ''' </summary>
    Public Property AnoNascimento As String
    Public Property MesDiaNascimento As String
    ' The table's names for CodigoMedico and Doutor
    Public Property CodMedico As Short
        Get
            Return CodigoMedico
        End Get
        Set(value As Short)
            CodigoMedico = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes Doutor, matching the column name the DataRow constructor reads for Doutor.
    ''' </summary>
    Public Property NomeUsrMedico As String
        Get
            Return Doutor
        End Get
        Set(value As String)
            Doutor = value
        End Set
    End Property

    ''' <summary>
    ''' With the default -1 it returns all 45 names in declaration order. Any other value returns a
    ''' one-element array, e.g. 6 gives {"CodigoMedico"}. Valid indexes are 0 to 44, and any other
    ''' value throws IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String()
        Dim ListaMembros() As String = {
            "CodPaciente",
            "Nome",
            "DtEntrada",
            "DtUltimaConsulta",
            "DtRetorno",
            "DtNascimento",
            "CodigoMedico",
            "NomeFonetico",
            "Sexo",
            "Cor",
            "EstadoCivil",
            "Endereco",
            "Estado",
            "Cidade",
            "CEP",
            "Fone",
            "TipoFone",
            "Profissao",
            "Procedencia",
            "Naturalidade",
            "Pai",
            "Mae",
            "Conjuge",
            "ProfConjuge",
            "TemLembrete",
            "TemObs",
            "Medico",
            "Doutor",
            "FoneIndicacao",
            "CodConvenio",
            "ValorPagar",
            "ValorPago",
            "HoraMarcada",
            "NVisitas",
            "UltimoAtendimento",
            "FoneAdicional",
            "TipoFoneAdicional",
            "RecadoCom",
            "PacienteInternado",
            "TemFoto",
            "TemInformacoesClinicas",
            "CodigoPrimeiroMedico",
            "EspecialidadeFicha",
            "EnviarMalaDireta",
            "FotoFicha"
        }

        If IdxMembro = -1 Then
            Return ListaMembros
        Else
            ' A one-element array keeps the return type the same for both cases, so callers can
            ' loop over the result either way.
            Dim Lista(0) As String
            Lista(0) = ListaMembros(IdxMembro)
            Return Lista
        End If
    End Function

    ''' <summary>
    ''' Leaves every string as Nothing and every number at zero.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Every column read here must exist in the row, or the indexer throws. A DBNull in a text
    ''' column becomes an empty string through ToString, but a DBNull in a numeric column makes
    ''' Convert throw InvalidCastException.
    ''' </summary>
    Public Sub New(ByVal r As DataRow)
        Me.CodPaciente = Convert.ToInt32(r("CodPaciente"))
        Me.Nome = r("Nome").ToString
        Me.DtEntrada = r("DtEntrada").ToString
        Me.DtUltimaConsulta = r("DtUltimaConsulta").ToString
        Me.DtRetorno = r("DtRetorno").ToString
        Me.DtNascimento = r("DtNascimento").ToString
        ' The column is CodMedico, not CodigoMedico.
        Me.CodigoMedico = Convert.ToInt32(r("CodMedico"))
        Me.NomeFonetico = r("NomeFonetico").ToString
        Me.Sexo = r("Sexo").ToString
        Me.Cor = Convert.ToInt32(r("Cor"))
        Me.EstadoCivil = Convert.ToInt32(r("EstadoCivil"))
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
        Me.TemLembrete = r("TemLembrete").ToString
        Me.TemObs = r("TemObs").ToString
        Me.Medico = r("Medico").ToString
        ' Doutor is filled from the NomeUsrMedico column.
        Me.Doutor = r("NomeUsrMedico").ToString
        Me.FoneIndicacao = r("FoneIndicacao").ToString
        Me.CodConvenio = Convert.ToInt32(r("CodConvenio"))
        Me.ValorPagar = Convert.ToSingle(r("ValorPagar"))
        Me.ValorPago = Convert.ToSingle(r("ValorPago"))
        Me.HoraMarcada = r("HoraMarcada").ToString
        Me.NVisitas = Convert.ToInt32(r("NVisitas"))
        Me.UltimoAtendimento = r("UltimoAtendimento").ToString
        Me.FoneAdicional = r("FoneAdicional").ToString
        Me.TipoFoneAdicional = r("TipoFoneAdicional").ToString
        Me.RecadoCom = r("RecadoCom").ToString
        Me.PacienteInternado = r("PacienteInternado").ToString
        Me.TemFoto = r("TemFoto").ToString
        ' The column name is shortened to TemInfoClinicas.
        Me.TemInformacoesClinicas = r("TemInfoClinicas").ToString
        Me.CodigoPrimeiroMedico = Convert.ToInt32(r("CodigoPrimeiroMedico"))
        Me.EspecialidadeFicha = Convert.ToInt32(r("EspecialidadeFicha"))
        Me.EnviarMalaDireta = r("EnviarMalaDireta").ToString
        Me.FotoFicha = Convert.ToInt32(r("FotoFicha"))
    End Sub

    ''' <summary>
    ''' Copies the same 45 properties that ObtemMembros lists, one by one. AnoNascimento and
    ''' MesDiaNascimento are not copied, and a Nothing argument throws NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal obj As ClasseORMPacientes)
        Me.CodPaciente = obj.CodPaciente
        Me.Nome = obj.Nome
        Me.DtEntrada = obj.DtEntrada
        Me.DtUltimaConsulta = obj.DtUltimaConsulta
        Me.DtRetorno = obj.DtRetorno
        Me.DtNascimento = obj.DtNascimento
        Me.CodigoMedico = obj.CodigoMedico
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
        Me.Doutor = obj.Doutor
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
        Me.TemInformacoesClinicas = obj.TemInformacoesClinicas
        Me.CodigoPrimeiroMedico = obj.CodigoPrimeiroMedico
        Me.EspecialidadeFicha = obj.EspecialidadeFicha
        Me.EnviarMalaDireta = obj.EnviarMalaDireta
        Me.FotoFicha = obj.FotoFicha
    End Sub

    ''' <summary>
    ''' Uses no state of the instance it is called on, so a fresh New ClasseORMPacientes() can serve
    ''' as the caller. The list keeps the table's row order, and an empty table gives an empty list.
    ''' </summary>
    Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMPacientes)
        Dim l As New List(Of ClasseORMPacientes)
        Dim obj As ClasseORMPacientes
        For Each r As DataRow In dt.Rows
            ' Any row that fails the DataRow constructor aborts the whole conversion, and no
            ' partial list is returned.
            obj = New ClasseORMPacientes(r)
            l.Add(obj)
        Next
        Return l
    End Function
End Class
End Namespace
