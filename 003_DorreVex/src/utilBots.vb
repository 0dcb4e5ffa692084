' Shared helpers for a chat scheduling bot. They load and keep the conversation state of a phone
' number, check patient replies, fill message macros, build numbered menus of specialties, health
' plans, doctors and free dates, and post appointment changes to the agenda. Most menus are built
' from getListaAgendasResumido and per-agenda INI settings, and come back as strings whose fields
' are joined with ';' or ':'. setListaKeyValueASalvar stores the last menu sent in
' FluxoUltimaListaEnviada, and ValidarListaRecebidaUsuario later checks the patient's reply
' against that menu's size. Each appointment change is first written as a message record through
' cmdMensagens, and the agenda itself is changed only after that insert.
Imports DoctorsOffice.Util.AgendamentoOnline
Imports DoctorsOffice.Util.Orms
Imports DoctorsOffice.Util.Utils.utilGeral
Imports DorreVex.cmdHandlers
Imports DorreVex.CALROLIA.DAL
Imports DorreVex.CALROLIA.Model
Imports Newtonsoft.Json
Imports ZenleTro
Imports System.Text.RegularExpressions

''' <summary>
''' Apart from the two folder paths below, the class holds no state. Every member is Shared, so
''' callers never create an instance.
''' </summary>
Public Class utilBots
    ''' <summary>
    ''' This value is read once, when the class is first used, so a later change to
    ''' Principal.DiretorioSistema is not seen here. Methods that copy Principal.DiretorioSistema
    ''' into a local variable get the current value instead.
    ''' </summary>
    Private Shared DiretorioSistema As String = Principal.DiretorioSistema
    ''' <summary>
    ''' This folder holds agendas.ini, the source of the per-agenda BOT* settings read by
    ''' VerificaConfigAtendente, GetMedicosByConvenioEspecialidade and GetHorariosByAgenda.
    ''' </summary>
    Private Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"
    ''' <summary>
    ''' Loads the saved flow rows for a phone into dt and builds the state object from them. A found
    ''' result and an empty result both return True, so the caller must tell a new contact from a
    ''' known one by the object or by dt. Only a query that yields Nothing returns False, and dt is
    ''' then an empty table.
    ''' </summary>
    Public Shared Function GetAtendimentoAnterior(Fone As String, ByRef obAtendimentoAnterior As mdlZapAtendimentoAnterior, ByRef dt As DataTable, ByRef MsgErro As String) As Boolean
        Dim sql As String = "select * from FLUXOZAP where Fone='@FonePaciente'"

        ' Single quotes in the phone are doubled before the text replace, so the value stays
        ' inside the SQL literal. A null phone is passed through unchanged.
        dt = getDataTableFromSQL(sql.Replace("@FonePaciente", If(Fone Is Nothing, Fone, Fone.Replace("'", "''"))))
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            obAtendimentoAnterior = New mdlZapAtendimentoAnterior(dt, Fone)
            Return True
        ElseIf dt IsNot Nothing AndAlso dt.Rows.Count = 0 Then
            obAtendimentoAnterior = New mdlZapAtendimentoAnterior(dt, Fone)
            Return True
        Else
            dt = New DataTable
            obAtendimentoAnterior = New mdlZapAtendimentoAnterior(dt, Fone)
            MsgErro = dt.GetErrors.ToString
            Return False
        End If
    End Function

    ' METODO PARA VALIDAR NOME VALIDO
    Public Shared Function ValidarNome(ByVal nome As String) As Boolean
        ' The regex is the late-bound VBScript RegExp COM object, so this method needs that
        ' component on the machine. A valid name has at least two space-separated parts, and every
        ' character must be a letter or whitespace.
        Dim regex As Object = CreateObject("VBScript.RegExp")
        nome = Trim(nome)
        ' 'Ana' splits into one part, gives UBound 0 and returns False. 'Ana Souza' goes on to the
        ' letter check.
        Dim nomes = Split(nome, " ")
        If UBound(nomes) = 0 Then Return False
        ' The character class covers A-Z, the accented Latin-1 letters and whitespace. 'José da
        ' Silva' passes, while 'Ana-Maria Souza' fails because of the hyphen.
        regex.Pattern = "^[A-Za-zÀ-ÖØ-öø-ÿ\s]+$" 'NÃO ACEITA NUMEROS E CARACTERES ESPECIAIS
        regex.IgnoreCase = True : regex.Global = True
        Dim strTest = regex.Test(nome)
        If Not strTest Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Accepts exactly dd/mm/yyyy or dd.mm.yyyy. The month must be 1 to 12, the year no later than
    ''' the current one and at most 120 years back, the day real in the calendar, and the date not
    ''' in the future.
    ''' </summary>
    Public Shared Function ValidarDataNascimento(ByVal DtNascimento As String) As Boolean
        '10/10/2020
        Dim lDia, lMes, lAno As Long
        Dim data_completa, dataatual As Date
        ' The string is rejected unless it has length 10 and both separators are '/' or both are
        ' '.'. '10/10.2020' fails both separator tests and returns False.
        If Len(DtNascimento) <> 10 Then
            Return False
        ElseIf (Mid(DtNascimento, 3, 1) <> "/" Or Mid(DtNascimento, 6, 1) <> "/") And (Mid(DtNascimento, 3, 1) <> "." Or Mid(DtNascimento, 6, 1) <> ".") Then
            Return False
        Else
            ' This is unstructured error handling: a part that CInt cannot convert, such as 'aa'
            ' in 'aa/10/2020', sets Err.Number instead of throwing. The check below turns that
            ' into False.
            On Error Resume Next
            lDia = CInt(Left$(DtNascimento, 2))
            lMes = CInt(Mid$(DtNascimento, 4, 2))
            lAno = CInt(Right$(DtNascimento, 4))
            If Err.Number Then
                Return False
            End If
            On Error GoTo 0
            dataatual = Now()
            If lMes < 1 Or lMes > 12 Then
                Return False
                ' valida anos maiores que a data atual e com mais de 120 anos
            ElseIf lAno > Year(dataatual) Or (Year(dataatual) - lAno > 120) Then
                Return False
            Else
                On Error Resume Next
                ' DateSerial rolls an out-of-range day forward instead of failing, so 31/02/2001
                ' becomes 3 March 2001. Comparing the year, month and day back against the input
                ' is what rejects such a date.
                data_completa = DateSerial(lAno, lMes, lDia)
                ' validação da data (os tres valores foram preenchidos corretamente?)
                If Err.Number Or Not Year(data_completa) = lAno Or Not Month(data_completa) = lMes Or Not DateAndTime.Day(data_completa) = lDia Then
                    Return False
                Else
                    ' From here on the date is a real calendar date. Only a date later than the
                    ' current moment fails, so today's date passes.
                    On Error GoTo 0
                    ' validação da data (data de nascimento é uma data que já se passou?)
                    If data_completa > dataatual Then
                        Return False
                    Else
                        Return True
                    End If
                End If
            End If
        End If
    End Function
    ' PEGA PARENTESCO DE PESSOA VÁLIDO
    Public Shared Function ValidarListaRecebidaUsuario(msgUser As String, ByRef obUltimoAtentimento As mdlZapAtendimentoAnterior) As Boolean
        ' The reply is valid when it is a whole number from 0 up to the count of ';'-separated
        ' items in the last list sent. With three items, '3' is accepted and '4' is not. A null
        ' state returns False.
        If obUltimoAtentimento IsNot Nothing Then
            ' An empty stored list still splits into one element, so the upper bound is then 1.
            Dim lstParentescos As String() = obUltimoAtentimento.FluxoUltimaListaEnviada.Split(";")
            ' vejo se o atendente enviou um número extenso
            If lstParentescos IsNot Nothing AndAlso lstParentescos.Length > 0 Then
                Dim qtdeParentescos As Integer = lstParentescos.Length
                ' A reply that is no integer (text like "dois", "1,5" or a value beyond Int32) is
                ' not in the list.
                Dim valorInt As Integer
                If Not Integer.TryParse(msgUser, valorInt) Then Return False
                If valorInt >= 0 AndAlso valorInt <= qtdeParentescos Then
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Joins the menu items with ';' and no trailing separator, then stores the text as the last
    ''' list sent. For example, Pai, Mãe and Filho become 'Pai;Mãe;Filho'. A null or empty list
    ''' stores an empty string, and an exception while joining also resets the stored list to an
    ''' empty string.
    ''' </summary>
    Public Shared Sub setListaKeyValueASalvar(ByRef obUltimoAtend As mdlZapAtendimentoAnterior, ByRef lista As List(Of String))
        Try
            Dim lstString As String = ""
            Dim i As Integer = 0
            If lista IsNot Nothing AndAlso lista.Count > 0 Then
                For Each item In lista
                    i = i + 1
                    lstString = lstString & item
                    ' A separator is added only while items remain, so the count of ';' stays one
                    ' below the item count.
                    If lista.Count > i Then
                        lstString = lstString & ";"
                    End If

                Next
            End If
            obUltimoAtend.FluxoUltimaListaEnviada = lstString.Trim
        Catch ex As Exception
            obUltimoAtend.FluxoUltimaListaEnviada = ""
        End Try
    End Sub
    ''' <summary>
    ''' Fills the @ macros from the conversation state. Macro presence is tested on the original
    ''' msg, but replacements are made on the trimmed copy. A null state returns msg untouched. Any
    ''' exception ends in the empty Catch, and the function then returns Nothing.
    ''' </summary>
    Public Shared Function ReplaceMacros(msg As String, obUltimoAtendimento As mdlZapAtendimentoAnterior) As String
        Try
            Dim newMsg As String = msg.Trim
            If obUltimoAtendimento Is Nothing Then
                Return msg
            End If

            If msg.Contains("@PACIENTEPRIMEIRONOME") Then
                Dim pacNome As String = If(String.IsNullOrEmpty(obUltimoAtendimento?.PacienteNome), "", obUltimoAtendimento.PacienteNome.Trim)
                ' Only a name that contains a space is split: 'MARIA DA SILVA' yields 'MARIA'. A
                ' one-word or empty name leaves the macro text in the message.
                Dim arrNome As String() = IIf(pacNome.Contains(" "), pacNome.Split(" "), Nothing)
                If arrNome IsNot Nothing Then
                    newMsg = newMsg.Replace("@PACIENTEPRIMEIRONOME", arrNome(0))
                End If
            End If
            If msg.Contains("@PACIENTECPF") Then
                Dim cpf As String = If(String.IsNullOrEmpty(obUltimoAtendimento?.PacienteCPF), "", obUltimoAtendimento.PacienteCPF.Trim)
                ' Only lengths 11 or 14 go through FormataCPF; any other length is inserted as
                ' stored.
                If cpf.Length = 11 Or cpf.Length = 14 Then
                    cpf = FormataCPF(cpf)
                End If
                newMsg = newMsg.Replace("@PACIENTECPF", cpf)
            End If
            If msg.Contains("@MEDICO") Then
                Dim nomeMed As String = If(String.IsNullOrEmpty(obUltimoAtendimento?.PacienteUltimoMedicoEscolhido), "", obUltimoAtendimento.PacienteUltimoMedicoEscolhido.Trim)
                ' Every U+FFFD replacement character is removed from the whole message, not only
                ' from the doctor's name, before the name is inserted.
                If newMsg.Contains("�") Then newMsg = newMsg.Replace("�", "")
                newMsg = newMsg.Replace("@MEDICO", nomeMed)
            End If
            If msg.Contains("@DATAHORAAGENDAMENTO") Then
                Dim DiaAgendamento As String = If(String.IsNullOrEmpty(obUltimoAtendimento?.PacienteUltimaDataEscolhida), "", obUltimoAtendimento.PacienteUltimaDataEscolhida.Trim)
                Dim HoraAgendamemto As String = If(String.IsNullOrEmpty(obUltimoAtendimento?.PacienteUltimoHorarioEscolhido), "", obUltimoAtendimento.PacienteUltimoHorarioEscolhido.Trim)
                ' Date and time are joined with ' às ', so '10/05/2025' and '14:00' give
                ' '10/05/2025 às 14:00'. With both values empty, the macro becomes ' às '.
                newMsg = newMsg.Replace("@DATAHORAAGENDAMENTO", DiaAgendamento & " às " & HoraAgendamemto)
            End If
            If msg.Contains("@DADOSCLINICA") Then
                Dim NomeAgenda As String = If(String.IsNullOrEmpty(obUltimoAtendimento?.PacienteUltimaAgendaEscolhida), "", obUltimoAtendimento.PacienteUltimaAgendaEscolhida.Trim)
                ' The four fields arrive in GetMedicoTelefoneByAgenda order: doctor, clinic
                ' phones, commercial name, address. An agenda that matches nothing gives four
                ' empty fields. A null agenda name makes that method return Nothing, the Split
                ' then throws, and control ends in the Catch.
                Dim lstMedico As String() = GetMedicoTelefoneByAgenda(obUltimoAtendimento.PacienteUltimaAgendaEscolhida).Split(";")
                If lstMedico IsNot Nothing Then
                    Dim nomeMedico As String = lstMedico(0)
                    Dim foneAgenda As String = lstMedico(1)
                    Dim NomeDaEmpresa As String = lstMedico(2)
                    Dim EnderecoClinica As String = lstMedico(3)
                    newMsg = newMsg.Replace("@DADOSCLINICA", vbLf & "     " & "🏥" & NomeDaEmpresa & vbLf & "     " & "🩺" & nomeMedico & vbLf + vbLf + "  " &
                    "☎️" & "Fone: " & foneAgenda + vbLf + "      " & "📍" & "Estamos localizados na " & EnderecoClinica)
                Else
                    newMsg = newMsg.Replace("@DADOSCLINICA", " " & NomeAgenda & " Fone: ***não cadastrado***")
                End If
            End If
            Return newMsg
        Catch ex As Exception

        End Try
    End Function
    ' PEGA FONE DO MEDICO PELO NOME DA AGENDA
    Public Shared Function GetMedicoTelefoneByAgenda(nomeAgenda As String) As String
        ' Finds the agenda by name, ignoring case and outer spaces, and returns
        ' 'doctor;phones;commercial name;address'. The commercial name comes from DOCTORS.INI
        ' (section Empresa, key NomeComercial), not from the agenda. No match returns ';;;', and a
        ' null name returns Nothing.
        Dim listaAgendas As List(Of AgOnlineResumido) = getListaAgendasResumido(Now, "", "")
        Dim oAgenda As AgOnlineResumido
        Dim nomeMedico As String = ""
        Dim ClinicaFones As String = ""
        Dim NomeDaEmpresa As String = ""
        Dim enderecoClinica As String = ""
        Dim DiretorioSistema As String = Principal.DiretorioSistema
        If nomeAgenda IsNot Nothing Then
            ' The first agenda whose name matches wins, and later agendas with the same name are
            ' not read.
            For Each oAgenda In listaAgendas
                If oAgenda.AgendaNome.ToUpper.Trim = nomeAgenda.ToUpper.Trim Then
                    nomeMedico = oAgenda.MedicoNome
                    ClinicaFones = oAgenda.ClinicaFones
                    NomeDaEmpresa = INIRead(DiretorioSistema & "\DOCTORS.INI", "Empresa", "NomeComercial", "").Trim
                    enderecoClinica = oAgenda.ClinicaEndereco.ToString
                    Exit For
                End If
            Next
            ' The result has three ';' separators unless a field itself contains one, which would
            ' shift the positions that ReplaceMacros reads.
            Return nomeMedico & ";" & ClinicaFones & ";" & NomeDaEmpresa & ";" & enderecoClinica
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Puts the state at flow code 1100, waiting for a yes-or-no reply. The prompt's name and CPF
    ''' macros are filled later by ReplaceMacros. The text after the ';' in the message, $SIMNAO,
    ''' matches the expected attribute set on the last line.
    ''' </summary>
    Public Shared Sub IniciaAtendimentoComFoneSalvoNoFluxo(ByRef obUltimoAtendimento As mdlZapAtendimentoAnterior)
        obUltimoAtendimento.FluxoUltimoKeyWord = "READTEXT"
        obUltimoAtendimento.FluxoUltimoCodigo = 1100
        obUltimoAtendimento.FluxoUltimaMensagemEnviada = "O seu nome é @PACIENTEPRIMEIRONOME e o seu CPF é @PACIENTECPF ?\n Estas informações estão corretas? Responda 'sim' ou 'não'.;$SIMNAO"
        obUltimoAtendimento.FluxoUltimoAtributoEsperado = "$SIMNAO"
    End Sub
    ''' <summary>
    ''' Converts a flow code string to an integer, using the text that getSomenteNumerosFromString
    ''' returns. A null input, an empty result, or a value too large for Int32 all give 0, the last
    ''' through the Catch.
    ''' </summary>
    Public Shared Function getCodigoFluxo(cod As String) As Integer
        Try
            If cod Is Nothing Then Return 0
            Dim cod2 As String = getSomenteNumerosFromString(cod.Trim)
            If cod2 <> "" Then
                Return Convert.ToInt32(cod2)
            End If
            Return 0
        Catch ex As Exception
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' Entries come from GetListaEspecialidadesAgOnline as "position;description;CBO". This
    ''' compares the description and returns the third field, the specialty's CBO code. The
    ''' comparison is case-sensitive after Trim; no match gives 0.
    ''' </summary>
    Public Shared Function getCodCBOByName(nomeEspec As String) As Integer
        ' With 'Consulta', VerificaRetorno never excludes an agenda, so any specialty with a
        ' nonzero CBO in any agenda can be matched.
        Dim lstEspec As List(Of String) = GetListaEspecialidadesAgOnline("Consulta")
        Dim retorno As Integer = 0
        For Each item In lstEspec
            Dim temp As String() = item.Split(";")
            If temp.Length >= 3 Then
                If temp(1).Trim = nomeEspec.Trim Then
                    ' Convert.ToInt32 throws if the third field is not numeric, and nothing in
                    ' this method catches that.
                    retorno = Convert.ToInt32(temp(2))
                    Exit For
                End If
            End If
        Next
        Return retorno
    End Function

    ''' <summary>
    ''' Each call asks getListaAgendasResumido again for the current moment; nothing is cached in
    ''' this class.
    ''' </summary>
    Public Shared Function GetListaAgendasOnline() As List(Of AgOnlineResumido)
        Dim retorno As List(Of AgOnlineResumido) = getListaAgendasResumido(Now, "", "")
        Return retorno
    End Function
    ''' <summary>
    ''' Builds the numbered specialty menu as 'n;description;CBO', one entry per distinct nonzero
    ''' CBO. With CodConvenioDoctors 0 (the default, since Nothing is 0 for Integer), all agendas
    ''' count; otherwise only agendas that list that plan. Entries are sorted by 'description;CBO'
    ''' and then numbered from 1, so the numbers follow alphabetical order, not agenda order.
    ''' </summary>
    Public Shared Function GetListaEspecialidadesAgOnline(Optional tipoAtend As String = "Consulta", Optional CodConvenioDoctors As Integer = Nothing) As List(Of String)

        Dim listaAgendas As List(Of AgOnlineResumido) = GetListaAgendasOnline()
        Dim oAgenda As AgOnlineResumido
        Dim listKeyValue As New List(Of KeyValuePair(Of Integer, String))
        Dim listStringKeyValue As New List(Of String)
        Dim oConvenio As AgOnlineConvenioANS
        Dim cont As Integer = 1
        Dim resp As String = ""
        For Each oAgenda In listaAgendas
            resp = ""
            ' The description from the first agenda seen for a CBO is the one kept, because the
            ' Exists checks skip later agendas with the same code.
            resp = oAgenda.MedicoEspecDesc.Trim & ";" & oAgenda.MedicoEspecCodCBO.ToString
            ' Agendas that VerificaRetorno flags are left out, which happens only when tipoAtend
            ' is 'Retorno'.
            If Not VerificaRetorno(tipoAtend, oAgenda.AgendaNome) Then
                If CodConvenioDoctors = Nothing Then
                    If Not listKeyValue.Exists(Function(x) x.Key = oAgenda.MedicoEspecCodCBO) Then

                        ' A CBO of 0 never becomes a menu entry.
                        If oAgenda.MedicoEspecCodCBO <> Nothing Then
                            listKeyValue.Add(New KeyValuePair(Of Integer, String)(oAgenda.MedicoEspecCodCBO, resp))
                        End If
                    End If
                Else
                    ' Several matching plan entries on one agenda still add its CBO only once,
                    ' because of the Exists check.
                    For Each oConvenio In oAgenda.Convenios
                        If oConvenio.CodDoctors = CodConvenioDoctors Then
                            If Not listKeyValue.Exists(Function(x) x.Key = oAgenda.MedicoEspecCodCBO) Then
                                If oAgenda.MedicoEspecCodCBO <> Nothing Then
                                    listKeyValue.Add(New KeyValuePair(Of Integer, String)(oAgenda.MedicoEspecCodCBO, resp))
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next
        ' Sorting compares the stored 'description;CBO' text with String.CompareTo, which is
        ' culture-aware. For example, 'CARDIOLOGIA;100' comes before 'DERMATOLOGIA;50' whatever
        ' the codes are.
        listKeyValue.Sort(Function(x, y) x.Value.CompareTo(y.Value))
        For Each item In listKeyValue
            resp = cont.ToString & ";" & item.Value.Trim
            listStringKeyValue.Add(resp)
            cont = cont + 1
        Next

        Return listStringKeyValue
    End Function
    ''' <summary>
    ''' Returns True only when tipoAtend is exactly 'Retorno' and the agenda's
    ''' AgendaOnLineMostrarRetorno in &lt;AgendaNome&gt;.ini is anything but '-1'. Callers skip
    ''' agendas that get True, so return visits are offered only on agendas set to '-1', and any
    ''' other visit type never skips an agenda.
    ''' </summary>
    Public Shared Function VerificaRetorno(tipoAtend As String, AgendaNome As String) As Boolean
        Dim Temretorno As String = ""
        Dim DiretorioSistema As String = Principal.DiretorioSistema
        Temretorno = INIRead(DiretorioSistema & "\" & AgendaNome & ".ini", "Agenda", "AgendaOnLineMostrarRetorno").Trim
        If tipoAtend = "Retorno" AndAlso Temretorno <> "-1" Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Chooses the reply options that open a conversation, from the agenda's section in
    ''' agendas.ini. BOTFalarAtendente '-1' or '1' with BOTModoAtendente '-1' or '1' gives three
    ''' options. BOTFalarAtendente on but the mode off replaces the message with a redirect text
    ''' ending in BOTFoneAtendente and returns Nothing. BOTFalarAtendente off gives two options. For
    ''' tipoBot 'M' the options are plain labels; otherwise each is prefixed 'n:'.
    ''' </summary>
    Public Shared Function VerificaConfigAtendente(NomeAgenda As String, ByRef MensagemTranferencia As String, tipoBot As String) As List(Of String)
        Dim listVerificaAtendente As New List(Of String)
        ' These reads sit outside the Try, so a failure in INIRead reaches the caller instead of
        ' returning Nothing.
        Dim AgendaFaltaAtendente As String = INIRead(DiretorioDadosPublico & "\agendas.ini", NomeAgenda, "BOTFalarAtendente").Trim
        Dim ModoAtendente As String = INIRead(DiretorioDadosPublico & "\agendas.ini", NomeAgenda, "BOTModoAtendente").Trim
        Dim FoneAtendente As String = INIRead(DiretorioDadosPublico & "\agendas.ini", NomeAgenda, "BOTFoneAtendente").Trim
        Try
            If AgendaFaltaAtendente = "-1" Or AgendaFaltaAtendente = "1" Then
                If ModoAtendente = "-1" Or ModoAtendente = "1" Then
                    ' The prompt is appended after a ';' to whatever text the caller passed in; it
                    ' does not replace that text.
                    MensagemTranferencia = MensagemTranferencia & ";Escolha Sim para continuar, falar com Bot ou Atendente."
                    If tipoBot = "M" Then
                        listVerificaAtendente.Add("Sim")
                        listVerificaAtendente.Add("Secretária Virtual")
                        listVerificaAtendente.Add("Falar com Atendente")
                    Else
                        listVerificaAtendente.Add("1:Sim")
                        listVerificaAtendente.Add("2:Secretária Virtual")
                        listVerificaAtendente.Add("3:Falar com Atendente")

                    End If
                Else
                    MensagemTranferencia = "Olá! Não respondemos através deste canal." & vbCrLf &
                    "Para falar com a clínica clique no link abaixo e veja qual opção te atende melhor:" & vbCrLf &
                    "📲 WhatsApp: https://api.whatsapp.com/send?phone=" & FoneAtendente
                    Return Nothing
                End If
            Else
                MensagemTranferencia = MensagemTranferencia & ";Escolha Sim para continuar ou Não para iniciar atendimento."
                If tipoBot = "M" Then
                    listVerificaAtendente.Add("Sim")
                    listVerificaAtendente.Add("Não")
                Else
                    listVerificaAtendente.Add("1:Sim")
                    listVerificaAtendente.Add("2:Não")
                End If
            End If
            Return listVerificaAtendente
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Records a cancellation in the message table with Exc=Sim, then removes the appointment. The
    ''' removal and the change mark run only when cmdMensagens.dbMensagens.LastErrorDescription is
    ''' anything other than '0' after the insert. When it is '0', an error text is appended to erro
    ''' instead. erro is only ever appended to, so any text the caller passed in stays at the front.
    ''' </summary>
    Public Shared Function ExcluirAgendamentoCancelado(RegAgenda As mdlAgendaMedica, ByRef erro As String) As Boolean
        Dim retorno As Boolean = False
        ' USA_META '1' in DOCTORS.INI selects the BOTMeta origin label, and any other value
        ' selects BOTZapi. AtualizaAgendamento uses the same switch.
        Dim usaMeta As String = INIRead(DiretorioSistema & "\DOCTORS.INI", "METAOFICIAL", "USA_META").Trim
        Try
            Dim ClasseORMMensagens = New ClasseORMMensagens()
            With ClasseORMMensagens
                .DataEnvio = Now.ToString("yyyyMMdd")
                .DataMensagem = Now.ToString("yyyyMMdd")
                .Urgente = "N"
                .ValidaSomenteHoje = "N"
                .ReceberRecibo = "N"
                .EstacaoOrigem = RegAgenda.NomeAgenda
                .Destino = "#AGENDA"
                .TipoDestino = "U"
                .Origem = IIf(usaMeta = "1", "BOTMeta", "BOTZapi")
                .Lida = "N"
                .HoraEnvio = Now.ToString("HH:mm")
                .HoraMensagem = Now.ToString("HH:mm")
                ' The message body is key=value pairs separated by ';', with the two phones joined
                ' by '|'. The last key, Exc, is Sim here and Nao in every message built by
                ' AtualizaAgendamento.
                .Mensagem = "Tipo=Cancelamento;" &
                "NomeAgenda=" & RegAgenda.NomeAgenda & ";" &
                "Agendamento=" & RegAgenda.CodAgendamento.ToString & ";" &
                "NomePaciente=" & RegAgenda.NomePaciente & ";" &
                "CodPaciente=" & RegAgenda.CodPaciente & ";" &
                "Horario=" & RegAgenda.Hora & ";" &
                "Atendente=" & RegAgenda.Atendente & ";" &
                "Atendimento=" & RegAgenda.Tipo & ";" &
                "Convenio=" & RegAgenda.Convenio & ";" &
                "Telefones=" & RegAgenda.Telefone & "|" & RegAgenda.Telefone2 & ";" &
                "Data=" & RegAgenda.Data & ";" &
                "DtMarcacao=" & RegAgenda.DtMarcacao & ";" &
                "HoraMarcacao=" & RegAgenda.HoraMarcacao & ";" &
                "Exc=" & "Sim"
            End With
            If ClasseORMMensagens IsNot Nothing Then
                cmdMensagens.InsertMensagem(ClasseORMMensagens)
                If cmdMensagens.dbMensagens.LastErrorDescription <> "0" Then
                    ' Only when ExcluirAgendamento returns True is the agenda's date and time
                    ' marked as changed and True returned. A False from it leaves the result False
                    ' and adds no text here.
                    If ExcluirAgendamento(RegAgenda, erro) Then
                        dbRegistraAlteracaoAgenda(RegAgenda.NomeAgenda, RegAgenda.Data, RegAgenda.Hora)
                        retorno = True
                    End If
                Else
                    erro = erro & "Não foi possível inserir a mensagem de cancelamento no Mensagem.dat."
                    retorno = False
                End If
            End If
            Return retorno
        Catch ex As Exception
            erro = erro & ex.Message
            Return retorno
        End Try
    End Function
    ''' <summary>
    ''' Writes a Confirmacao, Cancelamento, Remarcacao or AgendamentoBot message, chosen by acao in
    ''' any letter case. For every action except AGENDAR, it then saves the record with
    ''' AgendarHorario and marks the agenda slot as changed. An acao outside these four leaves the
    ''' message fields unset, but the record is still inserted.
    ''' </summary>
    Public Shared Function AtualizaAgendamento(RegAgenda As mdlAgendaMedica, ByRef erro As String, acao As String) As Boolean

        Dim usaMeta As String = INIRead(DiretorioSistema & "\DOCTORS.INI", "METAOFICIAL", "USA_META").Trim
        Dim retorno As Boolean = False
        Try
            Dim ClasseORMMensagens = New ClasseORMMensagens()
            Select Case acao.ToUpper
                Case "CONFIRMAR"
                    With ClasseORMMensagens
                        .DataEnvio = Now.ToString("yyyyMMdd")
                        .DataMensagem = Now.ToString("yyyyMMdd")
                        .Urgente = "N"
                        .ValidaSomenteHoje = "N"
                        .ReceberRecibo = "N"
                        .Destino = "#AGENDA"
                        .TipoDestino = "U"
                        .Origem = IIf(usaMeta = "1", "BOTMeta", "BOTZapi")
                        .Lida = "N"
                        .EstacaoOrigem = RegAgenda.NomeAgenda
                        .HoraEnvio = Now.ToString("HH:mm")
                        .HoraMensagem = Now.ToString("HH:mm")
                        .Mensagem = "Tipo=Confirmacao;" &
                            "NomeAgenda=" & RegAgenda.NomeAgenda & ";" &
                            "Agendamento=" & RegAgenda.CodAgendamento.ToString & ";" &
                            "NomePaciente=" & RegAgenda.NomePaciente & ";" &
                            "CodPaciente=" & RegAgenda.CodPaciente & ";" &
                            "Horario=" & RegAgenda.Hora & ";" &
                            "Atendente=" & RegAgenda.Atendente & ";" &
                            "Atendimento=" & RegAgenda.Tipo & ";" &
                            "Convenio=" & RegAgenda.Convenio & ";" &
                            "Telefones=" & RegAgenda.Telefone & "|" & RegAgenda.Telefone2 & ";" &
                            "Data=" & RegAgenda.Data & ";" &
                            "DtMarcacao=" & RegAgenda.DtMarcacao & ";" &
                            "HoraMarcacao=" & RegAgenda.HoraMarcacao & ";" &
                            "Exc=" & "Nao"
                    End With
                Case "CANCELAR"
                    With ClasseORMMensagens
                        .DataEnvio = Now.ToString("yyyyMMdd")
                        .DataMensagem = Now.ToString("yyyyMMdd")
                        .Urgente = "N"
                        .ValidaSomenteHoje = "N"
                        .ReceberRecibo = "N"
                        .EstacaoOrigem = RegAgenda.NomeAgenda
                        .Destino = "#AGENDA"
                        .TipoDestino = "U"
                        .Origem = IIf(usaMeta = "1", "BOTMeta", "BOTZapi")
                        .Lida = "N"
                        .HoraEnvio = Now.ToString("HH:mm")
                        .HoraMensagem = Now.ToString("HH:mm")
                        .Mensagem = "Tipo=Cancelamento;" &
                            "NomeAgenda=" & RegAgenda.NomeAgenda & ";" &
                            "Agendamento=" & RegAgenda.CodAgendamento.ToString & ";" &
                            "NomePaciente=" & RegAgenda.NomePaciente & ";" &
                            "CodPaciente=" & RegAgenda.CodPaciente & ";" &
                            "Horario=" & RegAgenda.Hora & ";" &
                            "Atendente=" & RegAgenda.Atendente & ";" &
                            "Atendimento=" & RegAgenda.Tipo & ";" &
                            "Convenio=" & RegAgenda.Convenio & ";" &
                            "Telefones=" & RegAgenda.Telefone & "|" & RegAgenda.Telefone2 & ";" &
                            "Data=" & RegAgenda.Data & ";" &
                            "DtMarcacao=" & RegAgenda.DtMarcacao & ";" &
                            "HoraMarcacao=" & RegAgenda.HoraMarcacao & ";" &
                            "Exc=" & "Nao"
                    End With
                Case "REMARCAR"
                    With ClasseORMMensagens
                        .DataEnvio = Now.ToString("yyyyMMdd")
                        .DataMensagem = Now.ToString("yyyyMMdd")
                        .Urgente = "N"
                        .ValidaSomenteHoje = "N"
                        .ReceberRecibo = "N"
                        .EstacaoOrigem = RegAgenda.NomeAgenda
                        .Destino = "#AGENDA"
                        .TipoDestino = "U"
                        .Origem = IIf(usaMeta = "1", "BOTMeta", "BOTZapi")
                        .Lida = "N"
                        .HoraEnvio = Now.ToString("HH:mm")
                        .HoraMensagem = Now.ToString("HH:mm")
                        .Mensagem = "Tipo=Remarcacao;" &
                            "NomeAgenda=" & RegAgenda.NomeAgenda & ";" &
                            "Agendamento=" & RegAgenda.CodAgendamento.ToString & ";" &
                            "NomePaciente=" & RegAgenda.NomePaciente & ";" &
                            "CodPaciente=" & RegAgenda.CodPaciente & ";" &
                            "Horario=" & RegAgenda.Hora & ";" &
                            "Atendente=" & RegAgenda.Atendente & ";" &
                            "Atendimento=" & RegAgenda.Tipo & ";" &
                            "Convenio=" & RegAgenda.Convenio & ";" &
                            "Telefones=" & RegAgenda.Telefone & "|" & RegAgenda.Telefone2 & ";" &
                            "Data=" & RegAgenda.Data & ";" &
                            "DtMarcacao=" & RegAgenda.DtMarcacao & ";" &
                            "HoraMarcacao=" & RegAgenda.HoraMarcacao & ";" &
                            "Exc=" & "Nao"
                    End With
                Case "AGENDAR"
                    With ClasseORMMensagens
                        .DataEnvio = Now.ToString("yyyyMMdd")
                        .DataMensagem = Now.ToString("yyyyMMdd")
                        .Urgente = "N"
                        .ValidaSomenteHoje = "N"
                        .ReceberRecibo = "N"
                        .Destino = "#AGENDA"
                        .TipoDestino = "U"
                        .Origem = IIf(usaMeta = "1", "BOTMeta", "BOTZapi")
                        .Lida = "N"
                        .EstacaoOrigem = RegAgenda.NomeAgenda
                        .HoraEnvio = Now.ToString("HH:mm")
                        .HoraMensagem = Now.ToString("HH:mm")
                        .Mensagem = "Tipo=AgendamentoBot;" &
                                "NomeAgenda=" & RegAgenda.NomeAgenda & ";" &
                                "Agendamento=" & RegAgenda.CodAgendamento.ToString & ";" &
                                "NomePaciente=" & RegAgenda.NomePaciente & ";" &
                                "CodPaciente=" & RegAgenda.CodPaciente & ";" &
                                "Horario=" & RegAgenda.Hora & ";" &
                                "Atendente=" & RegAgenda.Atendente & ";" &
                                "Atendimento=" & RegAgenda.Tipo & ";" &
                                "Convenio=" & RegAgenda.Convenio & ";" &
                                "Telefones=" & RegAgenda.Telefone & "|" & RegAgenda.Telefone2 & ";" &
                                "Data=" & RegAgenda.Data & ";" &
                                "DtMarcacao=" & RegAgenda.DtMarcacao & ";" &
                                "HoraMarcacao=" & RegAgenda.HoraMarcacao & ";" &
                                "Exc=" & "Nao"
                    End With
            End Select
            If ClasseORMMensagens IsNot Nothing Then
                cmdMensagens.InsertMensagem(ClasseORMMensagens)
                ' As in ExcluirAgendamentoCancelado, the follow-up steps run only when
                ' LastErrorDescription is not '0' after the insert.
                If cmdMensagens.dbMensagens.LastErrorDescription <> "0" Then
                    ' This test is case-sensitive, unlike the Select above. With acao 'agendar',
                    ' the AgendamentoBot message is built but AgendarHorario is still called.
                    If acao <> "AGENDAR" Then
                        ' AgendarHorario receives an empty string rather than erro, so a failure
                        ' there adds no text and only leaves the result False.
                        If AgendarHorario(RegAgenda, "") Then
                            dbRegistraAlteracaoAgenda(RegAgenda.NomeAgenda, RegAgenda.Data, RegAgenda.Hora)
                            retorno = True
                        End If
                    Else
                        retorno = True
                    End If
                Else
                    erro = erro & "Não foi possível inserir a mensagem de " & acao & " no Mensagem.dat."
                    retorno = False
                End If
            End If
            Return retorno
        Catch ex As Exception
            erro = erro & ex.Message
            Return retorno
        End Try
    End Function
    ''' <summary>
    ''' Returns the agendas with the given CBO that list the plan code. An agenda is added once per
    ''' matching plan entry, so a plan listed twice on one agenda adds that agenda twice.
    ''' </summary>
    Public Shared Function GetListaAgendasByConvenioEspecialidade(CodCBO As Integer, CodConvenioDoctors As Integer) As List(Of AgOnlineResumido)
        Dim listaAgendas As List(Of AgOnlineResumido) = GetListaAgendasOnline()
        Dim oAgenda As AgOnlineResumido
        Dim retorno As New List(Of AgOnlineResumido)
        Dim oConvenio As AgOnlineConvenioANS
        For Each oAgenda In listaAgendas

            If oAgenda.MedicoEspecCodCBO = CodCBO Then
                For Each oConvenio In oAgenda.Convenios
                    If oConvenio.CodDoctors = CodConvenioDoctors Then
                        retorno.Add(oAgenda)
                    End If
                Next
            End If
        Next
        Return retorno
    End Function
    ' retona nome de medico, Usando parametro Codigo do convênio no sistema DRWEB
    Public Shared Function GetMedicosByConvenioEspecialidade(ByVal CodConvenioDoctors As Integer,
                                                             ByVal CodCBO As Integer,
                                                       Optional ByVal tipoAtend As String = "Consulta",
                                                        Optional ByVal lstMedConv As List(Of String) = Nothing) As List(Of String)
        ' Lines take the form 'n:doctor', with ' - AREA' appended when the agenda's .ini has
        ' Medicos/AreaAtuacao. lstMedConv plays no part in the result.
        Dim ListaAgendas As List(Of AgOnlineResumido)
        Dim listagem As New List(Of String)
        Dim contador As Integer = 1
        Dim linha As String = ""
        'AreaAtuacao=NUTRÓLOGO
        Dim areaAtuacao As String = ""

        ' Nothing for an Integer is 0, so a plan code of 0 skips the whole search and returns an
        ' empty list.
        If CodConvenioDoctors = Nothing Then
        Else
            ListaAgendas = GetListaAgendasByConvenioEspecialidade(CodCBO, CodConvenioDoctors)

            Dim oAgenda As AgOnlineResumido
            Dim oConvenio As AgOnlineConvenioANS
            For Each oAgenda In ListaAgendas
                linha = ""
                ' Agendas flagged by VerificaRetorno are skipped, which happens only when
                ' tipoAtend is 'Retorno'.
                If VerificaRetorno(tipoAtend, oAgenda.AgendaNome) Then
                Else

                    If oAgenda.MedicoEspecCodCBO = CodCBO Then
                        For Each oConvenio In oAgenda.Convenios
                            If oConvenio.CodDoctors = CodConvenioDoctors Then
                                Dim BOTUsaBotAgendamento As String = INIRead(DiretorioDadosPublico & "\agendas.ini", oAgenda.AgendaNome, "BOTUsaBotAgendamento").Trim
                                areaAtuacao = INIRead(DiretorioSistema & "\" & oAgenda.AgendaNome & ".ini", "Medicos", "AreaAtuacao").ToUpper.Trim 'assim o usuário escolhe por area de atuação e não pelo nome da agenda
                                linha = contador.ToString() & ":" & oAgenda.MedicoNome
                                ' A line is skipped only when the same 'n:doctor' text is already
                                ' in the list and the agenda's BOTUsaBotAgendamento is '-1' or
                                ' '1'. Each added line moves the counter on, and the area suffix
                                ' is added after this test.
                                If Not listagem.Contains(linha) OrElse Not (BOTUsaBotAgendamento = "-1" Or BOTUsaBotAgendamento = "1") Then
                                    If areaAtuacao <> "" Then linha = linha & " - " & areaAtuacao
                                    listagem.Add(linha)
                                    contador = contador + 1
                                End If
                            End If
                        Next
                    Else
                    End If
                End If
            Next
        End If

        Return listagem
    End Function
    ''' <summary>
    ''' Returns the first agenda whose doctor name contains the given text, ignoring case and outer
    ''' spaces, so 'SILVA' matches 'DR JOAO SILVA'. No match returns a new, empty AgOnlineResumido
    ''' rather than Nothing. An empty search text matches the first agenda.
    ''' </summary>
    Public Shared Function GetAgendaNomeByMedico(nomeMed As String) As AgOnlineResumido
        Dim listaAgendas As List(Of AgOnlineResumido) = GetListaAgendasOnline()
        Dim oAgenda As AgOnlineResumido
        Dim retorno As New AgOnlineResumido
        nomeMed = nomeMed.ToUpper.Trim
        Dim nomeMedicoOriginal As String
        For Each oAgenda In listaAgendas
            nomeMedicoOriginal = oAgenda.MedicoNome.ToUpper.Trim
            If nomeMedicoOriginal.Contains(nomeMed) Then

                retorno = oAgenda
                Exit For
            End If
        Next
        Return retorno
    End Function
    ''' <summary>
    ''' dados: agenda, first and last date (dd/MM/yyyy), CPF and phone. True when the agenda has an
    ''' appointment in the period whose TELEFONE or TELEFONE2 is that phone, or whose patient has
    ''' that CPF in the guide table.
    ''' </summary>
    Private Shared Function VerificaPacienteComAgendamentoPorPeriodo(ByVal dados() As String) As Boolean
        ' Reads the period's appointments for the single agenda in dados(0). A DataSet with no
        ' tables counts as no appointment.
        Dim ds As DataSet = cmdAgendaMedica.ObtemAgendamentosParaSMS({dados(0)}, dados(1), dados(2), "*")
        If ds.Tables.Count = 0 Then Return False
        ' Phones on both sides go through AjustaTelefoneCelular, and the CPF goes through
        ' getNumerosFromString, so differently formatted copies of the same value can match. An
        ' empty result turns that test off.
        Dim fone As String = utilGenerics.AjustaTelefoneCelular(dados(4), "")
        Dim cpf As String = utilGenerics.getNumerosFromString(dados(3))
        For Each r As DataRow In ds.Tables(0).Rows
            If fone <> "" AndAlso (utilGenerics.AjustaTelefoneCelular(r("TELEFONE").ToString, "") = fone OrElse utilGenerics.AjustaTelefoneCelular(r("TELEFONE2").ToString, "") = fone) Then Return True
            If cpf <> "" AndAlso Val(r("CODPACIENTE").ToString) <> 0 Then
                ' One guide query runs per appointment that has a patient code. The code is
                ' converted to an integer first, so only a number is placed in the SQL text.
                For Each g As DataRow In dalGenerics.getDataTableFromSQL("select CPF from guia where CODPACIENTE=" & CInt(Val(r("CODPACIENTE").ToString)).ToString).Rows
                    If utilGenerics.getNumerosFromString(g("CPF").ToString) = cpf Then Return True
                Next
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Lists the free dates of one agenda as 'n= &lt;short day&gt; dd/MM/yyyy às HHh;'. When the
    ''' agenda's BOTPermitirMarcarVariosAgendamentos is '0' and the patient already has an
    ''' appointment there in the next seven months, temAgendamento is set to True and Nothing is
    ''' returned. temAgendamento is never set to False here, so otherwise the caller's value stands.
    ''' </summary>
    Public Shared Function GetHorariosByAgenda(NomeAgenda As String, PacienteCPF As String, PacienteFone As String, ByRef temAgendamento As Boolean) As List(Of String)
        Dim listaAgendas As List(Of AgOnlineResumido) = GetListaAgendasOnline()
        Dim oAgenda As AgOnlineResumido
        Dim data As DataLivre
        Dim listagem As New List(Of String)
        Dim contador As Integer = 1
        Dim dataVerificada As Date
        Dim str_mes As String
        Dim str_hora As String()
        Dim linha As String = ""
        Dim areaAtuacao As String = ""
        Dim AgendaMarcaVariosAgendamentos As String = ""

        ' An empty name is only written to the debug output. The method continues, and the list
        ' stays empty unless an agenda has an empty name.
        If NomeAgenda = "" Then Debug.Print("Erro: Sem nome de agenda")

        ' este trecho está separando o nome da agenda para trabalhar. Pois, quando a agenda permite marcar várias consultas,
        ' é enviado o resumo das marcacoes para identificar na msg do user.
        If NomeAgenda.Contains(";") Then
            ' Only the text before the first ';' is used as the agenda name.
            Dim arrnomeAgenda As String() = NomeAgenda.Split(";")
            NomeAgenda = arrnomeAgenda(0)
        End If


        ' parte para verificar se a agenda permite marcar varios
        AgendaMarcaVariosAgendamentos = INIRead(DiretorioDadosPublico & "\agendas.ini", NomeAgenda, "BOTPermitirMarcarVariosAgendamentos").Trim
        If AgendaMarcaVariosAgendamentos = "0" Then
            ' dados holds the agenda, today, today plus seven months, the CPF, the phone and '1',
            ' in the order VerificaPacienteComAgendamentoPorPeriodo reads them.
            Dim dados() As String = {NomeAgenda, Now.ToString("dd/MM/yyyy"), Now.AddMonths(7).ToString("dd/MM/yyyy"), PacienteCPF, PacienteFone, "1"}
            Dim retorno As Boolean = VerificaPacienteComAgendamentoPorPeriodo(dados)
            If retorno Then
                temAgendamento = True
                Return Nothing
            End If
        End If

        For Each oAgenda In listaAgendas
            areaAtuacao = INIRead(DiretorioSistema & "\" & oAgenda.AgendaNome & ".ini", "Medicos", "AreaAtuacao").ToUpper.Trim
            If areaAtuacao <> "" AndAlso areaAtuacao IsNot Nothing Then
                ' For each agenda's area in turn, a ' - AREA' suffix (the form
                ' GetMedicosByConvenioEspecialidade appends) is stripped before comparing, so a
                ' chosen menu label can still match the plain agenda name.
                NomeAgenda = NomeAgenda.Replace(" - " & areaAtuacao, "").Trim
            End If
            If oAgenda.AgendaNome.ToUpper.Trim = NomeAgenda.ToUpper.Trim Then
                For Each data In oAgenda.ProximosHorarios
                    Dim mesAtual As String = Now.ToString
                    mesAtual = mesAtual.Substring(0, 2)
                    str_mes = data.Data.ToString("dd/MM/yyyy").Substring(0, 2)

                    ' A date is listed only when its first two characters in dd/MM/yyyy, the day,
                    ' differ from the first two characters of Now.ToString, whose layout depends
                    ' on the current culture.
                    If str_mes <> mesAtual Then
                        dataVerificada = data.Data
                        str_mes = data.Data.ToString("dd/MM/yyyy")
                        str_hora = data.HorasLivres.Trim.Split(";")


                        ' Only the first entry of HorasLivres split on ';' is shown. For
                        ' '08:00;08:30' the line ends in 'às 08:00h;'.
                        linha = contador.ToString() & "= " & data.getDiaNomeCurto() & " " & data.Data.ToString("dd/MM/yyyy") & " às " & str_hora(0) & "h;"
                        contador = contador + 1
                        listagem.Add(linha)

                    End If
                Next
                ' The first agenda with a matching name ends the search.
                Exit For
            End If

        Next

        Return listagem

    End Function
    ''' <summary>
    ''' Returns distinct 'plan;doctor;CBO' strings across all agendas, in agenda and plan order. The
    ''' same plan appears once for each doctor and CBO combination.
    ''' </summary>
    Public Shared Function GetListaTodosConveniosAgendaOnline() As List(Of String)
        Dim listaAgendas As List(Of AgOnlineResumido) = GetListaAgendasOnline()
        Dim oAgenda As AgOnlineResumido
        Dim listaAgendasOnline As New List(Of String)
        Dim oConvenio As AgOnlineConvenioANS
        Dim cont As Integer = 1
        For Each oAgenda In listaAgendas
            For Each oConvenio In oAgenda.Convenios
                Dim item As String = ""

                item = oConvenio.NomeConvenio & ";" & oAgenda.MedicoNome & ";" & oAgenda.MedicoEspecCodCBO.ToString
                If Not listaAgendasOnline.Contains(item) Then
                    listaAgendasOnline.Add(item)
                    cont = cont + 1
                End If
            Next
        Next

        Return listaAgendasOnline
    End Function
    ''' <summary>
    ''' Builds the numbered plan menu for one specialty. 'PARTICULAR' always comes first as
    ''' '1:PARTICULAR', followed once by each other plan name seen with that CBO, such as '2:PLANO
    ''' A'. A CBO of 0 returns Nothing, not an empty list.
    ''' </summary>
    Public Shared Function GetListaConveniosByEspecialidade(codCbo As Integer) As List(Of String)
        Dim listaAgendas As List(Of AgOnlineResumido) = GetListaAgendasOnline()
        Dim oAgenda As AgOnlineResumido
        Dim ListaDeAgOline As New List(Of KeyValuePair(Of Integer, String))
        Dim itemDeAgOnline As New KeyValuePair(Of Integer, String)
        Dim listaAgendasOnline As New List(Of String)
        Dim listString As New List(Of String)
        Dim cont As Integer = 1
        Dim chaveValor As String = ""
        Dim codCboGet As Integer
        Dim primeiraPosicao As Integer
        Dim ListaNomeConv As New List(Of String)
        If codCbo = Nothing Then
            Return Nothing
        Else
            ListaNomeConv = GetListaTodosConveniosAgendaOnline()
            codCboGet = codCbo
            ListaDeAgOline.Add(New KeyValuePair(Of Integer, String)(0, "PARTICULAR"))
            For Each oAgenda In listaAgendas
                If oAgenda.MedicoEspecCodCBO = codCbo Then
                    ' The full plan list is scanned again for every agenda with this CBO. The name
                    ' check below keeps each plan once, in the order it first appears in that
                    ' list.
                    For i = 0 To ListaNomeConv.Count - 1

                        Dim arrConv As String() = Split(ListaNomeConv(i), ";")
                        If arrConv IsNot Nothing Then
                            ' Matching uses only the CBO, so a plan that any doctor offers with
                            ' this specialty is listed.
                            If arrConv(2) = codCbo.ToString Then
                                primeiraPosicao = i
                                Dim nomeConve As String = arrConv(0)
                                ' 'PARTICULAR' found in the agendas is skipped, in any letter
                                ' case, because it is already the first entry.
                                If nomeConve.ToUpper.Trim = "PARTICULAR" Then
                                    Continue For
                                End If
                                If Not ListaDeAgOline.Exists(Function(x) x.Value = nomeConve) Then
                                    ' The key holds the plan's position in the full list, but only
                                    ' the value reaches the menu.
                                    ListaDeAgOline.Add(New KeyValuePair(Of Integer, String)(primeiraPosicao, nomeConve))
                                End If
                            End If
                        End If
                    Next
                End If

            Next
            For Each item In ListaDeAgOline
                chaveValor = cont.ToString() & ":" & item.Value.Trim
                listString.Add(chaveValor)
                cont = cont + 1
            Next

        End If
        Return listString
    End Function
    ''' <summary>
    ''' Looks up a plan code by exact name in the CONVENIO table, doubling quotes for the SQL
    ''' literal. When no row is found or its code is 0, the agendas' plan lists are searched with
    ''' trimmed, case-sensitive names. Exit For leaves only the inner loop, so a later agenda with a
    ''' match overrides an earlier one. No match anywhere gives 0.
    ''' </summary>
    Public Shared Function getCodConvenioByName(nomeConv As String) As Integer
        Dim sql As String = "select * from CONVENIO where NOMECONVENIO='@nomeConv'"

        Dim dt As DataTable = getDataTableFromSQL(sql.Replace("@nomeConv", If(nomeConv Is Nothing, nomeConv, nomeConv.Replace("'", "''"))))
        Dim retorno = 0
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            ' When several rows share the name, only the first row's CODCONVENIO is used.
            retorno = Convert.ToInt32(dt.Rows(0)("CODCONVENIO"))
        End If
        If retorno = 0 Then
            Dim listaAgendas As List(Of AgOnlineResumido) = GetListaAgendasOnline()
            Dim oAgenda As AgOnlineResumido
            For Each oAgenda In listaAgendas
                For Each oConvenio In oAgenda.Convenios
                    If oConvenio.NomeConvenio.Trim = nomeConv.Trim Then
                        retorno = oConvenio.CodDoctors
                        Exit For
                    End If
                Next
            Next
        End If
        Return retorno
    End Function

End Class
