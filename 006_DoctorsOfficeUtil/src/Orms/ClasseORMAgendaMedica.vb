' Maps one appointment record of a medical schedule between ADO.NET data rows and a typed object
' with one property per column. The DataRow constructor reads each column by name, and
' ConverteDataTableToList applies it to every row of a table to build a list. ObtemMembros returns
' the same column names in the order the properties are declared. A copy constructor duplicates
' all properties of another instance.
Namespace Orms
Public Class ClasseORMAgendaMedica
    Inherits ClasseORMBase
    Implements IClasseORM
    ''' <summary>
    ''' Passing -1, the default, returns all 36 names. Any other value returns a one-element array
    ''' holding the name at that zero-based position, so 0 gives {"Data"} and 35 gives
    ''' {"Observacao"}. An index above 35 or below -1 throws IndexOutOfRangeException.
    ''' </summary>
    Public Overloads Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String() Implements IClasseORM.ObtemMembros
        Dim Membros As String() = {"Data", "Hora", "NomePaciente", "Atendente", _
                       "PacienteConfirmado", "TemObs", "Convenio", _
                       "TemFicha", "Tipo", "HoraChegada", "CodPaciente", _
                       "Efetivada", "Telefone", "UsrMarcacao", "DtMarcacao", _
                       "HoraMarcacao", "UsrConfirmacao", "DtConfirmacao", _
                       "HoraConfirmacao", "DtUltimaAlteracao", _
                       "HoraUltimaAlteracao", "CodAgendamento", "NomeAgenda", _
                       "EnviarSMS", "EnviarEmail", "EMail", "Telefone2", _
                       "TipoAgendamento", "NumAgendamento", "QntAgendamentos", _
                       "CodProximoAgendamento", "HoraCheckin", "Prioridade", "EnviarPesquisa", _
                       "Filler", "Observacao"}
        If IdxMembro = -1 Then
            Return Membros
        Else
            Return {Membros(IdxMembro)}
        End If
    End Function

    Public Property Data As String
    Public Property Hora As String
    Public Property NomePaciente As String
    Public Property Atendente As String
    Public Property PacienteConfirmado As String
    Public Property TemObs As String
    ''' <summary>
    ''' Convenio, TemFicha, HoraChegada, NumAgendamento, QntAgendamentos and HoraCheckin are Short,
    ''' but the row constructor converts them with Convert.ToInt32. A stored value outside -32768 to
    ''' 32767 therefore fails with an OverflowException when it is assigned.
    ''' </summary>
    Public Property Convenio As Short
    Public Property TemFicha As Short
    Public Property Tipo As String
    Public Property HoraChegada As Short
    Public Property CodPaciente As Integer
    Public Property Efetivada As String
    Public Property Telefone As String
    Public Property UsrMarcacao As String
    Public Property DtMarcacao As String
    Public Property HoraMarcacao As String
    Public Property UsrConfirmacao As String
    Public Property DtConfirmacao As String
    Public Property HoraConfirmacao As String
    Public Property DtUltimaAlteracao As String
    Public Property HoraUltimaAlteracao As String
    Public Property CodAgendamento As Integer
    Public Property NomeAgenda As String
    Public Property EnviarSMS As String
    Public Property EnviarEmail As String
    Public Property EMail As String
    Public Property Telefone2 As String
    Public Property TipoAgendamento As String
    Public Property NumAgendamento As Short
    Public Property QntAgendamentos As Short
    Public Property CodProximoAgendamento As Integer
    Public Property HoraCheckin As Short
    Public Property Prioridade As String
    Public Property EnviarPesquisa As String
    Public Property Filler As String
    Public Property Observacao As String

  ''' <summary>
  ''' Leaves every String property as Nothing and every numeric property as 0, for callers that fill
  ''' the properties themselves.
  ''' </summary>
  Public Sub New()

  End Sub

  ''' <summary>
  ''' Every column is read by name, so the row must contain all 36 columns or the indexer throws
  ''' ArgumentException. Text columns go through ToString, which turns a database null into an empty
  ''' string. Numeric columns go through Convert.ToInt32, which throws InvalidCastException on a
  ''' database null.
  ''' </summary>
  Public Sub New(ByVal r As DataRow)
    Data = r("Data").ToString()
    Hora = r("Hora").ToString()
    NomePaciente = r("NomePaciente").ToString()
    Atendente = r("Atendente").ToString()
    PacienteConfirmado = r("PacienteConfirmado").ToString()
    TemObs = r("TemObs").ToString()
    ' Convert.ToInt32 also accepts numeric text, so "5" becomes 5, but text that is not a number
    ' throws FormatException.
    Convenio = Convert.ToInt32(r("Convenio"))
    TemFicha = Convert.ToInt32(r("TemFicha"))
    Tipo = r("Tipo").ToString()
    HoraChegada = Convert.ToInt32(r("HoraChegada"))
    CodPaciente = Convert.ToInt32(r("CodPaciente"))
    Efetivada = r("Efetivada").ToString()
    Telefone = r("Telefone").ToString()
    UsrMarcacao = r("UsrMarcacao").ToString()
    DtMarcacao = r("DtMarcacao").ToString()
    HoraMarcacao = r("HoraMarcacao").ToString()
    UsrConfirmacao = r("UsrConfirmacao").ToString()
    DtConfirmacao = r("DtConfirmacao").ToString()
    HoraConfirmacao = r("HoraConfirmacao").ToString()
    DtUltimaAlteracao = r("DtUltimaAlteracao").ToString()
    HoraUltimaAlteracao = r("HoraUltimaAlteracao").ToString()
    CodAgendamento = Convert.ToInt32(r("CodAgendamento"))
    NomeAgenda = r("NomeAgenda").ToString()
    EnviarSMS = r("EnviarSMS").ToString()
    EnviarEmail = r("EnviarEmail").ToString()
    EMail = r("EMail").ToString()
    Telefone2 = r("Telefone2").ToString()
    TipoAgendamento = r("TipoAgendamento").ToString()
    NumAgendamento = Convert.ToInt32(r("NumAgendamento"))
    QntAgendamentos = Convert.ToInt32(r("QntAgendamentos"))
    CodProximoAgendamento = Convert.ToInt32(r("CodProximoAgendamento"))
    HoraCheckin = Convert.ToInt32(r("HoraCheckin"))
    Prioridade = r("Prioridade").ToString()
    EnviarPesquisa = r("EnviarPesquisa").ToString()
    Filler = r("Filler").ToString()
    Observacao = r("Observacao").ToString()
  End Sub

  ''' <summary>
  ''' Copies the properties one by one. Strings are immutable, so the two instances stay independent
  ''' after the copy. A property added to the class must also be added here, or copies will leave it
  ''' at its default. A Nothing argument throws NullReferenceException.
  ''' </summary>
  Public Sub New(ByVal obj As ClasseORMAgendaMedica)
    Data = obj.Data
    ' obj.hora resolves to Hora because Visual Basic identifiers are case-insensitive.
    Hora = obj.hora
    NomePaciente = obj.NomePaciente
    Atendente = obj.Atendente
    PacienteConfirmado = obj.PacienteConfirmado
    TemObs = obj.TemObs
    Convenio = obj.Convenio
    TemFicha = obj.TemFicha
    Tipo = obj.Tipo
    HoraChegada = obj.HoraChegada
    CodPaciente = obj.CodPaciente
    Efetivada = obj.Efetivada
    Telefone = obj.Telefone
    UsrMarcacao = obj.UsrMarcacao
    DtMarcacao = obj.DtMarcacao
    HoraMarcacao = obj.HoraMarcacao
    UsrConfirmacao = obj.UsrConfirmacao
    DtConfirmacao = obj.DtConfirmacao
    HoraConfirmacao = obj.HoraConfirmacao
    DtUltimaAlteracao = obj.DtUltimaAlteracao
    HoraUltimaAlteracao = obj.HoraUltimaAlteracao
    CodAgendamento = obj.CodAgendamento
    NomeAgenda = obj.NomeAgenda
    EnviarSMS = obj.EnviarSMS
    EnviarEmail = obj.EnviarEmail
    EMail = obj.EMail
    Telefone2 = obj.Telefone2
    TipoAgendamento = obj.TipoAgendamento
    NumAgendamento = obj.NumAgendamento
    QntAgendamentos = obj.QntAgendamentos
    CodProximoAgendamento = obj.CodProximoAgendamento
    HoraCheckin = obj.HoraCheckin
    Prioridade = obj.Prioridade
    EnviarPesquisa = obj.EnviarPesquisa
    Filler = obj.Filler
    Observacao = obj.Observacao
  End Sub

  ''' <summary>
  ''' Uses nothing from the current instance, so any instance, including one made with the empty
  ''' constructor, can do the conversion. Rows are converted in table order, and an empty table
  ''' yields an empty list. The first row that fails a conversion aborts the whole call, and no
  ''' partial list is returned.
  ''' </summary>
  Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ClasseORMAgendaMedica)
    Dim ListObjs As New List(Of ClasseORMAgendaMedica)
    For Each row As DataRow In dt.Rows
      Dim ORM As New ClasseORMAgendaMedica(row)
      ListObjs.Add(ORM)
    Next
    Return ListObjs
  End Function
End Class
End Namespace
