Imports System.Reflection
Imports Xunit

''' <summary>
''' One sample clinic (stubs/SampleClinic) for the DorreVex tests, with the globals set and the main
''' form made on it as Principal.Main does. The tests of the "DorreVex" collection share it and run one
''' at a time, since the handlers work on shared state (Principal.Cn, Globals).
''' </summary>
Public Class DorreVexClinica
    Implements IDisposable

    Public Const NS As String = "DO000001-0001/1"
    Public ReadOnly Pasta As String = IO.Path.Combine(IO.Path.GetTempPath(), "dorrevex" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Form As DorreVex.frmUsuarioRemoteServer

    Public Sub New()
        SampleClinic.ClinicaExemplo.Cria(Pasta, Today)
        DorreVex.Globals.BrCultureInfo = New Globalization.CultureInfo("pt-BR")
        Globalization.CultureInfo.DefaultThreadCurrentCulture = DorreVex.Globals.BrCultureInfo
        Globalization.CultureInfo.DefaultThreadCurrentUICulture = DorreVex.Globals.BrCultureInfo
        Threading.Thread.CurrentThread.CurrentCulture = DorreVex.Globals.BrCultureInfo
        Threading.Thread.CurrentThread.CurrentUICulture = DorreVex.Globals.BrCultureInfo
        ' The form reads Windows' Run key of the machine: Mono keeps that registry in the folder named
        ' by MONO_REGISTRY_PATH, here the test's own.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", IO.Path.Combine(Pasta, "registry"))
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run").Close()
        Dim Cfg As New DorreVex.ConfiguracaoDoctors
        DorreVex.Principal.DiretorioSistema = Pasta
        DorreVex.Principal.NS = NS
        DorreVex.Globals.CFGDoctors = Cfg
        DorreVex.Globals.NumeroSerieSistema = NS
        DorreVex.Globals.DiretorioSistema = Pasta
        DorreVex.Globals.UrlWSCalrolia = "http://localhost:23785/servicos.asmx"
        DorreVex.Globals.SetaDatasDefault(1900, 1, 1)
        DorreVex.Globals.UpdateINIVariables()
        ' Made on the UI thread, in its culture, as the program's Main makes it
        Form = Tela.Na(Function()
                           Threading.Thread.CurrentThread.CurrentCulture = DorreVex.Globals.BrCultureInfo
                           Threading.Thread.CurrentThread.CurrentUICulture = DorreVex.Globals.BrCultureInfo
                           Return New DorreVex.frmUsuarioRemoteServer(NS, Pasta, Cfg, DorreVex.Globals.UrlWSCalrolia, False, False)
                       End Function)
    End Sub

    ''' <summary>Runs a task through the form's own dispatch (ExecutarComandos), on the form's thread as the task thread's completion does.</summary>
    Public Function Executar(ByVal TipoComando As String, ByVal Comando As String, Optional ByVal Parametros As String = "", Optional ByVal Usuario As String = "") As Byte()
        Threading.Thread.CurrentThread.CurrentCulture = DorreVex.Globals.BrCultureInfo
        Dim Tarefa As New DorreVex.ServicosDoctors.ClasseTarefa With {.TipoComando = TipoComando, .Comando = Comando, .Parametros = Parametros, .Usuario = Usuario}
        Dim Args() As Object = {Tarefa, 0, 0}
        Dim Metodo = GetType(DorreVex.frmUsuarioRemoteServer).GetMethod("ExecutarComandos", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return NaVezDaTarefa(Function() CType(Metodo.Invoke(Form, Args), Byte()))
    End Function

    ''' <summary>
    ''' Runs a step on the form's thread when its task thread (TheadObterTarefas) is idle, as the program runs a
    ''' task in that thread's completion: the form's own timer, live on that thread, can then neither fetch nor
    ''' change the current task or its error during the step.
    ''' </summary>
    Public Function NaVezDaTarefa(Of T)(ByVal Passo As Func(Of T)) As T
        Dim Busca = CType(GetType(DorreVex.frmUsuarioRemoteServer).GetProperty("TheadObterTarefas", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form), ComponentModel.BackgroundWorker)
        Do
            Dim Feito As Boolean = False, Resultado As T = Nothing
            Tela.Executar(Sub()
                              If Busca.IsBusy Then Exit Sub
                              Resultado = Passo()
                              Feito = True
                          End Sub)
            If Feito Then Return Resultado
            Threading.Thread.Sleep(50)
        Loop
    End Function

    ''' <summary>Rows of a SELECT on the program's connection (Principal.Cn), read on the form's thread as the program reads them.</summary>
    Public Function Linhas(ByVal Sql As String) As DataTable
        Return NaVezDaTarefa(Function() DorreVex.CALROLIA.DAL.dalGenerics.getDataTableFromSQL(Sql))
    End Function

    ''' <summary>A statement on the program's connection, run on the form's thread.</summary>
    Public Sub Comando(ByVal Sql As String)
        NaVezDaTarefa(Function() New PribeVio.BtrvCommand(Sql, DorreVex.Principal.Cn).ExecuteNonQuery())
    End Sub

    Public Function ExecutarTexto(ByVal TipoComando As String, ByVal Comando As String, Optional ByVal Parametros As String = "", Optional ByVal Usuario As String = "") As String
        Dim Bytes = Executar(TipoComando, Comando, Parametros, Usuario)
        Return If(Bytes Is Nothing, Nothing, Text.Encoding.UTF8.GetString(Bytes))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Tela.Executar(AddressOf Form.Dispose)
        DorreVex.Principal.Cn.Close()
        Try
            IO.Directory.Delete(Pasta, True)
        Catch
        End Try
    End Sub
End Class

<CollectionDefinition("DorreVex")>
Public Class DorreVexCollection
    Implements ICollectionFixture(Of DorreVexClinica)
End Class
