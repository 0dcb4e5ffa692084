Imports System.Data.SqlClient
Imports ZenleTro
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms
Imports System.Net.Mail
Imports System.Text
Imports PribeVio
Imports DorreVex.CALROLIA.DAL
Imports DorreVex.ServicosDoctors
Imports Newtonsoft.Json
Imports CALROLIA
Imports System.Web
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO.Compression
Imports ZenleTro.UString


Partial Public Class frmUsuarioRemoteServer

#Region "Métodos, rotinas internas"

    ''' <summary>
    ''' Obtém uma imagem do disco pelo nome e com taamnho pré definido.
    ''' </summary>
    ''' <param name="Imagem">Nome da imagem a ser obtida</param>
    ''' <param name="LarguraImagem">Tamanho final</param>
    ''' <param name="AlturaImagem">Tamanho final</param>
    ''' <param name="Tamanho">Tamanho do arquivo retornado</param>
    ''' <returns>A imagem em formato de bytes()</returns>
    Private Function ObtemImagemFichaDoctors(Imagem As String, LarguraImagem As Integer, AlturaImagem As Integer, ByRef Tamanho As Integer) As Byte()
        'Captura o diretório da imagem
        Dim Diretorio As String

        ' The photo subfolder is the last digit of the patient code. For "123456-001.JPG" it is
        ' the character just before the hyphen, "6". For "00012301.JPG" it is index 5, "3". A name
        ' without a dot gets no subfolder.
        If Imagem.IndexOf(".") <> -1 Then
            Dim PosTracoDig As Integer = Imagem.IndexOf("-")
            If PosTracoDig <> -1 Then
                Diretorio = Imagem.Substring(0, PosTracoDig)
                Diretorio = Diretorio.Substring(Diretorio.Length - 1, 1)
            Else
                Diretorio = Imagem.Substring(5, 1)
            End If
        Else
            Diretorio = ""
        End If

        Return ObtemArquivoImagemDisco(DiretorioSistema & "\DADOS\FOTOS\" & Diretorio & "\" & Imagem, LarguraImagem, AlturaImagem, Tamanho)
    End Function

    ''' <summary>
    ''' Returns the patient's photo list as a header line plus rows of "name|size|date
    ''' time|isDefault", UTF-8 encoded. A row is flagged default when its file counter equals the
    ''' FotoFicha value stored in PACIENTE.DAT.
    ''' </summary>
    Private Function ObtemListaImagensFichaPaciente(ByVal CodPaciente As String) As Byte()
        Dim Imagem, path As String
        Dim FileInfo As IO.FileInfo

        Dim Lista As String = Nothing
        Dim ArquivoImagens As New BtrvTable(DiretorioSistema & "\DADOS\PACIENTE.DAT", TabelasDoctors.Pacientes)

        Dim ImagemPadrao As Integer

        'Tenta abrir o cadastro de pacientes
        Try
            ' An Open return of 0 means success. If the table cannot be opened or the patient is
            ' not found, ImagemPadrao stays 0, and a file with counter 00 would then be reported
            ' as the default.
            If ArquivoImagens.Open("", BtrvTable.eOpenMode.Normal) = 0 Then

                'Seta o índice de primária
                ArquivoImagens.IndexNumber = 0

                'Posiciona no registro do paciente informado
                If ArquivoImagens.Seek("=", Convert.ToInt32(CodPaciente)) = 0 Then
                    ImagemPadrao = ArquivoImagens.FieldValue("FotoFicha")
                End If

                ArquivoImagens.Close()
            End If
        Catch
        End Try


        ' The subfolder is the last character of the code as received. For codes of six characters
        ' or fewer this is the same digit the zero-padded file names end with.
        path = DiretorioSistema & "\DADOS\FOTOS\" & UString.Right(CodPaciente, 1) & "\"
        Dim ContadorArquivo As Integer

        Lista = "" 'Variável que contém a lista de imagens
        If CodPaciente.Length <= 6 Then
            Try
                ' Short codes use six zero-padded digits followed by a two-digit counter. Dir
                ' returns the first match, and each Dir() call returns the next until it returns
                ' "".
                Imagem = Dir(path & Format(Convert.ToInt32(CodPaciente), "000000") & "*.*", FileAttribute.Normal)
                Do While Not Imagem = ""
                    'Grava informações
                    FileInfo = My.Computer.FileSystem.GetFileInfo(path & Imagem)
                    ' Names too short for the two counter digits, or with non-digits there, get -1
                    ' and so are never flagged as default.
                    If Imagem.Length < 8 OrElse Not Integer.TryParse(Imagem.Substring(6, 2), ContadorArquivo) Then ContadorArquivo = -1

                    Lista += Imagem + "|" & FileInfo.Length.ToString & "|" & FileInfo.LastWriteTime.ToShortDateString & " " & FileInfo.LastWriteTime.ToShortTimeString & "|" & IIf(ContadorArquivo = ImagemPadrao, "True", "False")

                    Imagem = Dir()

                    ' A line feed goes between rows only, so the list has no trailing separator.
                    If Not Imagem = "" Then Lista += vbLf
                Loop

            Catch
            End Try

        Else

            Try
                ' Longer codes use "code-NNN" names. The counter is the three characters after the
                ' hyphen.
                Imagem = Dir(path & CodPaciente & "-*.*", FileAttribute.Normal)
                Do While Not Imagem = ""
                    'Grava informações
                    FileInfo = My.Computer.FileSystem.GetFileInfo(path & Imagem)
                    Dim PosTracoDig As Integer = Imagem.IndexOf("-")
                    If Imagem.Length < PosTracoDig + 4 OrElse Not Integer.TryParse(Imagem.Substring(PosTracoDig + 1, 3), ContadorArquivo) Then ContadorArquivo = -1

                    Lista += Imagem + "|" & FileInfo.Length.ToString & "|" & FileInfo.LastWriteTime.ToShortDateString & " " & FileInfo.LastWriteTime.ToShortTimeString & "|" & IIf(ContadorArquivo = ImagemPadrao, "True", "False")

                    Imagem = Dir()

                    If Not Imagem = "" Then Lista += vbLf
                Loop

            Catch
            End Try
        End If

        ' The column schema is name, type and size per field, separated by "|". It matches the
        ' four values written for each row.
        Dim NomesCampos As String = "Imagem,String,256|Tamanho,Integer,0|Data,Date,0|FotoFicha,Boolean,0"

        Return CriarTabelaRetorno(NomesCampos, Lista)
    End Function

    ''' <summary>
    ''' Envia uma mensagem para outro operador
    ''' </summary>
    ''' <param name="Parametros">Destinatário e remetente. Opcionalmente pode-se enviar o modo (REMOTA ou outros) e Prioridade ("U" ou "N")</param>
    Private Function EnviarMensagemUsuario(Parametros As String, Mensagem As String) As Byte()
        ' Expects "recipient,sender[,x[,y]]" and inserts the message straight into the message
        ' table over Cn. It always returns Nothing. Errors surface through HouveErro and
        ' MensagemErro, which ProcessarResultado reports to the server.
        Dim Destinatario As String
        Dim Remetente As String
        Dim Prioridade As String = "'REMOTA'"
        Dim Modo As String = "'U'"

        Dim Vetor() As String = Parametros.Split(",")

        If Vetor Is Nothing OrElse Vetor.Length < 2 Then Return Nothing

        ' Single quotes become double-quote characters, so no value can close the SQL literal it
        ' is wrapped in. Only the first two parts are trimmed and upper-cased.
        Destinatario = "'" & Vetor(0).Trim.ToUpper.Replace("'", """") & "'"
        Remetente = "'" & Vetor(1).Trim.ToUpper.Replace("'", """") & "'"

        If Vetor.Length > 2 Then
            ' A non-empty third part replaces the 'REMOTA' default held in Prioridade, and a
            ' non-empty fourth part replaces the 'U' default held in Modo.
            If Not Vetor(2) = "" Then Prioridade = "'" & Vetor(2).Replace("'", """") & "'"
            If Vetor.Length > 3 AndAlso Not Vetor(3) = "" Then Modo = "'" & Vetor(3).Replace("'", """") & "'"
        End If

        Dim Data As String
        Dim Hora As String

        Data = "'" & Now.ToShortDateString & "'"
        Hora = Now.ToShortTimeString
        ' Keeps the first five characters, such as "14:05", and drops seconds if the culture adds
        ' them.
        If Not Hora = "" Then If Hora.Length >= 5 Then Hora = Hora.Substring(0, 5)
        Hora = "'" & Hora & "'"

        Mensagem = "'" & Mensagem.Replace("'", """") & "'"

        Dim Comand As BtrvCommand
        ' Val reads the leading number, so "5.3" selects the older table, and an empty version
        ' reads as 0, which selects it too. Dates there use the short culture format, while the
        ' newer table takes yyyyMMdd numbers and a leading 0 column.
        If Val(VersaoDoctors) < 6 Then
            Dim Campos As String
            Campos = Remetente & "," & Modo & "," & Destinatario & "," & Hora & ",''," & Data & ",'N','N','N',0," & Prioridade & ",'','','','N'," & "''," & Mensagem
            Comand = New BtrvCommand("INSERT INTO MENSAGEMOLD VALUES (" & Campos & ")", Cn)
        Else
            Dim Campos As String
            Campos = "0," + Remetente & "," & Modo & "," & Destinatario & "," & Hora & ",''," & Now.ToString("yyyyMMdd") & ",'N','N','N',0," & Prioridade & "," & Now.ToString("yyyyMMdd") & "," & Hora & ",'','N','',0,''," & Mensagem
            Comand = New BtrvCommand("INSERT INTO MENSAGEM VALUES (" & Campos & ")", Cn)
        End If

        Try
            ' Zero affected rows is logged with the driver's error text but does not set
            ' HouveErro; only an exception does.
            If Comand.ExecuteNonQuery = 0 Then
                AnotarEvento("Erro ao enviar mensagem: " + Cn.SQL.ErrorMessage)
            End If

        Catch exe As Exception
            MensagemErro = exe.Message
            HouveErro = True
        End Try

        Comand.Dispose()

        Return Nothing
    End Function

    Private Sub chkProcessarTarefas_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkProcessarTarefas.CheckedChanged
        ' Changes are ignored while the form is hidden or logged out, so a toggle during startup
        ' or a reconnect logs nothing.
        If Not Visible Or Not Logado Then Exit Sub
        If chkProcessarTarefas.Checked Then
            ProcessarTarefas = False
            AnotarEvento("Pronto para receber comandos")
        Else
            ProcessarTarefas = True
            AnotarEvento("PAUSADO para receber comandos!")
        End If
    End Sub

    Private Sub btSQL_Click(sender As Object, e As EventArgs) Handles btSQL.Click
        ' Shown non-modally, so task processing continues while it is open.
        Dim Frm As New frmSQL(NS, ws.Url)
        Frm.Show()
    End Sub


    ''' <summary>
    ''' Fires every three minutes once ProntoParaReceberTarefas has run. Each tick counts toward
    ''' TempoRelogin.
    ''' </summary>
    Private Sub TimerOcioso_Tick(sender As Object, e As EventArgs) Handles TimerOcioso.Tick
        If IsModoDebug Then
        End If

        TempoRelogin = TempoRelogin + 1

        VerificarOciosidade()
    End Sub

    ''' <summary>
    ''' Runs after every task and on each idle tick. With recent tasks, it only resets polling to
    ''' one second. Otherwise it handles relogin, slows polling by a second per pass up to five
    ''' seconds, reopens the database and checks for updates.
    ''' </summary>
    Private Sub VerificarOciosidade()
        ' Static locals persist between calls. They advance only on passes that see no new tasks.
        Static ContadorBtrv As Integer = 0
        Static ContadorVerificaAtualizacao As Integer = 0

        If NTarefasPeriodo > 0 Then
            'Tocar tarefas imediatamente, mudando o intervalo do timer
            TimerProcessaTarefas.Interval = 1000
            TempoOcioso = 0
            NTarefasPeriodo = 0
        Else
            If Not Logado Then
                TentaEfetuarLogin(False, "")
            Else
                ' A periodic relogin needs both TempoMinimoRelogin ticks since the last successful
                ' login and the current time to be past ProximaDataHoraReloginPeriodo.
                If TempoRelogin >= TempoMinimoRelogin Then
                    If Now.CompareTo(ProximaDataHoraReloginPeriodo) > 0 Then
                        TentaEfetuarLogin(False, "reloginperiodo")
                        AnotarEvento("-Relogin do periodo realizado")
                    End If
                End If
            End If


            TempoOcioso = TempoOcioso + 1

            ' The counter wraps to 0 on the increment that takes it past 2400.
            If TempoOcioso * 3 > 7200 Then TempoOcioso = 0

            ' Polling steps down 1000, 2000, and so on up to 5000 ms. The 45-second retry interval
            ' is at least 5000, so it is left alone.
            If TimerProcessaTarefas.Interval < 5000 Then
                TimerProcessaTarefas.Interval = TimerProcessaTarefas.Interval + (1000)
            End If

            ContadorBtrv += 1
            ' The counter is 1 after the increment, so the test holds on every idle pass. The
            ' connection is closed and reopened each time tables are registered.
            If ContadorBtrv * 3 >= 3 Then
                ContadorBtrv = 0
                If Not Cn Is Nothing AndAlso Cn.SQL.Tables.Count > 0 Then
                    Cn.Close()
                    Cn.Open()
                End If
            End If

            ContadorVerificaAtualizacao += 1
            ' Every 40 idle passes. When those are the three-minute idle ticks, that is about
            ' every 120 minutes.
            If ContadorVerificaAtualizacao * 3 >= 120 Then
                ContadorVerificaAtualizacao = 0
                If ChecarAtualizacoes Then
                    ' True means files were replaced. Reiniciar then starts a fresh process and
                    ' ends this one.
                    If VerificarAtualizacoes() Then
                        Reiniciar()
                    End If
                End If
            End If


        End If

        AtualizaIntervaloVerificacaoTarefas()
    End Sub

    ''' <summary>
    ''' Anota um evento na lista de eventos
    ''' </summary>
    Public Sub AnotarEvento(ByVal Evento As String)
        Try

            ' Calls from worker threads are re-posted to the UI thread, and the recursive call
            ' adds the entry there.
            If lstEventos.InvokeRequired Then
                lstEventos.Invoke(New Action(Of String)(AddressOf AnotarEvento), New String() {Evento})
                Exit Sub
            End If

            ' Past 700 entries the whole list is cleared at once instead of trimming the oldest.
            If lstEventos.Items.Count > 700 Then lstEventos.Items.Clear()

            ' Messages of 400 characters or more are cut to their first 400, so stack traces from
            ' ex.ToString lose their tail.
            If Evento.Length < 400 Then
                lstEventos.Items.Add(Now.ToString & " - " & Evento)
            Else
                lstEventos.Items.Add(Now.ToString & " - " & Evento.Substring(0, 400))
            End If

            lstEventos.TopIndex += 1
            lstEventos.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mostra uma mensagem na barra de status
    ''' </summary>
    Private Sub MostrarMensagem(ByVal Msg As String)
        lbStatus.Text = Msg
    End Sub

    ''' <summary>
    ''' The header line, a line feed, then the rows, all UTF-8. An empty Valores still gives the
    ''' header and its line feed.
    ''' </summary>
    Private Function CriarTabelaRetorno(NomesCampos As String, Valores As String) As Byte()
        Dim Buf As New StringBuilder
        Buf.Append(NomesCampos)
        Buf.Append(vbLf)
        Buf.Append(Valores)

        Dim ByteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(Buf.ToString)

        Return ByteArray
    End Function

    Private Sub AtualizaIntervaloVerificacaoTarefas()
        ' Shown in seconds below one minute, otherwise in minutes: 45000 ms shows "45seg", and
        ' 120000 ms shows "2min".
        If TimerProcessaTarefas.Interval / 1000 < 60 Then
            lbIntervalo.Text = (TimerProcessaTarefas.Interval / 1000).ToString & "seg"
        Else
            lbIntervalo.Text = (TimerProcessaTarefas.Interval / 60 / 1000).ToString & "min"
        End If
    End Sub


    Private Sub AtualizaStatusNTarefasExecutadas(ByVal strTarefas As String)
        lbNTarefas.Text = strTarefas
    End Sub

    Private Sub AtualizaStatusTempoOnLine(ByVal strTempo As String)
        lbTempoOnline.Text = strTempo
    End Sub

    Private Sub AtualizaBarraProgresso(ByVal Percentual As Integer)
        ' The value must lie inside the bar's range. Callers pass only 0, 10, 70 and 100.
        BarraProgresso.Value = Percentual
    End Sub

    ''' <summary>
    ''' Comprimir um array de bytes usando gzip
    ''' </summary>
    ''' <param name="Vetor">Vetor de bytes a ser compactado</param>
    ''' <returns>Array de bytes já compactado</returns>
    Public Function ZIPCompressByteArray(ByVal Vetor() As Byte) As Byte()
        Using ms As New IO.MemoryStream()
            ' leaveOpen is True so the memory stream outlives the gzip stream. The inner Using
            ' must end first so the gzip trailer is flushed before ToArray.
            Using Zip As New IO.Compression.GZipStream(ms, IO.Compression.CompressionMode.Compress, True)
                Zip.Write(Vetor, 0, Vetor.Length)
            End Using

            Return ms.ToArray
        End Using
    End Function

    ''' <summary>
    ''' Descompactar um array de bytes que foi comprimido usando gzip
    ''' </summary>
    ''' <param name="VetorComprimido">Vetor de bytes a ser descompactado</param>
    ''' <returns>Array de bytes descompactado</returns>
    Public Function ZIPDecompressByteArray(ByVal VetorComprimido() As Byte) As Byte()
        ' Nothing passes through. Data that is not valid gzip throws from Read, and the caller's
        ' Catch handles it.
        If VetorComprimido Is Nothing Then Return Nothing

        Dim inputStream As New MemoryStream()

        Try
            inputStream.Write(VetorComprimido, 0, VetorComprimido.Length)
            inputStream.Position = 0

            ' leaveOpen is True here as well. The input stream is disposed in Finally on both the
            ' success and the exception paths.
            Dim gzipStream As New Compression.GZipStream(inputStream, CompressionMode.Decompress, True)

            Using outputStream As New MemoryStream
                ' VB sizes arrays by upper bound, so this buffer holds 1025 bytes.
                Dim Buffer(1024) As Byte
                Dim BytesLidos As Integer = -1

                BytesLidos = gzipStream.Read(Buffer, 0, Buffer.Length)

                Do While BytesLidos > 0
                    outputStream.Write(Buffer, 0, BytesLidos)

                    BytesLidos = gzipStream.Read(Buffer, 0, Buffer.Length)
                Loop

                gzipStream.Close()

                Return outputStream.ToArray
            End Using
        Finally
            If inputStream IsNot Nothing Then inputStream.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Obtém o nome do arquivo da imagem da ficha.
    ''' </summary>
    ''' <param name="CodPaciente">O código do paciente</param>
    ''' <param name="ContadorImagem">O contador recebido por referência, se encontrou alguma imagem</param>
    Private Function ObtemNomeArquivoImagemFicha(ByVal CodPaciente As Integer, ByRef ContadorImagem As Integer) As String

        ' Scans the patient's photo folder for the highest counter and returns the next file name,
        ' also returning that counter in ContadorImagem. For example, with code 123 and files
        ' 00012301.JPG and 00012302.JPG present, it returns folder "3" with 00012303.JPG and
        ' counter 3.
        Dim PathArquivoImagem As String
        Dim StrCodPaciente As String = CodPaciente.ToString

        'Monta o path do arquivo
        PathArquivoImagem = DiretorioSistema & "\DADOS\FOTOS\" & StrCodPaciente.Substring(StrCodPaciente.Length - 1) & "\"

        Dim Imagem As String
        Dim Contador As Integer = 0

        If StrCodPaciente.Length <= 6 Then
            Try
                Imagem = Dir(PathArquivoImagem & Format(CodPaciente, "000000") & "*.*", FileAttribute.Normal)

                Do While Not Imagem = ""
                    ' A name without digits at positions 6–7 throws, and the Catch ends the scan.
                    ' The highest counter found so far is still used.
                    ContadorImagem = Convert.ToInt32(Imagem.Substring(6, 2))
                    If ContadorImagem > Contador Then Contador = ContadorImagem
                    Imagem = Dir()
                Loop

            Catch
            End Try

            Contador += 1
            ContadorImagem = Contador

            Return PathArquivoImagem & Format(CodPaciente, "000000") & Format(Contador, "00") & ".JPG"
        Else
            Try
                Imagem = Dir(PathArquivoImagem & CodPaciente & "-*.*", FileAttribute.Normal)

                Do While Not Imagem = ""
                    Dim PosTracoDig As Integer = Imagem.IndexOf("-")
                    If PosTracoDig <> -1 Then
                        ' The counter is the text between the hyphen and the first dot. For
                        ' example, "1234567-004.JPG" gives 4, and the result is "1234567-005.JPG".
                        ContadorImagem = Convert.ToInt32(UString.StrCLeft(Imagem.Substring(PosTracoDig + 1), "."))
                        If ContadorImagem > Contador Then Contador = ContadorImagem
                    End If
                    Imagem = Dir()
                Loop

            Catch
            End Try

            Contador += 1
            ContadorImagem = Contador

            Return PathArquivoImagem & StrCodPaciente & "-" & Format(Contador, "000") & ".JPG"
        End If
    End Function

    ''' <summary>
    ''' Uses the same numbering as ObtemNomeArquivoImagemFicha, but in the flat IMAGENS folder, and
    ''' does not report the counter.
    ''' </summary>
    Private Function ObtemNomeArquivoImagem(CodPaciente As Integer) As String
        Dim ArquivoImagem As String
        Dim StrCodPaciente As String = CodPaciente.ToString
        ArquivoImagem = DiretorioSistema & "\DADOS\IMAGENS\"

        Dim Imagem As String
        Dim Contador As Integer = 0
        Dim IntImagem As Integer

        If StrCodPaciente.Length <= 6 Then
            Try
                Imagem = Dir(ArquivoImagem & Format(CodPaciente, "000000") & "*.*", FileAttribute.Normal)

                Do While Not Imagem = ""
                    IntImagem = Convert.ToInt32(Imagem.Substring(6, 2))
                    If IntImagem > Contador Then Contador = IntImagem
                    Imagem = Dir()
                Loop

            Catch
            End Try

            Contador += 1

            Return ArquivoImagem & Format(CodPaciente, "000000") & Format(Contador, "00") & ".JPG"
        Else
            Try
                Imagem = Dir(ArquivoImagem & CodPaciente & "-*.*", FileAttribute.Normal)

                Do While Not Imagem = ""
                    Dim PosTracoDig As Integer = Imagem.IndexOf("-")
                    If PosTracoDig <> -1 Then
                        IntImagem = Convert.ToInt32(UString.StrCLeft(Imagem.Substring(PosTracoDig + 1), "."))
                        If IntImagem > Contador Then Contador = IntImagem
                    End If
                    Imagem = Dir()
                Loop

            Catch
            End Try

            Contador += 1

            Return ArquivoImagem & StrCodPaciente & "-" & Format(Contador, "000") & ".JPG"
        End If
    End Function


    ''' <summary>
    ''' Reinicia a aplicação
    ''' </summary>
    Private Sub Reiniciar()
        ' Sized to the argument count. With no arguments the array is empty, String.Join yields
        ' "", and only " /restart" is passed.
        Dim ArrParams(My.Application.CommandLineArgs.Count - 1) As String
        'Finalizar
        If Not Cn Is Nothing Then
            Try
                Cn.Close()
                Cn.Dispose()
            Catch
            End Try
        End If

        TimerOcioso.Enabled = False
        TimerProcessaTarefas.Enabled = False

        My.Application.CommandLineArgs.CopyTo(ArrParams, 0)
        Dim ParamsLinha As String = String.Join(" ", ArrParams, 0, My.Application.CommandLineArgs.Count)

        ' "/restart" is added once, so repeated restarts do not stack the flag.
        If ParamsLinha.IndexOf("/restart") = -1 Then
            ParamsLinha += " /restart"
        End If

        ' The program's own file: its name's case counts off Windows.
        Process.Start(Application.ExecutablePath, ParamsLinha)

        Finalizar()
    End Sub

    ''' <summary>
    ''' Finaliza
    ''' </summary>
    Private Sub Finalizar()
        ' Disposed first so the tray icon goes away even if a later step fails. Each following
        ' step has its own Try, so Application.Exit is always reached.
        TrayIcon.Dispose()

        Try
            If daoSMS IsNot Nothing Then daoSMS.FecharTabelas()

        Catch ex As Exception

        End Try

        If Not Cn Is Nothing Then
            Try
                Cn.Close()
            Catch
            End Try
        End If

        Try
            Me.Close()
        Catch
        End Try

        Application.DoEvents()
        Application.[Exit]()
    End Sub

#Region "Atualização do DorreVex"

    ''' <summary>
    ''' Returns True only when at least one file needed updating and every download and replacement
    ''' succeeded. The idle check then restarts the program.
    ''' </summary>
    Private Function VerificarAtualizacoes() As Boolean
        Dim Retu() As Byte = Nothing

        '*********************************************************************************
        '*** NOVO MÉTODO DE UPDATE DE ARQUIVOS POR PARTES POR FUNCIONALIDADE
        Dim lstUpdates As List(Of ClasseArquivosUpdate) = VerificarUpdates()
        If lstUpdates IsNot Nothing AndAlso lstUpdates.Count > 0 Then
            If ObterAtualizacaoDeArquivos(lstUpdates) Then
                Return True
            Else
                Return False  'Deu Erro!!!!!!!!
            End If
        Else
            Return False   'Sistema atualizado, não faz nada
        End If
        'FIM DA CHAMADA _________________________________________________________________


    End Function

    ''' <summary>
    ''' The server answers "name;date;exclusiveFlag" entries separated by "|". A file is queued when
    ''' it is missing locally or the server date is newer than the local creation time. A parse
    ''' error stops the scan and returns what was queued so far.
    ''' </summary>
    Private Function VerificarUpdates() As List(Of ClasseArquivosUpdate)
        'Checa se há necessidade de fazer o update
        Dim CHash As New DorreVex.ServicosDoctors.ClasseResultado
        Dim DataArquivoFisico As Date
        Dim DataArquivoServidor As Date
        Dim lstArquivosUpdate As New List(Of ClasseArquivosUpdate)

        Try
            AnotarEvento("- Verificando atualizações DorreVex...")

            CHash = ws.ConsumidorGeralChecarAtualizacoes(NumeroSerieSistema, "DORREVEX", cSenhaAcessoManutencao, "DORREVEX", cIntervaloPingDoctorsINI)
            '2-) Descompacta a string de resposta, obtém o resultado
            If CHash.Resultado <> "" Then
                Dim Pedacos() As String = CHash.Resultado.Split("|")
                For Each Linha As String In Pedacos
                    Dim LinhaPedacos() As String = Linha.Split(";")
                    DataArquivoServidor = Convert.ToDateTime(LinhaPedacos(1))

                    ' Names that would resolve outside the program folder, or outside its Update
                    ' folder, are skipped. Both folders are written during the update.
                    If Not CaminhoDentroDaPasta(Application.StartupPath, LinhaPedacos(0)) OrElse Not CaminhoDentroDaPasta(Application.StartupPath + "\Update", LinhaPedacos(0)) Then
                        AnotarEvento("    Arquivo '" + LinhaPedacos(0) + "' ignorado: nome de arquivo inválido.")
                        Continue For
                    End If

                    Dim ObjetoArquivo As New ClasseArquivosUpdate
                    ObjetoArquivo.NomeArquivo = LinhaPedacos(0)
                    ObjetoArquivo.DataArquivo = DataArquivoServidor
                    ObjetoArquivo.IsDirExclusivo = Convert.ToBoolean(LinhaPedacos(2))

                    If My.Computer.FileSystem.FileExists(Application.StartupPath + "\" & LinhaPedacos(0)) Then
                        ' The creation time is the reference. ObterAtualizacaoDeArquivos sets it
                        ' to the server date, so after an update the dates are equal and the file
                        ' is not downloaded again.
                        DataArquivoFisico = IO.Directory.GetCreationTime(Application.StartupPath + "\" & LinhaPedacos(0))
                        If DataArquivoServidor > DataArquivoFisico Then
                            lstArquivosUpdate.Add(ObjetoArquivo)
                        End If
                    Else
                        lstArquivosUpdate.Add(ObjetoArquivo)
                    End If

                Next
            End If

            If lstArquivosUpdate.Count > 0 Then
                AnotarEvento("    " + lstArquivosUpdate.Count.ToString + " arquivo(s) precisa(m) de atualização. Iniciando processo...")
            Else
                AnotarEvento("- Seu DorreVex está atualizado, nenhuma ação necessária!")
            End If

            Return lstArquivosUpdate

        Catch ex As Exception
            AnotarEvento("- Erro ao atualizar DorreVex: " + ex.Message)
            Return lstArquivosUpdate
        End Try
    End Function

    ''' <summary>
    ''' True when the name, combined with the folder, resolves inside it, compared
    ''' case-insensitively. With base "C:\App\", the name "..\App2\x.dll" resolves to
    ''' "C:\App2\x.dll" and fails. A rooted name replaces the base and also fails. Invalid paths
    ''' throw and return False.
    ''' </summary>
    Private Function CaminhoDentroDaPasta(Pasta As String, NomeArquivo As String) As Boolean
        Try
            ' The separator goes in before GetFullPath, which gives it the file system's own form.
            Dim Base As String = Path.GetFullPath(Pasta.TrimEnd("\"c) & "\")
            Dim Completo As String = Path.GetFullPath(Path.Combine(Base, NomeArquivo))
            Return Completo.StartsWith(Base, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' An empty table leaves the previous list untouched. A query failure replaces it with an empty
    ''' list.
    ''' </summary>
    Public Sub AtualizarListaTipoAtendimentos()
        Try

            Dim dtTiposAtendimentos As DataTable = dalGenerics.getDataTableFromSQL("select * from TipoAtendimento")
            Dim objTipoAtendimento As New ClasseORMTipoAtendimento

            If dtTiposAtendimentos IsNot Nothing AndAlso dtTiposAtendimentos.Rows.Count > 0 Then
                listaTiposAtendimentos = objTipoAtendimento.ConverteDataTableToList(dtTiposAtendimentos)
            End If


        Catch ex As Exception
            listaTiposAtendimentos = New List(Of ClasseORMTipoAtendimento)
        End Try

    End Sub

    ''' <summary>
    ''' Downloads every file into Update before touching any installed file, so a failed transfer
    ''' returns False with the installation unchanged. It then installs the other files and installs
    ''' dorrevex.exe last.
    ''' </summary>
    Private Function ObterAtualizacaoDeArquivos(lista As List(Of ClasseArquivosUpdate)) As Boolean
        Try
            '2-) Descompacta a string de resposta, obtém o resultado
            Dim CHash As DorreVex.ServicosDoctors.ClasseResultado
            Dim ArrayArquivoBaixadoByte As Byte() = Nothing
            Dim ArrayArquivoBaixadoByteDescompact() As Byte

            '1-)Criar diretório update
            Dim Cont As Integer = 0

            ' Creating a folder that already exists does nothing, so a leftover Update folder is
            ' reused.
            System.IO.Directory.CreateDirectory(Application.StartupPath + "\Update")

            'Download dos arquivos para o diretório criado do UPDATE
            For Each ItemArquivo As ClasseArquivosUpdate In lista
                Cont += 1
                AnotarEvento("    Obtendo arquivo " + Cont.ToString + " de " + lista.Count.ToString + ": '" + ItemArquivo.NomeArquivo + "'")

                'Baixar o pacote compactado, do arquivo atual
                ArrayArquivoBaixadoByte = Nothing
                CHash = ws.ConsumidorGeralObterAtualizacaoArquivoDireto(lbNS.Text, "DORREVEX", cSenhaAcessoManutencao, "DORREVEX", ItemArquivo.NomeArquivo, ItemArquivo.IsDirExclusivo, cIntervaloPingDoctorsINI)
                ArrayArquivoBaixadoByte = CHash.ResultadoByteArray


                'Descompactar o pacote baixado
                If ArrayArquivoBaixadoByte IsNot Nothing Then
                    ArrayArquivoBaixadoByteDescompact = Nothing
                    ArrayArquivoBaixadoByteDescompact = ZIPDecompressByteArray(ArrayArquivoBaixadoByte)

                    If ArrayArquivoBaixadoByteDescompact IsNot Nothing Then 'Arquivo baixado e descompactado com SUCESSO
                        ' Escreve o arquivo no DisCo físico
                        System.IO.File.WriteAllBytes(Application.StartupPath + "\Update\" + ItemArquivo.NomeArquivo, ArrayArquivoBaixadoByteDescompact)
                    Else
                        AnotarEvento("    Arquivo '" + ItemArquivo.NomeArquivo + "', falhou ao tentar transferência. Por favor, reinicie o processo de atualização!")
                        Return False
                    End If
                Else
                    AnotarEvento("    Arquivo '" + ItemArquivo.NomeArquivo + "', falhou ao tentar transferência. Por favor, reinicie o processo de atualização!")
                    Return False
                End If
            Next

            AnotarEvento("    Download concluído, iniciando atualização...")

            'Fazer todos os arquivos, que NÃO sejam o DORREVEX.EXE
            For Each ItemArquivo2 As ClasseArquivosUpdate In lista
                ' The name is compared in lower case, so any casing of the executable's name is
                ' held back for the last loop.
                If ItemArquivo2.NomeArquivo.ToLower <> "dorrevex.exe" Then
                    If System.IO.File.Exists(Application.StartupPath + "\" + ItemArquivo2.NomeArquivo) Then
                        ' Existing files are swapped for the new copy, and the previous one is
                        ' kept with an ".OLD" suffix. Files that are new are moved into place
                        ' instead.
                        System.IO.File.Replace(Application.StartupPath + "\Update\" + ItemArquivo2.NomeArquivo, Application.StartupPath + "\" + ItemArquivo2.NomeArquivo, Application.StartupPath + "\" + ItemArquivo2.NomeArquivo + ".OLD", True)
                    Else
                        System.IO.File.Move(Application.StartupPath + "\Update\" + ItemArquivo2.NomeArquivo, Application.StartupPath + "\" + ItemArquivo2.NomeArquivo)
                    End If

                    ' Stamping the server date makes the next VerificarUpdates see the file as
                    ' current.
                    System.IO.File.SetCreationTime(Application.StartupPath + "\" + ItemArquivo2.NomeArquivo, ItemArquivo2.DataArquivo)
                    System.IO.File.SetLastWriteTime(Application.StartupPath + "\" + ItemArquivo2.NomeArquivo, ItemArquivo2.DataArquivo)
                End If
            Next


            For Each ItemArquivo3 As ClasseArquivosUpdate In lista
                If ItemArquivo3.NomeArquivo.ToLower = "dorrevex.exe" Then
                    System.IO.File.Replace(Application.StartupPath + "\Update\" + ItemArquivo3.NomeArquivo, Application.StartupPath + "\" + ItemArquivo3.NomeArquivo, Application.StartupPath + "\" + ItemArquivo3.NomeArquivo + ".OLD", True)
                    System.IO.File.SetCreationTime(Application.StartupPath + "\" + ItemArquivo3.NomeArquivo, ItemArquivo3.DataArquivo)
                    System.IO.File.SetLastWriteTime(Application.StartupPath + "\" + ItemArquivo3.NomeArquivo, ItemArquivo3.DataArquivo)
                    Exit For
                End If
            Next

            AnotarEvento("Atualizacao concluída, reinicie o DorreVex!")

            Return True

        Catch ex As Exception
            AnotarEvento("Erro ao fazer atualização. Por favor, reinicie o DorreVex e recomece o processo.")
            ' An exception during installation can leave some files replaced and others not. Their
            ' ".OLD" copies stay next to them.
            AnotarEvento(ex.ToString)
            Return False
        End Try
    End Function

#End Region


#End Region


#Region "Eventos do Form"

    Private Sub lstEventos_DoubleClick(sender As Object, e As EventArgs) Handles lstEventos.DoubleClick
        If IsModoDebug Then
            ' Works only in debug mode. It passes the text starting five characters after the
            ' first hyphen, or the whole line when there is no hyphen.
            Dim Cabec As Integer = lstEventos.Text.IndexOf("-")
            Dim Linha As String
            If Not Cabec = -1 Then
                Linha = lstEventos.Text.Substring(Cabec + 5)
            Else
                Linha = lstEventos.Text
            End If
            Dim Frm As New frmDetalhar(NS, Linha, ws.Url)
            Frm.Show()
        End If
    End Sub

    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, _
                        ByVal e As EventArgs) Handles TrayIcon.DoubleClick

        ' Restores the window from the tray and makes it visible again.
        WindowState = FormWindowState.Normal
        Show()
        Visible = True


    End Sub
#End Region

End Class
