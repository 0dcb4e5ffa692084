Imports System.Collections.Generic
Imports System.Data
Namespace Orms
''' <summary>
''' One stock item mapped field by field from a database row. The name list in ObtemMembros, the row
''' constructor and the copy constructor must list the same fields.
''' </summary>
Public Class ClasseORMEstoque
    Inherits ClasseORMBase

    ''' <summary>
    ''' The first of 47 properties, each backed by its own private field. The order of the property
    ''' blocks matches the order of names in ObtemMembros and the order of assignments in both
    ''' constructors, and all three must change together.
    ''' </summary>
    Public Property CodMaterial() As Short
        Get
            ' Getters return the stored field as it is, with no conversion, default substitution
            ' or lazy loading. A property that was never set reads as zero for numbers or Nothing
            ' for text.
            Return m_CodMaterial
        End Get
        Set(ByVal value As Short)
            ' Value is the setter's parameter, since Visual Basic names are case-insensitive.
            ' Setters store any value without checking its range or format, so a caller may set a
            ' negative code or an empty name.
            m_CodMaterial = Value
        End Set
    End Property
    ''' <summary>
    ''' Being a Short, this field holds only -32768 to 32767. That is why the row constructor
    ''' narrows an Int32 with CShort and can throw OverflowException.
    ''' </summary>
    Private m_CodMaterial As Short
    ''' <summary>
    ''' Text properties such as this one can hold Nothing only when they are set directly or left
    ''' unset after the parameterless constructor.
    ''' </summary>
    Public Property ProdutoEstoque() As String
        Get
            Return m_ProdutoEstoque
        End Get
        Set(ByVal value As String)
            m_ProdutoEstoque = Value
        End Set
    End Property
    Private m_ProdutoEstoque As String
    Public Property NomeGrupo() As String
        Get
            Return m_NomeGrupo
        End Get
        Set(ByVal value As String)
            m_NomeGrupo = Value
        End Set
    End Property
    Private m_NomeGrupo As String
    ''' <summary>
    ''' Nothing here relates Quantidade to QntMinima or QntIdeal. Quantidade 3 with QntMinima 5, for
    ''' example, is stored without any complaint or flag.
    ''' </summary>
    Public Property Quantidade() As Single
        Get
            Return m_Quantidade
        End Get
        Set(ByVal value As Single)
            m_Quantidade = Value
        End Set
    End Property
    Private m_Quantidade As Single
    Public Property QntMinima() As Single
        Get
            Return m_QntMinima
        End Get
        Set(ByVal value As Single)
            m_QntMinima = Value
        End Set
    End Property
    Private m_QntMinima As Single
    Public Property Unidade() As String
        Get
            Return m_Unidade
        End Get
        Set(ByVal value As String)
            m_Unidade = Value
        End Set
    End Property
    Private m_Unidade As String
    ''' <summary>
    ''' Perecivel is a plain Short. The class gives no meaning to particular values and accepts any
    ''' number in range.
    ''' </summary>
    Public Property Perecivel() As Short
        Get
            Return m_Perecivel
        End Get
        Set(ByVal value As Short)
            m_Perecivel = Value
        End Set
    End Property
    Private m_Perecivel As Short
    Public Property UmKitCirurgico() As Short
        Get
            Return m_UmKitCirurgico
        End Get
        Set(ByVal value As Short)
            m_UmKitCirurgico = Value
        End Set
    End Property
    Private m_UmKitCirurgico As Short
    ''' <summary>
    ''' Valor, ValorSNota and ValorUltimaCompra are Single. A value such as 19.99 has no exact
    ''' binary form and is kept as the nearest Single, so sums over many items can differ slightly
    ''' from decimal arithmetic.
    ''' </summary>
    Public Property Valor() As Single
        Get
            Return m_Valor
        End Get
        Set(ByVal value As Single)
            m_Valor = Value
        End Set
    End Property
    Private m_Valor As Single
    Public Property ValorSNota() As Single
        Get
            Return m_ValorSNota
        End Get
        Set(ByVal value As Single)
            m_ValorSNota = Value
        End Set
    End Property
    Private m_ValorSNota As Single
    ''' <summary>
    ''' Moeda is a Short code stored beside the values. The class never converts Valor or ValorSNota
    ''' according to it.
    ''' </summary>
    Public Property Moeda() As Short
        Get
            Return m_Moeda
        End Get
        Set(ByVal value As Short)
            m_Moeda = Value
        End Set
    End Property
    Private m_Moeda As Short
    ''' <summary>
    ''' The date is kept as text, not as a Date. Sorting or comparing these strings orders them as
    ''' text, where "10" comes before "9".
    ''' </summary>
    Public Property DtUltimaCompra() As String
        Get
            Return m_DtUltimaCompra
        End Get
        Set(ByVal value As String)
            m_DtUltimaCompra = Value
        End Set
    End Property
    Private m_DtUltimaCompra As String
    Public Property ValorUltimaCompra() As Single
        Get
            Return m_ValorUltimaCompra
        End Get
        Set(ByVal value As Single)
            m_ValorUltimaCompra = Value
        End Set
    End Property
    Private m_ValorUltimaCompra As Single
    Public Property QntUltimaCompra() As Single
        Get
            Return m_QntUltimaCompra
        End Get
        Set(ByVal value As Single)
            m_QntUltimaCompra = Value
        End Set
    End Property
    Private m_QntUltimaCompra As Single
    ''' <summary>
    ''' Similar1 to Similar3 are bare Short codes. Nothing here checks that they match any existing
    ''' CodMaterial or that they differ from this item's own code.
    ''' </summary>
    Public Property Similar1() As Short
        Get
            Return m_Similar1
        End Get
        Set(ByVal value As Short)
            m_Similar1 = Value
        End Set
    End Property
    Private m_Similar1 As Short
    Public Property Similar2() As Short
        Get
            Return m_Similar2
        End Get
        Set(ByVal value As Short)
            m_Similar2 = Value
        End Set
    End Property
    Private m_Similar2 As Short
    Public Property Similar3() As Short
        Get
            Return m_Similar3
        End Get
        Set(ByVal value As Short)
            m_Similar3 = Value
        End Set
    End Property
    Private m_Similar3 As Short
    Public Property QntIdeal() As Single
        Get
            Return m_QntIdeal
        End Get
        Set(ByVal value As Single)
            m_QntIdeal = Value
        End Set
    End Property
    Private m_QntIdeal As Single
    Public Property DtUltimaVenda() As String
        Get
            Return m_DtUltimaVenda
        End Get
        Set(ByVal value As String)
            m_DtUltimaVenda = Value
        End Set
    End Property
    Private m_DtUltimaVenda As String
    Public Property QntUltimaVenda() As Single
        Get
            Return m_QntUltimaVenda
        End Get
        Set(ByVal value As Single)
            m_QntUltimaVenda = Value
        End Set
    End Property
    Private m_QntUltimaVenda As Single
    Public Property Tipo() As String
        Get
            Return m_Tipo
        End Get
        Set(ByVal value As String)
            m_Tipo = Value
        End Set
    End Property
    Private m_Tipo As String
    Public Property UnidadeCobranca() As String
        Get
            Return m_UnidadeCobranca
        End Get
        Set(ByVal value As String)
            m_UnidadeCobranca = Value
        End Set
    End Property
    Private m_UnidadeCobranca As String
    ''' <summary>
    ''' UnidadeFracao1 to 5 and QuantidadeFracao1 to 5 are ten separate properties rather than
    ''' arrays. The code links them only by their shared suffix, so any loop over them must name
    ''' each one.
    ''' </summary>
    Public Property UnidadeFracao1() As String
        Get
            Return m_UnidadeFracao1
        End Get
        Set(ByVal value As String)
            m_UnidadeFracao1 = Value
        End Set
    End Property
    Private m_UnidadeFracao1 As String
    Public Property UnidadeFracao2() As String
        Get
            Return m_UnidadeFracao2
        End Get
        Set(ByVal value As String)
            m_UnidadeFracao2 = Value
        End Set
    End Property
    Private m_UnidadeFracao2 As String
    Public Property UnidadeFracao3() As String
        Get
            Return m_UnidadeFracao3
        End Get
        Set(ByVal value As String)
            m_UnidadeFracao3 = Value
        End Set
    End Property
    Private m_UnidadeFracao3 As String
    Public Property UnidadeFracao4() As String
        Get
            Return m_UnidadeFracao4
        End Get
        Set(ByVal value As String)
            m_UnidadeFracao4 = Value
        End Set
    End Property
    Private m_UnidadeFracao4 As String
    Public Property UnidadeFracao5() As String
        Get
            Return m_UnidadeFracao5
        End Get
        Set(ByVal value As String)
            m_UnidadeFracao5 = Value
        End Set
    End Property
    Private m_UnidadeFracao5 As String
    Public Property QuantidadeFracao1() As Single
        Get
            Return m_QuantidadeFracao1
        End Get
        Set(ByVal value As Single)
            m_QuantidadeFracao1 = Value
        End Set
    End Property
    Private m_QuantidadeFracao1 As Single
    Public Property QuantidadeFracao2() As Single
        Get
            Return m_QuantidadeFracao2
        End Get
        Set(ByVal value As Single)
            m_QuantidadeFracao2 = Value
        End Set
    End Property
    Private m_QuantidadeFracao2 As Single
    Public Property QuantidadeFracao3() As Single
        Get
            Return m_QuantidadeFracao3
        End Get
        Set(ByVal value As Single)
            m_QuantidadeFracao3 = Value
        End Set
    End Property
    Private m_QuantidadeFracao3 As Single
    Public Property QuantidadeFracao4() As Single
        Get
            Return m_QuantidadeFracao4
        End Get
        Set(ByVal value As Single)
            m_QuantidadeFracao4 = Value
        End Set
    End Property
    Private m_QuantidadeFracao4 As Single
    Public Property QuantidadeFracao5() As Single
        Get
            Return m_QuantidadeFracao5
        End Get
        Set(ByVal value As Single)
            m_QuantidadeFracao5 = Value
        End Set
    End Property
    Private m_QuantidadeFracao5 As Single
    ''' <summary>
    ''' Five fixed supplier slots. A sixth would need a new property, column, ObtemMembros entry and
    ''' line in both constructors.
    ''' </summary>
    Public Property Fornecedor1() As Short
        Get
            Return m_Fornecedor1
        End Get
        Set(ByVal value As Short)
            m_Fornecedor1 = Value
        End Set
    End Property
    Private m_Fornecedor1 As Short
    Public Property Fornecedor2() As Short
        Get
            Return m_Fornecedor2
        End Get
        Set(ByVal value As Short)
            m_Fornecedor2 = Value
        End Set
    End Property
    Private m_Fornecedor2 As Short
    Public Property Fornecedor3() As Short
        Get
            Return m_Fornecedor3
        End Get
        Set(ByVal value As Short)
            m_Fornecedor3 = Value
        End Set
    End Property
    Private m_Fornecedor3 As Short
    Public Property Fornecedor4() As Short
        Get
            Return m_Fornecedor4
        End Get
        Set(ByVal value As Short)
            m_Fornecedor4 = Value
        End Set
    End Property
    Private m_Fornecedor4 As Short
    Public Property Fornecedor5() As Short
        Get
            Return m_Fornecedor5
        End Get
        Set(ByVal value As Short)
            m_Fornecedor5 = Value
        End Set
    End Property
    Private m_Fornecedor5 As Short
    ''' <summary>
    ''' The class stores this text and never reads it itself. Any filtering based on it happens
    ''' outside this type.
    ''' </summary>
    Public Property NaoMostrarProduto() As String
        Get
            Return m_NaoMostrarProduto
        End Get
        Set(ByVal value As String)
            m_NaoMostrarProduto = Value
        End Set
    End Property
    Private m_NaoMostrarProduto As String
    Public Property CodigoBarras() As String
        Get
            Return m_CodigoBarras
        End Get
        Set(ByVal value As String)
            m_CodigoBarras = Value
        End Set
    End Property
    Private m_CodigoBarras As String
    ''' <summary>
    ''' The percentage is stored exactly as read, with no scaling. A column value of 12.5 stays 12.5
    ''' and is not turned into 0.125.
    ''' </summary>
    Public Property PercentualRepasse() As Single
        Get
            Return m_PercentualRepasse
        End Get
        Set(ByVal value As Single)
            m_PercentualRepasse = Value
        End Set
    End Property
    Private m_PercentualRepasse As Single
    Public Property Local() As String
        Get
            Return m_Local
        End Get
        Set(ByVal value As String)
            m_Local = Value
        End Set
    End Property
    Private m_Local As String
    Public Property CodBrasindice() As String
        Get
            Return m_CodBrasindice
        End Get
        Set(ByVal value As String)
            m_CodBrasindice = Value
        End Set
    End Property
    Private m_CodBrasindice As String
    Public Property AtualizarBrasindice() As Short
        Get
            Return m_AtualizarBrasindice
        End Get
        Set(ByVal value As Short)
            m_AtualizarBrasindice = Value
        End Set
    End Property
    Private m_AtualizarBrasindice As Short
    Public Property SomenteBaixaManual() As String
        Get
            Return m_SomenteBaixaManual
        End Get
        Set(ByVal value As String)
            m_SomenteBaixaManual = Value
        End Set
    End Property
    Private m_SomenteBaixaManual As String
    Public Property Consignado() As String
        Get
            Return m_Consignado
        End Get
        Set(ByVal value As String)
            m_Consignado = Value
        End Set
    End Property
    Private m_Consignado As String
    Public Property PertenceTUSS() As String
        Get
            Return m_PertenceTUSS
        End Get
        Set(ByVal value As String)
            m_PertenceTUSS = Value
        End Set
    End Property
    Private m_PertenceTUSS As String
    ''' <summary>
    ''' Filler behaves like every other field: it is listed in ObtemMembros, read from its own
    ''' column and copied.
    ''' </summary>
    Public Property Filler() As String
        Get
            Return m_Filler
        End Get
        Set(ByVal value As String)
            m_Filler = Value
        End Set
    End Property
    Private m_Filler As String

    ''' <summary>
    ''' When IdxMembro is -1, returns all 47 field names in declaration order. Otherwise returns a
    ''' one-element array with the name at that zero-based index; index 2, for example, gives
    ''' {"NomeGrupo"}. Any other index outside 0 to 46 throws IndexOutOfRangeException.
    ''' </summary>
    Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String()
        ' Each name is both the property name and the column name read by the row constructor.
        ' When adding a field, keep the same position here, in both constructors and in the
        ' property block, so that indexes passed to ObtemMembros still refer to the same field.
        Dim arrMembros As String() = New String() {
            "CodMaterial",
            "ProdutoEstoque",
            "NomeGrupo",
            "Quantidade",
            "QntMinima",
            "Unidade",
            "Perecivel",
            "UmKitCirurgico",
            "Valor",
            "ValorSNota",
            "Moeda",
            "DtUltimaCompra",
            "ValorUltimaCompra",
            "QntUltimaCompra",
            "Similar1",
            "Similar2",
            "Similar3",
            "QntIdeal",
            "DtUltimaVenda",
            "QntUltimaVenda",
            "Tipo",
            "UnidadeCobranca",
            "UnidadeFracao1",
            "UnidadeFracao2",
            "UnidadeFracao3",
            "UnidadeFracao4",
            "UnidadeFracao5",
            "QuantidadeFracao1",
            "QuantidadeFracao2",
            "QuantidadeFracao3",
            "QuantidadeFracao4",
            "QuantidadeFracao5",
            "Fornecedor1",
            "Fornecedor2",
            "Fornecedor3",
            "Fornecedor4",
            "Fornecedor5",
            "NaoMostrarProduto",
            "CodigoBarras",
            "PercentualRepasse",
            "Local",
            "CodBrasindice",
            "AtualizarBrasindice",
            "SomenteBaixaManual",
            "Consignado",
            "PertenceTUSS",
            "Filler"
        }
        ' Only -1 returns the full list. Index 0 returns {"CodMaterial"} and not everything.
        If (IdxMembro = -1) Then
            ' arrMembros is built again on every call, so a caller that edits the returned array
            ' does not change later results.
            Return arrMembros
        Else
            ' The single name is wrapped in an array so that both branches share the String()
            ' return type. Index 46, for example, yields {"Filler"}.
            Return New String() {arrMembros(IdxMembro)}
        End If
    End Function

    ''' <summary>
    ''' Leaves numbers at zero and strings at Nothing. The row constructor, by contrast, never
    ''' leaves a string Nothing.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Builds an item from one row. Every name listed in ObtemMembros must exist as a column in the
    ''' row, or the indexer throws ArgumentException. The first column that fails to convert aborts
    ''' the whole construction.
    ''' </summary>
    Public Sub New(ByVal r As DataRow)
        ' Short columns go through Convert.ToInt32 before CShort. A DBNull throws
        ' InvalidCastException, and a value outside -32768 to 32767 throws OverflowException. A
        ' fractional value is first rounded to even, so 2.5 becomes 2 and 3.5 becomes 4.
        CodMaterial = CShort(Convert.ToInt32(r("CodMaterial")))
        ' Text columns are read with ToString, so DBNull becomes an empty string and never
        ' Nothing.
        ProdutoEstoque = r("ProdutoEstoque").ToString()
        ' ToString does not trim, so any padding stored in a fixed-width text column stays in the
        ' value.
        NomeGrupo = r("NomeGrupo").ToString()
        ' Numeric columns become Single, which holds only about seven significant digits, so
        ' 1234567.89 is stored as 1234568. A DBNull in any of these columns throws
        ' InvalidCastException.
        Quantidade = Convert.ToSingle(r("Quantidade"))
        ' When the column holds text rather than a number, Convert.ToSingle parses it with the
        ' current culture. "1,5" can then give 1.5 on one machine and 15 on another.
        QntMinima = Convert.ToSingle(r("QntMinima"))
        Unidade = r("Unidade").ToString()
        ' Perecivel and UmKitCirurgico follow the Short rule above. A column holding 1.5 becomes
        ' 2, and one holding 0.5 becomes 0.
        Perecivel = CShort(Convert.ToInt32(r("Perecivel")))
        UmKitCirurgico = CShort(Convert.ToInt32(r("UmKitCirurgico")))
        Valor = Convert.ToSingle(r("Valor"))
        ValorSNota = Convert.ToSingle(r("ValorSNota"))
        ' Moeda goes through the same Int32-then-CShort path, so a DBNull currency code throws
        ' instead of defaulting to zero.
        Moeda = CShort(Convert.ToInt32(r("Moeda")))
        ' If this column holds a DateTime, ToString formats it with the current culture. The same
        ' date can therefore produce different text on machines with different regional settings.
        ' The same applies to DtUltimaVenda.
        DtUltimaCompra = r("DtUltimaCompra").ToString()
        ' A Decimal column is narrowed to Single here, and digits beyond about seven significant
        ' ones are lost.
        ValorUltimaCompra = Convert.ToSingle(r("ValorUltimaCompra"))
        QntUltimaCompra = Convert.ToSingle(r("QntUltimaCompra"))
        ' A DBNull in Similar1, 2 or 3 throws rather than becoming zero. An empty slot must
        ' therefore be stored as a number in the row.
        Similar1 = CShort(Convert.ToInt32(r("Similar1")))
        Similar2 = CShort(Convert.ToInt32(r("Similar2")))
        Similar3 = CShort(Convert.ToInt32(r("Similar3")))
        QntIdeal = Convert.ToSingle(r("QntIdeal"))
        DtUltimaVenda = r("DtUltimaVenda").ToString()
        QntUltimaVenda = Convert.ToSingle(r("QntUltimaVenda"))
        Tipo = r("Tipo").ToString()
        UnidadeCobranca = r("UnidadeCobranca").ToString()
        ' Each unit text goes through ToString, so an unused slot holding DBNull reads as an empty
        ' string.
        UnidadeFracao1 = r("UnidadeFracao1").ToString()
        UnidadeFracao2 = r("UnidadeFracao2").ToString()
        UnidadeFracao3 = r("UnidadeFracao3").ToString()
        UnidadeFracao4 = r("UnidadeFracao4").ToString()
        UnidadeFracao5 = r("UnidadeFracao5").ToString()
        ' A DBNull in any QuantidadeFracao column throws, while the matching UnidadeFracao text
        ' would simply become empty.
        QuantidadeFracao1 = Convert.ToSingle(r("QuantidadeFracao1"))
        QuantidadeFracao2 = Convert.ToSingle(r("QuantidadeFracao2"))
        QuantidadeFracao3 = Convert.ToSingle(r("QuantidadeFracao3"))
        QuantidadeFracao4 = Convert.ToSingle(r("QuantidadeFracao4"))
        QuantidadeFracao5 = Convert.ToSingle(r("QuantidadeFracao5"))
        ' Supplier codes take the Short path as well. A value such as 40000 throws
        ' OverflowException and aborts the whole row.
        Fornecedor1 = CShort(Convert.ToInt32(r("Fornecedor1")))
        Fornecedor2 = CShort(Convert.ToInt32(r("Fornecedor2")))
        Fornecedor3 = CShort(Convert.ToInt32(r("Fornecedor3")))
        Fornecedor4 = CShort(Convert.ToInt32(r("Fornecedor4")))
        Fornecedor5 = CShort(Convert.ToInt32(r("Fornecedor5")))
        NaoMostrarProduto = r("NaoMostrarProduto").ToString()
        CodigoBarras = r("CodigoBarras").ToString()
        ' Read through Convert.ToSingle like the other numeric columns, so a DBNull here also
        ' throws.
        PercentualRepasse = Convert.ToSingle(r("PercentualRepasse"))
        Local = r("Local").ToString()
        CodBrasindice = r("CodBrasindice").ToString()
        ' AtualizarBrasindice is a Short, unlike the neighbouring CodBrasindice text, so a DBNull
        ' here throws while one in CodBrasindice becomes empty.
        AtualizarBrasindice = CShort(Convert.ToInt32(r("AtualizarBrasindice")))
        ' SomenteBaixaManual, Consignado and PertenceTUSS are text, not Short. They keep whatever
        ' characters the column holds and are never range-checked.
        SomenteBaixaManual = r("SomenteBaixaManual").ToString()
        Consignado = r("Consignado").ToString()
        PertenceTUSS = r("PertenceTUSS").ToString()
        ' No assignment depends on another. Their order only decides which bad column throws
        ' first.
        Filler = r("Filler").ToString()
    End Sub

    ''' <summary>
    ''' Copies all 47 fields one by one. Each is a value type or an immutable string, so later
    ''' changes to either object do not affect the other. A Nothing argument throws
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New(obj As ClasseORMEstoque)
        ' The copy runs through the property setters in the same order as the row constructor. Any
        ' field left out here would stay zero or Nothing in the copy, with no error raised.
        CodMaterial = obj.CodMaterial
        ProdutoEstoque = obj.ProdutoEstoque
        NomeGrupo = obj.NomeGrupo
        Quantidade = obj.Quantidade
        QntMinima = obj.QntMinima
        Unidade = obj.Unidade
        Perecivel = obj.Perecivel
        UmKitCirurgico = obj.UmKitCirurgico
        Valor = obj.Valor
        ValorSNota = obj.ValorSNota
        Moeda = obj.Moeda
        ' The date text is copied as it is and not parsed again, so it keeps whatever format it
        ' had in the source object.
        DtUltimaCompra = obj.DtUltimaCompra
        ValorUltimaCompra = obj.ValorUltimaCompra
        QntUltimaCompra = obj.QntUltimaCompra
        Similar1 = obj.Similar1
        Similar2 = obj.Similar2
        Similar3 = obj.Similar3
        QntIdeal = obj.QntIdeal
        DtUltimaVenda = obj.DtUltimaVenda
        QntUltimaVenda = obj.QntUltimaVenda
        Tipo = obj.Tipo
        UnidadeCobranca = obj.UnidadeCobranca
        UnidadeFracao1 = obj.UnidadeFracao1
        UnidadeFracao2 = obj.UnidadeFracao2
        UnidadeFracao3 = obj.UnidadeFracao3
        UnidadeFracao4 = obj.UnidadeFracao4
        UnidadeFracao5 = obj.UnidadeFracao5
        ' Fraction quantities are copied independently of their unit texts. Nothing checks that
        ' each pair is still consistent.
        QuantidadeFracao1 = obj.QuantidadeFracao1
        QuantidadeFracao2 = obj.QuantidadeFracao2
        QuantidadeFracao3 = obj.QuantidadeFracao3
        QuantidadeFracao4 = obj.QuantidadeFracao4
        QuantidadeFracao5 = obj.QuantidadeFracao5
        Fornecedor1 = obj.Fornecedor1
        Fornecedor2 = obj.Fornecedor2
        Fornecedor3 = obj.Fornecedor3
        Fornecedor4 = obj.Fornecedor4
        Fornecedor5 = obj.Fornecedor5
        NaoMostrarProduto = obj.NaoMostrarProduto
        CodigoBarras = obj.CodigoBarras
        PercentualRepasse = obj.PercentualRepasse
        Local = obj.Local
        CodBrasindice = obj.CodBrasindice
        AtualizarBrasindice = obj.AtualizarBrasindice
        SomenteBaixaManual = obj.SomenteBaixaManual
        Consignado = obj.Consignado
        PertenceTUSS = obj.PertenceTUSS
        ' Filler is the last of the 47 assignments, matching its final place in ObtemMembros.
        Filler = obj.Filler
    End Sub

    ''' <summary>
    ''' Converts rows in table order, and an empty table yields an empty list. The first row that
    ''' fails conversion throws, and no partial list is returned. A Nothing table throws
    ''' NullReferenceException.
    ''' </summary>
    Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMEstoque)
        ' The method reads no field of Me, so any instance can call it, even one made with New().
        ' A fresh list is created on each call, and the caller owns it.
        Dim l As List(Of ClasseORMEstoque) = New List(Of ClasseORMEstoque)
        ' Rows in the Deleted state remain in Rows, and reading their values throws
        ' DeletedRowInaccessibleException. The table must therefore hold no deleted rows when it
        ' reaches this loop.
        For Each r As DataRow In dt.Rows
            ' Each object copies values out of its row and keeps no reference to it, so later
            ' edits to the table do not change the list.
            Dim obj As ClasseORMEstoque = New ClasseORMEstoque(r)
            ' Add appends at the end, which keeps table order: row 0 becomes element 0.
            l.Add(obj)
        Next
        ' The list is returned only after every row has converted. A failure partway through
        ' leaves the caller with an exception and no list.
        Return l
    End Function

End Class
End Namespace
