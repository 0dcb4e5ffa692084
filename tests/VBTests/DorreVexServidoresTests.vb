Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The jobs of the main form that reach servers other than the cloud service, on this machine: the
''' clinic program's update check (a folder served by Python's http.server on 23788, where the setting
''' DORREVEX_URL_UPDATE_DOCTORS points), the daily backup sent by FTP (Debian's pyftpdlib on 23789,
''' DORREVEX_URL_FTP_BACKUP) and frmDebugger's support e-mail (the cloud service stand-in).
''' </summary>
Partial Public Class DorreVexServicoTests

    ''' <summary>A server of Debian's Python (/usr/bin/python3, where apt puts pyftpdlib) on its port, once it answers there.</summary>
    Private Shared Function Servidor(ByVal Porta As Integer, ByVal Argumentos As String) As Process
        Dim Proc As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3", Argumentos) With {.UseShellExecute = False})
        Tela.Esperar(Function() Proc.HasExited OrElse NuvemLocal.Responde(Porta), 30000)
        Assert.False(Proc.HasExited, "/usr/bin/python3 " & Argumentos)
        Return Proc
    End Function

    ''' <summary>The sample station's user (RECEPCAO) logged in or not, in DOCSERV's SERVIDOR.INF as the program reads it.</summary>
    Private Sub Recepcao(ByVal EmUso As Short)
        DorreVex.DocServ.ObtemInfoDOCSERV(Clinica.Pasta)
        DorreVex.DocServ.InfoServidor.VetEstacoes(0).EmUso = EmUso
        Dim Arq As Integer = FreeFile()
        FileOpen(Arq, Path.Combine(Clinica.Pasta, "SERVIDOR.INF"), OpenMode.Binary, OpenAccess.Write, OpenShare.Shared)
        FilePut(Arq, DorreVex.DocServ.InfoServidor, 1)
        FileClose(Arq)
    End Sub

    Private Function VerificarUpdate() As String
        Clinica.Executar("DIARIO", "LIMPAR")
        Clinica.Executar("VERIFICAR_UPDATE_DOCTORS", "")
        Tela.Esperar(Function() Not CBool(Membro("ChecandoUpdateDoctors")), 30000)
        Return Diario()
    End Function

    ' VERIFICAR_UPDATE_DOCTORS reads the version (6) and its list: with no user logged in the critical
    ' automatic file lands where the list says and the administrator is told of the manual one in
    ' AVISOS; with RECEPCAO logged in the file marked CHECKUSERS is refused; a folder outside the
    ' system folder gets nothing; a folder named as destination gets its file; a list with nothing
    ' newer than the clinic's files does nothing; a version 10 on the site is a new version.
    <Fact>
    Public Sub UpdateDoctors_BaixaRecusaComUsuariosENadaFazSemNovidade()
        Environment.SetEnvironmentVariable("DORREVEX_URL_UPDATE_DOCTORS", "http://localhost:23788")
        Dim Site As String = Path.Combine(Nuvem.Pasta, "site"), Lista As String = Path.Combine(Site, "updatev2", "update_6.inf")
        Dim Leiame As String = Path.Combine(Clinica.Pasta, "DOCS", "NOTAS", "LEIAME.TXT"), Log As String = Path.Combine(Clinica.Pasta, "UPDATE.LOG")
        Directory.CreateDirectory(Path.Combine(Site, "updatev2"))
        Directory.CreateDirectory(Path.Combine(Site, "arquivos"))
        File.WriteAllText(Path.Combine(Site, "updatev2", "ultimaversao.inf"), "6,Versão 6")
        File.WriteAllText(Path.Combine(Site, "arquivos", "LEIAME.TXT"), "notas da versão")
        File.WriteAllText(Lista, "LEIAME.TXT,DOCS\NOTAS\LEIAME.TXT,01/01/2099,15,doctors,http://localhost:23788/arquivos,AUTO CHECKUSERS CRITICO,,Notas,,DOCS\NOTAS" & vbCrLf &
                                 "MANUAL.PDF,MANUAL.PDF,01/01/2099,90,doctors,http://localhost:23788/arquivos,MANUAL,,Manual,," & vbCrLf)
        Using Http As Process = Servidor(23788, "-m http.server 23788 --bind 127.0.0.1 --directory """ & Site & """")
            Try
                Recepcao(0)
                Assert.Contains("Atualizacoes feitas com sucesso", VerificarUpdate())
                Assert.Equal("notas da versão", File.ReadAllText(Leiame))
                Dim Aviso As DataRow = Clinica.Linhas("select DESTINO, ASSUNTO from AVISO").Rows(0)
                Assert.Equal({"RECEPCAO", "Atualização do Sistema"}, Aviso.ItemArray.Select(Function(v) v.ToString.Trim))

                File.Delete(Leiame)
                Recepcao(-1)
                VerificarUpdate()
                Assert.False(File.Exists(Leiame))
                Assert.Contains("[LEIAME.TXT] não pode ser atualizado com usuários ativos", File.ReadAllText(Log))

                ' A folder outside the system folder gets nothing
                Dim Fora As String = Clinica.Pasta & "-fora"
                File.WriteAllText(Lista, "LEIAME.TXT,DOCS\NOTAS\LEIAME.TXT,01/01/2099,15,doctors,http://localhost:23788/arquivos,AUTO CRITICO,,Notas,,..\" & Path.GetFileName(Fora) & vbCrLf)
                VerificarUpdate()
                Assert.False(File.Exists(Path.Combine(Fora, "LEIAME.TXT")))
                ' A folder of its own as destination: the file lands there, where it is compared
                Dim Extra As String = Path.Combine(Clinica.Pasta, "doctors", "modelos")
                File.WriteAllText(Lista, "LEIAME.TXT,LEIAME.TXT,01/01/2099,15," & Extra & ",http://localhost:23788/arquivos,AUTO CRITICO,,Notas,," & vbCrLf)
                VerificarUpdate()
                Assert.Equal("notas da versão", File.ReadAllText(Path.Combine(Extra, "LEIAME.TXT")))

                File.WriteAllText(Leiame, "local")
                File.WriteAllText(Lista, "LEIAME.TXT,DOCS\NOTAS\LEIAME.TXT,01/01/2020,15,doctors,http://localhost:23788/arquivos,AUTO CRITICO,,Notas,,DOCS\NOTAS" & vbCrLf)
                Assert.Contains("Seu Doctors já está atualizado", VerificarUpdate())
                Assert.Equal("local", File.ReadAllText(Leiame))

                ' Version 10 is newer than the installed 6 (compared as numbers, not as text)
                File.WriteAllText(Path.Combine(Site, "updatev2", "ultimaversao.inf"), "10,Versão 10")
                Assert.Contains("-   Sucesso:", VerificarUpdate())
            Finally
                Recepcao(-1)
                Http.Kill()
            End Try
        End Using
    End Sub

    ' With DOCTORS.INI's last cloud backup made another day nothing is sent; made today, the backup
    ' file of the day in TEMP goes by FTP (user backup) to the folder of the day, which the
    ' installation the code names makes.
    <Fact>
    Public Sub BackupNuvem_EnviaSoOBackupDoDia()
        Environment.SetEnvironmentVariable("DORREVEX_URL_FTP_BACKUP", "ftp://localhost:23789/")
        Dim Ftp As String = Path.Combine(Nuvem.Pasta, "ftp"), Ini As String = Path.Combine(Clinica.Pasta, "DOCTORS.INI")
        Dim Dia As String = Path.Combine(Ftp, Now.Year.ToString, Now.Month.ToString, Now.Day.ToString)
        Dim Backup As String = Path.Combine(Clinica.Pasta, "TEMP", "00000100011_" & Now.ToString("yyyyMMdd") & ".zip")
        Directory.CreateDirectory(Dia)
        File.WriteAllText(Backup, "backup do dia")
        Dim Senha As String = CStr(GetType(DorreVex.frmUsuarioRemoteServer).GetField("cSenhaDorreVex", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing))
        Dim Enviando As Func(Of Boolean) = Function() CType(Membro("ThreadEnviaBKP_Nuvem"), System.ComponentModel.BackgroundWorker).IsBusy
        Dim Checa As Action = Sub() Tela.Executar(Sub() GetType(DorreVex.frmUsuarioRemoteServer).GetMethod("ChecaEnvioDeBackup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Clinica.Form, Nothing))
        Using FtpServidor As Process = Servidor(23789, "-m pyftpdlib -i 127.0.0.1 -p 23789 -w -d """ & Ftp & """ -u backup -P """ & Senha & """")
            Try
                ZenleTro.UIni.INIWrite(Ini, "Backup", "UltimoBackupNuvem", Today.AddDays(-1).ToString("dd/MM/yyyy"))
                Checa()
                Assert.False(Enviando())
                Assert.False(CBool(Membro("BKP_JA_ENVIADO")))

                ZenleTro.UIni.INIWrite(Ini, "Backup", "UltimoBackupNuvem", Today.ToString("dd/MM/yyyy"))
                Checa()
                Tela.Esperar(Function() Not Enviando(), 30000)
                Assert.Equal("backup do dia", File.ReadAllText(Path.Combine(Dia, Path.GetFileName(Backup))))
            Finally
                ZenleTro.UIni.INIWrite(Ini, "Backup", "UltimoBackupNuvem", "")
                File.Delete(Backup)
                FtpServidor.Kill()
            End Try
        End Using
    End Sub

    ' frmDebugger's Enviar Dados ao Suporte Técnico sends the text shown, with the option in its
    ' subject, through the cloud service (the proxy's My.Settings address pointed at the stand-in),
    ' which keeps the message.
    <Fact>
    Public Sub Debugger_EnviaDadosAoSuporte()
        Dim Ajustes = CType(GetType(DorreVex.frmDebugger).Assembly.GetType("DorreVex.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.SettingsBase)
        Ajustes("UsuarioRemoteServer_ServicosDoctors_Servicos") = "http://localhost:23785/servicos.asmx"
        Dim Debugger As Form = Tela.Na(Function()
                                           Dim F As New DorreVex.frmDebugger
                                           F.Show()
                                           CType(F.Controls.Find("cbxOpcoes", True)(0), ComboBox).SelectedIndex = 4
                                           F.Controls.Find("txtDebugger", True)(0).Text = "Saldo SMS: 0"
                                           Return F
                                       End Function)
        Tela.Postar(AddressOf CType(Debugger.Controls.Find("btEnviarDebugPorEmail", True)(0), Button).PerformClick)
        Tela.Esperar(Function() Tela.Na(Function() Application.OpenForms.Cast(Of Form).Any(Function(F) F.Text = "Sucesso")))
        Tela.Executar(Sub()
                          Application.OpenForms.Cast(Of Form).First(Function(F) F.Text = "Sucesso").Close()
                          Debugger.Close()
                      End Sub)
        Dim Email As String = Path.Combine(Nuvem.Pasta, "emails", "1.txt")
        Tela.Esperar(Function() File.Exists(Email))
        Assert.Equal("Para: debug@empresa.example" & vbLf & "Assunto: DorreVex-Debugger (DO000001-0001/1): Saldo SMS" & vbLf & "NS: 00000100011" & vbLf & vbLf & "Saldo SMS: 0", File.ReadAllText(Email))
    End Sub
End Class
