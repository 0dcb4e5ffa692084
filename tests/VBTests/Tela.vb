Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' The one UI thread of the test process, with its message loop, as each program has one (its Main):
''' every form the tests make is made and driven on it, each step handed to it (Invoke); the test's
''' own thread only waits. Its first control is the process's first, so Mono's WinForms posts its
''' synchronization context's work (BackgroundWorker and NAudio events) to this thread.
''' </summary>
Public Module Tela
    Private ReadOnly Posto As Control = CriarPosto()

    Private Function CriarPosto() As Control
        Dim c As Control = Nothing
        Dim erro As Exception = Nothing
        Dim pronto As New ManualResetEventSlim()
        Dim t As New Thread(Sub()
                                Try
                                    c = New Control()
                                    c.CreateControl()
                                Catch ex As Exception
                                    ' No display, say: the tests that need this thread fail, none waits for it.
                                    erro = ex
                                    pronto.Set()
                                    Return
                                End Try
                                pronto.Set()
                                Application.Run()
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        pronto.Wait()
        If erro IsNot Nothing Then Throw erro
        Return c
    End Function

    ''' <summary>Runs a step on the UI thread and waits for it; its exception comes back here.</summary>
    Public Sub Executar(acao As Action)
        Na(Function()
               acao()
               Return True
           End Function)
    End Sub

    Public Function Na(Of T)(valor As Func(Of T)) As T
        Dim erro As Exception = Nothing
        Dim resultado As T = Nothing
        Posto.Invoke(New Action(Sub()
                                    Try
                                        resultado = valor()
                                    Catch ex As Exception
                                        erro = ex
                                    End Try
                                End Sub))
        If erro IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(erro).Throw()
        Return resultado
    End Function

    ''' <summary>Hands a step to the UI thread without waiting (one that opens a modal window).</summary>
    Public Sub Postar(acao As Action)
        Posto.BeginInvoke(acao)
    End Sub

    ''' <summary>Waits on the test's thread, the UI thread going on with its messages.</summary>
    Public Sub Esperar(cond As Func(Of Boolean), Optional ms As Integer = 15000)
        Dim fim = DateTime.Now.AddMilliseconds(ms)
        While Not cond() AndAlso DateTime.Now < fim
            Thread.Sleep(50)
        End While
        Xunit.Assert.True(cond())
    End Sub
End Module
