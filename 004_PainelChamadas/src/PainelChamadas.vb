' Turns HTML templates into panel pages, saves and restores the recent-call history in .inf files
' under the application's logs folder, and provides date, name, connectivity and demo-data
' helpers. getHtmlFromTemplate reads a template and calls getSlotMacrosFormatadas, which swaps
' each [@slotMacroN] marker for a fragment. Each fragment carries [@...] placeholders whose names
' utilMacros holds as constants, and ReplaceMacros fills the current patient name.
' setLogLastPacientCalls writes bracket-headed sections that getLastPacientCallsFromLog and
' getLastSerialCallsFromLog read back into ClasseChamada lists; both sides pick the file from the
' panel type. CfgGlobal.ParamsOficial.TipoPainel is read by the template loader and the log
' readers, and utilMassaDados keeps a shared list and ID counter.
Imports Newtonsoft.Json
Imports ZenleTro

Public Class utilArquivos

#Region "Macros placeholders"

  ''' <summary>
  ''' Fragment for slot 0, the current call on a patient panel. It leaves the name, consultório and
  ''' time placeholders in place for a later replacement pass.
  ''' </summary>
  Const cSlotParaMacro0Paciente As String = "<span class='TextoChamadaAtual TextoChamadaAtualPaciente'><b>[@NOME COMPLETO DO PACIENTE ATUAL]</b></span><br/><span class='TextoGuicheAtual TextoGuicheAtualPaciente'><b>[@CONSULTORIO ATUAL]</b></span><div class='DivHoraAtual'><span class='TextoHoraAtual' style='text-align:right;padding-right:40px;'>[@HORA CHAMADA ATUAL]</span></div>"
  ''' <summary>
  ''' Ticket-panel version of slot 0. It carries only the name placeholder, so consultório and time
  ''' never show for the current call on this panel type.
  ''' </summary>
  Const cSlotParaMacro0Senha As String = "<center><span style='font-family:Verdana;font-size:80px;color:#707070;padding-right:35px;'>Senha:</span>&nbsp;&nbsp;&nbsp;<span style='font-family:Verdana;font-size:125px;text-shadow: 3px 0 0 #fff, -3px 0 0 #fff, 0 3px 0 #fff, 0 -3px 0 #fff, 1px 1px #fff, -1px -1px 0 #fff, 1px -1px 0 #fff, -1px 1px 0 #fff;text-align:center;'><b>[@NOME COMPLETO DO PACIENTE ATUAL]</b></span></center>"

  ''' <summary>
  ''' Slots 1 to 4 hold the four earlier calls. Each slot uses the same markup with its own
  ''' two-digit suffix, 01 to 04, and that suffix must match the utilMacros constants.
  ''' </summary>
  Const cSlotParaMacro1Paciente As String = "<div class='DivNomeChamadaAnterior'><span class='TextoSenhaAnterior'><b>[@NOME PACIENTE RECENTE 01]</b></span></div><div class='DivGuicheAnterior'><span class='TextoGuicheAnterior'><b>[@CONSULTORIO RECENTE 01]</b></span></div><div class='DivHoraAnterior'><span class='TextoHoraAnterior'>[@HORA CHAMADA 01]</span></div>"
  ''' <summary>
  ''' Ticket-panel version of the earlier-call slots. It shows the name and call time but no
  ''' consultório placeholder.
  ''' </summary>
  Const cSlotParaMacro1Senha As String = "<span style='font-family:Verdana;font-size:45px'>senha:</span><br /><center><span style='font-family:Verdana;font-size:75px;text-shadow: 2px 0 0 #fffa00, -2px 0 0 #fffa00, 0 2px 0 #fffa00, 0 -2px 0 #fffa00, 1px 1px #fffa00, -1px -1px 0 #fffa00, 1px -1px 0 #fffa00, -1px 1px 0 #fffa00;text-align:center;'><b>[@NOME PACIENTE RECENTE 01]</b></span></center><h3 style='text-align:right;'>[@HORA CHAMADA 01]</h3>"

  Const cSlotParaMacro2Paciente As String = "<div class='DivNomeChamadaAnterior'><span class='TextoSenhaAnterior'><b>[@NOME PACIENTE RECENTE 02]</b></span></div><div class='DivGuicheAnterior'><span class='TextoGuicheAnterior'><b>[@CONSULTORIO RECENTE 02]</b></span></div><div class='DivHoraAnterior'><span class='TextoHoraAnterior'>[@HORA CHAMADA 02]</span></div>"
  Const cSlotParaMacro2Senha As String = "<span style='font-family:Verdana;font-size:45px'>senha:</span><br /><center><span style='font-family:Verdana;font-size:75px;text-shadow: 2px 0 0 #fffa00, -2px 0 0 #fffa00, 0 2px 0 #fffa00, 0 -2px 0 #fffa00, 1px 1px #fffa00, -1px -1px 0 #fffa00, 1px -1px 0 #fffa00, -1px 1px 0 #fffa00;text-align:center;'><b>[@NOME PACIENTE RECENTE 02]</b></span></center><h3 style='text-align:right;'>[@HORA CHAMADA 02]</h3>"

  Const cSlotParaMacro3Paciente As String = "<div class='DivNomeChamadaAnterior'><span class='TextoSenhaAnterior'><b>[@NOME PACIENTE RECENTE 03]</b></span></div><div class='DivGuicheAnterior'><span class='TextoGuicheAnterior'><b>[@CONSULTORIO RECENTE 03]</b></span></div><div class='DivHoraAnterior'><span class='TextoHoraAnterior'>[@HORA CHAMADA 03]</span></div>"
  Const cSlotParaMacro3Senha As String = "<span style='font-family:Verdana;font-size:45px'>senha:</span><br /><center><span style='font-family:Verdana;font-size:75px;text-shadow: 2px 0 0 #fffa00, -2px 0 0 #fffa00, 0 2px 0 #fffa00, 0 -2px 0 #fffa00, 1px 1px #fffa00, -1px -1px 0 #fffa00, 1px -1px 0 #fffa00, -1px 1px 0 #fffa00;text-align:center;'><b>[@NOME PACIENTE RECENTE 03]</b></span></center><h3 style='text-align:right;'>[@HORA CHAMADA 03]</h3>"

  Const cSlotParaMacro4Paciente As String = "<div class='DivNomeChamadaAnterior'><span class='TextoSenhaAnterior'><b>[@NOME PACIENTE RECENTE 04]</b></span></div><div class='DivGuicheAnterior'><span class='TextoGuicheAnterior'><b>[@CONSULTORIO RECENTE 04]</b></span></div><div class='DivHoraAnterior'><span class='TextoHoraAnterior'>[@HORA CHAMADA 04]</span></div>"
  Const cSlotParaMacro4Senha As String = "<span style='font-family:Verdana;font-size:45px'>senha:</span><br /><center><span style='font-family:Verdana;font-size:75px;text-shadow: 2px 0 0 #fffa00, -2px 0 0 #fffa00, 0 2px 0 #fffa00, 0 -2px 0 #fffa00, 1px 1px #fffa00, -1px -1px 0 #fffa00, 1px -1px 0 #fffa00, -1px 1px 0 #fffa00;text-align:center;'><b>[@NOME PACIENTE RECENTE 04]</b></span></center><h3 style='text-align:right;'>[@HORA CHAMADA 04]</h3>"

