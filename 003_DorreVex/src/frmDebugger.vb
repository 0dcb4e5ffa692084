' A diagnostic window that, depending on the combo choice, fetches client data, online schedule
' summaries, the doctor list, the SMS credit balance or today's SMS delivery report, and shows the
' result as text in txtDebugger. btDebugRun dispatches on the combo index filled by
' PreencheOpcoesCombo, so those indexes and the Select Case must stay in step. Each fetch writes
' JSON, an explanatory message or the exception text into the box rather than letting errors
' escape. The text can then be copied, cleared or e-mailed on a background thread.
Imports Newtonsoft.Json
Imports System.Net
Imports System.IO

Public Class frmDebugger

    ''' <summary>
    ''' Used by both the client and the doctor options; each run replaces it with a new instance
    ''' that getObjetoWSCliente then fills.
    ''' </summary>
    Dim cli As ServicosDoctors.ClasseCliente

    Private Sub frmDebugger_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PreencheOpcoesCombo()
    End Sub

    Private Sub PreencheOpcoesCombo()
        cbxOpcoes.Items.Clear()
        ' Index 0 is only a prompt; the handlers treat it as no selection.
        cbxOpcoes.Items.Insert(0, " --- Escolha o que mostrar ---")
        cbxOpcoes.Items.Insert(1, "Objeto ClasseCliente")
        cbxOpcoes.Items.Insert(2, "Objetos AgendaOnline")
        cbxOpcoes.Items.Insert(3, "Objetos Médicos")
        cbxOpcoes.Items.Insert(4, "Saldo SMS")
        cbxOpcoes.Items.Insert(5, "Relatorio SMS de Hoje")
        cbxOpcoes.SelectedIndex = 0
    End Sub

    Private Sub btDebugRun_Click(sender As Object, e As EventArgs) Handles btDebugRun.Click
        If cbxOpcoes.SelectedItem Is Nothing Then
            Exit Sub
        End If

        ' Index 0 and any unlisted index fall through to Case Else and do nothing.
        Dim opcao As Integer = cbxOpcoes.SelectedIndex
        Select Case opcao
            Case 1
                getObjetoClasseClienteCompleto()

            Case 2
                getObjetosAgendaOnlineConfig()

            Case 3
                getMedicosList()

            Case 4
                getSaldoSMS()

            Case 5
                getRelatorioSMSHoje()

            Case Else

        End Select
    End Sub

    Private Sub getObjetoClasseClienteCompleto()
        Try
            cli = New ServicosDoctors.ClasseCliente
            ' The first Boolean argument is True here, whereas getMedicosList passes False; the
            ' whole filled object is then serialized to JSON.
            Principal.formPrincipal.getObjetoWSCliente(cli, True, True)
            If (cli IsNot Nothing) Then
                Me.txtDebugger.Text = JsonConvert.SerializeObject(cli)
            Else
                Me.txtDebugger.Text = "Objeto cliente retornou null"
            End If
        Catch ex As Exception
            Me.txtDebugger.Text = ex.ToString()
        End Try
    End Sub

    Private Sub getObjetosAgendaOnlineConfig()
        Try
            ' Passes the current time together with a fixed clinic name and phone number.
            Dim listaAgendas As List(Of DoctorsOffice.Util.AgendamentoOnline.AgOnlineResumido) = cmdHandlers.cmdAgendaMedica.getListaAgendasResumido(Now, "CLINICA DEBUGGER", "(99)9999-99999")
            If listaAgendas IsNot Nothing Then
                Dim str As String = JsonConvert.SerializeObject(listaAgendas)
                ' An empty JSON string is reported separately from a null list, so the two
                ' outcomes can be told apart.
                If str.Length > 0 Then
                    Me.txtDebugger.Text = str
                Else
                    Me.txtDebugger.Text = "Converteu List of AgOnlineResumido para Json mas gerou string vazia"
                End If
            Else
                Me.txtDebugger.Text = "List of AgOnlineResumido chegou null"
            End If
        Catch ex As Exception
            Me.txtDebugger.Text = ex.ToString()
        End Try

    End Sub

    Private Sub getMedicosList()
        Try
            cli = New ServicosDoctors.ClasseCliente
            Principal.formPrincipal.getObjetoWSCliente(cli, False, True)
            If cli IsNot Nothing Then
                ' A null MedicosList is reported with a message, while a list with no items would
                ' serialize to [].
                If cli.MedicosList IsNot Nothing Then
                    Me.txtDebugger.Text = JsonConvert.SerializeObject(cli.MedicosList)
                Else
                    Me.txtDebugger.Text = "Lista de médicos está vazia"
                End If
            Else
                Me.txtDebugger.Text = "Objeto ClasseCliente retornou vazio."
            End If
        Catch ex As Exception
            Me.txtDebugger.Text = ex.ToString()
        End Try
    End Sub

    Private Sub getSaldoSMS()
        If Not TemContratoSMS Then
            Me.txtDebugger.Text = "Cliente não tem contrato de SMS"
            Exit Sub
        End If
        Dim smsControl As New cmdEnvioSMS

        ' The key placeholder stays in the URL text and is substituted inside myresp, so the
        ' displayed URL contains the real key. If getAPIKey throws, the output still shows the
        ' placeholder followed by the exception.
        Dim url As String = cmdEnvioSMS.UrlApiSMS() & "{@key@}/balance"

        Dim myresp As String = "URL obter saldo: """ & url & """"

        Try
            Dim mykey As String = smsControl.getAPIKey()
            myresp = myresp.Replace("{@key@}", mykey) & vbCrLf
            Dim saldo As String = ""
            smsControl.getSaldoCreditosComtele(mykey, saldo)
            myresp = myresp & "Saldo atual: """ & saldo & """"

        Catch ex As Exception
            myresp = myresp & vbCrLf & ex.ToString()
        Finally
            ' Finally shows whatever was gathered and closes smsControl's tables on both success
            ' and failure.
            Me.txtDebugger.Text = myresp
            smsControl.FecharTabelas()
        End Try


    End Sub

    Private Sub getRelatorioSMSHoje()
        If Not TemContratoSMS Then
            Me.txtDebugger.Text = "Cliente não tem contrato de SMS"
            Exit Sub
        End If

        Dim smsControl As New cmdEnvioSMS
        Dim myresp As String = ""

        Try
            Dim mykey As String = smsControl.getAPIKey()
            ' These are URL-encoded forms of a space followed by 00:00:00 and 23:59:59. They are
            ' appended to today's yyyy-MM-dd date, so the report covers the whole current local
            ' day.
            Dim hrStartStr As String = "%2000%3A00%3A00"
            Dim hrEndStr As String = "%2023%3A59%3A59"

            Dim startdate As String = Now.ToString("yyyy-MM-dd") & hrStartStr
            Dim enddate As String = Now.ToString("yyyy-MM-dd") & hrEndStr

            Dim filterDelivered As String = "all"
            Dim saida As String = ""
            Dim reportUrlTemplate As String = cmdEnvioSMS.UrlApiSMS() & "v2/detailedreporting?StartDate={@startdate@}&EndDate={@enddate@}&Delivered={@entregues@}"

            ' The template holds no {@key@} placeholder, so that Replace has no effect; the key is
            ' sent in the auth-key header instead.
            Dim reportUrl As String = reportUrlTemplate.Replace("{@key@}", mykey).Replace("{@startdate@}", startdate).Replace("{@enddate@}", enddate).Replace("{@entregues@}", filterDelivered)

            Dim request As HttpWebRequest = CType(WebRequest.Create(reportUrl), HttpWebRequest)
            request.ContentType = "application/json"
            request.Headers.Add("auth-key", mykey)
            Using response As WebResponse = request.GetResponse()

                Dim dataStream As Stream
                dataStream = response.GetResponseStream()
                Using reader As New StreamReader(dataStream)
                    Dim responseString As String = reader.ReadToEnd()
                    saida = responseString
                    reader.Close()
                End Using
            End Using
            myresp = saida
        Catch ex As Exception
            ' Only the exception message is shown here, not the full ToString output that the
            ' other options display.
            myresp = ex.Message
        Finally
            Me.txtDebugger.Text = myresp
            smsControl.FecharTabelas()
        End Try
    End Sub

    Private Sub btClipboardCopiar_Click(sender As Object, e As EventArgs) Handles btClipboardCopiar.Click
        Clipboard.SetText(Me.txtDebugger.Text)
    End Sub

    Private Sub btLimpar_Click(sender As Object, e As EventArgs) Handles btLimpar.Click
        Me.txtDebugger.Text = ""
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btEnviarDebugPorEmail.Click
        ' Sends only when a real option is chosen and the box has output. The subject carries the
        ' serial number and the chosen option's text.
        If Me.cbxOpcoes.SelectedIndex > 0 Then
            If Me.txtDebugger.Text.Length > 0 Then
                Dim assunto As String = "DorreVex-Debugger (" & NumeroSerieSistema & "): " & Me.cbxOpcoes.Text
                Dim corpo As String = Me.txtDebugger.Text.Trim
                ' The send runs on a background thread so the form does not wait for it, and
                ' IsBackground lets the application exit without it. The success box appears as
                ' soon as the thread starts, before the send has finished.
                Dim agthread As New System.Threading.Thread(Sub()
                                                                EnviaEmailViaWebServiceCalrolia("debug@empresa.example", assunto, corpo, "DorreVex-Debugger", False)
                                                            End Sub)
                agthread.IsBackground = True
                agthread.Start()
                MsgBox("Dados enviados com sucesso!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Sucesso")
            End If

        End If

    End Sub
End Class
