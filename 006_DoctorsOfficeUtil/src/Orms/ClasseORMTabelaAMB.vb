Namespace Orms
''' <summary>
''' Entry of the AMB fee table. ObtemMembros lists the property names in declaration order, matching
''' the column reads in the DataRow constructor.
''' </summary>
Public Class ClasseORMTabelaAMB
Inherits ClasseORMBase
'CLASSE AUTO GERADA através de Enterprise Architech. 
''' <summary>
''' Métodos importados do XML com versao 28/08/2020. Esta regra não vale para implementações feitas após esta data.
''' </summary>
Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String()

    Dim ArrStr As String()
    Dim ArrStrRes As String()
    ' Rebuilt on each call, so the caller may change the returned array. Valid positions are 0 to
    ' 26 for these 27 names. This list and the properties must stay in the same order for an index
    ' to mean the same field.
    ArrStr = New String() {"CodProcedimento", "Procedimento", "CodTabela", "Filme", "CustosOperacionais",
                           "NumCh", "TemLaudo", "OutrosCustos", "Tipo", "CustoParticular", "ValorParticular",
                           "Honorarios", "Auxiliar", "Anestesista", "Materiais", "Taxas", "Outros", "TempoRealizacao",
                           "TipoAtendimento", "Pacote", "Versao", "Filler", "GrupoTuss", "CodCentroReceita",
                           "Auxiliares", "Grupo", "Porte"}

    ' -1 returns all names. Any other index outside 0..26 throws IndexOutOfRangeException.
    If IdxMembro = -1 Then
        Return ArrStr
    Else
        ' e.g. IdxMembro = 26 gives {"Porte"}.
        ArrStrRes = New String(0) {}
        ArrStrRes(0) = ArrStr(IdxMembro)
        Return ArrStrRes
    End If

End Function
#Region "Atributos"


    ''' <summary>
    ''' Codigo do procedimento para consulta com convenio
    ''' </summary>
    Public Property CodProcedimento As Short
    ''' <summary>
    ''' Descrição resumida do procedimento
    ''' </summary>
    Public Property Procedimento As String
    ''' <summary>
    ''' Código da tabela (ver Super Guia- Tabela Amb)
    ''' </summary>
    Public Property CodTabela As String
    ''' <summary>
    ''' Valor do Filme. Ex: complementação do contraste necessário. Atualmente não é o preço do filme (0.3 a 0.5). Para se achar o campo Preço do Filme é só dividir a Qntt de Filmes pelas TAP/Honorários
    ''' </summary>
    Public Property Filme As Single
    ''' <summary>
    ''' Custos Operacionais * 100 (1 h/a = 100). Tempo x Perfis.
    ''' </summary>
    Public Property CustosOperacionais As Short
    ''' <summary>
    ''' Número de caracteres
    ''' </summary>
    Public Property NumCh As Short
    ''' <summary>
    ''' Se tem laudo ? 1 = SIM e 0 = NÃO
    ''' </summary>
    Public Property TemLaudo As Short
    ''' <summary>
    ''' Se tem outros custos ? 1 = SIM e 0 = NÃO
    ''' </summary>
    Public Property OutrosCustos As Short
    ''' <summary>
    ''' Particular ou Convenio
    ''' </summary>
    Public Property Tipo As String
    ''' <summary>
    ''' Custo real do procedimento
    ''' </summary>
    Public Property CustoParticular As Single
    ''' <summary>
    ''' Preço de venda ao cliente
    ''' </summary>
    Public Property ValorParticular As Single
    ''' <summary>
    ''' Honorarios Médicos. Taxas Anestésicas Padronizadas ou Honorários/AOX ou Taxas Cirúrgicas Padronizadas * 100 (1 TAP/H = 100)
    ''' </summary>
    Public Property Honorarios As Single
    ''' <summary>
    ''' Valor para AOX * 100 (1 aox = 100)
    ''' </summary>
    Public Property Auxiliar As Single
    ''' <summary>
    ''' Valor para Anestesista * 100 (1 aox = 100)
    ''' </summary>
    Public Property Anestesista As Single
    ''' <summary>
    ''' Materiais
    ''' </summary>
    Public Property Materiais As Single
    ''' <summary>
    ''' Outras despesas
    ''' </summary>
    Public Property Taxas As Single
    ''' <summary>
    ''' Valor para outros
    ''' </summary>
    Public Property Outros As Single
    ''' <summary>
    ''' Tempo de realização do procedimento
    ''' </summary>
    Public Property TempoRealizacao As Short
    ''' <summary>
    ''' Tipo de atendimento. (1 Terceiro, 3 Direto e 8 Consulta)
    ''' </summary>
    Public Property TipoAtendimento As Short
    ''' <summary>
    ''' Não utilizado
    ''' </summary>
    Public Property Pacote As String
    ''' <summary>
    ''' Qual versão
    ''' </summary>
    Public Property Versao As Short
    ''' <summary>
    ''' Campo reservado
    ''' </summary>
    Public Property Filler As String
    ''' <summary>
    ''' GrupoTuss
    ''' </summary>
    Public Property GrupoTuss As String
    ''' <summary>
    ''' Código secundário da especialidade (Tabela Especialidades).
    ''' </summary>
    Public Property CodCentroReceita As Integer
    ''' <summary>
    ''' Número de auxiliares para o procedimento
    ''' </summary>
    Public Property Auxiliares As Short
    ''' <summary>
    ''' Se o Centro de Receita obedece ou não a tabela. (0 Não obedece e 1 Obedece). 
    ''' </summary>
    Public Property Grupo As String
    ''' <summary>
    ''' Porte do procedimento
    ''' </summary>
    Public Property Porte As Short