#End Region

  ''' <summary>
  ''' News card fragments. The image, source, title and description placeholders use the numbers 01
  ''' and 02 to keep the two cards apart.
  ''' </summary>
  Const cSlotMacroNews1 As String = "<div class='col-xs-12 col-sm-6'><div class='NewsLimitadorInterno NewsBlock1'><img class='img img-responsive NewsImage' src='[@LinkImage01]' /><div class='NewsOverlay NewsBlocoEsquerda'><div class='NewsSource'>[@Fonte01]</div><div class='NewsTitulo'>[@TituloNews01]</div><p class='NewsDescription'>[@DescricaoNews01]</p></div></div></div>"
  Const cSlotMacroNews2 As String = "<div class='col-xs-12 col-sm-6'><div class='NewsLimitadorInterno NewsBlock2'><img class='img img-responsive NewsImage' src='[@LinkImage02]' /><div class='NewsOverlay NewsBlocoEsquerda'><div class='NewsSource'>[@Fonte02]</div><div class='NewsTitulo'>[@TituloNews02]</div><p class='NewsDescription'>[@DescricaoNews02]</p></div></div></div>"


  ''' <summary>
  ''' Returns the template text with its slot markers already expanded. If the file does not exist,
  ''' or reading it throws, execution reaches End Function and the caller gets Nothing.
  ''' </summary>
  Shared Function getHtmlFromTemplate(ByVal nomeTemplate As String, ByVal pathTemplates As String) As String

    Dim filePath As String = getFullPathTemplate(nomeTemplate, pathTemplates)

    Try
      If (System.IO.File.Exists(filePath)) Then
        Dim htmlText As String
        ' Encoding.Default is the system's ANSI code page, so accented text reads correctly only
        ' if the template file was saved in that encoding.
        htmlText = System.IO.File.ReadAllText(filePath, System.Text.Encoding.Default)
        ' The panel type comes from the global configuration and not from a parameter. The same
        ' template therefore renders differently depending on how the panel is configured.
        getSlotMacrosFormatadas(CfgGlobal.ParamsOficial.TipoPainel, htmlText)
        Return htmlText
      End If
    Catch ex As Exception
      ' The error is shown to the user in a message box and is not rethrown, so the caller still
      ' receives Nothing.
      MsgBox(ex.ToString)
    End Try

  End Function

  Private Shared Sub getSlotMacrosFormatadas(ByVal TipoPainel As CfgGlobal.EnumTipoPainel, ByRef textoHtmlOriginal As String)

    If TipoPainel = CfgGlobal.EnumTipoPainel.ePainelPaciente Then
      textoHtmlOriginal = textoHtmlOriginal.Replace("@PanelType", "Paciente")
      textoHtmlOriginal = textoHtmlOriginal.Replace("[@slotMacro0]", cSlotParaMacro0Paciente)
      textoHtmlOriginal = textoHtmlOriginal.Replace("[@slotMacro1]", cSlotParaMacro1Paciente)
      textoHtmlOriginal = textoHtmlOriginal.Replace("[@slotMacro2]", cSlotParaMacro2Paciente)
      textoHtmlOriginal = textoHtmlOriginal.Replace("[@slotMacro3]", cSlotParaMacro3Paciente)
      textoHtmlOriginal = textoHtmlOriginal.Replace("[@slotMacro4]", cSlotParaMacro4Paciente)
    ElseIf TipoPainel = CfgGlobal.EnumTipoPainel.ePainelSenhas Then
      textoHtmlOriginal = textoHtmlOriginal.Replace("@PanelType", "Senha")
      textoHtmlOriginal = textoHtmlOriginal.Replace("[@slotMacro0]", cSlotParaMacro0Senha)
      textoHtmlOriginal = textoHtmlOriginal.Replace("[@slotMacro1]", cSlotParaMacro1Senha)
      textoHtmlOriginal = textoHtmlOriginal.Replace("[@slotMacro2]", cSlotParaMacro2Senha)
      textoHtmlOriginal = textoHtmlOriginal.Replace("[@slotMacro3]", cSlotParaMacro3Senha)
      textoHtmlOriginal = textoHtmlOriginal.Replace("[@slotMacro4]", cSlotParaMacro4Senha)
    End If
  End Sub

  Shared Function getDiretorioAplicacao() As String
    Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
  End Function

  ''' <summary>
  ''' Joins the two parts with a backslash and does no checks. For example, "C:\tpl" and
  ''' "Template01.html" give "C:\tpl\Template01.html".
  ''' </summary>
  Shared Function getFullPathTemplate(ByVal nomeTemplate As String, ByVal CaminhoTemplates As String) As String
    Return CaminhoTemplates & "\" & nomeTemplate
  End Function

  ''' <summary>
  ''' Chooses where the call history comes from. CreateEmptyCalls returns five blank calls, and a
  ''' ticket panel goes to the serial log. Otherwise lastpacientcalls.inf is parsed and the list is
  ''' padded with waiting entries, so the caller always gets at least five calls.
  ''' </summary>
  Shared Function getLastPacientCallsFromLog(ByVal TipoPainel As CfgGlobal.EnumTipoPainel,
                                             Optional ByVal CreateEmptyCalls As Boolean = False) As List(Of ClasseChamada)
    If CreateEmptyCalls Then
      Return getLastFakeCalls(TipoPainel)
    Else
      If TipoPainel = CfgGlobal.EnumTipoPainel.ePainelSenhas Then
        Return getLastSerialCallsFromLog(CfgGlobal.EnumTipoPainel.ePainelSenhas)
      Else
        Const cNomeArquivoLog As String = "lastpacientcalls.inf"
        Dim path As String = getDiretorioAplicacao() & "\logs\" & cNomeArquivoLog
        Dim listaChamadas As New List(Of ClasseChamada)
        ' Counts down once per call read; the padding loop below uses it to top the list up to
        ' five.
        Dim ContadorChamadas As Integer = 6
        ' Incremented before each use, so the calls read from the file get the IDs -6, -5, -4 and
        ' so on.
        Dim seqChamada As Integer = -7
        Dim iniciouChamada As Boolean = False
        Dim buff As String = ""
        If System.IO.File.Exists(path) Then
          ' Grows by 8 for each section that a following header closes, so those calls get times
          ' of 42, 34, 26 minutes and so on before now.
          Dim horaAux As Integer = -50
          Dim linha As String
          For Each linha In System.IO.File.ReadLines(path)
            ' A line with both brackets is a section header. The first header only starts
            ' capturing, so any lines before it are ignored. Each later header turns the lines
            ' gathered since the previous header into one call, even when none were gathered.
            If linha.Contains("[") AndAlso linha.Contains("]") Then
              If iniciouChamada Then '//já tinha começado uma chamada
                ContadorChamadas -= 1
                seqChamada += 1
                ' The whole concatenated section text goes to the constructor, along with the
                ' globally configured panel type.
                Dim chamada As New ClasseChamada(CfgGlobal.ParamsOficial.TipoPainel, seqChamada, buff)
                horaAux += 8
                ' These times are assigned after construction, so they replace any times the
                ' constructor set.
                chamada.DataHoraAnunciada = Now.AddMinutes(horaAux)
                chamada.DataHoraOriginal = Now.AddMinutes(horaAux)
                listaChamadas.Add(chamada)
                buff = "" '//limpa
              Else
                iniciouChamada = True
              End If
            Else '//sem colchetes
              If iniciouChamada Then '//já tinha começado uma chamada, começa a capturar as linhas
                ' Lines are joined with no separator. The writer ends each field with ";", so a
                ' section reads back as one string like
                ' "TIPO=PAINEL_PACIENTE;CODPACIENTE=12;...;HORACHAMOU=...".
                buff &= linha
              End If
            End If
          Next
          ' The last section has no header after it, so it is closed here, but only if it gathered
          ' text. It gets no offset times.
          If iniciouChamada And buff.Length > 0 Then
            ContadorChamadas -= 1
            seqChamada += 1
            Dim chamada As New ClasseChamada(CfgGlobal.ParamsOficial.TipoPainel, seqChamada, buff)
            listaChamadas.Add(chamada)
            buff = "" '//limpa
          End If
        End If
        ' Adds placeholder calls until the counter reaches 1. With 2 calls read the counter is 4,
        ' so entries with IDs 3, 2 and 1 are added, making five in total. With six or more calls
        ' read, nothing is added.
        While ContadorChamadas > 1
          ContadorChamadas -= 1
          Dim chamada As New ClasseChamada(ContadorChamadas)
          chamada.NomePaciente = "AGUARDANDO..."
          chamada.NomeConsultorio = ""
          listaChamadas.Add(chamada)
        End While
        Return listaChamadas
      End If
    End If
  End Function

  ''' <summary>
  ''' Same parsing, timing and padding rules as the patient branch above, but reads
  ''' lastserialcalls.inf, the file setLogLastPacientCalls writes for ticket panels.
  ''' </summary>
  Shared Function getLastSerialCallsFromLog(ByVal TipoPainel As CfgGlobal.EnumTipoPainel) As List(Of ClasseChamada)
    Const cNomeArquivoLog As String = "lastserialcalls.inf"
    Dim path As String = getDiretorioAplicacao() & "\logs\" & cNomeArquivoLog
    Dim listaChamadas As New List(Of ClasseChamada)
    Dim ContadorChamadas As Integer = 6
    Dim seqChamada As Integer = -7
    Dim iniciouChamada As Boolean = False
    Dim buff As String = ""
    If System.IO.File.Exists(path) Then
      Dim horaAux As Integer = -50
      Dim linha As String
      For Each linha In System.IO.File.ReadLines(path)
        If linha.Contains("[") AndAlso linha.Contains("]") Then
          If iniciouChamada Then '//já tinha começado uma chamada
            ContadorChamadas -= 1
            seqChamada += 1
            Dim chamada As New ClasseChamada(CfgGlobal.ParamsOficial.TipoPainel, seqChamada, buff)
            horaAux += 8
            chamada.DataHoraAnunciada = Now.AddMinutes(horaAux)
            chamada.DataHoraOriginal = Now.AddMinutes(horaAux)
            listaChamadas.Add(chamada)
            buff = "" '//limpa
          Else
            iniciouChamada = True
          End If
        Else '//sem colchetes
          If iniciouChamada Then '//já tinha começado uma chamada, começa a capturar as linhas
            buff &= linha
          End If
        End If
      Next
      If iniciouChamada And buff.Length > 0 Then
        ContadorChamadas -= 1
        seqChamada += 1
        Dim chamada As New ClasseChamada(CfgGlobal.ParamsOficial.TipoPainel, seqChamada, buff)
        listaChamadas.Add(chamada)
        buff = "" '//limpa
      End If
    End If
    While ContadorChamadas > 1
      ContadorChamadas -= 1
      Dim chamada As New ClasseChamada(ContadorChamadas)
      chamada.NomePaciente = "AGUARDANDO..."
      chamada.NomeConsultorio = ""
      listaChamadas.Add(chamada)
    End While
    Return listaChamadas
  End Function

  ''' <summary>
  ''' Builds five calls with IDs -6 through -2, empty text, empty names and empty consultórios.
  ''' Unlike the log readers, it uses the panel type passed in.
  ''' </summary>
  Shared Function getLastFakeCalls(ByVal TipoPainel As CfgGlobal.EnumTipoPainel) As List(Of ClasseChamada)
    Dim listaChamadas As New List(Of ClasseChamada)
    Dim buff As String = ""
    Dim seqChamada As Integer = -7
    For index As Integer = 1 To 5
      seqChamada += 1
      Dim chamada As New ClasseChamada(TipoPainel, seqChamada, buff)
      ' -20 and then +2 leaves every fake call stamped 18 minutes before now.
      chamada.DataHoraAnunciada = Now.AddMinutes(-20).AddMinutes(2)
      chamada.DataHoraOriginal = Now.AddMinutes(-20).AddMinutes(2)
      chamada.NomePaciente = ""
      chamada.NomeConsultorio = ""
      listaChamadas.Add(chamada)
    Next
    Return listaChamadas
  End Function

  ''' <summary>
  ''' Overwrites the history file for the panel type with one section per call. A Nothing or empty
  ''' list leaves the existing file untouched.
  ''' </summary>
  Shared Sub setLogLastPacientCalls(ByVal TipoPainel As CfgGlobal.EnumTipoPainel,
                                            ByVal lista As List(Of ClasseChamada))
    ' IIf returns an Object, which is converted to String here. Both branches are string literals,
    ' so the file name is always one of the two.
    Dim cNomeArquivoLog As String = IIf(TipoPainel = CfgGlobal.EnumTipoPainel.ePainelSenhas,
                                         "lastserialcalls.inf", "lastpacientcalls.inf")
    Dim path As String = getDiretorioAplicacao() & "\logs\" & cNomeArquivoLog
    If lista IsNot Nothing AndAlso lista.Count > 0 Then
      Dim sb As New Text.StringBuilder
      ' Writes from the end of the list to the start, so the last item in the list is the first
      ' section in the file.
      For index As Integer = lista.Count - 1 To 0 Step -1
        sb.AppendLine("[" & lista.Item(index).IDSeqChamada.ToString & "]")
        ' The TIPO line is the same fixed text for both panel types.
        sb.AppendLine("TIPO=PAINEL_PACIENTE;")
        sb.AppendLine("CODPACIENTE=" & lista.Item(index).CodPaciente.ToString & ";")
        sb.AppendLine("NOMEPACIENTE=" & lista.Item(index).NomePaciente & ";")
        sb.AppendLine("CONSULTORIO=" & lista.Item(index).NomeConsultorio & ";")
        sb.AppendLine("USUARIO=" & lista.Item(index).Usuario & ";")
        ' This line has no trailing ";", so it ends the section text that the readers concatenate.
        ' In .NET format strings, "/" is the current culture's date separator.
        sb.AppendLine("HORACHAMOU=" & lista.Item(index).DataHoraAnunciada.ToString("dd/MM/yyyy HH:mm"))
      Next
      System.IO.File.WriteAllText(path, sb.ToString)
    End If
  End Sub

  ''' <summary>
  ''' Replaces a fixed set of accented characters with HTML named entities, for example
  ''' "Consultório" becomes "Consult&amp;oacute;rio". Characters not in the list, and "&amp;"
  ''' itself, are left as they are. No replacement produces another listed character, so the order
  ''' of the calls does not matter.
  ''' </summary>
  Shared Function getInternationalCharsEncoded(ByVal texto As String) As String
    texto = texto.Replace("á", "&aacute;")
    texto = texto.Replace("Á", "&Aacute;")
    texto = texto.Replace("é", "&eacute;")
    texto = texto.Replace("É", "&Eacute;")
    texto = texto.Replace("í", "&iacute;")
    texto = texto.Replace("Í", "&Iacute;")
    texto = texto.Replace("ñ", "&ntilde;")
    texto = texto.Replace("Ñ", "&Ntilde;")
    texto = texto.Replace("ó", "&oacute;")
    texto = texto.Replace("Ó", "&Oacute;")
    texto = texto.Replace("ú", "&uacute;")
    texto = texto.Replace("Ú", "&Uacute;")
    texto = texto.Replace("ü", "&uuml;")
    texto = texto.Replace("Ü", "&Uuml;")
    texto = texto.Replace("¿", "&iquest;")
    texto = texto.Replace("¡", "&iexcl;")
    texto = texto.Replace("Ä", "&Auml;")
    texto = texto.Replace("ä", "&auml;")
    texto = texto.Replace("Ö", "&Ouml;")
    texto = texto.Replace("ö", "&ouml;")
    texto = texto.Replace("â", "&acirc;")
    texto = texto.Replace("ê", "&ecirc;")
    texto = texto.Replace("ô", "&ocirc;")
    texto = texto.Replace("ç", "&ccedil;")
    texto = texto.Replace("Ç", "&Ccedil;")

    Return texto

  End Function

End Class

Public Class utilGeral

  ''' <summary>
  ''' Turns an 8-character YYYYMMDD text into DD/MM/YYYY by taking fixed slices. Any other trimmed
  ''' length returns the input exactly as received, untrimmed. The digits are not checked.
  ''' </summary>
  Shared Function getDataStringFromInvertida(ByVal DataInvertida As String) As String
    Dim data As String = DataInvertida.Trim
    Try
      If data.Length = 8 Then
        Return data.Substring(6, 2) & "/" & data.Substring(4, 2) & "/" & data.Substring(0, 4)
      Else
        Return DataInvertida
      End If
    Catch ex As Exception
      Return DataInvertida
    End Try
  End Function

  ''' <summary>
  ''' Takes the first 10 characters of a DD/MM/YYYY text and returns YYYYMMDD, so any time part
  ''' after them is dropped. Input shorter than 10 characters, or text that does not split into
  ''' three parts, returns "".
  ''' </summary>
  Shared Function getDataStringInvertidaFromNormal(ByVal DataNormal As String) As String
    Dim dataAux As String = DataNormal.Trim
    If dataAux.Length >= 10 Then
      Dim data As String() = dataAux.Substring(0, 10).Split("/")
      If data.Length = 3 Then
        Return data(2) & data(1) & data(0)
      Else
        Return ""
      End If
    Else
      Return ""
    End If
  End Function

  ''' <summary>
  ''' Names with fewer than three space-separated words come back unchanged. With three words it
  ''' returns the first, second and last words with their dots removed. With more words, each word
  ''' between the second and the last becomes an initial.
  ''' </summary>
  Shared Function getNomePacienteAbreviado(ByVal nome As String) As String
    Dim vectorNome() As String = nome.Split(" ")
    Dim nomeAbreviado As String = ""
    Dim nomeInicial As String = ""
    Dim nomeSegundo As String = ""
    Dim sSobrenome As String = ""
    Try
      If vectorNome.Count >= 3 Then
        nomeInicial = vectorNome(0).Trim.Replace(".", "")
        nomeSegundo = vectorNome(1).Trim.Replace(".", "")
        sSobrenome = vectorNome(UBound(vectorNome)).Trim.Replace(".", "")
        If vectorNome.Count >= 4 Then
          ' For "AAA BBB CCC DDD EEE", indexes 2 and 3 give " C. D.", so the result is "AAA BBB C.
          ' D. EEE".
          For index As Integer = 2 To vectorNome.Count - 2
            nomeAbreviado &= " " & vectorNome(index).Substring(0, 1) & "."
          Next
          Return nomeInicial & " " & nomeSegundo & " " & nomeAbreviado.Trim & " " & sSobrenome
        End If
        Return nomeInicial & " " & nomeSegundo & " " & sSobrenome
      Else
        Return nome
      End If
    Catch ex As Exception
      ' A double space creates an empty word, and Substring(0, 1) on it throws. The original name
      ' is then returned.
      Return nome
    End Try
  End Function

  ''' <summary>
  ''' Returns True if the address can be opened for reading at all; the content is not read. Any
  ''' failure, such as DNS, timeout or HTTP error, returns False.
  ''' </summary>
  Shared Function ValidaInternet(Optional ByVal servidor As String = "https://www.google.com.br/") As Boolean

    Try
      Using client As New System.Net.WebClient()
        Using stream As IO.Stream = client.OpenRead(servidor)
          Return True
        End Using
      End Using
    Catch
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Reads "DD/MM/YYYY HH:mm", the form the panel joins and logs its call times in. Data is set
  ''' only when the text fits, and the result tells whether it did.
  ''' </summary>
  Shared Function getDateTimeParseFromString(ByVal texto As String, ByRef data As Date) As Boolean
    Dim lida As Date
    ' Invariant culture makes "/" and ":" literal characters whatever the machine's regional
    ' settings are. Exact parsing rejects any other layout, including a seconds part.
    If Not Date.TryParseExact(texto.Trim, "dd/MM/yyyy HH:mm", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, lida) Then Return False
    data = lida
    Return True
  End Function

  ''' <summary>
  ''' Returns True only if DOCTORS.INI exists directly in the given folder. The path is built with a
  ''' backslash and no trimming.
  ''' </summary>
  Shared Function ValidaDiretorioDoctors(ByVal caminho As String) As Boolean

    Try
      If System.IO.File.Exists(caminho & "\DOCTORS.INI") Then
        Return True
      End If
    Catch ex As Exception
      ' The rethrown exception is a plain Exception whose message holds the original exception's
      ' full text, so callers cannot catch it by its original type.
      Throw New Exception(ex.ToString)
    End Try
    Return False
  End Function

  ''' <summary>
  ''' Same check as above, but for Template01.html, the file that marks a folder as a templates
  ''' folder.
  ''' </summary>
  Shared Function ValidaDiretorioTemplates(ByVal caminho As String) As Boolean

    Try
      If System.IO.File.Exists(caminho & "\Template01.html") Then
        Return True
      End If
    Catch ex As Exception
      Throw New Exception(ex.ToString)
    End Try
    Return False
  End Function

End Class

''' <summary>
''' Holds the placeholder names that the slot fragments in utilArquivos contain, so the code that
''' fills them and the fragments stay in step.
''' </summary>
Public Class utilMacros

#Region "Placeholders"
  '@NOME COMPLETO DO PACIENTE ATUAL
  '@CONSULTORIO ATUAL
  '[@HORA CHAMADA ATUAL]
  '[@NOME PACIENTE RECENTE 01]
  '[@CONSULTORIO RECENTE 01]
  '[@HORA CHAMADA 01]
  '[@NOME PACIENTE RECENTE 02]
  '[@CONSULTORIO RECENTE 02]
  '[@HORA CHAMADA 02]
  '[@NOME PACIENTE RECENTE 03]
  '[@CONSULTORIO RECENTE 03]
  '[@HORA CHAMADA 03]
  '[@NOME PACIENTE RECENTE 04]
  '[@CONSULTORIO RECENTE 04]
  '[@HORA CHAMADA 04]
#End Region

  ''' <summary>
  ''' Placeholders for the current call. The ones after it, numbered 01 to 04, belong to the four
  ''' earlier-call slots.
  ''' </summary>
  Public Const MACRO_NOME_PACIENTE_ATUAL As String = "[@NOME COMPLETO DO PACIENTE ATUAL]"
  Public Const MACRO_CONSULTORIO_ATUAL As String = "[@CONSULTORIO ATUAL]"
  Public Const MACRO_HORA_CHAMADA_ATUAL As String = "[@HORA CHAMADA ATUAL]"

  Public Const MACRO_NOME_PACIENTE_01 As String = "[@NOME PACIENTE RECENTE 01]"
  Public Const MACRO_CONSULTORIO_01 As String = "[@CONSULTORIO RECENTE 01]"
  Public Const MACRO_HORA_CHAMADA_01 As String = "[@HORA CHAMADA 01]"

  Public Const MACRO_NOME_PACIENTE_02 As String = "[@NOME PACIENTE RECENTE 02]"
  Public Const MACRO_CONSULTORIO_02 As String = "[@CONSULTORIO RECENTE 02]"
  Public Const MACRO_HORA_CHAMADA_02 As String = "[@HORA CHAMADA 02]"

  Public Const MACRO_NOME_PACIENTE_03 As String = "[@NOME PACIENTE RECENTE 03]"
  Public Const MACRO_CONSULTORIO_03 As String = "[@CONSULTORIO RECENTE 03]"
  Public Const MACRO_HORA_CHAMADA_03 As String = "[@HORA CHAMADA 03]"

  Public Const MACRO_NOME_PACIENTE_04 As String = "[@NOME PACIENTE RECENTE 04]"
  Public Const MACRO_CONSULTORIO_04 As String = "[@CONSULTORIO RECENTE 04]"
  Public Const MACRO_HORA_CHAMADA_04 As String = "[@HORA CHAMADA 04]"


  ''' <summary>
  ''' Fills only the current patient's name. Every other placeholder is left for other code. The
  ''' function has no As clause, so it returns Object holding the resulting string.
  ''' </summary>
  Shared Function ReplaceMacros(ByVal texto As String, ByVal NomePacienteAtual As String)

    texto = texto.Replace(MACRO_NOME_PACIENTE_ATUAL, NomePacienteAtual)
    Return texto

  End Function

End Class

''' <summary>
''' Demo call data. The public shared list and the private counter persist across calls for the life
''' of the application.
''' </summary>
Public Class utilMassaDados

  Public Shared listaChamadas As List(Of ClasseChamada)
  Shared NomeEstacao As String = "PanelCh01"
  ''' <summary>
  ''' Shared ID source for getNewObjChamada. It is never reset, so a second MontaListaChamadasFake
  ''' call continues from 6.
  ''' </summary>
  Shared ContadorChamadas As Integer = 0

  Shared Function MontaListaChamadasFake() As List(Of ClasseChamada)

    ' Replaces the shared list on every call. The first demo call is the only one given a station
    ' name, and it gets no time of its own here.
    listaChamadas = New List(Of ClasseChamada)

    Dim ObjChamada As ClasseChamada

    ObjChamada = getNewObjChamada()
    ObjChamada.NomeEstacao = NomeEstacao
    ObjChamada.NomePaciente = "BEATRIZ RIBEIRO COSTA"
    ObjChamada.NomeConsultorio = "Consultório: 235"
    listaChamadas.Add(ObjChamada)

    ObjChamada = getNewObjChamada()
    ObjChamada.DataHoraAnunciada = Now.AddMinutes(-15)
    ObjChamada.NomePaciente = "MARIANA LOPES TEIXEIRA"
    ObjChamada.NomeConsultorio = "Consultório: 424"
    listaChamadas.Add(ObjChamada)

    ObjChamada = getNewObjChamada()
    ObjChamada.DataHoraAnunciada = Now.AddMinutes(-27)
    ObjChamada.NomePaciente = "PEDRO HENRIQUE CAMPOS"
    ObjChamada.NomeConsultorio = "Consultório: 23"
    listaChamadas.Add(ObjChamada)

    ObjChamada = getNewObjChamada()
    ObjChamada.DataHoraAnunciada = Now.AddMinutes(-37)
    ObjChamada.NomePaciente = "TÂNIA BARROS LIMA"
    ObjChamada.NomeConsultorio = "Consultório: 18"
    listaChamadas.Add(ObjChamada)

    ObjChamada = getNewObjChamada()
    ObjChamada.DataHoraAnunciada = Now.AddMinutes(-42)
    ObjChamada.NomePaciente = "MARCOS ALVES PINTO"
    ObjChamada.NomeConsultorio = "Consultório: 153"
    listaChamadas.Add(ObjChamada)

    Return listaChamadas

  End Function

  Private Shared Function getNewObjChamada() As ClasseChamada

    ' Incremented before use, so IDs start at 1 and rise by one for every demo call created.
    ContadorChamadas += 1

    Return New ClasseChamada(ContadorChamadas)

  End Function

  ''' <summary>
  ''' Sorts the shared list in place with the highest IDSeqChamada first. It calls Sort directly on
  ''' listaChamadas, so MontaListaChamadasFake must have run first or the call fails on Nothing.
  ''' </summary>
  Private Shared Sub OrdenaLista()
    listaChamadas.Sort(Function(a As ClasseChamada, b As ClasseChamada) b.IDSeqChamada.CompareTo(a.IDSeqChamada))
  End Sub
End Class
