' Maps a user row with twenty columns, including login permissions, a group code and several
' filler columns, between a DataRow and typed properties. ObtemMembros names the columns in
' property order, and the DataRow constructor reads each one by that name. ConverteDataTableToList
' runs that constructor over every row, and the copy constructor fills a new instance from an
' existing one. Several columns are held as Int16 while the row is read through Convert.ToInt32,
' so those properties accept a narrower range than the conversion produces.
Imports PEUtil

Namespace Orms
Public Class ClasseORMUsuarioDoctors
    Inherits ClasseORMBase
    Implements IClasseORM

    Public Property CodUsuario As Int32
    Public Property Codigo As String
    Public Property Nome As String
    Public Property CodMedico As Int16
    Public Property CodGrupo As Int32
    Public Property Administrador As Int16
    Public Property Medico As Int16
    Public Property Ativo As Int16
    Public Property PermissaoLogin As Int16
    Public Property PermissaoRemoto As Int16
    Public Property Senha As String
    Public Property TipoSenha As String
    Public Property DtAlteracaoSenha As String
    Public Property CodDetalhePessoa As Int32
    Public Property ParticipaFaturamento As Int16
    Public Property Versao As Int16
    Public Property MostrarNoChat As String
    Public Property Filler As String
    Public Property FillerInt1 As Int32
    Public Property FillerInt2 As Int32

    ''' <summary>
    ''' -1 returns all twenty names. Indexes 0 to 19 return a single name, so 10 gives {"Senha"}.
    ''' Anything else throws IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional IdxMembro As Int32 = -1) As String() Implements IClasseORM.ObtemMembros
        Dim membros As String() = New String() _
            {"CodUsuario",
             "Codigo",
             "Nome",
             "CodMedico",
             "CodGrupo",
             "Administrador",
             "Medico",
             "Ativo",
             "PermissaoLogin",
             "PermissaoRemoto",
             "Senha",
             "TipoSenha",
             "DtAlteracaoSenha",
             "CodDetalhePessoa",
             "ParticipaFaturamento",
             "Versao",
             "MostrarNoChat",
             "Filler",
             "FillerInt1",
             "FillerInt2"}
        If IdxMembro = -1 Then Return membros
        Return New String() {membros(IdxMembro)}
    End Function

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Every named column must exist. DBNull in a string column becomes an empty string, but DBNull
    ''' in any numeric column makes Convert.ToInt32 throw. The Int32 results for CodMedico,
    ''' Administrador, Medico, Ativo, PermissaoLogin, PermissaoRemoto, ParticipaFaturamento and
    ''' Versao are narrowed to Int16 on assignment. A stored value such as 40000 therefore raises
    ''' OverflowException, while 32767 fits.
    ''' </summary>
    Public Sub New(r As DataRow)
        CodUsuario = Convert.ToInt32(r("CodUsuario"))
        Codigo = r("Codigo").ToString()
        Nome = r("Nome").ToString()
        CodMedico = Convert.ToInt32(r("CodMedico"))
        CodGrupo = Convert.ToInt32(r("CodGrupo"))
        Administrador = Convert.ToInt32(r("Administrador"))
        Medico = Convert.ToInt32(r("Medico"))
        Ativo = Convert.ToInt32(r("Ativo"))
        PermissaoLogin = Convert.ToInt32(r("PermissaoLogin"))
        PermissaoRemoto = Convert.ToInt32(r("PermissaoRemoto"))
        Senha = r("Senha").ToString()
        TipoSenha = r("TipoSenha").ToString()
        DtAlteracaoSenha = r("DtAlteracaoSenha").ToString()
        CodDetalhePessoa = Convert.ToInt32(r("CodDetalhePessoa"))
        ParticipaFaturamento = Convert.ToInt32(r("ParticipaFaturamento"))
        Versao = Convert.ToInt32(r("Versao"))
        MostrarNoChat = r("MostrarNoChat").ToString()
        Filler = r("Filler").ToString()
        FillerInt1 = Convert.ToInt32(r("FillerInt1"))
        FillerInt2 = Convert.ToInt32(r("FillerInt2"))
    End Sub

    ''' <summary>
    ''' Assigns each of the twenty properties directly, with no conversion. The Int16 fields already
    ''' hold in-range values, so this constructor cannot overflow.
    ''' </summary>
    Public Sub New(obj As ClasseORMUsuarioDoctors)
        CodUsuario = obj.CodUsuario
        Codigo = obj.Codigo
        Nome = obj.Nome
        CodMedico = obj.CodMedico
        CodGrupo = obj.CodGrupo
        Administrador = obj.Administrador
        Medico = obj.Medico
        Ativo = obj.Ativo
        PermissaoLogin = obj.PermissaoLogin
        PermissaoRemoto = obj.PermissaoRemoto
        Senha = obj.Senha
        TipoSenha = obj.TipoSenha
        DtAlteracaoSenha = obj.DtAlteracaoSenha
        CodDetalhePessoa = obj.CodDetalhePessoa
        ParticipaFaturamento = obj.ParticipaFaturamento
        Versao = obj.Versao
        MostrarNoChat = obj.MostrarNoChat
        Filler = obj.Filler
        FillerInt1 = obj.FillerInt1
        FillerInt2 = obj.FillerInt2
    End Sub

    ''' <summary>
    ''' An empty table gives an empty list. One bad row stops the whole conversion, since the
    ''' exception from the DataRow constructor is not caught here.
    ''' </summary>
    Public Function ConverteDataTableToList(dt As DataTable) As List(Of ClasseORMUsuarioDoctors)
        Dim l As New List(Of ClasseORMUsuarioDoctors)
        For Each r As DataRow In dt.Rows
            Dim obj As New ClasseORMUsuarioDoctors(r)
            l.Add(obj)
        Next
        Return l
    End Function

End Class
End Namespace