#End Region

#Region "Métodos gerais"
    'Construtor da classe
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Construtor da classe à partir de um datarow. Assim a passagem dos valores pode ser feita automatica. (Útil para casos onde a obtenção se da por um datareader ou datatable)
    ''' </summary>
    Public Sub New(ByVal r As DataRow)
      
            ' Each named column must exist in the row, or ArgumentException is thrown. Numeric
            ' columns may not hold DBNull, which Convert rejects with InvalidCastException, while
            ' text columns turn DBNull into an empty string. Convert.ToInt32 parses numeric text
            ' and rounds fractional values half to even, so 2.5 becomes 2 and 3.5 becomes 4.
            ' CodProcedimento and the other Short properties accept only -32768..32767, and larger
            ' values throw OverflowException on assignment.
            CodProcedimento = Convert.ToInt32(r("CodProcedimento"))
        
            Procedimento = r("Procedimento").ToString()
        
            CodTabela = r("CodTabela").ToString()
        
            ' Cost, price and fee columns are stored as Single, which keeps about 7 significant
            ' digits. For example, 123456.78 is held as 123456.78125.
            Filme = Convert.ToSingle(r("Filme"))
        
            CustosOperacionais = Convert.ToInt32(r("CustosOperacionais"))
        
            NumCh = Convert.ToInt32(r("NumCh"))
        
            TemLaudo = Convert.ToInt32(r("TemLaudo"))
        
            OutrosCustos = Convert.ToInt32(r("OutrosCustos"))
        
            Tipo = r("Tipo").ToString()
        
            CustoParticular = Convert.ToSingle(r("CustoParticular"))
        
            ValorParticular = Convert.ToSingle(r("ValorParticular"))
        
            Honorarios = Convert.ToSingle(r("Honorarios"))
        
            Auxiliar = Convert.ToSingle(r("Auxiliar"))
        
            Anestesista = Convert.ToSingle(r("Anestesista"))
        
            Materiais = Convert.ToSingle(r("Materiais"))
        
            Taxas = Convert.ToSingle(r("Taxas"))
        
            Outros = Convert.ToSingle(r("Outros"))
        
            TempoRealizacao = Convert.ToInt32(r("TempoRealizacao"))
        
            TipoAtendimento = Convert.ToInt32(r("TipoAtendimento"))
        
            Pacote = r("Pacote").ToString()
        
            Versao = Convert.ToInt32(r("Versao"))
        
            Filler = r("Filler").ToString()
        
            GrupoTuss = r("GrupoTuss").ToString()
        
            CodCentroReceita = Convert.ToInt32(r("CodCentroReceita"))
        
            Auxiliares = Convert.ToInt32(r("Auxiliares"))
        
            Grupo = r("Grupo").ToString()
        
            Porte = Convert.ToInt32(r("Porte"))
            
    End Sub
    ''' <summary>
    ''' Construtor da classe utilizando um objeto já existente.
    ''' </summary>
    ''' <param name="obj">Objeto de origem a ser copiado</param>
    Public Sub New(ByVal obj As ClasseORMTabelaAMB)
        ' All fields are value types or immutable strings, so the copy is independent of obj. obj
        ' must not be Nothing.
        CodProcedimento = obj.CodProcedimento
        Procedimento = obj.Procedimento
        CodTabela = obj.CodTabela
        Filme = obj.Filme
        CustosOperacionais = obj.CustosOperacionais
        NumCh = obj.NumCh
        TemLaudo = obj.TemLaudo
        OutrosCustos = obj.OutrosCustos
        Tipo = obj.Tipo
        CustoParticular = obj.CustoParticular
        ValorParticular = obj.ValorParticular
        Honorarios = obj.Honorarios
        Auxiliar = obj.Auxiliar
        Anestesista = obj.Anestesista
        Materiais = obj.Materiais
        Taxas = obj.Taxas
        Outros = obj.Outros
        TempoRealizacao = obj.TempoRealizacao
        TipoAtendimento = obj.TipoAtendimento
        Pacote = obj.Pacote
        Versao = obj.Versao
        Filler = obj.Filler
        GrupoTuss = obj.GrupoTuss
        CodCentroReceita = obj.CodCentroReceita
        Auxiliares = obj.Auxiliares
        Grupo = obj.Grupo
        Porte = obj.Porte
    End Sub
    ''' <summary>
    ''' Método que recebe como parametro um datatable contendo as linhas da tabela tabela de Amb automaticamente convertendo-o para objetos ClasseTabelaAMB
    ''' </summary>
    ''' <param name="dt">DataTable</param>
    ''' <returns>Lista de objetos do tipo ClasseTabelaAMB</returns>
    Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMTabelaAMB)
        Dim lst As New List(Of ClasseORMTabelaAMB)
        ' Row order is kept, and an empty table yields an empty list. A single bad row throws and
        ' discards the rows already converted, whether from a missing column, a DBNull number or
        ' an overflow. Rows marked deleted cannot be read and also throw. No instance state is
        ' used.
        For Each r As DataRow In dt.Rows
            Dim objTabelaAMB As New ClasseORMTabelaAMB(r)
            lst.Add(objTabelaAMB)
        Next

        Return lst
    End Function

#End Region

End Class
End Namespace
