Imports Xunit
Imports SampleClinic.ClinicaExemplo

' The agenda tasks (AGENDA_MEDICA, LISTAESPERA, INFOAGENDAONLINE) through the form's own dispatch on
' the sample clinic: agenda DRSILVA has ANA PEREIRA at 08:30 and BRUNO COSTA at 09:00 on Dia1, Dia1's
' next working day is a holiday and the working day after it (Dia3) is free. The tests here write only
' on Dia3 and only at their own hours.
<Collection("DorreVex")>
Public Class DorreVexAgendaTests
    Private ReadOnly Clinica As DorreVexClinica
    Private ReadOnly Dia1 As Date = ProximoDiaUtil(Today)
    Private ReadOnly Feriado As Date = ProximoDiaUtil(Dia1)
    Private ReadOnly Dia3 As String = ProximoDiaUtil(Feriado).ToString("dd/MM/yyyy")

    Public Sub New(ByVal Clinica As DorreVexClinica)
        Me.Clinica = Clinica
        ' Principal.Main keeps its main form here; the diary lines of a cancellation read its version.
        DorreVex.Principal.formPrincipal = Clinica.Form
        ' The form makes the list of online reservations when it logs in to the cloud service; these
        ' tests run without one.
        If DorreVex.Principal.listReservas Is Nothing Then DorreVex.Principal.listReservas = New Dictionary(Of String, DorreVex.CALROLIA.Model.mdlAgendaMedica)
    End Sub

    Private Function Agenda(ByVal Comando As String, ByVal Parametros As String) As String
        Return Clinica.ExecutarTexto("AGENDA_MEDICA", Comando, Parametros, "RECEPCAO")
    End Function

    ''' <summary>The row of DRSILVA's agenda on Dia3 at Hora, or Nothing.</summary>
    Private Function Linha(ByVal Hora As String) As DataRow
        Dim Dt As New DataTable
        Clinica.NaVezDaTarefa(Function() New PribeVio.BtrvDataAdapter("SELECT * FROM AGENDA_DRSILVA WHERE DATA='" & Dia3 & "' AND HORA='" & Hora & "'", DorreVex.Principal.Cn).Fill(Dt))
        Return If(Dt.Rows.Count = 0, Nothing, Dt.Rows(0))
    End Function

    ' Online booking: a slot is reserved (and cannot be reserved twice), the reservation renewed,
    ' booked for the patient found by CPF and birth date with the insurer of the ANS code sent, then
    ' cancelled.
    <Fact>
    Public Sub Reserva_Renova_Agenda_Cancela()
        Dim Reserva As String = Agenda("RESERVAR_HORARIO", "WEB;x;DRSILVA;" & Dia3 & ";10:00")
        Assert.StartsWith("sucesso;", Reserva)
        Dim Cod As String = Reserva.Split(";"c)(1)
        Assert.Contains("DRA_8101", Agenda("RESERVAR_HORARIO", "WEB;x;DRSILVA;" & Dia3 & ";10:00"))
        Assert.StartsWith("erro;", Agenda("RESERVAR_HORARIO", "WEB"))
        Assert.Equal("sucesso;Horário renovado com sucesso", Agenda("RENOVAR_RESERVA", "WEB;x;DRSILVA;" & Dia3 & ";10:00;" & Cod))
        ' The renewed reservation's clock restarts now, for the sweep of abandoned reservations
        Assert.Equal(Today, DorreVex.Principal.listReservas("DRSILVA_" & Cod).getDataHoraUltimaAlteracao.Date)
        ' Its date (dd/MM/yyyy) in year/month/day order
        Assert.Equal(ProximoDiaUtil(Feriado).ToString("yyyy/MM/dd"), DorreVex.Principal.listReservas("DRSILVA_" & Cod).getDataInvertida)
        Assert.Contains("DRA_8103", Agenda("RENOVAR_RESERVA", "WEB;x;DRSILVA;" & Dia3 & ";10:00;9999"))

        Assert.Equal("sucesso;Horário agendado com sucesso",
                     Agenda("AGENDAR_HORARIO", "WEB;x;DRSILVA;" & Dia3 & ";10:00;123.456.789-09;Ana P;11999990001;;ana@exemplo.com;15/03/1980;123456;" & Cod & ";0;1"))
        Dim Row As DataRow = Linha("10:00")
        Assert.Equal({Cod, "ANA PEREIRA", "1", "2"}, {Row("CODAGENDAMENTO").ToString, Row("NOMEPACIENTE").ToString, Row("CODPACIENTE").ToString, Row("CONVENIO").ToString})
        ' Ana's CPF sent for her child, born on another date: the booking is tied to no patient
        Dim Cod2 As String = Agenda("RESERVAR_HORARIO", "WEB;x;DRSILVA;" & Dia3 & ";10:30").Split(";"c)(1)
        Agenda("AGENDAR_HORARIO", "WEB;x;DRSILVA;" & Dia3 & ";10:30;123.456.789-09;Lia Pereira;11999990001;;;20/05/2015;123456;" & Cod2 & ";0;1")
        Assert.Equal({"LIA PEREIRA", "0"}, {Linha("10:30")("NOMEPACIENTE").ToString, Linha("10:30")("CODPACIENTE").ToString})

        Assert.Equal("sucesso;Horário excluído com sucesso", Agenda("EXCLUIR_AGENDAMENTO", "RECEPCAO;x;DRSILVA;" & Dia3 & ";10:00;" & Cod))
        Assert.Null(Linha("10:00"))
        Assert.Equal("erro;DRA_8103 - Agendamento não encontrado", Agenda("EXCLUIR_AGENDAMENTO", "RECEPCAO;x;DRSILVA;" & Dia3 & ";10:00;" & Cod))
    End Sub

    ' A booking from the app is moved to another hour of the same agenda and its status changed.
    <Fact>
    Public Sub AgendaMeuDoc_Remarca_AlteraStatus()
        Assert.Equal("sucesso;Horario agendado com sucesso",
                     Agenda("AGENDAR_HORARIO_MEUDOC", "APP;x;DRSILVA;" & Dia3 & ";11:00;;Bruno Costa;11999990002;;b@x.com;;1;0;2;CONSULTA;pelo app;"))
        Dim Cod As String = Linha("11:00")("CODAGENDAMENTO").ToString
        Assert.Equal("1", Agenda("REMARCAR_AGENDAMENTO", "RECEPCAO;x;DRSILVA;" & Dia3 & ";11:00;" & Cod & ";" & Dia3 & ";15:00;S"))
        Assert.Null(Linha("11:00"))
        Assert.Equal("BRUNO COSTA", Linha("15:00")("NOMEPACIENTE"))

        Assert.Equal("sucesso;Registro alterado com sucesso", Agenda("ALTERAR_STATUS", "RECEPCAO;RECEPCAO;DRSILVA;" & Cod & ";C"))
        Assert.Equal("C", Linha("15:00")("EFETIVADA"))
        Assert.Contains("DRA_8103", Agenda("ALTERAR_STATUS", "RECEPCAO;RECEPCAO;DRSILVA;abc;C"))
    End Sub

    ' Blocking free hours, turning a reservation into a block (never a patient's booking) and unblocking.
    <Fact>
    Public Sub Bloqueia_Desbloqueia()
        Assert.Equal("2", Agenda("BLOQUEAR_HORARIO", "RECEPCAO;x;DRSILVA;" & Dia3 & ";16:00,16:30"))
        Assert.DoesNotContain("16:30", Agenda("GET_HORA_LIVRE_DIA", "X;DRSILVA;" & Dia3 & ";" & Dia3))
        Assert.Equal("True", Agenda("REMOVER_BLOQUEIO", "RECEPCAO;x;DRSILVA;" & Dia3 & ";16:30;" & Linha("16:30")("CODAGENDAMENTO").ToString))
        Assert.Null(Linha("16:30"))

        Dim Cod As String = Agenda("RESERVAR_HORARIO", "WEB;x;DRSILVA;" & Dia3 & ";17:00").Split(";"c)(1)
        Assert.Equal("1", Agenda("BLOQUEAR_HORARIO_AGENDADO", "RECEPCAO;x;DRSILVA;" & Dia3 & ";17:00;" & Cod))
        Assert.Contains("NÃO DISPONÍVEL", Linha("17:00")("NOMEPACIENTE").ToString)
        Assert.Equal("0", Agenda("BLOQUEAR_HORARIO_AGENDADO", "RECEPCAO;x;DRSILVA;" & Dia1.ToString("dd/MM/yyyy") & ";08:30;1"))
    End Sub

    ' The day grid lists bookings and free hours; free hours leave the booked ones out; the online
    ' agendas skip the holiday; a special day's repeated hour holds a booking in each of its rows.
    <Fact>
    Public Sub Grade_HorasLivres_AgendasOnline()
        Dim D1 As String = Dia1.ToString("dd/MM/yyyy")
        Dim Grade As String = Agenda("GET_AGENDA_DIA", "X;DRSILVA;" & D1 & ";1")
        Assert.Contains("|08:30|ANA PEREIRA|", Grade)
        Assert.Contains("|08:00|", Grade)
        Dim Livres As String = Agenda("GET_HORA_LIVRE_DIA", "X;DRSILVA;" & D1 & ";" & D1)
        Assert.StartsWith("[""08:00;", Livres)
        Assert.DoesNotContain("08:30", Livres)

        Dim Online As String = Agenda("GET_AGENDAS_ONLINE", "RECEPCAO;x;" & Today.ToString("dd/MM/yyyy"))
        Assert.Contains("""AgendaNome"":""DRSILVA""", Online)
        Assert.Contains("""Data"":""" & Dia1.ToString("yyyy-MM-dd") & "T00:00:00"",""HorasLivres"":""08:00;", Online)
        Assert.DoesNotContain(Feriado.ToString("yyyy-MM-dd"), Online)
        Assert.Contains("""AgendaNome"":""DRSILVA""", Agenda("GET_AGENDAS_ONLINE_UNICA", "RECEPCAO;x;" & Today.ToString("dd/MM/yyyy") & ";DRSILVA"))

        ' A booking off the grid (14:10) does not take the next slot from the booking made there
        Agenda("AGENDAR_HORARIO_MEUDOC", "APP;x;DRSILVA;" & Dia3 & ";14:10;;Davi Lima;11999990005;;;;1;0;0;CONSULTA;;")
        Agenda("AGENDAR_HORARIO_MEUDOC", "APP;x;DRSILVA;" & Dia3 & ";14:30;;Eva Rocha;11999990006;;;;1;0;0;CONSULTA;;")
        Grade = Agenda("GET_AGENDA_DIA", "X;DRSILVA;" & Dia3 & ";1")
        Assert.Contains("|14:30|EVA ROCHA|", Grade)
        Assert.DoesNotContain("|14:30||", Grade)

        ' On a special day of two patients an hour, the second booking at 17:30 takes the hour's
        ' second row and leaves the first booking in its own
        Clinica.Comando("insert into CONFIGURAHORARIOAG (CodConfigHorario,Agenda,TipoPeriodo,Periodo,FaixaHorarioAtend,NumRepeticaoHorarios,BloquearAtendimento) values (1,'DRSILVA','D','" &
                        Date.ParseExact(Dia3, "dd/MM/yyyy", Nothing).ToString("yyyyMMdd") & "','08:00|12:00|00:30,14:00|18:00|00:30,19:00|23:00|00:30',2,'N')")
        Try
            Agenda("AGENDAR_HORARIO_MEUDOC", "APP;x;DRSILVA;" & Dia3 & ";17:30;;Davi Lima;11999990005;;;;1;0;0;CONSULTA;;")
            Agenda("AGENDAR_HORARIO_MEUDOC", "APP;x;DRSILVA;" & Dia3 & ";17:30;;Eva Rocha;11999990006;;;;1;0;0;CONSULTA;;")
            Grade = Agenda("GET_AGENDA_DIA", "X;DRSILVA;" & Dia3 & ";1")
            Assert.Contains("|17:30|DAVI LIMA|", Grade)
            Assert.Contains("|17:30|EVA ROCHA|", Grade)
        Finally
            Clinica.Comando("delete from CONFIGURAHORARIOAG where CodConfigHorario=1")
        End Try
    End Sub

    ' SMS lists of a day (one date or a range), an appointment's data and its confirmation by the
    ' patient's answer, which counts once.
    <Fact>
    Public Sub Sms_Listas_Confirmacao()
        Dim D1 As String = Dia1.ToString("dd/MM/yyyy")
        Dim Lista As String = Agenda("AGENDAMENTOS_SMS", "RECEPCAO;x;DRSILVA;" & D1 & ";")
        Assert.Contains("|08:30|ANA PEREIRA|", Lista)
        Assert.Contains("|09:00|BRUNO COSTA|", Lista)
        Assert.Contains("Parâmetro 'Agendas' chegou vazio", Agenda("AGENDAMENTOS_SMS", "RECEPCAO;x;;" & D1 & ";"))
        Assert.Contains("Parâmetro 'Datas_Inicial_Final' chegou vazio", Agenda("AGENDAMENTOS_SMS", "RECEPCAO;x;DRSILVA;;"))
        Assert.Contains("|BRUNO COSTA|", Agenda("GET_DADOS_AGENDAMENTO_SMS", "RECEPCAO;x;DRSILVA;2"))
        Assert.Contains("DRA_8103", Agenda("GET_DADOS_AGENDAMENTO_SMS", "RECEPCAO;x;DRSILVA;abc"))

        Agenda("AGENDAR_HORARIO_MEUDOC", "APP;x;DRSILVA;" & Dia3 & ";09:00;;Carla Dias;11999990003;;;;1;0;3;CONSULTA;;")
        Dim Cod As String = Linha("09:00")("CODAGENDAMENTO").ToString
        Assert.Contains("|CARLA DIAS|", Agenda("SET_CONFIRMA_AGENDAMENTO_SMS", "RECEPCAO;RESPOSTASMS;DRSILVA;" & Cod))
        Assert.Equal({"S", "SMS"}, {Linha("09:00")("PACIENTECONFIRMADO").ToString, Linha("09:00")("USRCONFIRMACAO").ToString})
        Assert.Contains("erro:Agendamento ja foi confirmado", Agenda("SET_CONFIRMA_AGENDAMENTO_SMS", "RECEPCAO;RESPOSTASMS;DRSILVA;" & Cod))
        Assert.Null(Clinica.Executar("AGENDA_MEDICA", "MARCAR_SMSENVIADOS", "RECEPCAO;x"))
        Assert.Equal("", Agenda("COMANDO_INEXISTENTE", "RECEPCAO"))
    End Sub

    ' Today's waiting list, of one doctor or of all, with the patients' birth dates.
    <Fact>
    Public Sub ListaEspera_PorMedico()
        Dim Lista As String = Clinica.ExecutarTexto("LISTAESPERA", "LISTA_POR_MEDICO", "RECEPCAO;x;DRSILVA")
        Assert.Contains("|ANA PEREIRA|", Lista)
        Assert.Contains("|15/03/1980|", Lista)
        ' A pipe inside a text value goes escaped as <PI>, so the row keeps its fields
        Clinica.Comando("update PACIENTE set Profissao='Professora|Aposentada' where CodPaciente=1")
        Assert.Contains("|15/03/1980|Professora<PI>Aposentada|", Clinica.ExecutarTexto("LISTAESPERA", "LISTA_POR_MEDICO", "RECEPCAO;x;DRSILVA"))
        Clinica.Comando("update PACIENTE set Profissao='' where CodPaciente=1")
        Assert.Contains("|BRUNO COSTA|", Clinica.ExecutarTexto("LISTAESPERA", "LISTA_POR_MEDICO", "RECEPCAO;x"))
        Assert.DoesNotContain("ANA PEREIRA", Clinica.ExecutarTexto("LISTAESPERA", "LISTA_POR_MEDICO", "RECEPCAO;x;DRASOUZA"))
        Assert.Equal("Index was outside the bounds of the array.", Clinica.ExecutarTexto("LISTAESPERA", "LISTA_POR_MEDICO", "RECEPCAO"))
        Assert.Null(Clinica.Executar("LISTAESPERA", "OBTEM_POR_CODESPERA", "1"))
    End Sub

    ' The online agenda's details are saved to AGENDAS.INI and read back, with the user's photo.
    <Fact>
    Public Sub InfoAgendaOnline_GravaELe()
        Assert.Equal("Sucesso", Clinica.ExecutarTexto("INFOAGENDAONLINE", "SET_INFORMACOES_AGENDA",
            "DRASOUZA;{""NomeAgenda"":""Dra Souza Online"",""Logradouro_END"":""Rua A"",""Numero_END"":""10"",""Fone"":""1133334444"",""Celular"":""11999998888"",""PermissoesTpAtend"":""S,N,S""}"))
        Dim Info As String = Clinica.ExecutarTexto("INFOAGENDAONLINE", "GET_INFORMACOES_AGENDA", "DRASOUZA")
        Assert.Contains("""NomeAgenda"":""Dra Souza Online"",""Logradouro_END"":""Rua A"",""Numero_END"":""10""", Info)
        Assert.Contains("""Fone"":""1133334444"",""Celular"":""11999998888"",""PermissoesTpAtend"":""S,N,S""", Info)
        ' Texts that hold a ';' are saved whole
        Assert.Equal("Sucesso", Clinica.ExecutarTexto("INFOAGENDAONLINE", "SET_INFORMACOES_AGENDA",
            "DRASOUZA;{""NomeAgenda"":""Dra Souza Online"",""Logradouro_END"":""Rua A"",""Numero_END"":""10"",""Complemento_END"":""Sala 2; bloco B"",""Fone"":""1133334444"",""Celular"":""11999998888"",""PermissoesTpAtend"":""S,N,S"",""TextoAdicional"":""Traga exames; chegue cedo""}"))
        Info = Clinica.ExecutarTexto("INFOAGENDAONLINE", "GET_INFORMACOES_AGENDA", "DRASOUZA")
        Assert.Contains("""Complemento_END"":""Sala 2; bloco B""", Info)
        Assert.Contains("""TextoAdicional"":""Traga exames; chegue cedo""", Info)
        Assert.Equal("ERRO: Falta de parametros", Clinica.ExecutarTexto("INFOAGENDAONLINE", "SET_INFORMACOES_AGENDA", "DRASOUZA"))
        ' User 1's person record has a photo (a PNG in DADOS\IMAGENS)
        Assert.Contains("""Foto"":""iVBORw0KGgo", Clinica.ExecutarTexto("INFOAGENDAONLINE", "GET_INFORMACOES_AGENDA", "1"))
        ' A new photo for user 1, sent twice under a name with a quote: the second replaces the first
        Dim Foto As String = "1;{""NomeAgenda"":""Dra Souza Online"",""FotoAlterada"":true,""NomeFoto"":""foto d'avila.jpg"",""Foto"":""iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAYAAAAfFcSJAAAADUlEQVR42mNk+M9QDwADhgGAWjR9awAAAABJRU5ErkJggg==""}"
        Assert.Equal("Sucesso", Clinica.ExecutarTexto("INFOAGENDAONLINE", "SET_INFORMACOES_AGENDA", Foto))
        Assert.Equal("Sucesso", Clinica.ExecutarTexto("INFOAGENDAONLINE", "SET_INFORMACOES_AGENDA", Foto))
        Assert.Single(Clinica.Linhas("select NomeArquivo from IMAGENS").Rows.Cast(Of DataRow).Where(Function(r) r(0).ToString.Trim = "foto d'avila.jpg"))
        Dim FotoDe = Function(Usuario As String) CStr(Newtonsoft.Json.Linq.JObject.Parse(Clinica.ExecutarTexto("INFOAGENDAONLINE", "GET_INFORMACOES_AGENDA", Usuario))("Foto"))
        Dim Foto1 As String = FotoDe("1")
        Dim Outra As String = Foto.Replace("YAAAAfFcSJAAAADUlEQVR42mNk+M9QDwADhgGAWjR9aw", "AAAAA6fptVAAAACklEQVR4nGP4DwABAQEAsTj2FA")
        ' User 2 sends another picture under the same name: it is kept apart, user 1's photo stays as it was
        Clinica.Comando("insert into DETALHEPESSOAS (CodDetalhePessoa,Foto) values (2,0)")
        Clinica.Comando("insert into USUARIODOCTORS (CodUsuario,Codigo,Nome,Ativo,CodDetalhePessoa) values (2,'2','MARIA SOUZA',1,2)")
        Assert.Equal("Sucesso", Clinica.ExecutarTexto("INFOAGENDAONLINE", "SET_INFORMACOES_AGENDA", Outra.Replace("1;", "2;")))
        Assert.Equal(Foto1, FotoDe("1"))
        Assert.NotEqual(Foto1, FotoDe("2"))
        ' A photo that cannot be stored (an agenda that is no user) is reported, not taken as saved
        Assert.Equal("ERRO", Clinica.ExecutarTexto("INFOAGENDAONLINE", "SET_INFORMACOES_AGENDA", "DRASOUZA" & Foto.Substring(1)))
        ' A photo named without an extension is stored (under a generated name)
        Assert.Equal("Sucesso", Clinica.ExecutarTexto("INFOAGENDAONLINE", "SET_INFORMACOES_AGENDA", Outra.Replace("foto d'avila.jpg", "retrato")))
        Assert.NotEqual(Foto1, FotoDe("1"))
    End Sub
End Class
