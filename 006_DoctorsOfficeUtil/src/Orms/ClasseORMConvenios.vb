' Maps one row of the Convenios table to a typed object and back to column names, with one
' property per column. ObtemMembros lists those column names in the same order the properties are
' declared, and the DataRow constructor reads each column by that exact name. A change to a column
' must therefore be made in the property list, the name array, the DataRow constructor and the
' copy constructor together. ConverteDataTableToList builds one object per row through the DataRow
' constructor. The constant is False, so the #If blocks below are left out of compilation and act
' only as documentation.
#Const __COMENTARIOS = False

Imports PribeVio
Imports DoctorsOffice.Util.Orms

Namespace Orms
'------------------------------------------------------------------------------
' OBJETIVO..: Classe ORM da tabela Convenios
'------------------------------------------------------------------------------
Public Class ClasseORMConvenios
    Inherits ClasseORMBase

    ''' <summary>
    ''' Int16 members are filled from Convert.ToInt32 results, so on assignment a column value
    ''' outside -32768 to 32767 narrows to Int16 and raises an OverflowException instead of being
    ''' truncated.
    ''' </summary>
    Public Property CodConvenio() As Int16
    Public Property NomeConvenio() As String
    Public Property StatusConvenio() As String
    Public Property ValorPagar() As Int16
    Public Property Guia() As Int16
    Public Property FatorMultiplicativo() As Single
    Public Property TabelaTaxas() As Int16
    ''' <summary>
    ''' ValorCH is the only Double member and the only column the DataRow constructor treats as
    ''' optional, so it is the one member that can legitimately stay at its default of 0 after
    ''' loading.
    ''' </summary>
    Public Property ValorCH() As Double
    Public Property TabelaMateriais() As Int16
    Public Property FatorMultiTaxas() As Single
    Public Property FatorMultiMateriais() As Single
    Public Property TabelaUsada() As Int16
    Public Property LoteAtual() As Int32
    Public Property CGC() As String
    Public Property Endereco() As String
    Public Property UsarPercenAcomodSadt() As String
    Public Property ChMedicamentos() As Single
    Public Property ChGases() As Single
    Public Property Contato() As String
    Public Property CodigoConsulta() As String
    Public Property Fones() As String
    Public Property UsarPercenEmergeSadt() As String
    Public Property PercentEmergencia() As Single
    Public Property ValorUco() As Single
    Public Property DiaEntrega() As String
    Public Property DiaPagamento() As String
    Public Property BancoConta() As String
    Public Property FatorMedicamentos() As Single
    Public Property FatorGases() As Single
    Public Property PrazoPgto() As Int16
    Public Property CHTaxas() As Single
    Public Property CHMatMed() As Single
    Public Property PercentAnestesista1() As Single
    Public Property PercentAnestesista2() As Single
    Public Property PercentAnestesista3() As Single
    Public Property MoedaAnestesita() As Int16
    Public Property ValorMoedaAnestesist() As Single
    Public Property CasasDecimais() As Int16
    Public Property TabelaMedicamento() As Int16
    Public Property TabelaGases() As Int16
    Public Property TabelaTiss1() As Int16
    Public Property TabelaTiss2() As Int16
    Public Property TabelaTiss3() As Int16
    Public Property TabelaTiss4() As Int16
    Public Property TabelaTiss5() As Int16
    Public Property CamposObrigatorios() As String
    Public Property GerarGuiaSatdHono() As String
    Public Property Versao() As Int16
    Public Property ObrigaLancarPgtoDesp() As String
    Public Property MostrarAgendamentoONLine() As String
    Public Property ParticipaTISS() As String

#If __COMENTARIOS Then
    '------------------------------------------------------------------------------
    ' OBJETIVO.....: Obtem os membros (atributos) desta classe de ORM. Os membros 
    '                representam as colunas na tabela do banco de dados.
    '------------------------------------------------------------------------------
