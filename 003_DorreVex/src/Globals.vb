' Holds the process-wide shared state of the service: server URL, serial number, install folder,
' feature flags and the next-run times used to schedule SMS, WhatsApp, survey, birthday and update
' work. Most settings come from doctors.ini in DiretorioSistema and are refreshed through
' IsTimeToUpdateINI, which calls UpdateINIVariables once enough time has passed since
' UltimoUpdateINI. DiretorioSistema and NumeroSerieSistema must be set before the INI helpers or
' IsNsSuporte are called. The history-edit policy helpers need CFGDoctors to be loaded.
' GetJsonFromGlobals reads most of this state to produce a diagnostic snapshot.
Imports System.Data.SqlClient
Imports ZenleTro
Imports System.IO
Imports System.Globalization
Imports ZenleTro.URandom
Imports DorreVex.Configuracao


Public Class Globals
    ''' <summary>
    ''' Codes for the form a result is returned in. Each of the seven values from 0 to 6 is
    ''' distinct, so callers can tell the forms apart by comparing against these constants.
    ''' </summary>
    Public Const cRetornoString As Integer = 0
    Public Const cRetornoByteArray As Integer = 1
    Public Const cRetornoDataSet As Integer = 2
    Public Const cRetornoZip As Integer = 3
    Public Const cRetornoJson As Integer = 4
    Public Const cRetornoRAW As Integer = 5
    Public Const cRetornoArquivo As Integer = 6

    Public Const cUrlWsCalroliaOficial As String = "http://ws.example/dorrevex/servicos.asmx"
    Public Const cUrlWsCalroliaBeta As String = "https://wsbeta.example/dorrevex/servicos.asmx"

    ''' <summary>
    ''' Major-version strings of the installed Doctors system; IsDoctors2019 compares the first part
    ''' of VersaoDoctors with the literal "6" rather than with this constant.
    ''' </summary>
    Public Const cVersaoDoctors2019 As String = "6"
    Public Const cVersaoDoctors2014 As String = "5"

    ''' <summary>
    ''' Serial numbers that IsNsSuporte treats as support installs. The match is exact against the
    ''' upper-cased serial, so the entries must stay in upper case.
    ''' </summary>
    Private Shared Property NsReservados As String() =
        {"DO200997-0893/1",
         "DO111111-1111/1",
         "DO010713-6575/1", "DO010713-6576/1", "DO010713-6577/1",
         "DO020713-6580/1", "DO010713-6578/1", "DO010713-6579/1",
         "DO020713-6582/1", "DO190815-7327/1", "DO240713-6606/1",
         "DO240713-6607/1", "DO200317-7865/1", "DO250718-8201/1",
         "DO310713-6614/1"}

    ''' <summary>
    ''' Returned by GetSMSAPIKey instead of the INI key when IsNsSuporte is true.
    ''' </summary>
    Public Const SMSApiKeyCalrolia As String = "YOUR_SMS_API_KEY"

    Public Shared Property UrlWSCalrolia As String
    Public Shared Property NumeroSerieSistema As String
    Public Shared Property DiretorioSistema As String
    Public Shared Property DataHoraIniciouDorreVex As DateTime
    Public Shared Property DataHoraUltimaAutenticacaoCALROLIA As DateTime
    Public Shared Property VersaoDoctors As String
    Public Shared Property ChecarAtualizacoesAutomaticamente As Boolean
    Public Shared Property TemContratoSMS As Boolean
    Public Shared Property TemAPIWPPS As Boolean

    Public Shared Property IsClienteAssinante As Boolean
    Public Shared Property IsClienteRevenda As Boolean
    Public Shared Property IsModoDebug As Boolean

    Public Shared Property SMSDesativado As Boolean
    Public Shared Property WPPDesativado As Boolean
    Public Shared Property PesquisaDesativado As Boolean

    Public Shared Property SMSModoLog As Boolean
    Public Shared Property WPPModoLog As Boolean
    ''' <summary>
    ''' Automatic WhatsApp messages sent in batches: while EnvioDeMsgsAutEmLotesPausados_WPP is set,
    ''' TamanhoDoLote_WPP messages go IntervaloEntreMensagens_WPP seconds apart, then sending waits
    ''' IntervaloEntreLotes_WPP minutes. The counter and the next time are kept here.
    ''' </summary>
    Public Shared Property EnvioDeMsgsAutEmLotesPausados_WPP As Boolean
    Public Shared Property TamanhoDoLote_WPP As Integer
    Public Shared Property IntervaloEntreMensagens_WPP As Integer
    Public Shared Property IntervaloEntreLotes_WPP As Integer
    Public Shared Property ContadorEnviosMsgAut_WPP As Integer
    Public Shared Property TempoProximoEnvioMsgAut_WPP As DateTime
    Public Shared Property IsDocServerAtivo As Boolean
    Public Shared Property BrCultureInfo As CultureInfo
    Public Shared Property UltimoUpdateINI As DateTime

    Public Shared Property CFGDoctors As ConfiguracaoDoctors

    Public Shared Property NoAuthNeeded As Boolean


    ''' <summary>
    ''' Next-run times for the periodic jobs. SetaDatasDefault resets them to a date long before
    ''' Now.
    ''' </summary>
    Public Shared Property ProximaDataHoraProcessarSMSAgendamentos As DateTime
    Public Shared Property ProximaDataHoraProcessarWPPAgendamentos As DateTime
    Public Shared Property ProximaDataHoraProcessarPesquisaAgendamentos As DateTime
    Public Shared Property ProximaDataHoraProcessarSMSAniversarios As DateTime
    Public Shared Property ProximaDataHoraChecarPorUpdateDoctors As DateTime
    Public Shared Property ProximaDataHoraReloginPeriodo As DateTime
    ''' <summary>
    ''' Count of consecutive failed logins, kept here so it persists between attempts.
    ''' </summary>
    Public Shared Property ErrosSeguidosLogin As Integer
    Public Shared Property ProcessarTarefas As Boolean
    Public Shared Property IsConexaoSuspensa As Boolean
    Public Shared Property DataHoraFimSuspensaoConexao As DateTime

    ''' <summary>
    ''' Declared without a type, so it holds an Object. SetDataHoraProximoReloginPeriodo sets it to
    ''' 1 after a failed login and to 14 otherwise.
    ''' </summary>
    Public Shared Property TempoMinimoRelogin = 1

    Public Shared Property TOKEN_WPPS_API As String
    Public Shared Property INSTANCE_WPPS_API As String

    ''' <summary>
    ''' Fixed version string. GetVersaoDorreVex, gVersao and the JSON snapshot all read it from
    ''' here.
    ''' </summary>
    Public Shared ReadOnly Property VersaoDorreVex As String
        Get
            Return "4.10"
        End Get
    End Property

    ''' <summary>
    ''' The version the main window shows in its status bar.
    ''' </summary>
    Public Shared ReadOnly Property gVersao As String
        Get
            Return VersaoDorreVex
        End Get
    End Property
    ''' <summary>
    ''' Builds a JSON-like object in which every value is a single-quoted string, the booleans
    ''' included. Backslashes in the URL and directory are doubled. The HistoricoAlterar entries
    ''' call into CFGDoctors, so it must be loaded before this runs.
    ''' </summary>
    Public Shared Function GetJsonFromGlobals() As String

        Dim sb As New Text.StringBuilder

        sb.Append("{")
        sb.Append("'UrlWsCalrolia':'" & Globals.UrlWSCalrolia.Replace("\", "\\") & "',")
        sb.Append("'NumeroSerie':'" & Globals.NumeroSerieSistema & "',")
        sb.Append("'DiretorioSistema':'" & Globals.DiretorioSistema.Replace("\", "\\") & "',")
        ' Timestamps use the fixed pattern dd/MM/yyyy HH:mm:ss, so they do not depend on the
        ' current culture. UltimoUpdateINI below uses plain ToString, which does.
        sb.Append("'DtHoraIniciouDorreVex':'" & Globals.DataHoraIniciouDorreVex.ToString("dd/MM/yyyy HH:mm:ss") & "',")
        sb.Append("'VersaoDoctors':'" & Globals.VersaoDoctors & "',")
        sb.Append("'VersaoDorreVex':'" & Globals.VersaoDorreVex & "',")
        sb.Append("'ChecarAtualizacoesAutomaticamente':'" & Globals.ChecarAtualizacoesAutomaticamente.ToString & "',")
        sb.Append("'TemContratoSMS':'" & Globals.TemContratoSMS.ToString & "',")
        sb.Append("'SMSDesativado':'" & Globals.SMSDesativado.ToString & "',")
        sb.Append("'IsClienteAssinante':'" & Globals.IsClienteAssinante.ToString & "',")
        sb.Append("'IsClienteRevenda':'" & Globals.IsClienteRevenda.ToString & "',")
        sb.Append("'IsModoDebug':'" & Globals.IsModoDebug.ToString & "',")
        sb.Append("'UltimoUpdateINI':'" & Globals.UltimoUpdateINI.ToString & "',")
        sb.Append("'DataHoraUltimaAutenticacaoCALROLIA':'" & Globals.DataHoraUltimaAutenticacaoCALROLIA.ToString("dd/MM/yyyy HH:mm:ss") & "',")
        sb.Append("'ProximaDataHoraReloginPeriodo':'" & Globals.ProximaDataHoraReloginPeriodo.ToString("dd/MM/yyyy HH:mm:ss") & "',")
        sb.Append("'ProximaDataHoraProcessarSMSAgendamentos':'" & Globals.ProximaDataHoraProcessarSMSAgendamentos.ToString("dd/MM/yyyy HH:mm:ss") & "',")
        sb.Append("'ProximaDataHoraProcessarSMSAniversarios':'" & Globals.ProximaDataHoraProcessarSMSAniversarios.ToString("dd/MM/yyyy HH:mm:ss") & "',")
        sb.Append("'ProximaDataHoraChecarPorUpdateDoctors':'" & Globals.ProximaDataHoraChecarPorUpdateDoctors.ToString("dd/MM/yyyy HH:mm:ss") & "',")
        sb.Append("'HistoricoPoliticaDeAlteracoesCodigo':'" & Globals.HistoricoPoliticaDeAlteracoesCodigo.ToString & "',")
        sb.Append("'HistoricoAlterarBloqueadoGeral':'" & Globals.HistoricoAlterarBloqueadoGeral.ToString & "',")
        sb.Append("'HistoricoAlterarSomenteHistoricoMesmoDia':'" & Globals.HistoricoAlterarSomenteHistoricoMesmoDia.ToString & "',")
        sb.Append("'HistoricoAlterarSomenteDonoDoHistorico':'" & Globals.HistoricoAlterarSomenteDonoDoHistorico.ToString & "',")
        ' These four entries show how the current culture formats the present moment. They help
        ' tell whether the machine is set up with the dd/MM/yyyy format that
        ' ValidaFormatoDataSistema checks for.
        sb.Append("'FormatoShortDateString':'" & Now().ToShortDateString & "',")
        sb.Append("'FormatoShortTimeString':'" & Now().ToShortTimeString & "',")
        sb.Append("'FormatoLongDateString':'" & Now().ToLongDateString & "',")
        sb.Append("'FormatoLongTimeString':'" & Now().ToLongTimeString & "',")

        ' Kept as the last entry so every entry before it can end with a comma.
        sb.Append("'ExtraInfos':''")

        sb.Append("}")

        Return sb.ToString

    End Function

    ''' <summary>
    ''' True only when the current culture's short date pattern is exactly dd/MM/yyyy. A pattern
    ''' such as d/M/yyyy returns False.
    ''' </summary>
    Public Shared Function ValidaFormatoDataSistema() As Boolean

        Dim sFormatoData As String
        sFormatoData = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern

        If sFormatoData = "dd/MM/yyyy" Then
            Return True
        Else
            Return False

        End If
    End Function

    ''' <summary>
    ''' Raw history-edit policy code from the loaded DOCTORS.CFG. The three functions below decode
    ''' it: -1 blocks all edits, -2 and -3 allow only the owner to edit, and -3 and -4 allow edits
    ''' only on the same day.
    ''' </summary>
    Public Shared Function HistoricoPoliticaDeAlteracoesCodigo() As Int16


        Return CFGDoctors.Configuracao.NaoAlterarHistoricos

    End Function

    Public Shared Function HistoricoAlterarBloqueadoGeral() As Boolean

        Dim iNalterar As Short

        iNalterar = HistoricoPoliticaDeAlteracoesCodigo()

        Return IIf(iNalterar = (-1), True, False)

    End Function


    Public Shared Function HistoricoAlterarSomenteHistoricoMesmoDia() As Boolean

        Dim iNalterar As Short

        iNalterar = HistoricoPoliticaDeAlteracoesCodigo()


        ' Same-day rule for codes -3 and -4. Code -3 also sets the owner rule, so a value of -3
        ' makes both functions return True.
        If iNalterar = (-3) Or iNalterar = (-4) Then
            Return True
        Else
            Return False
        End If


    End Function


    Public Shared Function HistoricoAlterarSomenteDonoDoHistorico() As Boolean

        Dim iNalterar As Short

        iNalterar = HistoricoPoliticaDeAlteracoesCodigo()


        ' Owner rule for codes -2 and -3. Any code outside -1 to -4 makes all three functions
        ' return False.
        If iNalterar = (-2) Or iNalterar = (-3) Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Writes the key to the [SMS] section of doctors.ini, where ChecaTemContratoSMS and
    ''' GetSMSAPIKey read it.
    ''' </summary>
    Public Shared Sub SetSMSApiKey(ByVal KeyApi As String)

        Dim inifile As String = DiretorioSistema & "\doctors.ini"
        UIni.INIWrite(inifile, "SMS", "ApiKey", KeyApi)

    End Sub

    Public Shared Function EnviamSMSAniversariantes() As Boolean
        Dim UsaSmsAniversario As String
        Dim inifile As String = DiretorioSistema & "\doctors.ini"
        ' A missing value defaults to "0". Any other text after trimming, including "1" or "yes",
        ' enables birthday SMS.
        UsaSmsAniversario = UIni.INIRead(inifile, "SMS", "UsaSMSAniversario", "0").Trim
        If UsaSmsAniversario <> "0" Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Shared Function ChecaTemContratoSMS() As Boolean
        Dim ApiKey As String
        Dim inifile As String = DiretorioSistema & "\doctors.ini"
        ApiKey = UIni.INIRead(inifile, "SMS", "ApiKey", "").Trim
        ' Only the length of the key is checked: a trimmed key of 30 or more characters counts as
        ' an SMS contract.
        If ApiKey.Length >= 30 Then
            Return True
        Else
            Return False
        End If
    End Function
     Public Shared Function ChecaTemAPIWPPS() As Boolean
		 Dim TokenApi As String
		 Dim ProvedorWhatsApp As String
    	 Dim inifile As String = DiretorioSistema & "\doctors.ini"
    	 TokenApi = UIni.INIRead(inifile, "WHATSAPP", "TOKEN", "").Trim
		 ProvedorWhatsApp = UIni.INIRead(inifile, "WHATSAPP", "ProvedorWhatsApp", "").Trim
		 ' Both conditions are required: the provider setting must be exactly "-1" and the trimmed
		 ' token must be at least 24 characters long.
		 If ProvedorWhatsApp = "-1" And TokenApi.Length >= 24 Then
			Return True
		 Else
			Return False
		 End If
     End Function


    Public Shared Function GetSMSAPIKey() As String

        Dim inifile As String = DiretorioSistema & "\doctors.ini"

        ' Support serials, as listed in NsReservados, get the built-in key. Every other install
        ' uses the key from doctors.ini, or an empty string if none is stored.
        If Not IsNsSuporte() Then
            Return UIni.INIRead(inifile, "SMS", "Apikey", "")
        Else
            Return SMSApiKeyCalrolia
        End If

    End Function


    ''' <summary>
    ''' The default of 0.1 hours is six minutes. A True result means the refresh has already run
    ''' inside this call, so callers do not call UpdateINIVariables again. Because SetaDatasDefault
    ''' puts UltimoUpdateINI in 1900, the first check after it always refreshes.
    ''' </summary>
    Public Shared Function IsTimeToUpdateINI(Optional TimeToCheck As Double = 0.1) As Boolean

        Dim Diff As Double

        Diff = (Now() - UltimoUpdateINI).TotalHours

        If Diff >= TimeToCheck Then
            UpdateINIVariables()
            Return True
        Else
            Return False
        End If


    End Function

    Public Shared Sub UpdateINIVariables()

        ' The timestamp is set first, so a failure later in the refresh still delays the next
        ' attempt by the full interval.
        UltimoUpdateINI = Now()


        Dim inifile As String = DiretorioSistema & "\doctors.ini"

        TemContratoSMS = ChecaTemContratoSMS()
        If TemContratoSMS Then
            ' Errors from updating the SMS balance are swallowed so that the remaining settings
            ' still load.
            Try
                Dim sms As New cmdEnvioSMS

                If sms IsNot Nothing Then
                    sms.AtualizaSaldoSMS()
                End If
            Catch ex As Exception

            End Try
        End If
        TemAPIWPPS = ChecaTemAPIWPPS()

        VersaoDoctors = UIni.INIRead(inifile, "Instalacao", "UltimaVersaoInstalada").Trim

        ' The configuration is reloaded only if CFGDoctors already exists; this method never
        ' creates it.
        If CFGDoctors IsNot Nothing Then
            CFGDoctors.CarregarConfiguracao(DiretorioSistema & "\" & "DOCTORS.CFG")
        End If

        Try
            Dim strTemp As String
            strTemp = UIni.INIRead(inifile, "Servidor", "DorreVexAtualizacaoAutomatica", "").Trim
            ' An empty setting means automatic update checks depend on where the program runs:
            ' they are off when started from a network drive and on otherwise. An explicit "0"
            ' turns them off, and any other value turns them on.
            If strTemp = "" Then

                If GetDriveType(Application.StartupPath) = IO.DriveType.Network Then
                    ChecarAtualizacoesAutomaticamente = False
                Else
                    ChecarAtualizacoesAutomaticamente = True
                End If

            Else
                If strTemp = "0" Then
                    ChecarAtualizacoesAutomaticamente = False
                Else
                    ChecarAtualizacoesAutomaticamente = True
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A path starting with \\ is a network share. Otherwise the path's drive is the first drive
    ''' whose root name it starts with, compared without case. If no drive matches or enumeration
    ''' fails, the result is Unknown.
    ''' </summary>
    Private Shared Function GetDriveType(ByVal Drive As String) As System.IO.DriveType
        If Drive.StartsWith("\\") Then
            Return IO.DriveType.Network
        End If
        Try
            Dim drives As IO.DriveInfo() = IO.DriveInfo.GetDrives()
            For Each ldrive As IO.DriveInfo In drives
                If Drive.StartsWith(ldrive.Name, StringComparison.OrdinalIgnoreCase) Then
                    Return ldrive.DriveType
                End If
            Next
        Catch
        End Try
        Return IO.DriveType.Unknown
    End Function

    ''' <summary>
    ''' With the default arguments every scheduled time becomes 1900-01-01 at midnight, long before
    ''' Now, so each one reads as already due. The suspension end is set to Now instead.
    ''' </summary>
    Public Shared Sub SetaDatasDefault(Optional Year As Integer = 1900, Optional Month As Integer = 1, Optional Day As Integer = 1)

        UltimoUpdateINI = New Date(Year, Month, Day, 00, 00, 00, 00)
        ProximaDataHoraProcessarSMSAgendamentos = New Date(Year, Month, Day, 00, 00, 00, 00)
        ProximaDataHoraProcessarWPPAgendamentos = New Date(Year, Month, Day, 00, 00, 00, 00)
        ProximaDataHoraProcessarPesquisaAgendamentos = New Date(Year, Month, Day, 00, 00, 00, 00)
        ProximaDataHoraProcessarSMSAniversarios = New Date(Year, Month, Day, 00, 00, 00, 00)
        ProximaDataHoraChecarPorUpdateDoctors = New Date(Year, Month, Day, 00, 00, 00, 00)
        DataHoraFimSuspensaoConexao = Now()

    End Sub

    Public Shared Sub SetDataHoraProximoReloginPeriodo(Optional UltimaAutenticacaoFalhou As Boolean = False)

        Dim ProximoRelogin As DateTime
        Dim MinutosProximoRelogin As Integer
        Dim SegundosProximoRelogin As Integer

        Try
            ' After a failure the next relogin is 2 minutes away; otherwise URandom picks 43 to 55
            ' minutes. Either way, 0 to 55 random seconds are added. For example, a failure plus
            ' 30 seconds schedules it 2.5 minutes from now.
            MinutosProximoRelogin = IIf(UltimaAutenticacaoFalhou, 2, URandom.getRandomIntBetween(43, 55))
            SegundosProximoRelogin = URandom.getRandomIntBetween(0, 55)
            TempoMinimoRelogin = IIf(UltimaAutenticacaoFalhou, 1, 14)

            ProximoRelogin = Now()
            ProximoRelogin = ProximoRelogin.AddMinutes(MinutosProximoRelogin)
            ProximoRelogin = ProximoRelogin.AddSeconds(SegundosProximoRelogin)
            ProximaDataHoraReloginPeriodo = ProximoRelogin

        Catch ex As Exception

            ' If the random draw fails, the next relogin falls back to a fixed 10 minutes and
            ' TempoMinimoRelogin keeps its previous value.
            ProximoRelogin = Now()
            ProximoRelogin = ProximoRelogin.AddMinutes(10)

            ProximaDataHoraReloginPeriodo = ProximoRelogin
        End Try


    End Sub

    Public Shared Function GetVersaoDorreVex() As String
        Return VersaoDorreVex
    End Function

    Public Shared Function GetCultureInfo() As System.Globalization.CultureInfo
        ' Returns a new instance on every call and does not touch the BrCultureInfo property.
        Return New System.Globalization.CultureInfo("pt-BR")
    End Function

    '*** Funcoes utilitarias para leitura dos valores do doctors.ini. ***
    Public Shared Function GetIniValor(ByVal ArquivoINI As String, ByVal Secao As String, ByVal Atributo As String) As String
        Dim FullIni As String
        Dim sw As IO.StreamWriter
        Dim sr As IO.StreamReader
        Dim sRet As String = ""

        Dim ArrSecoes() As String
        Dim ArrAtributos() As String
        Dim Valor As String
        Dim ListaSecoes As List(Of String)
        Dim MultiSecao As Boolean
        Dim i, j As Integer
        FullIni = DiretorioSistema + "\" + ArquivoINI
        ArrSecoes = Secao.Split(";")
        MultiSecao = False
        i = 0
        j = 0

        ' UBound of at least 1 means the Split produced two or more sections, for example
        ' "SMS;WHATSAPP".
        If UBound(ArrSecoes) >= 1 Then
            Atributo = "*"
            ListaSecoes = New List(Of String)
            MultiSecao = True
        Else
            MultiSecao = IIf(Atributo = "*", True, False)
        End If

        Dim sTemp As String = ""

        Try
            Using sMem = New IO.MemoryStream
                sw = New StreamWriter(sMem)
                For i = 0 To UBound(ArrSecoes)

                    Secao = ArrSecoes(i)

                    If Not MultiSecao Then
                        ArrAtributos = Atributo.Split(";")
                    Else
                        ' Calling INIRead without a key returns the section's key names separated
                        ' by null characters. Splitting on NullChar turns them into the list of
                        ' keys to read.
                        Valor = UIni.INIRead(FullIni, Secao)
                        ArrAtributos = Valor.Split(ControlChars.NullChar)
                    End If

                    For j = 0 To UBound(ArrAtributos)
                        sTemp = ArrAtributos(j).Trim
                        ' Blank names are skipped, such as the empty piece after a trailing null
                        ' or ";".
                        If sTemp.Length > 0 Then
                            sw.WriteLine("[" & Secao & "]." & ArrAtributos(j).Trim & "=" & UIni.INIRead(FullIni, Secao, ArrAtributos(j)))
                        End If
                    Next
                Next


                'Position the file pointer at the beginning of the stream.
                sw.Flush()
                ' The writer leaves the position at the end of the stream, so it is moved back to
                ' the start before the text is read back.
                sMem.Position = 0
                'Read the stream as text.
                sr = New StreamReader(sMem)

                sRet = sr.ReadToEnd
                ' Disposing the writer also closes the memory stream. This is harmless here
                ' because the text has already been read into sRet.
                sw.Dispose()
                sr.Dispose()
            End Using
        Catch ex As Exception
            sRet = "erro:" & ex.Message
        End Try

        Return sRet

    End Function

    Public Shared Function IsNsSuporte() As Boolean

        Dim intPos As Integer
        Dim NumeroSerie As String

        ' The serial is upper-cased before an exact lookup, so lower-case input still matches.
        ' NumeroSerieSistema must not be Nothing.
        NumeroSerie = NumeroSerieSistema.ToUpper
        intPos = Array.IndexOf(Globals.NsReservados, NumeroSerie)

        If intPos >= 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function IsDoctors2019() As Boolean
        Try

            Dim VersaoSistema = Globals.VersaoDoctors
            ' The first part before a dot is compared with "6", so "6.0.2" gives True. An
            ' exception, such as VersaoDoctors not being set, returns False.
            Dim arrVersaoSistema As String() = VersaoSistema.Split(".")

            If arrVersaoSistema(0) >= "6" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Shared Sub SetDorreVexIsAlive()
        Try
            Dim inifile = DiretorioSistema & "\" & "doctors.ini"
            ' Heartbeat written to [Servidor] DorreVexAtivo in doctors.ini, with a comma between
            ' date and time. Write errors are ignored.
            UIni.INIWrite(inifile, "Servidor", "DorreVexAtivo", Now().ToString("dd/MM/yyyy,HH:mm:ss"))
        Catch ex As Exception

        End Try

    End Sub


    Public Shared Function BKP_NUVEM_FEITO() As Boolean

        Dim strData As String = ""

        strData = UIni.INIRead(DiretorioSistema + "\doctors.ini", "Backup", "UltimoBackupNuvem", "")

        If strData <> "" Then

            Dim dt() As String = strData.Split(",")

            If dt.Length >= 1 Then

                Dim strAux As String = ""

                ' Only the part before the first comma is used, and its slashes are removed, so a
                ' value in the form dd/MM/yyyy,HH:mm:ss becomes ddMMyyyy for comparison with
                ' today.
                strAux = dt(0)
                strAux = strAux.Replace("/", "")

                If Now().ToString("ddMMyyyy") > (strAux) Then Return False  'Não foi enviado um BKP de hoje

                ' True only when the stored date equals today's ddMMyyyy. A missing value or one
                ' that does not match returns False.
                If Now().ToString("ddMMyyyy") = (strAux) Then Return True 'Já foi enviado um BKP de hoje

            End If

        End If

        Return False

    End Function


    Public Shared Function BKP_NUVEM_ENVIADO_HOJE() As Boolean

        Dim strData As String = ""

        strData = UIni.INIRead(DiretorioSistema + "\doctors.ini", "Backup", "BackupNuvemEnviado", "")

        If strData <> "" Then

            Dim strAux As String = ""

            strAux = strData
            ' This entry holds only a date with no time part, so all slashes are removed before it
            ' is compared with today's ddMMyyyy.
            strAux = strAux.Replace("/", "")

            If Now().ToString("ddMMyyyy") > strAux Then Return False  'Não foi enviado um BKP de hoje

            If Now().ToString("ddMMyyyy") = strAux Then Return True 'Já foi enviado um BKP de hoje

        End If

        Return False

    End Function

End Class
