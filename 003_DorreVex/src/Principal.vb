' Starts the remote-access server and tears it down when it stops. Main first reads command-line
' switches, which set debug and messaging flags, the service URL, a password and the system
' folder. It then shows a splash and polls DocServ for the system serial, chooses the serial NS
' and decides whether automatic update checks run. It copies all of this into the shared Globals,
' builds the main form and runs a message loop with no form. After the loop ends it applies the
' start-with-Windows setting, closes the form and disposes the shared connection Cn.
Imports System.IO
Imports Microsoft.Win32
Imports PribeVio
Imports DoctorsOffice.Util.Orms
Imports Newtonsoft.Json
Imports ZenleTro
Imports System.Windows.Forms

Imports DorreVex.CALROLIA.DAL
Imports DorreVex.CALROLIA.Model
Imports System.Threading

Public Class Principal

    Public Shared Cn As New BtrvConnection
    Public Shared formPrincipal As frmUsuarioRemoteServer
    ''' <summary>
    ''' Read only by InicializacaoAutomatica, which runs after the message loop ends, so whatever
    ''' value other code leaves here at that moment is what gets persisted; left at False, the Run
    ''' entry is removed and the INI gets "0".
    ''' </summary>
    Public Shared InicializandoAutomatico As Boolean = False
    Public Shared DiretorioSistema As String = ""
    Public Shared NSSistema As String

    ''' <summary>
    ''' Cache for getTipoAtendimentoByTipoWeb, filled from the TipoAtendimento table on the first
    ''' call that finds it empty.
    ''' </summary>
    Public Shared listaTiposAtendimentos As New List(Of ClasseORMTipoAtendimento)

    ''' <summary>
    ''' Unico numero de serie utilizado no sistema
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared NS As String

    Public Shared listReservas As Dictionary(Of String, mdlAgendaMedica)
    Public Shared Cliente As ServicosDoctors.ClasseCliente


    ''' <summary>
    ''' Processes are matched by name, so the current process is always in the array; a length above
    ''' 1 means at least one other copy with the same executable name is running.
    ''' </summary>
    Private Shared Function VerificaOutrasInstancias() As Boolean

        Dim currentProcID As Long = Process.GetCurrentProcess().Id()
        Dim procs() As Process = Diagnostics.Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName)
        If procs.Length > 1 Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' A UNC path such as "\\server\share" is reported as Network without enumerating drives.
    ''' Otherwise the first drive whose root (for example "C:\") prefixes the path, ignoring case,
    ''' decides the type.
    ''' </summary>
    Private Shared Function GetDriveType(ByVal Drive As String) As IO.DriveType

        If Drive.StartsWith("\\") Then Return IO.DriveType.Network

        Try
            Dim Drives() As IO.DriveInfo = IO.DriveInfo.GetDrives
            For Each DI As IO.DriveInfo In Drives
                If Drive.StartsWith(DI.Name, StringComparison.OrdinalIgnoreCase) Then Return DI.DriveType
            Next
        Catch
            'Exceções...
        End Try

        ' Also returned for a path that no drive root prefixes, or when enumeration throws; Main
        ' only tests for Network, so Unknown counts as local and leaves update checks on.
        Return IO.DriveType.Unknown

    End Function

    ''' <summary>
    ''' Manipula a execução deste servidor no boot do sistema no Windows
    ''' </summary>
    Private Shared Sub InicializacaoAutomatica()

        Dim regKey As RegistryKey = Nothing

        ' Needs write access to the machine-wide Run key; any failure, including a denied open,
        ' ends in the warning box. In both branches the INI value is written before the registry
        ' change, so it can be updated even when the registry write then fails.
        Try
            regKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
            Try
                If InicializandoAutomatico Then
                    UIni.INIWrite(Principal.DiretorioSistema & "\DOCTORS.INI", "Servidor", "IniciarDorreVexAutomatico", "-1")
                    ' Builds the executable path from the startup folder with any trailing
                    ' backslash removed, e.g. "C:\App\" gives "C:\App\DORREVEX.EXE".
                    regKey.SetValue("DoctorsDorreVex", Application.StartupPath.TrimEnd("\") & "\DORREVEX.EXE")
                Else
                    UIni.INIWrite(Principal.DiretorioSistema & "\DOCTORS.INI", "Servidor", "IniciarDorreVexAutomatico", "0")
                    ' Passing False makes DeleteValue do nothing when the value is absent, so
                    ' turning the option off twice does not raise.
                    If regKey IsNot Nothing Then regKey.DeleteValue("DoctorsDorreVex", False)
                End If
            Finally
                If regKey IsNot Nothing Then regKey.Close()
            End Try
        Catch ex As Exception
            MsgBox("Não foi possível configurar a inicialização automática do DorreVex com o Windows: " & ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    <STAThread>
    Public Shared Sub Main()

        ' The culture is fixed on the UI thread before anything below parses or formats dates and
        ' numbers.
        Globals.BrCultureInfo = Globals.GetCultureInfo()
        Threading.Thread.CurrentThread.CurrentCulture = Globals.BrCultureInfo
        Threading.Thread.CurrentThread.CurrentUICulture = Globals.BrCultureInfo

        Dim cfgDoctors As New ConfiguracaoDoctors

        'Senha de liberação do sistema
        Dim Pwd As String = ""
        Dim urlWSDoctors As String = "https://beta.service.example/dorrevex/servicos.asmx"
        Dim urlWSCalroliaDefault As String = "http://service.example/dorrevex/servicos.asmx"

        'Reinicia o servidor...
        Dim isReiniciar As Boolean = False

        Dim atualizacoesAutomaticas As String
        Dim checkUpdateDoctorsBooleano As Boolean
        Dim statusServico As Boolean = False
        Dim timeoutCount As Integer = 0

        Globals.IsModoDebug = False
        Globals.SMSDesativado = False
        Globals.WPPDesativado = False
        Globals.PesquisaDesativado = False
        Globals.SMSModoLog = False

        Application.EnableVisualStyles()

        Dim splash As frmSplash


        'Reinica o servidor
        For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
            ' Matching is a case-sensitive substring test, so any argument containing "/restart"
            ' counts; when it is present the duplicate-instance prompt below is skipped.
            If Not My.Application.CommandLineArgs(i).IndexOf("/restart") = -1 Then
                isReiniciar = True
                Exit For
            End If
        Next

        If Not isReiniciar Then
            If VerificaOutrasInstancias() Then
                If MsgBox("Já existe outra cópia do DorreVex rodando neste computador, que pode ser acessada através do ícone na bandeja do Windows. " & _
                          "Deseja realmente abrir uma nova cópia ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Application.Exit()
                    Exit Sub
                End If
            End If
        End If

        'Modo debug
        For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
            ' Only the all-upper or all-lower spelling is recognised; a mixed form such as
            ' "/Debug" is not.
            If Not My.Application.CommandLineArgs(i).IndexOf("/DEBUG") = -1 Or Not My.Application.CommandLineArgs(i).IndexOf("/debug") = -1 Then
                Globals.IsModoDebug = True
                Exit For
            End If
        Next

        'SERVIDOR LOCAL OPCIONAL
        For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
            ' Detected ignoring case; the URL is the text between the first and second "=" of that
            ' argument.
            If Not My.Application.CommandLineArgs(i).ToLower.IndexOf("/url=") = -1 Then
                Dim arr As String() = My.Application.CommandLineArgs(i).Split("="c)
                urlWSCalroliaDefault = arr(1)
                Exit For
            End If
        Next

        'SERVIDOR BETA
        For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
            ' Precedence follows loop order: /url= is applied first, /ALPHA or /BETA overrides it,
            ' and /LOCALHOST below overrides both.
            If Not My.Application.CommandLineArgs(i).ToUpper.IndexOf("/ALPHA") = -1 Or Not My.Application.CommandLineArgs(i).ToUpper.IndexOf("/BETA") = -1 Then
                urlWSCalroliaDefault = urlWSDoctors
                Exit For
            End If
        Next

        'SERVIDOR LOCAL OPCIONAL
        For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
            If Not My.Application.CommandLineArgs(i).ToUpper.IndexOf("/LOCALHOST") = -1 Then
                urlWSCalroliaDefault = "http://localhost:23785/servicos.asmx"
                Exit For
            End If
        Next

        'PWD
        For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
            ' As with /url=, only the text after the first "=" up to any second "=" becomes the
            ' password.
            If Not My.Application.CommandLineArgs(i).IndexOf("/PWD=") = -1 Or Not My.Application.CommandLineArgs(i).IndexOf("/pwd=") = -1 Then
                Dim arr As String() = My.Application.CommandLineArgs(i).Split("="c)
                Pwd = arr(1)
                Exit For
            End If
        Next

        'Modo SMSModoLog
        For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
            ' These switches are tested on the upper-cased argument, so any letter case works.
            If Not My.Application.CommandLineArgs(i).ToUpper.IndexOf("/LOGSMS") = -1 Then
                Globals.SMSModoLog = True
                Exit For
            End If
        Next

        For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
            If Not My.Application.CommandLineArgs(i).ToUpper.IndexOf("/NOSMS") = -1 Then
                Globals.SMSDesativado = True
                Exit For
            End If
        Next

        For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
            If Not My.Application.CommandLineArgs(i).ToUpper.IndexOf("/NOWPP") = -1 Then
                Globals.WPPDesativado = True
                Exit For
            End If
        Next

        For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
            If Not My.Application.CommandLineArgs(i).ToUpper.IndexOf("/NOPESQ") = -1 Then
                Globals.PesquisaDesativado = True
                Exit For
            End If
        Next

        For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
            If Not My.Application.CommandLineArgs(i).ToUpper.IndexOf("/NOAUTH") = -1 Then
                Exit For
            End If
        Next

        ' DoEvents lets the splash paint, because no message loop is running yet.
        splash = New frmSplash
        splash.Show()
        Application.DoEvents()

        ' An argument containing ":\" (for example "D:\DOCTORS") wins; otherwise the folder comes
        ' from the Windows INI with "C:\DOCTORS" as the default.
        If DiretorioSistema = "" Then
            For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
                If Not My.Application.CommandLineArgs(i).IndexOf(":\") = -1 Then
                    DiretorioSistema = My.Application.CommandLineArgs(i)
                    Exit For
                End If
            Next

            If DiretorioSistema = "" Then
                DiretorioSistema = UIni.WinINIRead("Doctors", "DiretorioSistema", "C:\DOCTORS")

            End If
        End If

        ' Example: "c:\doctors\" becomes "C:\DOCTORS". Paths built later as folder & "\FILE" then
        ' get a single separator. A case-sensitive file system (Mono off Windows) keeps the case.
        DiretorioSistema = DiretorioSistema.TrimEnd("\")
        If IO.Path.DirectorySeparatorChar = "\"c Then DiretorioSistema = DiretorioSistema.ToUpper

        ' The configuration is loaded before the DocServ polling because the debug fallback below
        ' reads its serial number.
        cfgDoctors.CarregarConfiguracao(DiretorioSistema & "\DOCTORS.CFG")
        ' Up to five attempts, sleeping 2.5 s after each failure, so a server that never answers
        ' costs about 12.5 s before the check below.
        While Not statusServico And timeoutCount < 5
            timeoutCount = timeoutCount + 1
            If DocServ.ObtemInfoDOCSERV(DiretorioSistema) Then
                statusServico = True
            Else
                Thread.Sleep(2500)
            End If
        End While

        ' Queries DocServ once more even after success in the loop, and InfoServidor.NS is read
        ' only from this call.
        If DocServ.ObtemInfoDOCSERV(DiretorioSistema) Then
            NSSistema = DocServ.InfoServidor.NS.Trim
        Else
            ' Outside debug mode a missing DocServ ends the program; in debug mode the serial
            ' falls back to DOCTORS.CFG, or to empty when the file has none.
            If Not Globals.IsModoDebug Then
                splash.Close()
                MsgBox("SERVIDOR DO DOCTOR´S OFFICE NÃO ESTÁ ATIVO" & vbLf & vbLf & _
                       "O servidor de acesso remoto do sistema (DorreVex), só pode ser executado se o servidor " & _
                       "do Doctor´s Office (DOCSERV) estiver ativo." & vbLf & vbLf & _
                       "Execute o servidor do sistema e tente executar este programa novamente." _
                       , MsgBoxStyle.Critical)
                System.Windows.Forms.Application.Exit()
                Exit Sub
            Else
                If Not cfgDoctors.Configuracao.NumeroSerie Is Nothing Then
                    NSSistema = cfgDoctors.Configuracao.NumeroSerie.Trim
                Else
                    NSSistema = ""
                End If
            End If
        End If

        ' NS starts as Nothing, which VB's string = treats as equal to "", so the argument scan
        ' runs unless NS was set before Main.
        If NS = "" Then
            For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
                ' An argument counts as a serial only if it is exactly 15 characters and contains
                ' "DO", "/1" and "-"; the first such argument ends the scan whether or not it is
                ' accepted.
                If My.Application.CommandLineArgs(i).Length = 15 Then
                    If Not My.Application.CommandLineArgs(i).IndexOf("DO") = -1 AndAlso Not My.Application.CommandLineArgs(i).IndexOf("/1") = -1 Then
                        If Not My.Application.CommandLineArgs(i).IndexOf("-") = -1 Then
                            Dim numSerie As String = My.Application.CommandLineArgs(i).ToUpper
                            If numSerie <> "DO200997-0893/1" Then
                                NS = numSerie
                                If numSerie.Contains("111111-1111/1") Then
                                    urlWSCalroliaDefault = urlWSCalroliaDefault.Replace("https://", "http://")
                                End If
                            Else
                                ' The one listed serial is accepted only with the matching /PWD=
                                ' value; otherwise NS stays empty and falls back to the system
                                ' serial below instead of aborting.
                                If Pwd = "<MASTER_PASSWORD>" Then
                                    NS = numSerie
                                Else
                                    NS = ""
                                End If
                            End If
                            Exit For
                        End If
                    End If
                End If
            Next

            ' A serial given on the command line takes precedence over the one obtained from
            ' DocServ or the configuration.
            If NS = "" Then
                NS = NSSistema
            End If
        End If

        ' The program stops here only when neither the arguments nor the system supplied a serial.
        If NS = "" Then
            splash.Close()

            MsgBox("Número de série do sistema não pôde ser obtido. Por favor, certifique-se de que o servidor do sistema (DOCSERV) esteja sendo executado neste computador ou no servidor.", MsgBoxStyle.Critical)
            Application.Exit()
            Exit Sub
        End If

        ' An empty INI value means automatic: checks are off when the program runs from a network
        ' drive and on otherwise. "0" turns them off and any other value turns them on.
        atualizacoesAutomaticas = UIni.INIRead(DiretorioSistema & "\DOCTORS.INI", "Servidor", "DorreVexAtualizacaoAutomatica", "")
        atualizacoesAutomaticas = atualizacoesAutomaticas.Trim
        If atualizacoesAutomaticas = "" Then
            If GetDriveType(Application.StartupPath) = IO.DriveType.Network Then
                checkUpdateDoctorsBooleano = False
            Else
                checkUpdateDoctorsBooleano = True
            End If
        Else
            If atualizacoesAutomaticas = "0" Then
                checkUpdateDoctorsBooleano = False
            Else
                checkUpdateDoctorsBooleano = True
            End If
        End If

        Globals.CFGDoctors = cfgDoctors
        Globals.DataHoraIniciouDorreVex = Now
        Globals.NumeroSerieSistema = NS
        Globals.DiretorioSistema = DiretorioSistema
        Globals.UrlWSCalrolia = urlWSCalroliaDefault
        Globals.ChecarAtualizacoesAutomaticamente = checkUpdateDoctorsBooleano

        Globals.SetaDatasDefault(1900, 1, 1)
        Globals.UpdateINIVariables()

        ' Inside hours 8 to 18 inclusive, the three jobs start at the current minute with seconds
        ' zeroed, e.g. 14:37:22 gives 14:37:00. From 19:00 they move to the next day at 8 o'clock,
        ' and before 8 to today at 8. Each job's minute is drawn separately with
        ' getRandomIntBetween(1, 55).
        Globals.ProximaDataHoraChecarPorUpdateDoctors = Now.AddMinutes(1)
        If Date.Now.Hour >= 8 AndAlso Date.Now.Hour <= 18 Then
            Globals.ProximaDataHoraProcessarWPPAgendamentos = New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, 0)
            Globals.ProximaDataHoraProcessarSMSAgendamentos = New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, 0)
            Globals.ProximaDataHoraProcessarPesquisaAgendamentos = New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, 0)
        Else
            If Date.Now.Hour > 18 Then
                Globals.ProximaDataHoraProcessarWPPAgendamentos = New DateTime(Now.AddDays(1).Year, Now.AddDays(1).Month, Now.AddDays(1).Day, 8, URandom.getRandomIntBetween(1, 55), 0)
                Globals.ProximaDataHoraProcessarSMSAgendamentos = New DateTime(Now.AddDays(1).Year, Now.AddDays(1).Month, Now.AddDays(1).Day, 8, URandom.getRandomIntBetween(1, 55), 0)
                Globals.ProximaDataHoraProcessarPesquisaAgendamentos = New DateTime(Now.AddDays(1).Year, Now.AddDays(1).Month, Now.AddDays(1).Day, 8, URandom.getRandomIntBetween(1, 55), 0)
            Else
                Globals.ProximaDataHoraProcessarWPPAgendamentos = New DateTime(Now.Year, Now.Month, Now.Day, 8, URandom.getRandomIntBetween(1, 55), 0)
                Globals.ProximaDataHoraProcessarSMSAgendamentos = New DateTime(Now.Year, Now.Month, Now.Day, 8, URandom.getRandomIntBetween(1, 55), 0)
                Globals.ProximaDataHoraProcessarPesquisaAgendamentos = New DateTime(Now.Year, Now.Month, Now.Day, 8, URandom.getRandomIntBetween(1, 55), 0)
            End If
        End If

        ' The form is created but not passed to Application.Run, so the loop has no main form and
        ' returns only when Application.Exit or ExitThread is called.
        formPrincipal = New frmUsuarioRemoteServer(NS, DiretorioSistema, cfgDoctors, urlWSCalroliaDefault, checkUpdateDoctorsBooleano, isReiniciar)

        splash.Close()

        Try
            Application.Run()

            ' Runs only after the loop ends, so the start-with-Windows choice made while the
            ' server was running is persisted on exit.
            InicializacaoAutomatica()

            If formPrincipal IsNot Nothing Then
                Try
                    formPrincipal.Close()
                Catch ex As Exception
                End Try

                formPrincipal = Nothing
            End If

            If Cn IsNot Nothing Then
                Try
                    'Finaliza a conexão com a base de dados...
                    Cn.Close()
                    Cn.Dispose()
                Catch : End Try
            End If

        Catch ex As Exception
            ' When the loop throws, the connection is released and the start-up setting is still
            ' applied before the error box appears.
            If Cn IsNot Nothing Then
                Cn.Close()
                Cn.Dispose()
            End If

            InicializacaoAutomatica()

            MsgBox("Erro interno: " & ex.Message, MsgBoxStyle.Critical)
        End Try


    End Sub

    ''' <summary>
    ''' Never returns Nothing: when no type has a matching Tipo, a new empty
    ''' ClasseORMTipoAtendimento comes back.
    ''' </summary>
    Public Shared Function getTipoAtendimentoByTipoWeb(codTipoAtendimentoWeb As Integer) As ClasseORMTipoAtendimento

        Dim retorno As New ClasseORMTipoAtendimento

        Try

            ' A filled cache is searched without touching the database; an empty cache triggers a
            ' query of the whole TipoAtendimento table.
            If listaTiposAtendimentos IsNot Nothing AndAlso listaTiposAtendimentos.Count > 0 Then
                For Each tp As ClasseORMTipoAtendimento In listaTiposAtendimentos
                    If tp.Tipo = codTipoAtendimentoWeb Then
                        retorno = tp
                        Exit For
                    End If
                Next
            Else

                Dim dt As DataTable = DorreVex.CALROLIA.DAL.dalGenerics.getDataTableFromSQL("select * from TipoAtendimento")
                ' When the table has no rows the cache stays empty, so every later call queries
                ' the table again.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim tipoAtendimento As New ClasseORMTipoAtendimento
                    listaTiposAtendimentos = tipoAtendimento.ConverteDataTableToList(dt)
                    For Each tp As ClasseORMTipoAtendimento In listaTiposAtendimentos
                        If tp.Tipo = codTipoAtendimentoWeb Then
                            retorno = tp
                            Exit For
                        End If
                    Next
                End If

            End If

        Catch ex As Exception
            ' Any failure resets the cache to an empty list, so the next call retries the query
            ' while this call returns the empty default.
            listaTiposAtendimentos = New List(Of ClasseORMTipoAtendimento)
        End Try

        Return retorno

    End Function

End Class