#End If
    ''' <summary>
    ''' Passing -1, the default, returns the full array of 51 names, whose order and spelling match
    ''' the property declarations. Any other value returns a one-element array holding the name at
    ''' that zero-based position. For example, ObtemMembros(7) gives {"ValorCH"} and ObtemMembros(0)
    ''' gives {"CodConvenio"}. An index below -1 or above 50 raises an IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional ByVal IdxMembro As Int32 = -1) As String()
        Dim Membros() As String = New String() {"CodConvenio", "NomeConvenio", "StatusConvenio", "ValorPagar", _
                "Guia", "FatorMultiplicativo", "TabelaTaxas", "ValorCH", "TabelaMateriais", _
                "FatorMultiTaxas", "FatorMultiMateriais", "TabelaUsada", "LoteAtual", "CGC", _
                "Endereco", "UsarPercenAcomodSadt", "ChMedicamentos", "ChGases", "Contato", _
                "CodigoConsulta", "Fones", "UsarPercenEmergeSadt", "PercentEmergencia", _
                "ValorUco", "DiaEntrega", "DiaPagamento", "BancoConta", "FatorMedicamentos", _
                "FatorGases", "PrazoPgto", "CHTaxas", "CHMatMed", "PercentAnestesista1", _
                "PercentAnestesista2", "PercentAnestesista3", "MoedaAnestesita", "ValorMoedaAnestesist", _
                "CasasDecimais", "TabelaMedicamento", "TabelaGases", "TabelaTiss1", "TabelaTiss2", _
                "TabelaTiss3", "TabelaTiss4", "TabelaTiss5", "CamposObrigatorios", "GerarGuiaSatdHono", _
                "Versao", "ObrigaLancarPgtoDesp", "MostrarAgendamentoONLine", "ParticipaTISS"}
        ' -1 is the sentinel for "all columns", so it must be tested before indexing.
        If IdxMembro = -1 Then
            Return Membros
        End If
        Return New String() {Membros(IdxMembro)}
    End Function

    ''' <summary>
    ''' Leaves every numeric member at 0 and every string member at Nothing. A row loaded through
    ''' the DataRow constructor instead gets empty strings for null text columns, so callers
    ''' comparing against Nothing see different results depending on which constructor made the
    ''' object.
    ''' </summary>
    Public Sub New()
        ' Construtor default
    End Sub

#If __COMENTARIOS Then
    '------------------------------------------------------------------------------
    ' OBJETIVO.....: Construtor a partir de um registro. Uso normal do ORM. Esta 
    '                DataRow representa um registro resultante de um comando 
    '                SELECT no banco de Dados.
    ' OBSERVACAO...: - Recebe uma DataRow do .NET para construir o objeto.
    '------------------------------------------------------------------------------
#End If
    ''' <summary>
    ''' The row must contain every column named in ObtemMembros except ValorCH. A missing column
    ''' makes r.Item throw an ArgumentException. A DBNull in any numeric column other than ValorCH
    ''' makes the Convert call throw an InvalidCastException. String columns go through ToString, so
    ''' a DBNull there becomes an empty string rather than Nothing.
    ''' </summary>
    Public Sub New(ByVal r As DataRow)
        ' Convert.ToInt32 accepts any numeric or numeric-text column type. The result is then
        ' narrowed to the Int16 property, so a stored 40000 fails here rather than wrapping
        ' around.
        Me.CodConvenio = Convert.ToInt32(r.Item("CodConvenio"))
        Me.NomeConvenio = r.Item("NomeConvenio").ToString
        Me.StatusConvenio = r.Item("StatusConvenio").ToString
        Me.ValorPagar = Convert.ToInt32(r.Item("ValorPagar"))
        Me.Guia = Convert.ToInt32(r.Item("Guia"))
        Me.FatorMultiplicativo = Convert.ToSingle(r.Item("FatorMultiplicativo"))
        Me.TabelaTaxas = Convert.ToInt32(r.Item("TabelaTaxas"))
        If r.Table.Columns.Contains("ValorCH") AndAlso Not IsDBNull(r.Item("ValorCH")) Then Me.ValorCH = Convert.ToDouble(r.Item("ValorCH"))
        Me.TabelaMateriais = Convert.ToInt32(r.Item("TabelaMateriais"))
        Me.FatorMultiTaxas = Convert.ToSingle(r.Item("FatorMultiTaxas"))
        Me.FatorMultiMateriais = Convert.ToSingle(r.Item("FatorMultiMateriais"))
        Me.TabelaUsada = Convert.ToInt32(r.Item("TabelaUsada"))
        Me.LoteAtual = Convert.ToInt32(r.Item("LoteAtual"))
        Me.CGC = r.Item("CGC").ToString
        Me.Endereco = r.Item("Endereco").ToString
        Me.UsarPercenAcomodSadt = r.Item("UsarPercenAcomodSadt").ToString
        Me.ChMedicamentos = Convert.ToSingle(r.Item("ChMedicamentos"))
        Me.ChGases = Convert.ToSingle(r.Item("ChGases"))
        Me.Contato = r.Item("Contato").ToString
        Me.CodigoConsulta = r.Item("CodigoConsulta").ToString
        Me.Fones = r.Item("Fones").ToString
        Me.UsarPercenEmergeSadt = r.Item("UsarPercenEmergeSadt").ToString
        Me.PercentEmergencia = Convert.ToSingle(r.Item("PercentEmergencia"))
        Me.ValorUco = Convert.ToSingle(r.Item("ValorUco"))
        Me.DiaEntrega = r.Item("DiaEntrega").ToString
        Me.DiaPagamento = r.Item("DiaPagamento").ToString
        Me.BancoConta = r.Item("BancoConta").ToString
        Me.FatorMedicamentos = Convert.ToSingle(r.Item("FatorMedicamentos"))
        Me.FatorGases = Convert.ToSingle(r.Item("FatorGases"))
        Me.PrazoPgto = Convert.ToInt32(r.Item("PrazoPgto"))
        Me.CHTaxas = Convert.ToSingle(r.Item("CHTaxas"))
        Me.CHMatMed = Convert.ToSingle(r.Item("CHMatMed"))
        Me.PercentAnestesista1 = Convert.ToSingle(r.Item("PercentAnestesista1"))
        Me.PercentAnestesista2 = Convert.ToSingle(r.Item("PercentAnestesista2"))
        Me.PercentAnestesista3 = Convert.ToSingle(r.Item("PercentAnestesista3"))
        Me.MoedaAnestesita = Convert.ToInt32(r.Item("MoedaAnestesita"))
        Me.ValorMoedaAnestesist = Convert.ToSingle(r.Item("ValorMoedaAnestesist"))
        Me.CasasDecimais = Convert.ToInt32(r.Item("CasasDecimais"))
        Me.TabelaMedicamento = Convert.ToInt32(r.Item("TabelaMedicamento"))
        Me.TabelaGases = Convert.ToInt32(r.Item("TabelaGases"))
        Me.TabelaTiss1 = Convert.ToInt32(r.Item("TabelaTiss1"))
        Me.TabelaTiss2 = Convert.ToInt32(r.Item("TabelaTiss2"))
        Me.TabelaTiss3 = Convert.ToInt32(r.Item("TabelaTiss3"))
        Me.TabelaTiss4 = Convert.ToInt32(r.Item("TabelaTiss4"))
        Me.TabelaTiss5 = Convert.ToInt32(r.Item("TabelaTiss5"))
        ' Text flag and option columns are copied as strings exactly as stored. No trimming or
        ' validation happens here, so any interpretation of their contents is left to the code
        ' that reads them.
        Me.CamposObrigatorios = r.Item("CamposObrigatorios").ToString
        Me.GerarGuiaSatdHono = r.Item("GerarGuiaSatdHono").ToString
        Me.Versao = Convert.ToInt32(r.Item("Versao"))
        Me.ObrigaLancarPgtoDesp = r.Item("ObrigaLancarPgtoDesp").ToString
        Me.MostrarAgendamentoONLine = r.Item("MostrarAgendamentoONLine").ToString
        Me.ParticipaTISS = r.Item("ParticipaTISS").ToString
    End Sub

    ''' <summary>
    ''' Copies all 51 members one by one. Each member is a value type or an immutable string, so
    ''' later changes to either object do not show up in the other. Passing Nothing raises a
    ''' NullReferenceException on the first read.
    ''' </summary>
    Public Sub New(ByVal obj As ClasseORMConvenios)
        Me.CodConvenio = obj.CodConvenio
        Me.NomeConvenio = obj.NomeConvenio
        Me.StatusConvenio = obj.StatusConvenio
        Me.ValorPagar = obj.ValorPagar
        Me.Guia = obj.Guia
        Me.FatorMultiplicativo = obj.FatorMultiplicativo
        Me.TabelaTaxas = obj.TabelaTaxas
        ' ValorCH is copied unconditionally here, unlike in the DataRow constructor, so a 0 left
        ' from a missing column carries over to the copy.
        Me.ValorCH = obj.ValorCH
        Me.TabelaMateriais = obj.TabelaMateriais
        Me.FatorMultiTaxas = obj.FatorMultiTaxas
        Me.FatorMultiMateriais = obj.FatorMultiMateriais
        Me.TabelaUsada = obj.TabelaUsada
        Me.LoteAtual = obj.LoteAtual
        Me.CGC = obj.CGC
        Me.Endereco = obj.Endereco
        Me.UsarPercenAcomodSadt = obj.UsarPercenAcomodSadt
        Me.ChMedicamentos = obj.ChMedicamentos
        Me.ChGases = obj.ChGases
        Me.Contato = obj.Contato
        Me.CodigoConsulta = obj.CodigoConsulta
        Me.Fones = obj.Fones
        Me.UsarPercenEmergeSadt = obj.UsarPercenEmergeSadt
        Me.PercentEmergencia = obj.PercentEmergencia
        Me.ValorUco = obj.ValorUco
        Me.DiaEntrega = obj.DiaEntrega
        Me.DiaPagamento = obj.DiaPagamento
        Me.BancoConta = obj.BancoConta
        Me.FatorMedicamentos = obj.FatorMedicamentos
        Me.FatorGases = obj.FatorGases
        Me.PrazoPgto = obj.PrazoPgto
        Me.CHTaxas = obj.CHTaxas
        Me.CHMatMed = obj.CHMatMed
        Me.PercentAnestesista1 = obj.PercentAnestesista1
        Me.PercentAnestesista2 = obj.PercentAnestesista2
        Me.PercentAnestesista3 = obj.PercentAnestesista3
        Me.MoedaAnestesita = obj.MoedaAnestesita
        Me.ValorMoedaAnestesist = obj.ValorMoedaAnestesist
        Me.CasasDecimais = obj.CasasDecimais
        Me.TabelaMedicamento = obj.TabelaMedicamento
        Me.TabelaGases = obj.TabelaGases
        Me.TabelaTiss1 = obj.TabelaTiss1
        Me.TabelaTiss2 = obj.TabelaTiss2
        Me.TabelaTiss3 = obj.TabelaTiss3
        Me.TabelaTiss4 = obj.TabelaTiss4
        Me.TabelaTiss5 = obj.TabelaTiss5
        Me.CamposObrigatorios = obj.CamposObrigatorios
        Me.GerarGuiaSatdHono = obj.GerarGuiaSatdHono
        Me.Versao = obj.Versao
        Me.ObrigaLancarPgtoDesp = obj.ObrigaLancarPgtoDesp
        Me.MostrarAgendamentoONLine = obj.MostrarAgendamentoONLine
        Me.ParticipaTISS = obj.ParticipaTISS
    End Sub

#If __COMENTARIOS Then
    '------------------------------------------------------------------------------
    ' OBJETIVO.....: Converte uma datatable para uma coleção de objetos desta classe
    ' PARAMETROS...: DataTable a ser convertida
    '------------------------------------------------------------------------------
#End If
    ''' <summary>
    ''' Uses no state of the instance it is called on, so any instance, including one from the
    ''' default constructor, can do the conversion. The list keeps the table's row order. An empty
    ''' table yields an empty list.
    ''' </summary>
    Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMConvenios)
        Dim ListaRet As New List(Of ClasseORMConvenios)
        Dim ClasseORM As ClasseORMConvenios
        For Each r As DataRow In dt.Rows
            ' Each row goes through the DataRow constructor. One bad row throws out of the loop,
            ' and the caller then receives no list at all rather than a partial one.
            ClasseORM = New ClasseORMConvenios(r)
            ListaRet.Add(ClasseORM)
        Next
        Return ListaRet
    End Function

End Class
End Namespace
