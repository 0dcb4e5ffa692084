' Maps one row of a convenio table onto a plain object with one auto-property per column, and
' turns a whole DataTable into a list of such objects. The DataRow constructor reads each column
' by name, trims the text fields and parses the numeric ones, falling back to zero. The copy
' constructor copies every property from another instance. ConverteDataTableToList runs the
' DataRow constructor once per row, and the parameterless constructor gives an instance on which
' that conversion can be called.
Imports PribeVio.APM.Model

Namespace CALROLIA.Model
    Public Class mdlConvenio
        Inherits mdlBase
        Implements ImdlDoctors(Of mdlConvenio)

#Region "Propriedades"
        ''' <summary>
        ''' Each property is filled from the column of the same name in the DataRow constructor and
        ''' copied in the copy constructor, so a new property needs a line in both. Its declared
        ''' type decides which TryParse reads it.
        ''' </summary>
        Property CodConvenio As Short
        Property NomeConvenio As String
        Property StatusConvenio As String
        Property ValorPagar As Integer
        Property Guia As Short
        Property FatorMultiplicativo As Single
        Property TabelaTaxas As Short
        Property ValorCH As Single
        Property TabelaMateriais As Short
        Property FatorMultiTaxas As Single
        Property FatorMultiMateriais As Single
        Property TabelaUsada As Short
        Property LoteAtual As Integer
        Property CGC As String
        Property Endereco As String
        Property Filler4 As String
        Property Contato As String
        Property CodigoConsulta As String
        Property Fones As String
        Property Filler3 As String
        Property DiaEntrega As String
        Property DiaPagamento As String
        Property BancoConta As String
        Property Filler2 As String
        Property PrazoPgto As Short
        Property CHTaxas As Single
        Property CHMatMed As Single
        Property PercentAnestesista1 As Single
        Property PercentAnestesista2 As Single
        Property PercentAnestesista3 As Single
        Property MoedaAnestesista As Short
        Property ValorMoedaAnestesist As Single
        Property CasasDecimais As Short
        Property Filler1 As String
        Property ParticipaTISS As String

#End Region

        ''' <summary>
        ''' Leaves text properties Nothing and numeric ones 0, so code reading strings from an
        ''' instance built this way must allow for Nothing.
        ''' </summary>
        Sub New()

        End Sub
        ''' <summary>
        ''' A missing column makes r.Item throw, but a missing Filler1 gives "". A DBNull value becomes
        ''' an empty string, so text fields end up "" and numeric fields end up 0.
        ''' </summary>
        Sub New(ByVal r As DataRow)
            MyBase.New()

            ' These serve as the TryParse out targets for every field of their type. Each IIf
            ' reads its temporary right after its own TryParse has run, so a value from one field
            ' never carries into the next.
            Dim _shorttemp As Short
            Dim _inttemp As Integer
            Dim _singletemp As Single

            ' IIf returns Object, and the result is converted back to the property type on
            ' assignment. A value with a fraction, or one outside the type's range, fails
            ' TryParse: "12.5" or "40000" for a Short both give 0, which looks the same as a
            ' stored 0.
            Me.CodConvenio = IIf(Short.TryParse(r.Item("Codconvenio").ToString(), _shorttemp), _shorttemp, 0)
            Me.NomeConvenio = r.Item("NomeConvenio").ToString().Trim()
            Me.StatusConvenio = r.Item("StatusConvenio").ToString().Trim()
            ' The Trim on some numeric columns changes nothing, because Integer and Short TryParse
            ' already accept leading and trailing spaces by default.
            Me.ValorPagar = IIf(Integer.TryParse(r.Item("ValorPagar").ToString().Trim(), _inttemp), _inttemp, 0)
            Me.Guia = IIf(Short.TryParse(r.Item("Guia").ToString().Trim(), _shorttemp), _shorttemp, 0)
            ' Single.TryParse uses the current thread culture, so the text keeps its fraction only
            ' when it uses that culture's decimal separator. Otherwise it may parse to a different
            ' number or fall back to 0.
            Me.FatorMultiplicativo = IIf(Single.TryParse(r.Item("FatorMultiplicativo").ToString(), _singletemp), _singletemp, 0)
            Me.TabelaTaxas = IIf(Short.TryParse(r.Item("TabelaTaxas").ToString(), _shorttemp), _shorttemp, 0)
            Me.ValorCH = IIf(Single.TryParse(r.Item("ValorCH").ToString(), _singletemp), _singletemp, 0)
            Me.TabelaMateriais = IIf(Short.TryParse(r.Item("TabelaMateriais").ToString(), _shorttemp), _shorttemp, 0)
            Me.FatorMultiTaxas = IIf(Single.TryParse(r.Item("FatorMultiTaxas").ToString(), _singletemp), _singletemp, 0)
            Me.FatorMultiMateriais = IIf(Single.TryParse(r.Item("FatorMultiMateriais").ToString(), _singletemp), _singletemp, 0)
            Me.TabelaUsada = IIf(Short.TryParse(r.Item("TabelaUsada").ToString(), _shorttemp), _shorttemp, 0)
            Me.LoteAtual = IIf(Integer.TryParse(r.Item("LoteAtual").ToString().Trim(), _inttemp), _inttemp, 0)
            ' Text fields are only trimmed; no length or format check is applied, so whatever the
            ' column holds passes through.
            Me.CGC = r.Item("CGC").ToString().Trim()
            Me.Endereco = r.Item("Endereco").ToString().Trim()
            Me.Filler4 = r.Item("Filler4").ToString().Trim()
            Me.Contato = r.Item("Contato").ToString().Trim()
            Me.CodigoConsulta = r.Item("CodigoConsulta").ToString().Trim()
            Me.Fones = r.Item("Fones").ToString().Trim()
            Me.Filler3 = r.Item("Filler3").ToString().Trim()
            Me.DiaEntrega = r.Item("DiaEntrega").ToString().Trim()
            Me.DiaPagamento = r.Item("DiaPagamento").ToString().Trim()
            Me.BancoConta = r.Item("BancoConta").ToString().Trim()
            Me.Filler2 = r.Item("Filler2").ToString().Trim()
            Me.PrazoPgto = IIf(Short.TryParse(r.Item("PrazoPgto").ToString(), _shorttemp), _shorttemp, 0)
            Me.CHTaxas = IIf(Single.TryParse(r.Item("CHTaxas").ToString(), _singletemp), _singletemp, 0)
            Me.CHMatMed = IIf(Single.TryParse(r.Item("CHMatMed").ToString(), _singletemp), _singletemp, 0)
            Me.PercentAnestesista1 = IIf(Single.TryParse(r.Item("PercentAnestesista1").ToString(), _singletemp), _singletemp, 0)
            Me.PercentAnestesista2 = IIf(Single.TryParse(r.Item("PercentAnestesista2").ToString(), _singletemp), _singletemp, 0)
            Me.PercentAnestesista3 = IIf(Single.TryParse(r.Item("PercentAnestesista3").ToString(), _singletemp), _singletemp, 0)
            Me.MoedaAnestesista = IIf(Short.TryParse(r.Item("MoedaAnestesista").ToString(), _shorttemp), _shorttemp, 0)
            Me.ValorMoedaAnestesist = IIf(Single.TryParse(r.Item("ValorMoedaAnestesist").ToString(), _singletemp), _singletemp, 0)
            Me.CasasDecimais = IIf(Short.TryParse(r.Item("CasasDecimais").ToString(), _shorttemp), _shorttemp, 0)
            ' The CONVENIO layout DorreVex opens (DoctorsOfficeUtil's) has named fields in Filler1's bytes
            Me.Filler1 = If(r.Table.Columns.Contains("Filler1"), r.Item("Filler1").ToString().Trim(), "")
            Me.ParticipaTISS = r.Item("ParticipaTISS").ToString().Trim()
        End Sub
        ''' <summary>
        ''' Copies every property in declaration order. Passing Nothing throws on the first read of
        ''' obj.
        ''' </summary>
        Sub New(ByVal obj As mdlConvenio)
            MyBase.New
            Me.CodConvenio = obj.CodConvenio
            Me.NomeConvenio = obj.NomeConvenio
            Me.StatusConvenio = obj.StatusConvenio
            Me.ValorPagar = obj.ValorPagar
            Me.Guia = obj.Guia
            Me.FatorMultiplicativo = obj.FatorMultiplicativo
            Me.TabelaTaxas = obj.TabelaTaxas
            Me.ValorCH = obj.ValorCH
            Me.TabelaMateriais = obj.TabelaMateriais
            Me.FatorMultiTaxas = obj.FatorMultiTaxas
            Me.FatorMultiMateriais = obj.FatorMultiMateriais
            Me.TabelaUsada = obj.TabelaUsada
            Me.LoteAtual = obj.LoteAtual
            Me.CGC = obj.CGC
            Me.Endereco = obj.Endereco
            Me.Filler4 = obj.Filler4
            Me.Contato = obj.Contato
            Me.CodigoConsulta = obj.CodigoConsulta
            Me.Fones = obj.Fones
            Me.Filler3 = obj.Filler3
            Me.DiaEntrega = obj.DiaEntrega
            Me.DiaPagamento = obj.DiaPagamento
            Me.BancoConta = obj.BancoConta
            Me.Filler2 = obj.Filler2
            Me.PrazoPgto = obj.PrazoPgto
            Me.CHTaxas = obj.CHTaxas
            Me.CHMatMed = obj.CHMatMed
            Me.PercentAnestesista1 = obj.PercentAnestesista1
            Me.PercentAnestesista2 = obj.PercentAnestesista2
            Me.PercentAnestesista3 = obj.PercentAnestesista3
            Me.MoedaAnestesista = obj.MoedaAnestesista
            Me.ValorMoedaAnestesist = obj.ValorMoedaAnestesist
            Me.CasasDecimais = obj.CasasDecimais
            Me.Filler1 = obj.Filler1
            Me.ParticipaTISS = obj.ParticipaTISS
        End Sub

        ''' <summary>
        ''' Uses none of the instance's own properties. Rows become objects in table order, and an
        ''' empty table gives an empty list. A row missing any column other than Filler1 throws out
        ''' of the loop, so no partial list is returned.
        ''' </summary>
        Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of mdlConvenio) Implements ImdlDoctors(Of mdlConvenio).ConverteDataTableToList
            Dim lst As New List(Of mdlConvenio)
            For Each r As DataRow In dt.Rows
                ' All parsing and defaulting happens in the DataRow constructor, so a change to
                ' how one column is read applies to every row converted here.
                Dim obj As New mdlConvenio(r)
                lst.Add(obj)
            Next
            Return lst
        End Function
    End Class
End Namespace
