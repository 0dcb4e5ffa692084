' Holds one patient's conversation state for a chat flow. That state covers patient data, the
' agenda, doctor, date and time chosen so far, the flow position, and the JSON of the message
' being handled. The DataTable constructor rebuilds the state from attribute/value rows, and any
' row without a matching property is kept as "name=value;" text in OutrosItens. Flow steps write
' fields through setValueByAtributo and read them through getValueByAtributo, using a name with
' "@" and "$" stripped, and reads of unknown names fall back to OutrosItens. Dates are stored as
' dd/MM/yyyy HH:mm:ss strings and converted by paired get/set methods. GetTextoResposta and
' getDetalhesMensagem read reply data from JsonMensagemAtual, which a caller must set first.
Imports System.Data.SqlClient
Imports DoctorsOffice.Util.Utils
Imports Newtonsoft.Json.Linq
Imports PribeVio.Constants

Public Class mdlZapAtendimentoAnterior

    Public Property PacienteFone As String
    Public Property PacienteNome As String
    Public Property PacienteCPF As String
    Public Property PacienteCodConvenio As String
    Public Property PacienteCodFicha As String
    Public Property PacienteMatricula As String
    Public Property PacienteDtNascimento As String
    Public Property PacienteUltimaMensagemDele As String
    Public Property PacienteEspecialidadeEscolhida As String
    Public Property PacienteUltimaAgendaEscolhida As String
    Public Property PacienteUltimoMedicoEscolhido As String
    Public Property PacienteUltimaDataEscolhida As String
    Public Property PacienteUltimoHorarioEscolhido As String
    Public Property PacienteUltimoCodAgendamento As String
    Public Property PacienteTipoAtendimentoEscolhido As String
    Public Property FluxoUltimoCodigo As String
    Public Property FluxoUltimoKeyWord As String
    Public Property FluxoUltimaMensagem As String
    Public Property FluxoUltimoAtributoEsperado As String
    Public Property FluxoUltimaMensagemEnviada As String
    Public Property FluxoUltimaListaEnviada As String
    ''' <summary>
    ''' Neither constructor sets this list, so it stays Nothing until a caller assigns it.
    ''' </summary>
    Public Property ListaProfissionaisConveniosCBOS As List(Of String)
    Public Property UltimaMensagemCodigo As String
    Public Property DataHoraUltimaChegadaWebHook As String
    Public Property DataHoraUltimaEntregaDorreVex As String
    ''' <summary>
    ''' Neither constructor fills this from data. Both JSON readers below return early while it is
    ''' Nothing.
    ''' </summary>
    Public Property JsonMensagemAtual As Newtonsoft.Json.Linq.JObject
    ''' <summary>
    ''' Attributes with no property of their own, held as "name=value;" entries in table order.
    ''' </summary>
    Public Property OutrosItens As String

    ''' <summary>
    ''' Starts every string field as "", so the getters that test for Nothing see empty values
    ''' instead. The list property is left unset.
    ''' </summary>
    Public Sub New()
        PacienteFone = ""
        PacienteNome = ""
        PacienteCPF = ""
        PacienteCodConvenio = ""
        PacienteCodFicha = ""
        PacienteMatricula = ""
        PacienteDtNascimento = ""
        PacienteUltimaMensagemDele = ""
        PacienteEspecialidadeEscolhida = ""
        PacienteUltimaAgendaEscolhida = ""
        PacienteUltimaDataEscolhida = ""
        PacienteUltimoHorarioEscolhido = ""
        PacienteUltimoMedicoEscolhido = ""
        PacienteUltimoCodAgendamento = ""
        PacienteTipoAtendimentoEscolhido = ""
        FluxoUltimoCodigo = ""
        FluxoUltimoKeyWord = ""
        FluxoUltimaMensagem = ""
        FluxoUltimoAtributoEsperado = ""
        FluxoUltimaMensagemEnviada = ""
        FluxoUltimaListaEnviada = ""
        UltimaMensagemCodigo = ""
        DataHoraUltimaChegadaWebHook = ""
        DataHoraUltimaEntregaDorreVex = ""
        OutrosItens = ""
        JsonMensagemAtual = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds state from rows whose ATRIBUTO column names a field and whose VALOR column holds
    ''' its value, both trimmed. Unlike the parameterless constructor, this one leaves fields with
    ''' no row as Nothing, which is why the getters below test for Nothing. Fone is applied first,
    ''' so a PacienteFone row overrides it. When a known attribute appears twice, the last row wins.
    ''' </summary>
    Public Sub New(ByVal dt As DataTable, ByVal Fone As String)
        Dim outros As String = ""
        PacienteFone = Fone
        For Each row As DataRow In dt.Rows
            Select Case row("ATRIBUTO").ToString.Trim
                Case "PacienteFone" : PacienteFone = row("VALOR").ToString.Trim
                Case "PacienteNome" : PacienteNome = row("VALOR").ToString.Trim
                Case "PacienteCPF" : PacienteCPF = row("VALOR").ToString.Trim
                Case "PacienteCodConvenio" : PacienteCodConvenio = row("VALOR").ToString.Trim
                Case "PacienteCodFicha" : PacienteCodFicha = row("VALOR").ToString.Trim
                Case "PacienteMatricula" : PacienteMatricula = row("VALOR").ToString.Trim
                Case "PacienteDtNascimento" : PacienteDtNascimento = row("VALOR").ToString.Trim
                ' The stored name PacienteUltimaMensagem fills PacienteUltimaMensagemDele. A row
                ' actually named PacienteUltimaMensagemDele falls to Case Else and lands in
                ' OutrosItens.
                Case "PacienteUltimaMensagem" : PacienteUltimaMensagemDele = row("VALOR").ToString.Trim
                Case "PacienteUltimaAgendaEscolhida" : PacienteUltimaAgendaEscolhida = row("VALOR").ToString.Trim
                Case "PacienteUltimaDataEscolhida" : PacienteUltimaDataEscolhida = row("VALOR").ToString.Trim
                Case "PacienteUltimoHorarioEscolhido" : PacienteUltimoHorarioEscolhido = row("VALOR").ToString.Trim
                Case "PacienteUltimoMedicoEscolhido" : PacienteUltimoMedicoEscolhido = row("VALOR").ToString.Trim
                Case "PacienteEspecialidadeEscolhida" : PacienteEspecialidadeEscolhida = row("VALOR").ToString.Trim
                Case "PacienteUltimoCodAgendamento" : PacienteUltimoCodAgendamento = row("VALOR").ToString.Trim
                Case "PacienteTipoAtendimentoEscolhido" : PacienteTipoAtendimentoEscolhido = row("VALOR").ToString.Trim
                Case "FluxoUltimoCodigo" : FluxoUltimoCodigo = row("VALOR").ToString.Trim
                Case "FluxoUltimoKeyWord" : FluxoUltimoKeyWord = row("VALOR").ToString.Trim
                Case "FluxoUltimaMensagem" : FluxoUltimaMensagem = row("VALOR").ToString.Trim
                Case "FluxoUltimoAtributoEsperado" : FluxoUltimoAtributoEsperado = row("VALOR").ToString.Trim
                Case "FluxoUltimaMensagemEnviada" : FluxoUltimaMensagemEnviada = row("VALOR").ToString.Trim
                Case "FluxoUltimaListaEnviada" : FluxoUltimaListaEnviada = row("VALOR").ToString.Trim
                Case "UltimaMensagemCodigo" : UltimaMensagemCodigo = row("VALOR").ToString.Trim
                Case "DataHoraUltimaChegadaWebHook" : DataHoraUltimaChegadaWebHook = row("VALOR").ToString.Trim
                Case "DataHoraUltimaEntregaDorreVex" : DataHoraUltimaEntregaDorreVex = row("VALOR").ToString.Trim
                ' The OutrosItens row holds the other rows of the load it was saved from, which come
                ' again from their own rows.
                Case "OutrosItens"
                Case Else
                    ' For example, a row @Bairro / Centro adds "@Bairro=Centro;". Duplicate
                    ' unknown rows are all kept, and getValueByAtributo returns the first.
                    outros = outros & row("ATRIBUTO").ToString.Trim & "=" & row("VALOR").ToString.Trim & ";"
            End Select
        Next
        OutrosItens = outros
    End Sub

    ''' <summary>
    ''' A value of Nothing, as left by the DataTable constructor when there is no such row, gives
    ''' the fixed fallback 2000-01-01 01:01:01 without parsing. Any other string, empty included,
    ''' goes to utilData.getDateTimeFromString.
    ''' </summary>
    Public Function getDataHoraUltimaChegadaWebHook() As Date
        If DataHoraUltimaChegadaWebHook IsNot Nothing Then
            Return utilData.getDateTimeFromString(DataHoraUltimaChegadaWebHook)
        Else
            Return New Date(2000, 1, 1, 1, 1, 1)
        End If
    End Function
    ''' <summary>
    ''' Writes the same dd/MM/yyyy HH:mm:ss form that getValueByAtributo produces when it reads this
    ''' field back.
    ''' </summary>
    Public Sub setDataHoraUltimaChegadaWebHook(ByVal datahora As Date)
        DataHoraUltimaChegadaWebHook = datahora.ToString("dd/MM/yyyy HH:mm:ss")
    End Sub
    ''' <summary>
    ''' Same fallback and parsing as getDataHoraUltimaChegadaWebHook, applied to the delivery time.
    ''' </summary>
    Public Function getDataHoraUltimaEntregaDorreVex() As Date
        If DataHoraUltimaEntregaDorreVex IsNot Nothing Then
            Return utilData.getDateTimeFromString(DataHoraUltimaEntregaDorreVex)
        Else
            Return New Date(2000, 1, 1, 1, 1, 1)
        End If
    End Function
    Public Sub setDataHoraUltimaEntregaDorreVex(ByVal datahora As Date)
        DataHoraUltimaEntregaDorreVex = datahora.ToString("dd/MM/yyyy HH:mm:ss")
    End Sub

    ''' <summary>
    ''' Turns FluxoUltimoCodigo into an Integer, using the string that
    ''' utilGeral.getSomenteNumerosFromString returns for the trimmed code. Nothing, an empty result
    ''' or any exception, such as a number beyond Int32, yields 0.
    ''' </summary>
    Public Function getUltimoFluxoCodigo() As Integer
        Dim strCod As String
        Try
            If FluxoUltimoCodigo Is Nothing Then Return 0
            strCod = utilGeral.getSomenteNumerosFromString(FluxoUltimoCodigo.Trim)
            If strCod <> "" Then
                Return Convert.ToInt32(strCod)
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function getPacienteConvenioInteger() As Integer
        Dim codConvenio As Integer = 0
        ' Integer.TryParse leaves 0 when the code is Nothing or not an integer. For example, "12"
        ' gives 12 and "12A" gives 0.
        Integer.TryParse(Me.PacienteCodConvenio, codConvenio)
        Return codConvenio
    End Function
    ''' <summary>
    ''' Strips a leading 55: "5511987654321" gives "11987654321". A number with any other prefix
    ''' gives "" rather than the number itself.
    ''' </summary>
    Public Function getPacienteFoneLimpo() As String
        If PacienteFone.Substring(0, 2) = "55" Then
            Return PacienteFone.Substring(2).Trim
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' The value of the entry the patient chose by its number in the last list sent, whose
    ''' entries are "number;text;value": with "1;Cardiologia;225120;2;Pediatria;225124", "2"
    ''' gives "225124". A number not in the list gives "".
    ''' </summary>
    Public Function GetValueFromKeyValuePair(ByVal Numero As String) As String
        Dim itens() As String = FluxoUltimaListaEnviada.Split(";")
        ' Only every third item, the entry numbers, is compared, and a trailing group shorter than
        ' three items is never reached. With six items, indexes 0 and 3 are checked.
        For i As Integer = 0 To itens.Length - 3 Step 3
            If itens(i).Trim = Numero.Trim Then Return itens(i + 2).Trim
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Age in whole years from PacienteDtNascimento (dd/MM/yyyy); 0 when that is no date.
    ''' </summary>
    Public Function GetIdadePaciente() As Integer
        Dim dtNasc As Date
        If Not Date.TryParseExact(PacienteDtNascimento, "dd/MM/yyyy", Nothing, Globalization.DateTimeStyles.None, dtNasc) Then Return 0
        ' Takes the year difference and lowers it by one when this year's birthday is still ahead.
        ' Someone born in August and checked in March gets one year less than the raw difference.
        Dim idade As Integer = Today.Year - dtNasc.Year
        If dtNasc.AddYears(idade) > Today Then idade -= 1
        Return idade
    End Function

    ''' <summary>
    ''' Same parsing as getPacienteConvenioInteger, applied to the chosen specialty code.
    ''' </summary>
    Public Function getEspecialidadeCBOInteger() As Integer
        Dim codCBO As Integer = 0
        Integer.TryParse(Me.PacienteEspecialidadeEscolhida, codCBO)
        Return codCBO
    End Function
    Public Function UltimoKeyWordFoiRead() As Boolean
        ' Compares only the first four characters, case-insensitively: "ReadNome" and "READ" give
        ' True, "Reply" gives False.
        Return IIf(FluxoUltimoKeyWord.Substring(0, 4).ToUpper = "READ", True, False)
    End Function

    ''' <summary>
    ''' A Nothing name or value leaves the state unchanged, as does a name with no case below. The
    ''' accepted names are short forms that differ from those getValueByAtributo reads. CONVENIO
    ''' sets PacienteCodConvenio, which is read back as PACIENTECODCONVENIO, and DATA, HORARIO and
    ''' MEDICO have no matching read case there.
    ''' </summary>
    Public Sub setValueByAtributo(ByVal atributo As String, ByVal valor As String)
        If atributo Is Nothing Then Exit Sub
        If valor Is Nothing Then Exit Sub

        ' formatação do atributo 
        Dim atr As String = atributo.ToUpper.Replace("@", "").Replace("$", "")
        ' For example, "$Convenio" and "@convenio" both become CONVENIO.
        Select Case atr
            Case "PACIENTEFONE"
                Me.PacienteFone = valor
            Case "PACIENTENOME"
                Me.PacienteNome = valor
            Case "PACIENTECPF"
                Me.PacienteCPF = valor
            Case "CONVENIO"
                Me.PacienteCodConvenio = valor
            Case "PACIENTEMATRICULA"
                Me.PacienteMatricula = valor
            Case "AGENDA"
                Me.PacienteUltimaAgendaEscolhida = valor
            Case "MEDICO"
                Me.PacienteUltimoMedicoEscolhido = valor
            Case "ESPECIALIDADE"
                Me.PacienteEspecialidadeEscolhida = valor
            Case "DATA"
                Me.PacienteUltimaDataEscolhida = valor
            Case "HORARIO"
                Me.PacienteUltimoHorarioEscolhido = valor
            Case "TIPOATEND"
                ' Any value other than "2" is stored as "1", so this method only ever writes those
                ' two codes.
                Me.PacienteTipoAtendimentoEscolhido = IIf(valor = "2", "2", "1")
        End Select

    End Sub
    ''' <summary>
    ''' Returns the named field, with "" for Nothing or an unmatched name. Names are normalised as
    ''' in setValueByAtributo.
    ''' </summary>
    Public Function getValueByAtributo(ByVal atributo As String) As String
        If atributo IsNot Nothing Then
            ' formatação do atributo 
            Dim atr As String = atributo.ToUpper.Replace("@", "").Replace("$", "")
            Select Case atr
                Case "PACIENTEFONE"
                    Return IIf(PacienteFone IsNot Nothing, PacienteFone, "")
                Case "PACIENTENOME"
                    Return IIf(PacienteNome IsNot Nothing, PacienteNome, "")
                Case "PACIENTECPF"
                    Return IIf(PacienteCPF IsNot Nothing, PacienteCPF, "")
                Case "PACIENTECODCONVENIO"
                    Return IIf(PacienteCodConvenio IsNot Nothing, PacienteCodConvenio, "")
                Case "PACIENTECODFICHA"
                    Return IIf(PacienteCodFicha IsNot Nothing, PacienteCodFicha, "")
                Case "PACIENTEMATRICULA"
                    Return IIf(PacienteMatricula IsNot Nothing, PacienteMatricula, "")
                Case "PACIENTEULTIMAMENSAGEMDELE"
                    Return IIf(PacienteUltimaMensagemDele IsNot Nothing, PacienteUltimaMensagemDele, "")
                Case "PACIENTEULTIMAAGENDAESCOLHIDA"
                    Return IIf(PacienteUltimaAgendaEscolhida IsNot Nothing, PacienteUltimaAgendaEscolhida, "")
                Case "PACIENTEESPECIALIDADEESCOLHIDA"
                    Return IIf(PacienteEspecialidadeEscolhida IsNot Nothing, PacienteEspecialidadeEscolhida, "")
                Case "PACIENTEULTIMOCODAGENDAMENTO"
                    Return IIf(PacienteUltimoCodAgendamento IsNot Nothing, PacienteUltimoCodAgendamento, "")
                Case "FLUXOULTIMOCODIGO"
                    Return IIf(FluxoUltimoCodigo IsNot Nothing, FluxoUltimoCodigo, "")
                Case "FLUXOULTIMOKEYWORD"
                    Return IIf(FluxoUltimoKeyWord IsNot Nothing, FluxoUltimoKeyWord, "")
                Case "FLUXOULTIMAMENSAGEM"
                    Return IIf(FluxoUltimaMensagem IsNot Nothing, FluxoUltimaMensagem, "")
                Case "FLUXOULTIMOATRIBUTOESPERADO"
                    Return IIf(FluxoUltimoAtributoEsperado IsNot Nothing, FluxoUltimoAtributoEsperado, "")
                Case "ULTIMAMENSAGEMCODIGO"
                    Return IIf(UltimaMensagemCodigo IsNot Nothing, UltimaMensagemCodigo, "")
                Case "DATAHORAULTIMACHEGADAWEBHOOK"
                    ' Goes through the date getter, so a missing value reads back as the
                    ' 2000-01-01 01:01:01 fallback in text form.
                    Return getDataHoraUltimaChegadaWebHook.ToString("dd/MM/yyyy HH:mm:ss")
                Case "DATAHORAULTIMAENTREGADORREVEX"
                    Return getDataHoraUltimaEntregaDorreVex.ToString("dd/MM/yyyy HH:mm:ss")
                Case "PACIENTEPRIMEIRONOME"
                    If PacienteNome IsNot Nothing Then
                        ' Returns the text before the first space: "Maria Silva" gives "Maria". A
                        ' Nothing name leaves the Select and returns "" at the end.
                        Dim n() As String = PacienteNome.Split(" "c)
                        Return n(0)
                    End If
                ' OutrosItens is read as "name=value" entries separated by ";", and the first
                ' match wins. Each entry name is uppercased and has "@" removed, and is compared
                ' with the name normalised as above.
                Case Else
                    ' vai procurar nos OutrosItens
                    If OutrosItens IsNot Nothing Then
                        Dim it() As String = OutrosItens.Split(";"c)
                        For i As Integer = 0 To it.Length - 1
                            ' Only the text between the first and second "=" is returned, so
                            ' "@Obs=a=b" reads as "a". For example, with OutrosItens
                            ' "@Bairro=Centro;", a request for "$Bairro" normalises to BAIRRO and
                            ' returns "Centro".
                            Dim itn() As String = it(i).Split("="c)
                            If itn(0).Trim.ToUpper.Replace("@", "") = atr Then
                                Return itn(1).Trim
                            End If
                        Next
                    End If
            End Select
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Returns the trimmed reply text from text.message in the current JSON. A message without a
    ''' text object makes the chained Item call throw, which is caught and gives "".
    ''' </summary>
    Public Function GetTextoResposta() As String
        If JsonMensagemAtual Is Nothing Then Return ""
        Dim AtributoEsperado As String = FluxoUltimoKeyWord.Replace("@", "").Replace("$", "").Trim
        Dim TextoResposta As String = ""
        Dim MessageID As String = ""
        Dim Fone As String = ""
        Dim SelectedRowId As String = ""
        Try
            TextoResposta = IIf(JsonMensagemAtual.Item("text").Item("message") IsNot Nothing, JsonMensagemAtual.Item("text").Item("message").ToString.Trim, "")
        Catch ex As Exception
            Debug.Print(ex.Message)
            TextoResposta = ""
        End Try
        Return TextoResposta
    End Function
    ''' <summary>
    ''' Fills its ByRef arguments from JsonMensagemAtual and returns True. It sets erro and returns
    ''' False when the JSON is Nothing or reading throws, and leaves erro untouched on success. Fone
    ''' and MessageID are assigned on every successful call.
    ''' </summary>
    Public Function getDetalhesMensagem(ByRef Fone As String, ByRef MessageID As String, ByRef MessageText As String, ByRef Title As String, ByRef SelectedRowId As String, ByRef erro As String) As Boolean
        If JsonMensagemAtual Is Nothing Then
            erro = "Objeto Json é nulo"
            Return False
        End If
        Try
            Fone = IIf(JsonMensagemAtual.Item("phone") IsNot Nothing, JsonMensagemAtual.Item("phone").ToString.Trim, "")
            MessageID = IIf(JsonMensagemAtual.Item("messageId") IsNot Nothing, JsonMensagemAtual.Item("messageId").ToString.Trim, "")

            ' A message without text, listResponseMessage or buttonReply leaves the values read from
            ' that object as they were passed in.
            If JsonMensagemAtual.Item("text")?.Item("message") IsNot Nothing Then MessageText = JsonMensagemAtual.Item("text").Item("message").ToString.Trim
            If JsonMensagemAtual.Item("listResponseMessage")?.Item("selectedRowId") IsNot Nothing Then SelectedRowId = JsonMensagemAtual.Item("listResponseMessage").Item("selectedRowId").ToString.Trim
            ' The button reply is a fallback: buttonId is used only if SelectedRowId is still ""
            ' after the list check. So when there is no list reply and the caller passes a
            ' non-empty SelectedRowId, the button value is never read.
            If SelectedRowId = "" Then If JsonMensagemAtual.Item("buttonReply")?.Item("buttonId") IsNot Nothing Then SelectedRowId = JsonMensagemAtual.Item("buttonReply").Item("buttonId").ToString.Trim

            If JsonMensagemAtual.Item("listResponseMessage")?.Item("title") IsNot Nothing Then Title = JsonMensagemAtual.Item("listResponseMessage").Item("title").ToString.Trim
            ' Title falls back the same way, from listResponseMessage.title to
            ' buttonReply.message, and only when Title is "" at this point.
            If Title = "" Then If JsonMensagemAtual.Item("buttonReply")?.Item("message") IsNot Nothing Then Title = JsonMensagemAtual.Item("buttonReply").Item("message").ToString.Trim
        Catch ex As Exception
            Debug.Print(ex.Message)
            erro = ex.Message
            Return False
        End Try
        Return True
    End Function

End Class
