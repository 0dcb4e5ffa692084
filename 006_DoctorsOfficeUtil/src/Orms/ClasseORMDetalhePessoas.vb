' Maps one person-detail record (address, phones, e-mails, document numbers, birth data, superior,
' cost center, observation codes, roles and filler slots) between ADO.NET rows and a typed object.
' Rows come in through the DataRow constructor, one at a time or in bulk through
' ConverteDataTableToList, and the copy constructor duplicates an already built object.
' ObtemMembros reports the property names in a fixed order for the IClasseORM contract. The
' property list, the names in ObtemMembros and the column names read from the row are kept by
' hand, so adding or renaming a field means editing all three together.
Imports System.Web
Imports PribeVio

Namespace Orms
    Public Class ClasseORMDetalhePessoas
        Inherits ClasseORMBase
        Implements IClasseORM
        Public Property CodDetalhePessoa As Integer
        Public Property Sexo As String
        Public Property DataInicioAtividades As String
        Public Property DataFimAtividades As String
        Public Property DescricaoFuncao As String
        Public Property TipoLogradouro As String
        Public Property Logradouro As String
        Public Property Numero As String
        Public Property Complemento As String
        Public Property Bairro As String
        Public Property Cidade As String
        Public Property UF As String
        Public Property CEP As String
        Public Property CodigoIBGE As String
        Public Property Fone1 As String
        Public Property Fone2 As String
        Public Property Fone3 As String
        Public Property TipoFone1 As String
        Public Property TipoFone2 As String
        Public Property TipoFone3 As String
        ''' <summary>
        ''' Declared Short but filled from Convert.ToInt32, so a column value outside -32768..32767
        ''' fails with an OverflowException when the row is loaded.
        ''' </summary>
        Public Property TelefoneReceberSMS As Short
        Public Property Email As String
        Public Property EmailAlternativo As String
        Public Property CpfCnpj As String
        Public Property [RG] As String
        Public Property Foto As Integer
        Public Property AnoNascimento As String
        Public Property MesNascimento As String
        Public Property DtNascimento As String
        Public Property CodChefeDireto As Integer
        Public Property ChefeSetor As String
        Public Property CodCentroCusto As Integer
        Public Property CodObsCurriculum As Integer
        Public Property CodObsCurriculumResumido As Integer
        Public Property CodObsGeralOutro As Integer
        Public Property CodRoles As String
        Public Property FillerStr As String
        Public Property FillerInt1 As Integer
        Public Property FillerInt2 As Integer
        Public Property FillerInt3 As Integer

        ''' <summary>
        ''' Returns the property names in declaration order, 40 entries at indices 0 to 39. The
        ''' default -1 returns the whole array; any other index returns a one-element array, e.g. 24
        ''' gives {"RG"}. An index below -1 or above 39 throws IndexOutOfRangeException.
        ''' </summary>
        Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros

            ' The array is rebuilt on every call, so callers may change the returned array without
            ' affecting later calls.
            Dim ao_membros As String() = {
                "CodDetalhePessoa",
                "Sexo",
                "DataInicioAtividades",
                "DataFimAtividades",
                "DescricaoFuncao",
                "TipoLogradouro",
                "Logradouro",
                "Numero",
                "Complemento",
                "Bairro",
                "Cidade",
                "UF",
                "CEP",
                "CodigoIBGE",
                "Fone1",
                "Fone2",
                "Fone3",
                "TipoFone1",
                "TipoFone2",
                "TipoFone3",
                "TelefoneReceberSMS",
                "Email",
                "EmailAlternativo",
                "CpfCnpj",
                "RG",
                "Foto",
                "AnoNascimento",
                "MesNascimento",
                "DtNascimento",
                "CodChefeDireto",
                "ChefeSetor",
                "CodCentroCusto",
                "CodObsCurriculum",
                "CodObsCurriculumResumido",
                "CodObsGeralOutro",
                "CodRoles",
                "FillerStr",
                "FillerInt1",
                "FillerInt2",
                "FillerInt3"
            }

            If (IdxMembro = -1) Then
                Return ao_membros
            End If

            Return {ao_membros(IdxMembro)}

        End Function

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Every column named here must exist in the row's table, or the indexer throws
        ''' ArgumentException. Text fields use ToString, so a DBNull becomes an empty string.
        ''' Integer fields use Convert.ToInt32, which throws InvalidCastException on DBNull and
        ''' parses numeric strings, so nullable numeric columns need a value before they reach this
        ''' constructor.
        ''' </summary>
        Public Sub New(ByVal r As DataRow)

            CodDetalhePessoa = Convert.ToInt32(r("CodDetalhePessoa"))
            Sexo = r("Sexo").ToString()
            ' If the column holds a DateTime, ToString formats it with the current culture, so the
            ' stored text depends on the thread's culture settings.
            DataInicioAtividades = r("DataInicioAtividades").ToString()
            DataFimAtividades = r("DataFimAtividades").ToString()
            DescricaoFuncao = r("DescricaoFuncao").ToString()
            TipoLogradouro = r("TipoLogradouro").ToString()
            Logradouro = r("Logradouro").ToString()
            Numero = r("Numero").ToString()
            Complemento = r("Complemento").ToString()
            Bairro = r("Bairro").ToString()
            Cidade = r("Cidade").ToString()
            UF = r("UF").ToString()
            CEP = r("CEP").ToString()
            CodigoIBGE = r("CodigoIBGE").ToString()
            Fone1 = r("Fone1").ToString()
            Fone2 = r("Fone2").ToString()
            Fone3 = r("Fone3").ToString()
            TipoFone1 = r("TipoFone1").ToString()
            TipoFone2 = r("TipoFone2").ToString()
            TipoFone3 = r("TipoFone3").ToString()
            TelefoneReceberSMS = Convert.ToInt32(r("TelefoneReceberSMS"))
            Email = r("Email").ToString()
            EmailAlternativo = r("EmailAlternativo").ToString()
            CpfCnpj = r("CpfCnpj").ToString()
            [RG] = r("RG").ToString()
            Foto = Convert.ToInt32(r("Foto"))
            AnoNascimento = r("AnoNascimento").ToString()
            MesNascimento = r("MesNascimento").ToString()
            DtNascimento = r("DtNascimento").ToString()
            CodChefeDireto = Convert.ToInt32(r("CodChefeDireto"))
            ChefeSetor = r("ChefeSetor").ToString()
            CodCentroCusto = Convert.ToInt32(r("CodCentroCusto"))
            CodObsCurriculum = Convert.ToInt32(r("CodObsCurriculum"))
            CodObsCurriculumResumido = Convert.ToInt32(r("CodObsCurriculumResumido"))
            CodObsGeralOutro = Convert.ToInt32(r("CodObsGeralOutro"))
            CodRoles = r("CodRoles").ToString()
            FillerStr = r("FillerStr").ToString()
            FillerInt1 = Convert.ToInt32(r("FillerInt1"))
            FillerInt2 = Convert.ToInt32(r("FillerInt2"))
            FillerInt3 = Convert.ToInt32(r("FillerInt3"))

        End Sub

        ''' <summary>
        ''' Copies every property from obj one by one. Strings are immutable, so the two objects can
        ''' be edited independently afterwards. A Nothing argument throws NullReferenceException on
        ''' the first read.
        ''' </summary>
        Public Sub New(ByVal obj As ClasseORMDetalhePessoas)

            CodDetalhePessoa = obj.CodDetalhePessoa
            Sexo = obj.Sexo
            DataInicioAtividades = obj.DataInicioAtividades
            DataFimAtividades = obj.DataFimAtividades
            DescricaoFuncao = obj.DescricaoFuncao
            TipoLogradouro = obj.TipoLogradouro
            Logradouro = obj.Logradouro
            Numero = obj.Numero
            Complemento = obj.Complemento
            Bairro = obj.Bairro
            Cidade = obj.Cidade
            UF = obj.UF
            CEP = obj.CEP
            CodigoIBGE = obj.CodigoIBGE
            Fone1 = obj.Fone1
            Fone2 = obj.Fone2
            Fone3 = obj.Fone3
            TipoFone1 = obj.TipoFone1
            TipoFone2 = obj.TipoFone2
            TipoFone3 = obj.TipoFone3
            TelefoneReceberSMS = obj.TelefoneReceberSMS
            Email = obj.Email
            EmailAlternativo = obj.EmailAlternativo
            CpfCnpj = obj.CpfCnpj
            [RG] = obj.[RG]
            Foto = obj.Foto
            AnoNascimento = obj.AnoNascimento
            MesNascimento = obj.MesNascimento
            DtNascimento = obj.DtNascimento
            CodChefeDireto = obj.CodChefeDireto
            ChefeSetor = obj.ChefeSetor
            CodCentroCusto = obj.CodCentroCusto
            CodObsCurriculum = obj.CodObsCurriculum
            CodObsCurriculumResumido = obj.CodObsCurriculumResumido
            CodObsGeralOutro = obj.CodObsGeralOutro
            CodRoles = obj.CodRoles
            FillerStr = obj.FillerStr
            FillerInt1 = obj.FillerInt1
            FillerInt2 = obj.FillerInt2
            FillerInt3 = obj.FillerInt3

        End Sub

        ''' <summary>
        ''' Uses no state of the instance it is called on; an empty object from New() is enough. The
        ''' list keeps the table's row order, and an empty table gives an empty list. A row that
        ''' fails in the DataRow constructor stops the loop and the exception propagates, so no
        ''' partial list is returned.
        ''' </summary>
        Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMDetalhePessoas)
            Dim ao_return As New List(Of ClasseORMDetalhePessoas)
            For Each r As DataRow In dt.Rows
                Dim o As New ClasseORMDetalhePessoas(r)
                ao_return.Add(o)
            Next
            Return ao_return
        End Function

    End Class
End Namespace
