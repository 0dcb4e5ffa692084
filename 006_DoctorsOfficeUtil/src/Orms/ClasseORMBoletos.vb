' Holds one billing record as a flat set of typed properties and builds it either from a
' System.Data.DataRow or by copying another instance. The DataRow constructor reads each column by
' the same name as its property: text columns are converted with ToString and trimmed, and numeric
' columns go through Convert to the property's type. ObtemMembros lists the property names in
' declaration order, so callers can walk the record's columns generically, one at a time or all at
' once. The parameterless constructor leaves every string as Nothing and every number as zero.
Imports System
Namespace Orms 
Public Class ClasseORMBoletos
    Inherits ClasseORMBase
    Implements IClasseORM
#Region "Membros"
    ''' <summary>
    ''' Date-like members such as DtEmissao and DtVencimento are plain strings. Their text is
    ''' whatever the source column's ToString produces, so a DateTime column's format follows the
    ''' current culture.
    ''' </summary>
    Public Property CodigoBanco As String
    Public Property CodigoInterno As String
    Public Property DtEmissao As String
    Public Property DtVencimento As String
    Public Property DtPagamento As String
    Public Property Impresso As String
    Public Property Valor As Single
    Public Property ValorPago As Single
    Public Property Tipo As String
    Public Property Referencia As String
    Public Property CodigoCliente As Integer
    Public Property NomeCliente As String
    Public Property Endereco As String
    Public Property Cidade As String
    Public Property Estado As String
    Public Property CEP As String
    Public Property CGC_CPF As String
    Public Property Revenda As String
    Public Property TipoEndereco As String
    Public Property Banco As Short
    Public Property Comissao As Single
    Public Property BoletoCancelado As Short
    Public Property BoletoExportado As Short
    Public Property CodigoRevenda As Integer
    Public Property CodCabDesp As Integer
    Public Property CodNF As Integer
    Public Property AvisaBaixa As Short
    Public Property DataAcessoWeb As String
    Public Property DataEmailLembrete As String
    Public Property IgnoraCobranca As Short
    Public Property TipoEnvio As String
    Public Property Desconto As Single
    Public Property BoletoPai As String
    Public Property NovoReajuste As String
    Public Property StatusRemessaBanco As String
    Public Property TipoBaixa As String
    Public Property Processado As String
    Public Property QtdeSMS As Short
    Public Property Tarifa As Single
    Public Property CodOcorrencia As Short
    Public Property TipoAssinatura As String
    Public Property Licencas As Short
    Public Property Filler As String
#End Region
    ''' <summary>
    ''' With the default -1 it returns the whole name array. Any other value returns a one-element
    ''' array holding just that name, for example ObtemMembros(6) gives {"Valor"}. An index below -1
    ''' or past the last name throws IndexOutOfRangeException.
    ''' </summary>
    Function ObtemMembros(Optional IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
        ' The names follow the property declarations in order. A property added, removed or
        ' renamed above must be matched here, or index-based lookups will point at the wrong
        ' member.
        Dim aMembros As String() = {"CodigoBanco","CodigoInterno","DtEmissao","DtVencimento","DtPagamento","Impresso","Valor","ValorPago","Tipo","Referencia","CodigoCliente","NomeCliente","Endereco","Cidade","Estado","CEP","CGC_CPF","Revenda","TipoEndereco","Banco","Comissao","BoletoCancelado","BoletoExportado","CodigoRevenda","CodCabDesp","CodNF","AvisaBaixa","DataAcessoWeb","DataEmailLembrete","IgnoraCobranca","TipoEnvio","Desconto","BoletoPai","NovoReajuste","StatusRemessaBanco","TipoBaixa","Processado","QtdeSMS","Tarifa","CodOcorrencia","TipoAssinatura","Licencas","Filler"}
        If IdxMembro = -1 Then Return aMembros
        Return  {aMembros(IdxMembro)}
    End Function
        ''' <summary>
        ''' Leaves all properties at their defaults, so that callers can fill them one by one.
        ''' </summary>
        Public Sub New()
    End Sub
    ''' <summary>
    ''' Each column must exist in the row's table, or DataRow.Item throws ArgumentException. A
    ''' DBNull in a text column becomes an empty string. A DBNull in a numeric column makes Convert
    ''' throw InvalidCastException.
    ''' </summary>
    Public Sub New(r As System.Data.DataRow)
        ' Trim strips padding from fixed-width text, so a value stored as "001  " becomes "001".
        Me.CodigoBanco    = r.Item("CodigoBanco").ToString.Trim
        Me.CodigoInterno    = r.Item("CodigoInterno").ToString.Trim
        Me.DtEmissao    = r.Item("DtEmissao").ToString.Trim
        Me.DtVencimento    = r.Item("DtVencimento").ToString.Trim
        Me.DtPagamento    = r.Item("DtPagamento").ToString.Trim
        Me.Impresso    = r.Item("Impresso").ToString.Trim
        ' Convert.ToSingle turns a stored decimal into single precision. Amounts with many
        ' significant digits may lose their last digits.
        Me.Valor    = Convert.ToSingle(r.Item("Valor"))
        Me.ValorPago    = Convert.ToSingle(r.Item("ValorPago"))
        Me.Tipo    = r.Item("Tipo").ToString.Trim
        Me.Referencia    = r.Item("Referencia").ToString.Trim
        Me.CodigoCliente    = Convert.ToInt32(r.Item("CodigoCliente"))
        Me.NomeCliente    = r.Item("NomeCliente").ToString.Trim
        Me.Endereco    = r.Item("Endereco").ToString.Trim
        Me.Cidade    = r.Item("Cidade").ToString.Trim
        Me.Estado    = r.Item("Estado").ToString.Trim
        Me.CEP    = r.Item("CEP").ToString.Trim
        Me.CGC_CPF    = r.Item("CGC_CPF").ToString.Trim
        Me.Revenda    = r.Item("Revenda").ToString.Trim
        Me.TipoEndereco    = r.Item("TipoEndereco").ToString.Trim
        ' Convert.ToInt16 throws OverflowException if the stored value is outside -32768 to 32767.
        ' The same applies to the other Short members, such as BoletoCancelado and Licencas.
        Me.Banco    = Convert.ToInt16(r.Item("Banco"))
        Me.Comissao    = Convert.ToSingle(r.Item("Comissao"))
        Me.BoletoCancelado    = Convert.ToInt16(r.Item("BoletoCancelado"))
        Me.BoletoExportado    = Convert.ToInt16(r.Item("BoletoExportado"))
        Me.CodigoRevenda    = Convert.ToInt32(r.Item("CodigoRevenda"))
        Me.CodCabDesp    = Convert.ToInt32(r.Item("CodCabDesp"))
        Me.CodNF    = Convert.ToInt32(r.Item("CodNF"))
        Me.AvisaBaixa    = Convert.ToInt16(r.Item("AvisaBaixa"))
        Me.DataAcessoWeb    = r.Item("DataAcessoWeb").ToString.Trim
        Me.DataEmailLembrete    = r.Item("DataEmailLembrete").ToString.Trim
        Me.IgnoraCobranca    = Convert.ToInt16(r.Item("IgnoraCobranca"))
        Me.TipoEnvio    = r.Item("TipoEnvio").ToString.Trim
        Me.Desconto    = Convert.ToSingle(r.Item("Desconto"))
        Me.BoletoPai    = r.Item("BoletoPai").ToString.Trim
        Me.NovoReajuste    = r.Item("NovoReajuste").ToString.Trim
        Me.StatusRemessaBanco    = r.Item("StatusRemessaBanco").ToString.Trim
        Me.TipoBaixa    = r.Item("TipoBaixa").ToString.Trim
        Me.Processado    = r.Item("Processado").ToString.Trim
        Me.QtdeSMS    = Convert.ToInt16(r.Item("QtdeSMS"))
        Me.Tarifa    = Convert.ToSingle(r.Item("Tarifa"))
        Me.CodOcorrencia    = Convert.ToInt16(r.Item("CodOcorrencia"))
        Me.TipoAssinatura    = r.Item("TipoAssinatura").ToString.Trim
        Me.Licencas    = Convert.ToInt16(r.Item("Licencas"))
        Me.Filler    = r.Item("Filler").ToString.Trim
    End Sub
    ''' <summary>
    ''' Copies every property one by one. Because each member is a string or a value type, assigning
    ''' a property on the copy later leaves the source unchanged. Passing Nothing throws
    ''' NullReferenceException on the first read.
    ''' </summary>
    Public Sub New(obj As ClasseORMBoletos)
        Me.CodigoBanco    = obj.CodigoBanco
        Me.CodigoInterno    = obj.CodigoInterno
        Me.DtEmissao    = obj.DtEmissao
        Me.DtVencimento    = obj.DtVencimento
        Me.DtPagamento    = obj.DtPagamento
        Me.Impresso    = obj.Impresso
        Me.Valor    = obj.Valor
        Me.ValorPago    = obj.ValorPago
        Me.Tipo    = obj.Tipo
        Me.Referencia    = obj.Referencia
        Me.CodigoCliente    = obj.CodigoCliente
        Me.NomeCliente    = obj.NomeCliente
        Me.Endereco    = obj.Endereco
        Me.Cidade    = obj.Cidade
        Me.Estado    = obj.Estado
        Me.CEP    = obj.CEP
        Me.CGC_CPF    = obj.CGC_CPF
        Me.Revenda    = obj.Revenda
        Me.TipoEndereco    = obj.TipoEndereco
        Me.Banco    = obj.Banco
        Me.Comissao    = obj.Comissao
        Me.BoletoCancelado    = obj.BoletoCancelado
        Me.BoletoExportado    = obj.BoletoExportado
        Me.CodigoRevenda    = obj.CodigoRevenda
        Me.CodCabDesp    = obj.CodCabDesp
        Me.CodNF    = obj.CodNF
        Me.AvisaBaixa    = obj.AvisaBaixa
        Me.DataAcessoWeb    = obj.DataAcessoWeb
        Me.DataEmailLembrete    = obj.DataEmailLembrete
        Me.IgnoraCobranca    = obj.IgnoraCobranca
        Me.TipoEnvio    = obj.TipoEnvio
        Me.Desconto    = obj.Desconto
        Me.BoletoPai    = obj.BoletoPai
        Me.NovoReajuste    = obj.NovoReajuste
        Me.StatusRemessaBanco    = obj.StatusRemessaBanco
        Me.TipoBaixa    = obj.TipoBaixa
        Me.Processado    = obj.Processado
        Me.QtdeSMS    = obj.QtdeSMS
        Me.Tarifa    = obj.Tarifa
        Me.CodOcorrencia    = obj.CodOcorrencia
        Me.TipoAssinatura    = obj.TipoAssinatura
        Me.Licencas    = obj.Licencas
        Me.Filler    = obj.Filler
    End Sub
End Class
End Namespace
