Namespace Orms
''' <summary>
''' CLASSE ORM - Profissionias
''' </summary>
''' <remarks></remarks>
Public Class ClasseORMProfissionais
    Inherits ClasseORMBase
    Implements IClasseORM
    ''' <summary>
    ''' Codigo profissional
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CodProfissional As Integer
    ''' <summary>
    ''' Abreviatura
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Abreviatura As String
    ''' <summary>
    ''' Nome Profissional
    ''' </summary>
    ''' <remarks></remarks>
    Public Property NomeProfissional As String
    ''' <summary>
    ''' Número CRM
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CRM As String
    ''' <summary>
    ''' Numero do CPF do Profissional.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CPF As String
    ''' <summary>
    ''' Função Principal
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FuncaoPrincipal As String
    ''' <summary>
    ''' Tipo da pessoa.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property TipoPessoa As String
    ''' <summary>
    ''' LOGIN USUARIO - REFERENCIA TABELA USUARIOS
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Usuario As String
    ''' <summary>
    ''' PROFISSIONAL ATIVO
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Ativo As String
    ''' <summary>
    ''' CBOS
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CBOS As Integer
    ''' <summary>
    ''' Endereço
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Endereco As String
    ''' <summary>
    ''' CBOS ATUALIZADO
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CBOS_NOVO As String
    ''' <summary>
    ''' Municipio
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Municipio As String
    ''' <summary>
    ''' UF
    ''' </summary>
    ''' <remarks></remarks>
    Public Property UF As String
    ''' <summary>
    ''' IBGE
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IBGE As Integer
    ''' <summary>
    ''' CEP
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CEP As Integer
    ''' <summary>
    ''' CNES
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CNES As Integer
    ''' <summary>
    ''' Tipo logradouro ID
    ''' </summary>
    ''' <remarks></remarks>
    Public Property TipoLogradouro As Short
    ''' <summary>
    ''' UFCRM
    ''' </summary>
    ''' <remarks></remarks>
    Public Property UFCRM As String
    ''' <summary>
    ''' SIGLA CONSELHO
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SiglaConselho As String
    ''' <summary>
    ''' Codigo medico - Service Pacientes.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CodMedico As Short
    ''' <summary>
    ''' STATUS
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Status As String
    ''' <summary>
    ''' GRUPO PROFISSIONAL
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CodGrupo As Short
    ''' <summary>
    ''' Preenchimento da classe.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Filler As String

    ''' <summary>
    ''' Retorna o nome dos membros da classe para que possa ser realizado algum procedimento interno com o auxilio da Reflection.
    ''' </summary>
    ''' <param name="IdxMembro">Default: -1. Com valor -1, retorna a lista completa com os nomes dos membros da classe, mas um valor diferente retornara apenas o elemento com o respectivo indice passado.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ObtemMembros(Optional IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
        ' The order sets the index IdxMembro selects (0 to 23 for these 24 names), and each name
        ' must match a property exactly for reflection. Update it with any property change.
        Dim listaMembros As String() = {"CodProfissional", "Abreviatura", "NomeProfissional", "CRM", "CPF", "FuncaoPrincipal", "TipoPessoa", "Usuario", "Ativo", "CBOS", "Endereco", "CBOS_NOVO", "Municipio",
        "UF", "IBGE", "CEP", "CNES", "TipoLogradouro", "UFCRM", "SiglaConselho", "CodMedico", "Status", "CodGrupo", "Filler"}
        If IdxMembro = -1 Then
            Return listaMembros
        Else
            ' Any IdxMembro other than -1 is used as an index; values outside 0 to 23 throw
            ' IndexOutOfRangeException.
            Return {listaMembros(IdxMembro)}
        End If
    End Function

    ''' <summary>
    ''' Contrutor da classe padrão.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Contrutor da classe usando uma DataRow.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(r As DataRow)
        ' Integer columns go through Convert.ToInt32, which throws on DBNull, so CodProfissional,
        ' CBOS, IBGE, CEP, CNES, TipoLogradouro, CodMedico and CodGrupo must be non-null. Text
        ' columns use ToString and load DBNull as "".
        Me.CodProfissional = Convert.ToInt32(r("CodProfissional"))
        Me.Abreviatura = r("Abreviatura").ToString()
        Me.NomeProfissional = r("NomeProfissional").ToString()
        Me.CRM = r("CRM").ToString()
        Me.CPF = r("CPF").ToString()
        Me.FuncaoPrincipal = r("FuncaoPrincipal").ToString()
        Me.TipoPessoa = r("TipoPessoa").ToString()
        Me.Usuario = r("Usuario").ToString()
        Me.Ativo = r("Ativo").ToString()
        Me.CBOS = Convert.ToInt32(r("CBOS"))
        Me.Endereco = r("Endereco").ToString()
        Me.CBOS_NOVO = r("CBOS_NOVO").ToString()
        Me.Municipio = r("Municipio").ToString()
        Me.UF = r("UF").ToString()
        Me.IBGE = Convert.ToInt32(r("IBGE"))
        ' Storing CEP as Integer drops leading zeros, so a column value of "0123" becomes 123. A
        ' text value with non-digits throws FormatException.
        Me.CEP = Convert.ToInt32(r("CEP"))
        Me.CNES = Convert.ToInt32(r("CNES"))
        ' CShort narrows to Short, and values outside -32768 to 32767 throw OverflowException,
        ' here and for CodMedico and CodGrupo.
        Me.TipoLogradouro = CShort(Convert.ToInt32(r("TipoLogradouro")))
        Me.UFCRM = r("UFCRM").ToString()
        Me.SiglaConselho = r("SiglaConselho").ToString()
        Me.CodMedico = CShort(Convert.ToInt32(r("CodMedico")))
        Me.Status = r("Status").ToString()
        Me.CodGrupo = CShort(Convert.ToInt32(r("CodGrupo")))
        Me.Filler = r("Filler").ToString()
    End Sub

    ''' <summary>
    ''' Contrutor da classe usando objeto da classe.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(obj As ClasseORMProfissionais)
        ' Every property is a string or value type, and strings are immutable, so this copy shares
        ' nothing mutable with obj. obj must not be Nothing.
        Me.CodProfissional = obj.CodProfissional
        Me.Abreviatura = obj.Abreviatura
        Me.NomeProfissional = obj.NomeProfissional
        Me.CRM = obj.CRM
        Me.CPF = obj.CPF
        Me.FuncaoPrincipal = obj.FuncaoPrincipal
        Me.TipoPessoa = obj.TipoPessoa
        Me.Usuario = obj.Usuario
        Me.Ativo = obj.Ativo
        Me.CBOS = obj.CBOS
        Me.Endereco = obj.Endereco
        Me.CBOS_NOVO = obj.CBOS_NOVO
        Me.Municipio = obj.Municipio
        Me.UF = obj.UF
        Me.IBGE = obj.IBGE
        Me.CEP = obj.CEP
        Me.CNES = obj.CNES
        Me.TipoLogradouro = obj.TipoLogradouro
        Me.UFCRM = obj.UFCRM
        Me.SiglaConselho = obj.SiglaConselho
        Me.CodMedico = obj.CodMedico
        Me.Status = obj.Status
        Me.CodGrupo = obj.CodGrupo
        Me.Filler = obj.Filler
    End Sub

    ''' <summary>
    ''' FUNÇÃO QUE RETORNA UMA LISTA GENERICA COM AS LINHAS DE UMA DATATABLE.
    ''' </summary>
    ''' <param name="dt">Datatable</param>
    ''' <returns>Lista de Objetos (Retorna uma lista de linhas da DataTable)</returns>
    ''' <remarks></remarks>
    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMProfissionais)

        Dim lista As New List(Of ClasseORMProfissionais)

        ' An empty table yields an empty list. Rows keep table order, and a row missing any of the
        ' 24 columns throws ArgumentException. The method does not read Me, so any instance can
        ' call it.
        For Each r As DataRow In dt.Rows()
            Dim objORM As New ClasseORMProfissionais(r)
            lista.Add(objORM)
        Next

        Return lista

    End Function

End Class
End Namespace
