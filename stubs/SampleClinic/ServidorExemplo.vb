' Stand-in for what the clinic's main server (DOCSERV) and its installation leave in the system folder:
' SERVIDOR.INF, DOCSERV's status file (record 1 laid out as 003's DocServ.TNet: date, time, the
' installation's serial number, version, the stations in use), and DOCTORS.CFG (record 1 laid out as
' 003's ConfiguracaoDoctors.TConfiguracaoSistema), each written with the program's own structure.
' The serial is the installation's, as DOCSERV writes it; no licence key or password is made.
Imports System.IO

Public Module ServidorExemplo

    Public Const NumeroSerie As String = "DO000001-0001/1"

    Public Sub Cria(ByVal PastaSistema As String, ByVal DataBase As Date)
        Dim Info As New DorreVex.DocServ.TNet
        ReDim Info.VetEstacoes(DorreVex.DocServ.Maximo - 1)
        Info.DataHoje = DataBase.ToString("dd/MM/yyyy")
        Info.Hora = "08:00:00"
        Info.NS = NumeroSerie
        Info.Versao = "5.0"
        Info.Modulos = ""
        Info.EstacoesAtivas = 1
        Info.nstations = 1
        Info.MaxStations = 5
        Info.CorrecaoEmAndamento = "N"
        Info.VersaoRevenda = "N"
        Info.UltimoIDEstacao = 1
        For i As Integer = 0 To Info.VetEstacoes.Length - 1
            Info.VetEstacoes(i) = New DorreVex.DocServ.TNetEstacao With {.Estacao = "", .Usuario = "", .HoraInicio = "", .GrupoUsuario = ""}
        Next
        Info.VetEstacoes(0) = New DorreVex.DocServ.TNetEstacao With {.Ativa = -1, .EmUso = -1, .Estacao = "RECEPC01", .Usuario = "RECEPCAO",
            .UsaLicenca = -1, .HoraInicio = "08:00", .GrupoUsuario = "ATENDENT"}
        Dim Arq As Integer = FreeFile()
        ' Binary: record 1 from the first byte, with no record length (Mono's Len leaves out VetEstacoes)
        FileOpen(Arq, Path.Combine(PastaSistema, "SERVIDOR.INF"), OpenMode.Binary, OpenAccess.Write, OpenShare.Shared)
        FilePut(Arq, Info, 1)
        FileClose(Arq)

        Dim Cfg As New DorreVex.ConfiguracaoDoctors
        With Cfg.Configuracao
            .NomeSistema = "Sistema da clinica de exemplo"
            .ApelidoSistema = "CLINICA"
            .VersaoSistema = "5.0"
            .DataInstalacao = DataBase.ToString("dd/MM/yy")
            .NomeCliente = "CLINICA DE EXEMPLO"
            .NumeroSerie = NumeroSerie
            .SenhaCriptografada = "N"
            .Demo = "N"
            .TipoCliente = "1"
            .DataUltimoLoginDorreVex = ""
            .L1Registro = "CLINICA DE EXEMPLO"
            .L2Registro = "SAO PAULO - SP"
        End With
        Cfg.SalvarConfiguracao(Path.Combine(PastaSistema, "DOCTORS.CFG"))
    End Sub

End Module
