Imports Xunit
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms

' Jobs of 006 on a sample clinic made by stubs/SampleClinic in a temp folder.
Public Class DoctorsOfficeUtilDataTests

    ' The clinic's folder, with the agenda DRSILVA booked at 08:30 and 09:00 on DiaConsulta and the next working day a holiday
    Private Shared Function NovaClinica(ByRef DiaConsulta As Date) As String
        ' Each test formats and compares dates as dd/MM/yyyy strings, so the thread's culture is
        ' set to pt-BR first to make the current culture use that day-month-year order; the
        ' setting stays on the thread after the function returns.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        ' The "N" format gives the Guid as 32 hex digits with no hyphens, so each test gets its
        ' own folder and can delete it without touching another test's clinic.
        Dim Pasta = IO.Path.Combine(IO.Path.GetTempPath(), "clinica_" & Guid.NewGuid.ToString("N"))
        SampleClinic.ClinicaExemplo.Cria(Pasta, Today)
        ' The booked day is handed back through the ByRef argument, while the function's result is
        ' the folder.
        DiaConsulta = SampleClinic.ClinicaExemplo.ProximoDiaUtil(Today)
        Return Pasta
    End Function

    ''' <summary>
    ''' Runs a full cycle on MENSAGENS through ClasseDataAccess: insert, read by id, filter, update,
    ''' delete and read all, then a delete on ESPERA.
    ''' </summary>
    <Fact>
    Public Sub DataAccessNasMensagens()
        Dim Dia As Date
        Dim Pasta = NovaClinica(Dia)
        ' DataBasePath is shared, so it must point at this clinic's DADOS folder before Init opens
        ' the table.
        ClasseDataAccess.DataBasePath = Pasta & "\DADOS"
        Dim da As New ClasseDataAccess
        ' The handler supplies the object that each row read is loaded into; without it the reads
        ' have no ClasseORMMensagens to fill.
        AddHandler da.CreateNewObject, Sub(ByRef Obj As Object) Obj = New ClasseORMMensagens
        Assert.True(da.Init(TabelasDoctors.enumTabelasDoctors.MENSAGENS), da.LastErrorDescription)

        Dim Nova As New ClasseORMMensagens With {.IDSeq = 2, .Destino = "DRSILVA", .Origem = "RECEPCAO", .Lida = "N", .Mensagem = "Retorno de Bruno Costa"}
        Assert.True(da.Insert(Nova))
        Dim Lida As New ClasseORMMensagens
        Assert.True(da.GetById(Lida, 2))
        Assert.Equal("Retorno de Bruno Costa", Lida.Mensagem)

        Dim NaoLidas As New Collection
        Assert.True(da.GetByFilter(NaoLidas, True, 0, "*", "", "LIDA='N'"))
        ' Two unread messages are expected: the sample clinic's message 1 and the new one. Marking
        ' message 2 read at the next step leaves one.
        Assert.Equal(2, NaoLidas.Count)
        Lida.Lida = "S"
        Assert.True(da.Update(Lida))
        NaoLidas = New Collection
        Assert.True(da.GetByFilter(NaoLidas, True, 0, "*", "", "LIDA='N'"))
        Assert.Equal(1, NaoLidas.Count)

        ' Message 2 is read again before Delete, so the object passed in matches the stored row.
        Assert.True(da.GetById(Lida, 2))
        Assert.True(da.Delete(Lida))
        Dim Todas As New Collection
        Assert.True(da.GetAll(Todas))
        ' After the delete, only the sample's message 1 is expected to remain.
        Assert.Equal({1}, Todas.Cast(Of ClasseORMMensagens).Select(Function(m) m.IDSeq))
        da.CloseTable()

        ' A table with a unique field (ESPERA, IDSeq): the first of the rows read is the one deleted
        Dim Fila As New ClasseDataAccess
        AddHandler Fila.CreateNewObject, Sub(ByRef Obj As Object) Obj = New ClasseORMEspera
        Assert.True(Fila.Init(TabelasDoctors.enumTabelasDoctors.Espera), Fila.LastErrorDescription)
        Dim Espera As New Collection
        Assert.True(Fila.GetAll(Espera))
        ' A VB Collection is 1-based, so Espera(1) is the first row GetAll returned. After it is
        ' deleted, only IDSeq 2 is expected to be left.
        Assert.True(Fila.Delete(Espera(1)))
        Espera = New Collection
        Assert.True(Fila.GetAll(Espera))
        Assert.Equal({2}, Espera.Cast(Of ClasseORMEspera).Select(Function(m) m.IDSeq))
        Fila.CloseTable()
        IO.Directory.Delete(Pasta, True)
    End Sub

    ' A surgical kit written through its layout keeps where it is used (UsadoOnde)
    <Fact>
    Public Sub KitCirurgicoGuardaUsadoOnde()
        Dim Arquivo = IO.Path.Combine(IO.Path.GetTempPath(), "kitcir_" & Guid.NewGuid.ToString("N") & ".dat")
        ' The Btrv calls return a status code, and the test expects 0 from each step.
        Assert.Equal(0, BtrvTableFile.BtrvFiles.CreateTable(Arquivo, TabelasDoctors.KitCirurgico))
        Dim Kit As New PribeVio.BtrvTable(Arquivo, TabelasDoctors.KitCirurgico)
        Assert.Equal(0, Kit.Open())
        ' AddNew starts an empty record. The three fields are set on it before Insert writes it.
        Kit.AddNew()
        Kit.FieldValue("CodKit") = 1
        Kit.FieldValue("CodItemEstoque") = 77
        Kit.FieldValue("UsadoOnde") = "C"
        Assert.Equal(0, Kit.Insert())
        Assert.Equal(0, Kit.MoveFirst())
        Assert.Equal("C", Kit.FieldValue("UsadoOnde"))
        Assert.Equal(77, Kit.FieldValue("CodItemEstoque"))
        Kit.Close()
        IO.File.Delete(Arquivo)
    End Sub

    ' A patient built from a row of a SELECT on PACIENTE, and its copy, keep the doctor's user name (NomeUsrMedico)
    <Fact>
    Public Sub PacienteDeUmaLinhaDoSelect()
        Dim Dia As Date
        Dim Pasta = NovaClinica(Dia)
        Dim Linhas As New DataTable
        Using Cn As New PribeVio.BtrvConnection()
            Cn.AddTable("PACIENTE", Pasta & "\DADOS\PACIENTE.DAT", TabelasDoctors.Pacientes)
            Cn.Open()
            ' VB needs Call to run a method on a New expression used as a statement. The adapter
            ' fills Linhas while the connection is still open inside the Using block.
            Call New PribeVio.BtrvDataAdapter("SELECT * FROM PACIENTE WHERE CODPACIENTE = 3", Cn).Fill(Linhas)
        End Using
        ' Single throws unless the SELECT on CODPACIENTE = 3 returned exactly one row.
        Dim Paciente = New ClasseORMPacientes().ConverteDataTableToList(Linhas).Single
        Assert.Equal("CARLA DIAS", Paciente.Nome.Trim)
        ' The patient is passed to the ClasseORMPacientes constructor, so the test checks that the
        ' copy keeps NomeUsrMedico.
        Assert.Equal("DRASOUZA", New ClasseORMPacientes(Paciente).NomeUsrMedico.Trim)
        IO.Directory.Delete(Pasta, True)
    End Sub

    ''' <summary>
    ''' Reduces the slots in a collection to their Hora strings, so the asserts can compare plain
    ''' times.
    ''' </summary>
    Private Shared Function Horas(ByVal Colecao As Collection) As List(Of String)
        Return Colecao.Cast(Of ClasseHorarioAgenda).Select(Function(h) h.Hora).ToList
    End Function

    ''' <summary>
    ''' Checks free slots on the booked day, on the holiday and on a blocked day. It then reserves
    ''' and blocks single times, and finally lists the online slots under two INI settings.
    ''' </summary>
    <Fact>
    Public Sub AgendaHorariosLivresReservaEBloqueio()
        Dim Dia As Date
        Dim Pasta = NovaClinica(Dia)
        ' The working day after the holiday has a special record that blocks it
        Dim Dia3 = SampleClinic.ClinicaExemplo.ProximoDiaUtil(SampleClinic.ClinicaExemplo.ProximoDiaUtil(Dia))
        Dim Cfg As New PribeVio.BtrvTable(Pasta & "\DADOS\CFGHORAR.DAT", TabelasDoctors.ConfiguraHorarioAg)
        Assert.Equal(0, Cfg.Open())
        Cfg.AddNew()
        Cfg.FieldValue("Agenda") = SampleClinic.ClinicaExemplo.AgendaMedico
        ' TipoPeriodo "D" marks a single-day record. Its Periodo holds the date as yyyyMMdd,
        ' unlike the dd/MM/yyyy strings the agenda calls take.
        Cfg.FieldValue("TipoPeriodo") = "D"
        Cfg.FieldValue("Periodo") = Dia3.ToString("yyyyMMdd")
        Cfg.FieldValue("BloquearAtendimento") = "S"
        Assert.Equal(0, Cfg.Insert())
        Cfg.Close()
        Dim Agenda As New ClasseAgendaMedica With {.DiretorioSistema = Pasta, .DiretorioDados = Pasta & "\DADOS"}
        Agenda.Init(SampleClinic.ClinicaExemplo.AgendaMedico, "RECEPCAO")
        Dim Data = Dia.ToString("dd/MM/yyyy")

        ' 08:30 and 09:00 are the sample's bookings, so they must be missing, while the unbooked
        ' 08:00 and 14:00 must be offered.
        Dim Livres = Horas(Agenda.ObterHorariosLivres(ClasseAgendaMedica.enumPreferenciaData.eDataNoDia, Data, ClasseAgendaMedica.enumPreferenciaHorario.eHorarioQualquerHorario, "", 1, 50, 30, 0))
        Assert.Contains("08:00", Livres)
        Assert.Contains("14:00", Livres)
        Assert.DoesNotContain("08:30", Livres)
        Assert.DoesNotContain("09:00", Livres)
        Dim Feriado = SampleClinic.ClinicaExemplo.ProximoDiaUtil(Dia).ToString("dd/MM/yyyy")
        Assert.Empty(Agenda.ObterHorariosLivres(ClasseAgendaMedica.enumPreferenciaData.eDataNoDia, Feriado, ClasseAgendaMedica.enumPreferenciaHorario.eHorarioQualquerHorario, "", 1, 50, 30, 0))
        ' The days of a period: the holiday, and the blocked day though the period's first day has no record
        Dim Dias = Agenda.ObterColecaoDiaAgenda(Data, Dia3.ToString("dd/MM/yyyy"))
        ' The collection is keyed by the dd/MM/yyyy string of each day.
        Assert.True(Dias(Feriado).Feriado)
        Assert.True(Dias(Dia3.ToString("dd/MM/yyyy")).DiaBloqueado)

        Assert.True(Agenda.ReservarHorario(Data, "10:00"))
        ' Reserving a slot that is already reserved returns False.
        Assert.False(Agenda.ReservarHorario(Data, "10:00"))
        Assert.True(Agenda.BloquearHorario(Data, "10:30"))
        Livres = Horas(Agenda.ObterHorariosLivres(ClasseAgendaMedica.enumPreferenciaData.eDataNoDia, Data, ClasseAgendaMedica.enumPreferenciaHorario.eHorarioQualquerHorario, "", 1, 50, 30, 0))
        Assert.DoesNotContain("10:00", Livres)
        Assert.DoesNotContain("10:30", Livres)
        Assert.Contains("11:00", Livres)

        ' Online: two morning and two afternoon slots a day (the INI's defaults), the holiday skipped
        Dim Online = Agenda.ObterHorariosLivresAgendaOnLine(ClasseAgendaMedica.enumPreferenciaData.eDataIniciandoNoDia, Data, ClasseAgendaMedica.enumPreferenciaHorario.eHorarioQualquerHorario, "", 2, 100, 10).Cast(Of ClasseHorarioAgenda).ToList
        ' Eight slots in all means four a day on two days, with the holiday in between skipped.
        Assert.Equal({"08:00", "09:30", "12:00", "14:00"}, Online.Where(Function(h) h.Data = Data).Select(Function(h) h.Hora))
        Assert.DoesNotContain(Online, Function(h) h.Data = Feriado)
        Assert.Equal(8, Online.Count)
        ' Online at fixed times with no day limit: two a day until the agenda's 20
        Dim Ini = IO.Path.Combine(Pasta, SampleClinic.ClinicaExemplo.AgendaMedico & ".ini")
        ' The Replace both switches the mode and adds the fixed times on the next line, so both
        ' end up in the same section.
        IO.File.WriteAllText(Ini, IO.File.ReadAllText(Ini).Replace("PermiteAgendamentoOnLine=1", "PermiteAgendamentoOnLine=2" & vbCrLf & "AgendaOnLineHorariosGeral=08:00,14:00"))
        ' The INI was changed on disk, so the settings are loaded again before the next query.
        ' That query passes no count arguments.
        Agenda.CarregaConfiguracoesAgenda()
        Assert.Equal(20, Agenda.ObterHorariosLivresAgendaOnLine(ClasseAgendaMedica.enumPreferenciaData.eDataIniciandoNoDia, Data).Count)
        ' Finalizar runs before the folder holding the agenda's files is deleted.
        Agenda.Finalizar()
        IO.Directory.Delete(Pasta, True)
    End Sub

    ' An agenda hidden from all (AgendaParticular=6) is listed only for its owner and a super user:
    ' RECEPCAO is one; DRASOUZA is not, nor is a user missing from USUARIOS.INF
    <Fact>
    Public Sub AgendasDoUsuario_SoSuperUsuarioVeAgendaOculta()
        Dim Dia As Date
        Dim Pasta = NovaClinica(Dia)
        Dim Ini = IO.Path.Combine(Pasta, SampleClinic.ClinicaExemplo.AgendaMedico & ".ini")
        ' The setting goes right after the [Agenda] header, so it lands in that section.
        IO.File.WriteAllText(Ini, IO.File.ReadAllText(Ini).Replace("[Agenda]", "[Agenda]" & vbCrLf & "AgendaParticular=6"))
        ' Each case pairs a user name with whether DRSILVA is expected in that user's list. A new
        ' agenda is made per user because Init takes the user.
        For Each Caso In {("RECEPCAO", True), ("DRASOUZA", False), ("VISITANTE", False)}
            Dim Agenda As New ClasseAgendaMedica With {.DiretorioSistema = Pasta, .DiretorioDados = Pasta & "\DADOS"}
            Agenda.Init(SampleClinic.ClinicaExemplo.AgendaMedico, Caso.Item1)
            Assert.Equal(Caso.Item2, Agenda.ObterColecaoAgendas().Cast(Of String).Contains("DRSILVA", StringComparer.OrdinalIgnoreCase))
            Agenda.Finalizar()
        Next
        ' Opened without an agenda, the list still tells doctor agendas from general ones
        Dim SemAgenda As New ClasseAgendaMedica With {.DiretorioSistema = Pasta, .DiretorioDados = Pasta & "\DADOS"}
        ' The empty string opens the object with no agenda selected.
        SemAgenda.Init("", "RECEPCAO")
        Assert.Contains("DRSILVA", SemAgenda.ObterColecaoAgendas(ClasseAgendaMedica.enumFlagsObterAgendas.eFlagsObterAgendasMedicos).Cast(Of String), StringComparer.OrdinalIgnoreCase)
        SemAgenda.Finalizar()
        IO.Directory.Delete(Pasta, True)
    End Sub

    ''' <summary>
    ''' Reads USUARIOS.INF directly through UsuariosBase, then through the shared Geral state that
    ''' InicializaSistema sets up.
    ''' </summary>
    <Fact>
    Public Sub UsuariosDoSistema()
        Dim Dia As Date
        Dim Pasta = NovaClinica(Dia)
        Dim Base As New UsuariosBase(IO.Path.Combine(Pasta, "USUARIOS.INF"))
        Base.CarregaUsuarios()
        ' The lookup with "drsilva" is expected to find DRSILVA, so the index ignores case.
        Assert.True(Base("drsilva").Medico)
        Assert.True(Base("RECEPCAO").SuperUsuario)
        Assert.False(Base("RECEPCAO").Medico)

        Geral.InicializaSistema(Pasta)
        ' The users are expected in this exact order.
        Assert.Equal({"DRSILVA", "DRASOUZA", "RECEPCAO"}, Geral.Usuarios.Select(Function(u) u.NomeUsuario))
        Dim Medico = Geral.ObtemUsuario("drsilva")
        Assert.Equal("Joao da Silva", Medico.NomeCompleto)
        Assert.Equal(1, Medico.CodMedico)
        Assert.Equal("Cardiologista", Medico.NomeEspecialidade)
        ' FinalizaSistema closes the shared state opened by InicializaSistema before the folder is
        ' removed.
        Geral.FinalizaSistema()
        IO.Directory.Delete(Pasta, True)
    End Sub
End Class
