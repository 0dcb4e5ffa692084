' Holds one appointment-type record as a typed object and builds it from ADO.NET data. The DataRow
' constructor reads each column by name into its property, the copy constructor duplicates an
' instance property by property, and ConverteDataTableToList calls the DataRow constructor once
' per table row. ObtemMembros returns property names as strings, either all of them or one by
' position.
Option Explicit On
Imports System.Runtime.CompilerServices
Imports System.Data
Imports PribeVio
Imports System.Security.Cryptography
Imports System.Math
Imports System.Xml.Serialization
Imports System.Runtime.ConstrainedExecution
Imports ZenleTro

Namespace Orms

  Public Class ClasseORMTipoAtendimento
    Inherits ClasseORMBase

    Public Property CodTipoAtendimento As Integer
    ''' <summary>
    ''' Text columns, including the Obrigar and Auto settings, are kept as raw strings exactly as
    ''' the row supplies them.
    ''' </summary>
    Public Property TipoAtendimento As String
    Public Property Descricao As String
    Public Property CorFrenteAgenda As Integer
    Public Property CorFundoAgenda As Integer
    Public Property LancarDespesaAuto As String
    Public Property ObrigarLancarDesp As String
    Public Property ObrigarLancarPgFinan As String
    Public Property ObrigarInfProcedimen As String
    Public Property ObrigarImpComanda As String
    Public Property ImpComandaAuto As String
    Public Property ArquivoComanda As String
    Public Property TipoTISS As Integer
    Public Property CodProcedVinculado As Integer
    Public Property Grupo As String
    Public Property CodObsGeralMsgAgenda As Integer
    Public Property CodObsGeralMsgVisita As Integer
    Public Property Bloqueado As String
    Public Property ArqMsgEmailAgenda As String
    Public Property Filler1 As String
    Public Property Tipo As Short
    Public Property Fillerint1 As Short
    Public Property Filler3 As Integer
    Public Property FormatoPreConsulta As String

    ''' <summary>
    ''' With the default of -1 the whole name array comes back; any other value gives a one-element
    ''' array holding the name at that zero-based position, so 2 yields {"Descricao"}.
    ''' </summary>
    Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String()
      Dim Lista As String() = {"CodTipoAtendimento", "TipoAtendimento", "Descricao", "CorFrenteAgenda", "CorFundoAgenda", "LancarDespesaAuto", "ObrigarLancarDesp", "ObrigarLancarPgFinan", "ObrigarInfProcedimen", "ObrigarImpComanda", "ImpComandaAuto", "ArquivoComanda", "TipoTISS", "CodProcedVinculado", "Grupo", "CodObsGeralMsgAgenda", "CodObsGeralMsgVisita", "Bloqueado", "ArqMsgEmailAgenda", "Filler1", "Tipo", "Fillerint1", "Filler3"}
      If (IdxMembro = -1) Then
        Return Lista
      Else
        ' An index below -1 or past the last entry raises IndexOutOfRangeException instead of
        ' returning an empty array.
        Return {Lista(IdxMembro)}
      End If

    End Function

    ''' <summary>
    ''' Leaves every property at its type default: 0 for numbers and Nothing for strings.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal r As DataRow)
      ' Every named column must exist in the row. A DBNull in a numeric column makes
      ' Convert.ToInt32 throw, while DBNull in a text column becomes an empty string through
      ' ToString.
      CodTipoAtendimento = Convert.ToInt32(r("CodTipoAtendimento"))
      TipoAtendimento = r("TipoAtendimento").ToString
      Descricao = r("Descricao").ToString
      CorFrenteAgenda = Convert.ToInt32(r("CorFrenteAgenda"))
      CorFundoAgenda = Convert.ToInt32(r("CorFundoAgenda"))
      LancarDespesaAuto = r("LancarDespesaAuto").ToString
      ObrigarLancarDesp = r("ObrigarLancarDesp").ToString
      ObrigarLancarPgFinan = r("ObrigarLancarPgFinan").ToString
      ObrigarInfProcedimen = r("ObrigarInfProcedimen").ToString
      ObrigarImpComanda = r("ObrigarImpComanda").ToString
      ImpComandaAuto = r("ImpComandaAuto").ToString
      ArquivoComanda = r("ArquivoComanda").ToString
      TipoTISS = Convert.ToInt32(r("TipoTISS"))
      CodProcedVinculado = Convert.ToInt32(r("CodProcedVinculado"))
      Grupo = r("Grupo").ToString
      CodObsGeralMsgAgenda = Convert.ToInt32(r("CodObsGeralMsgAgenda"))
      CodObsGeralMsgVisita = Convert.ToInt32(r("CodObsGeralMsgVisita"))
      Bloqueado = r("Bloqueado").ToString
      ArqMsgEmailAgenda = r("ArqMsgEmailAgenda").ToString
      Filler1 = r("Filler1").ToString
      ' Read as Int32, then narrowed, so a stored 40000 passes Convert.ToInt32 but makes CShort
      ' throw OverflowException.
      Tipo = CShort(Convert.ToInt32(r("Tipo")))
      Fillerint1 = CShort(Convert.ToInt32(r("Fillerint1")))
      Filler3 = Convert.ToInt32(r("Filler3"))
    End Sub

    ''' <summary>
    ''' Strings end up shared between the two objects, but they are immutable, so later changes to
    ''' one object do not affect the other.
    ''' </summary>
    Public Sub New(ByVal obj As ClasseORMTipoAtendimento)
      CodTipoAtendimento = obj.CodTipoAtendimento
      TipoAtendimento = obj.TipoAtendimento
      Descricao = obj.Descricao
      CorFrenteAgenda = obj.CorFrenteAgenda
      CorFundoAgenda = obj.CorFundoAgenda
      LancarDespesaAuto = obj.LancarDespesaAuto
      ObrigarLancarDesp = obj.ObrigarLancarDesp
      ObrigarLancarPgFinan = obj.ObrigarLancarPgFinan
      ObrigarInfProcedimen = obj.ObrigarInfProcedimen
      ObrigarImpComanda = obj.ObrigarImpComanda
      ImpComandaAuto = obj.ImpComandaAuto
      ArquivoComanda = obj.ArquivoComanda
      TipoTISS = obj.TipoTISS
      CodProcedVinculado = obj.CodProcedVinculado
      Grupo = obj.Grupo
      CodObsGeralMsgAgenda = obj.CodObsGeralMsgAgenda
      CodObsGeralMsgVisita = obj.CodObsGeralMsgVisita
      Bloqueado = obj.Bloqueado
      ArqMsgEmailAgenda = obj.ArqMsgEmailAgenda
      Filler1 = obj.Filler1
      Tipo = obj.Tipo
      Fillerint1 = obj.Fillerint1
      Filler3 = obj.Filler3
    End Sub

    ''' <summary>
    ''' Uses no state of the instance it is called on. An empty table yields an empty list, and a
    ''' row that fails conversion aborts the whole call.
    ''' </summary>
    Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMTipoAtendimento)
      Dim lista As New List(Of ClasseORMTipoAtendimento)

      ' Objects are added in row order, so list index n matches dt.Rows(n).
      For Each row As DataRow In dt.Rows
        Dim obj As New ClasseORMTipoAtendimento(row)
        lista.Add(obj)
      Next

      Return lista
    End Function

  End Class

End Namespace
