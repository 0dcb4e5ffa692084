Imports DoctorsOffice.Util.Models

Namespace cmdHandlers
    Public Class cmdRevendas
        ''' <summary>
        ''' Shared with PingClientesRevendaByNS, which creates ws only when there are clients to
        ''' ping.
        ''' </summary>
        Private Shared resultado As ServicosDoctors.ClasseResultado
        Private Shared ws As ServicosDoctors.Servicos
        Private Shared DiretorioSistema As String = Principal.DiretorioSistema
        ''' <summary>
        ''' One monitored client per line, as NS;Nome;UltimaChecagem;UltimaResposta.
        ''' GetClientesMonitorar reads this file and UpdateLogClientesMonitorados rewrites it.
        ''' </summary>
        Private Shared FileNSMonitorar As String = Principal.DiretorioSistema + "\NSMonitorar.txt"
        Private Shared NS As String = Principal.NS
        Private Shared conexao As PribeVio.BtrvConnection = Principal.Cn
        Private Shared cmd As New PribeVio.BtrvCommand("", conexao)
        Public Shared LastEventDescription As String
        Public Shared LastErrorCode As Integer
        Public Shared LastEventHadError As Boolean

        ''' <summary>
        ''' Only reads Tarefa.Comando. If that throws, the code is set to 8000 and the message,
        ''' prefixed with "erro;", is returned as UTF-8 bytes.
        ''' </summary>
        Public Shared Function ExecutaTarefaDorreVex(ByVal Tarefa As ServicosDoctors.ClasseTarefa) As Byte()
            LastEventDescription = String.Empty
            LastEventHadError = False
            LastErrorCode = 0
            Dim Comando As String = ""

            Try
                Comando = Tarefa.Comando
            Catch ex As Exception
                LastEventHadError = True
                LastEventDescription = ("erro; Exception no comando " & Comando & ". " & ex.Message())
                LastErrorCode = 8000
                Return System.Text.Encoding.UTF8.GetBytes(LastEventDescription)
            End Try
        End Function

        Public Shared Sub PingClientesRevendaByNS()
            ' The key is built from the digits of NS and today's date as yyyyMMdd, so it is
            ' recomputed from the current date on every call.
            Dim chave As String = DoctorsOffice.Util.AgendamentoOnline.AgOnlineKeys.getAPIPESPrivateKeyV2(utilGenerics.getNumerosFromString(NS), Now.ToString("yyyyMMdd"), True)
            Try
                Dim listMonit As List(Of mdlClienteMonitoramento) = GetClientesMonitorar()
                If Not listMonit.Count < 1 Then ws = New ServicosDoctors.Servicos
                For Each cliente As mdlClienteMonitoramento In listMonit
                    'Pinga o servidor
                    resultado = ws.CalroliaApiPingCliente(chave, utilGenerics.getNumerosFromString(NS), cliente.NSCliente, "", 0, 120)
                    ' Status 0 marks a completed call, so UltimaChecagem is stamped.
                    ' UltimaResposta is stamped only when the client answered "true". Any other
                    ' status leaves both times unchanged.
                    If resultado.Status = 0 Then
                        If resultado.Resultado = "true" Then
                            cliente.UltimaResposta = Now
                        End If
                        cliente.UltimaChecagem = Now
                    End If
                Next
                ' Writes every client back, including those whose ping failed, so they keep their
                ' earlier times.
                If Not listMonit.Count < 1 Then UpdateLogClientesMonitorados(listMonit)
            Catch ex As Exception
                System.Diagnostics.Debug.Print(ex.Message)
                ' An exception stops the remaining pings and skips the file update. It is logged
                ' on the main form.
                Principal.formPrincipal.AnotarEvento(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Rewrites the file with one line per client, in the field order GetClientesMonitorar
        ''' parses. Nothing happens if the file is absent or the list is empty.
        ''' </summary>
        Private Shared Sub UpdateLogClientesMonitorados(list As List(Of mdlClienteMonitoramento))
            Dim sConteudo = "@NSCliente;@NomeCliente;@UltimaChecagem;@UltimaResposta"
            Dim strWordsLine As String = ""
            Dim oldFile As String = ""

            Dim swFile As IO.StreamWriter = Nothing
            Try
                If Not IO.File.Exists(FileNSMonitorar) OrElse list.Count = 0 Then Return
                'Salvamos o arquivo atual e em seguida sobscrevemos pelo novo arquivo atualizado
                Try
                    ' The old text is kept so that every failure path can restore it. The file is
                    ' then truncated and reopened for appending, so it ends up holding only the
                    ' new lines.
                    oldFile = IO.File.ReadAllText(FileNSMonitorar)
                    IO.File.WriteAllText(FileNSMonitorar, "")
                Catch ex As Exception
                    IO.File.WriteAllText(FileNSMonitorar, oldFile)
                    System.Diagnostics.Debug.Print(ex.Message)
                    Return
                End Try
                swFile = New IO.StreamWriter(FileNSMonitorar, True)
                'Começamos a gravar no arquivo novo
                For Each itemList As mdlClienteMonitoramento In list
                    strWordsLine = sConteudo.Replace("@NSCliente", itemList.NSCliente).Replace("@NomeCliente", itemList.Nome).Replace("@UltimaChecagem", itemList.getUltimaChecagem).Replace("@UltimaResposta", itemList.getUltimaResposta)
                    System.Diagnostics.Debug.Print(strWordsLine)
                    swFile.WriteLine(strWordsLine)
                Next
            Catch ex As Exception
                ' The writer is closed first because it still holds the file open while the old
                ' text is restored.
                If swFile IsNot Nothing Then
                    swFile.Close()
                    swFile = Nothing
                End If
                IO.File.WriteAllText(FileNSMonitorar, oldFile)
                System.Diagnostics.Debug.Print(ex.Message)
            Finally
                If swFile IsNot Nothing Then
                    swFile.Close()
                    swFile = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Skips blank lines and fills only the fields present. For example, " 123 ; Alfa " gives
        ''' NSCliente from FormataNumeroDeSerie("123"), Nome "Alfa" and no times. A missing file
        ''' yields an empty list. A read error keeps the lines parsed so far.
        ''' </summary>
        Public Shared Function GetClientesMonitorar() As List(Of mdlClienteMonitoramento)
            Dim list As New List(Of mdlClienteMonitoramento)
            Dim strWordsLine As String = ""
            Dim num As Integer = 0
            Dim palavras As String()

            'Abrimos o arquivo base e nele varremos até localizar o NS
            If IO.File.Exists(FileNSMonitorar) Then
                Dim itemlist As mdlClienteMonitoramento
                Dim sArq As IO.StreamReader = IO.File.OpenText(FileNSMonitorar)
                Try
                    Do While sArq.Peek <> -1
                        strWordsLine = sArq.ReadLine
                        If strWordsLine.Length = 0 Then Continue Do
                        itemlist = New mdlClienteMonitoramento
                        palavras = strWordsLine.Split(";")
                        If palavras.Length >= 1 Then itemlist.NSCliente = utilGenerics.FormataNumeroDeSerie(palavras(0).Trim)
                        If palavras.Length >= 2 Then itemlist.Nome = palavras(1).Trim
                        If palavras.Length >= 3 Then itemlist.setUltimaChecagem(palavras(2).Trim)
                        If palavras.Length >= 4 Then itemlist.setUltimaResposta(palavras(3).Trim)
                        list.Add(itemlist)
                    Loop
                Catch ex As Exception
                    System.Diagnostics.Debug.Print(ex.Message)
                Finally
                    If sArq IsNot Nothing Then
                        sArq.Close()
                        sArq = Nothing
                    End If
                End Try
            End If
            Return list
        End Function

        ''' <summary>
        ''' Uses the same daily key and passes NS twice. Returns the first table of the result, or
        ''' an empty DataTable when no DataSet or no table comes back.
        ''' </summary>
        Public Shared Function GetClientesFromCalrolia() As DataTable
            Dim NS As String = Principal.NS
            Dim key As String = DoctorsOffice.Util.AgendamentoOnline.AgOnlineKeys.getAPIPESPrivateKeyV2(utilGenerics.getNumerosFromString(NS), Now.ToString("yyyyMMdd"), True)
            Dim obj As New ServicosDoctors.Servicos
            Dim resultado As New ServicosDoctors.ClasseResultado
            Dim tabela As New DataTable
            resultado = obj.CalroliaApiGetClientesByRevenda(key, NS, NS, 2, 30)
            If Not resultado.ResultadoDataSet Is Nothing AndAlso resultado.ResultadoDataSet.Tables.Count > 0 Then
                tabela = resultado.ResultadoDataSet.Tables(0)
            End If
            Return tabela
        End Function

    End Class
End Namespace
