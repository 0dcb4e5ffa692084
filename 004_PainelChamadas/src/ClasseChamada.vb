' Represents one announcement, filled from a message of "key=value" pairs separated by semicolons
' and optionally from a DataRow. The constructors chain: the base one sets defaults, the id one
' stores the id, and the message and row ones then parse the text through DesmontaMensagem and
' PreencheParametro. Chave is rebuilt after each parse, so it reflects the parsed patient and
' consultorio names.
Imports System.Linq

Public Class ClasseChamada

  Public Property PadraoMensagem As EnumPadraoMensagem
  Public Property Chave As String
  Public Property IDSeqDB As Integer
  Public Property IDSeqChamada As Integer
  Public Property NomePaciente As String
  Public Property NomeMedico As String
  Public Property NomeEstacao As String
  Public Property NomeConsultorio As String
  Public Property Usuario As String
  Public Property DataHoraAnunciada As Date
  Public Property DataHoraOriginal As Date
  Public Property CodPaciente As Integer
  Public Property HoraEnvio As String
  Public Property DataEnvio As String
  Public Property Urgente As Boolean
  Public Property CodEspera As Integer

  Private Property msgCompleta As String
  Private Property msgNomePaciente As String
  Private Property msgNomeMedico As String
  Private Property msgNomeEstacao As String
  Private Property msgNomeConsultorio As String
  ''' <summary>
  ''' Resets every property. IDSeqDB stays -1 only when no row is given; both date properties start
  ''' at the current time.
  ''' </summary>
  Sub New(ByVal TipoMensagem As EnumPadraoMensagem)
    DataHoraAnunciada = Now
    PadraoMensagem = TipoMensagem
    Chave = ""
    IDSeqChamada = 0
    IDSeqDB = -1
    NomePaciente = ""
    NomeMedico = ""
    NomeEstacao = ""
    NomeConsultorio = ""
    Usuario = ""
    DataHoraAnunciada = Now
    DataHoraOriginal = Now
    CodPaciente = 0
    CodEspera = 0
    HoraEnvio = ""
    DataEnvio = ""
    Urgente = False
  End Sub
  Sub New(ByVal TipoMensagem As EnumPadraoMensagem, ByVal id As Integer)
    MyClass.New(TipoMensagem)
    IDSeqChamada = id
    ' The names are still empty here, so id 7 gives Chave "7".
    Chave = NomePaciente.ToUpper.Replace(" ", "") + NomeConsultorio.ToUpper.Replace(" ", "") + IDSeqChamada.ToString
  End Sub
  Sub New(ByVal TipoMensagem As EnumPadraoMensagem, ByVal id As Integer, ByVal Mensagem As String)
    MyClass.New(TipoMensagem, id)
    DesmontaMensagem(Mensagem)
    ' Recomputed because parsing may have set the names; "ab c", "Sala 2" and id 5 give
    ' "ABCSALA25".
    Chave = NomePaciente.ToUpper.Replace(" ", "") + NomeConsultorio.ToUpper.Replace(" ", "") + IDSeqChamada.ToString
  End Sub
  Sub New(ByVal TipoMensagem As EnumPadraoMensagem, ByVal id As Integer, ByVal row As DataRow)
    MyClass.New(TipoMensagem, id)
    If Not row Is Nothing Then
      HoraEnvio = row.Item("HORAENVIO").ToString.Trim
      DataEnvio = row.Item("DATAENVIO").ToString.Trim
      NomeEstacao = row.Item("DESTINO").ToString.Trim
      ' Any "s" in the lowercased text counts as urgent, so both "S" and "Sim" give True.
      Urgente = IIf(row.Item("URGENTE").ToString.Trim.ToLower.Contains("s"), True, False)

      ' Non-numeric IDSEQ writes 0 here, replacing the -1 default.
      Integer.TryParse(row.Item("IDSEQ").ToString.Trim, IDSeqDB)

      msgCompleta = row.Item("MENSAGEM").ToString.Trim
      DesmontaMensagem(msgCompleta)
      Chave = NomePaciente.ToUpper.Replace(" ", "") + NomeConsultorio.ToUpper.Replace(" ", "") + IDSeqChamada.ToString
      ' The message's TIPO may have changed PadraoMensagem. For eCONFIGURACAO the method returns
      ' early, leaving DataHoraOriginal from HORACHAMOU or the constructor's current time.
      If Not PadraoMensagem = ClasseChamada.EnumPadraoMensagem.ePAINEL_PACIENTE And
         Not PadraoMensagem = ClasseChamada.EnumPadraoMensagem.ePAINEL_SENHA Then
        Exit Sub
      End If
      ' For the panel types, the row's send date and time are parsed last, so they can replace a
      ' HORACHAMOU value.
      Dim valor As String = utilGeral.getDataStringFromInvertida(row.Item("DATAENVIO").ToString.Trim) + " " + row.Item("HORAENVIO").ToString.Trim
      utilGeral.getDateTimeParseFromString(valor, DataHoraOriginal)
    End If
  End Sub
  Private Sub DesmontaMensagem(ByVal Mensagem As String)
    Dim texto As String = Mensagem.Trim
    ' A trailing ";" leaves an empty piece, which splits to one element and is then ignored.
    Dim pares() As String = texto.Split(New Char() {";"c})
    Dim item As String
    Dim par() As String
    For Each item In pares
      par = item.Split(New Char() {"="c})
      PreencheParametro(par)
    Next
  End Sub
  Private Sub PreencheParametro(ByVal parametro() As String)
    ' Only pieces with exactly one "=" are used, so a value that itself contains "=" is dropped.
    If parametro.Count = 2 Then
      ' The key is trimmed and uppercased, while the value is kept exactly as sent, spaces
      ' included.
      Dim campo As String = parametro(0).Trim.ToUpper
      Dim valor As String = parametro(1)

      Select Case campo
        Case Is = "TIPO"
          ' Matching uses Contains, so an unrecognised TIPO leaves the current type unchanged.
          If valor.Contains("PAINEL_PACIENTE") Then
            PadraoMensagem = ClasseChamada.EnumPadraoMensagem.ePAINEL_PACIENTE
          ElseIf valor.Contains("PAINEL_SENHA") Then
            PadraoMensagem = ClasseChamada.EnumPadraoMensagem.ePAINEL_SENHA
          ElseIf valor.Contains("CONFIGURACAO") Then
            PadraoMensagem = ClasseChamada.EnumPadraoMensagem.eCONFIGURACAO
          End If
        Case "CODPACIENTE"
          Integer.TryParse(valor, CodPaciente)
        Case "NOMEPACIENTE"
          NomePaciente = valor
        Case "CONSULTORIO"
          NomeConsultorio = valor
        Case "USUARIO"
          Usuario = valor
        Case "NOMEMEDICO"
          NomeMedico = valor
        Case "HORACHAMOU"
          utilGeral.getDateTimeParseFromString(valor, DataHoraOriginal)
        Case "CODESPERA"
          ' Like CODPACIENTE, non-numeric text here gives 0.
          Integer.TryParse(valor, CodEspera)
        Case Else

      End Select
    Else

    End If

  End Sub
  Public Enum EnumPadraoMensagem
    ePAINEL_PACIENTE = 0
    ePAINEL_SENHA
    eCONFIGURACAO
  End Enum
End Class
