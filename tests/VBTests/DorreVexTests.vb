Imports System.Reflection
Imports Xunit

Public Class DorreVexTests

  ' A remote task goes through the main form's own dispatch (ExecutarComandos), as the task thread
  ' hands it over: PING answers PONG.
  <Fact>
  Public Sub Ping_RespondePong()
    Dim Cultura = Threading.Thread.CurrentThread.CurrentCulture
    Dim Pasta As String = IO.Path.Combine(IO.Path.GetTempPath(), "dorrevex" & Guid.NewGuid().ToString("N"))
    SampleClinic.ClinicaExemplo.Cria(Pasta, Today)
    Try
      DorreVex.Globals.BrCultureInfo = New Globalization.CultureInfo("pt-BR")
      ' The form reads Windows' Run key of the machine: Mono keeps that registry in the folder named
      ' by MONO_REGISTRY_PATH, here the test's own.
      Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", IO.Path.Combine(Pasta, "registry"))
      Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run").Close()
      Using Frm As New DorreVex.frmUsuarioRemoteServer("DO000001-0001/1", Pasta, New DorreVex.ConfiguracaoDoctors, "http://localhost:23785/servicos.asmx", False, False)
        Dim Tarefa As New DorreVex.ServicosDoctors.ClasseTarefa With {.TipoComando = "PING", .Comando = "", .Parametros = ""}
        Dim Args() As Object = {Tarefa, 0, 0}
        Dim Executar = GetType(DorreVex.frmUsuarioRemoteServer).GetMethod("ExecutarComandos", BindingFlags.NonPublic Or BindingFlags.Instance)
        Assert.Equal("PONG", Text.Encoding.UTF8.GetString(CType(Executar.Invoke(Frm, Args), Byte())))
      End Using
    Finally
      Threading.Thread.CurrentThread.CurrentCulture = Cultura
      Threading.Thread.CurrentThread.CurrentUICulture = Cultura
      IO.Directory.Delete(Pasta, True)
    End Try
  End Sub

End Class
