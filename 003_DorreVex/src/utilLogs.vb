' Appends text lines to log files, with folder and file names built from the current date and an
' enum format. Most entry points put a pipe-separated line into the shared field logLinhaEscrever,
' may set the shared folder name logNomePastaLog, and then call EscreveLogEmArquivo, which writes
' that line and clears both fields in its Finally block. Because the fields are shared and cleared
' after every write, a folder name must be set just before the write that should use it.
' EscreveLogEProteq and RegistraDiarioUpdate write to their own files without the enum path logic.
Imports DorreVex.utilLogs.EnumFormatoLog

Public Class utilLogs


    ''' <summary>
    ''' Chooses the target file. eFormatoLOGSms adds a -LOGSMS suffix to the daily file name,
    ''' eFormatoLogEProteq swaps the root folder to LogsEProteq, and eFormatoErro keeps the plain
    ''' logs folder and .log name.
    ''' </summary>
    Public Enum EnumFormatoLog
        eFormatoErro = 0
        eFormatoLOGSms = 1
        eFormatoLogEProteq = 2
    End Enum
    ''' <summary>
    ''' Subfolder under the root folder, set by the two-argument EscreveLogEmArquivo overload. It is
    ''' reset to empty after each write, so later writes go straight into the root plus month
    ''' folder.
    ''' </summary>
    Private Shared logNomePastaLog As String

    ''' <summary>
    ''' Line for the next EscreveLogEmArquivo call to write. Callers fill it first, and each writer
    ''' empties it afterwards.
    ''' </summary>
    Public Shared logLinhaEscrever As String
    Public Shared Sub EscreveLogEmArquivo(ByVal formato As EnumFormatoLog)
        Dim strPath As String = ""
        Dim logFile As String = ""
        ' Month folder is yyyyMM and the file is yyyy-MM-dd.log, giving for example
        ' StartupPath\logs\<logNomePastaLog>\yyyyMM\yyyy-MM-dd.log, or a name ending in
        ' -LOGSMS.log for the SMS format.
        Dim month As String = Now.ToString("yyyy") & Now.ToString("MM")
        Dim nomeArquivoDia As String = Now.ToString("yyyy") & "-" & Now.ToString("MM") & "-" & Now.ToString("dd")
        If formato = utilLogs.EnumFormatoLog.eFormatoLOGSms Then
            nomeArquivoDia += "-LOGSMS.log"
        Else
            nomeArquivoDia += ".log"
        End If
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            strPath = System.Windows.Forms.Application.StartupPath & "\logs"
            If formato = utilLogs.EnumFormatoLog.eFormatoLogEProteq Then
                strPath = System.Windows.Forms.Application.StartupPath & "\LogsEProteq"
            End If
            If strPath <> "" Then
                Dim vStrPath = strPath & "\" & logNomePastaLog & "\" & month
                ' CreateDirectory builds every missing level and does nothing when the folder
                ' already exists, so no existence check is needed before opening the file.
                System.IO.Directory.CreateDirectory(vStrPath)
                'verifica se o diretorio existe
                'Acrescenta nome do arquivo ao caminho
                logFile = vStrPath & "\" & nomeArquivoDia
                'abre arquivo para gravacao
                sw = New System.IO.StreamWriter(logFile, True)

                ' The writer was opened in append mode, so each call adds one line to the day's
                ' file and creates that file on first use.
                sw.WriteLine(logLinhaEscrever)
            End If
        Catch
        Finally
            'fecha arquivo
            If sw IsNot Nothing Then
                sw.Close()
                sw = Nothing
            End If
            ' The fields are cleared here even when the write failed, so every caller must set
            ' them again before the next write.
            logNomePastaLog = ""
            logLinhaEscrever = ""
        End Try
    End Sub
    Public Shared Sub EscreveLogEProteq(ByVal NS As String, ByVal IP As String, ByVal Resposta As String)
        Dim strPath As String = ""
        Dim logFile As String = ""
        ' One file per month, named yyyyMM.log, kept in a fixed absolute folder rather than under
        ' the application's startup path.
        Dim month As String = Now.ToString("yyyyMM") & ".log"

        Dim sw As System.IO.StreamWriter = Nothing
        Try
            strPath = "D:\doc\dados\LogsEProteq"

            If strPath <> "" Then
                Dim vStrPath = strPath
                System.IO.Directory.CreateDirectory(vStrPath)
                'verifica se o diretorio existe
                'Acrescenta nome do arquivo ao caminho
                logFile = vStrPath & "\" & month
                ' Line format is dd/MM/yyyy|HH:mm:ss|NS|IP|Resposta. The shared field is only
                ' scratch here and is emptied in Finally.
                logLinhaEscrever = Date.Now.ToString("dd/MM/yyyy") & "|" & Date.Now.ToString("HH:mm:ss") & "|" & NS & "|" & IP & "|" & Resposta
                'abre arquivo para gravacao
                sw = New System.IO.StreamWriter(logFile, True)

                sw.WriteLine(logLinhaEscrever)
            End If
        Catch
        Finally
            'fecha arquivo
            If sw IsNot Nothing Then
                sw.Close()
                sw = Nothing
            End If
            ' The folder name is also cleared, so a folder a caller set for a different write is
            ' dropped even though this method never uses it.
            logNomePastaLog = ""
            logLinhaEscrever = ""
        End Try
    End Sub

    Public Shared Sub EscreveLogFormatoJson(ByVal formato As EnumFormatoLog, ByVal TextoEscrever As String)
        Dim strPath As String = ""
        Dim logFile As String = ""
        Dim month As String = Now.ToString("yyyy") & Now.ToString("MM")
        Dim nomeArquivoDia As String = Now.ToString("yyyy") & "-" & Now.ToString("MM") & "-" & Now.ToString("dd")
        If formato = EnumFormatoLog.eFormatoLOGSms Then
            nomeArquivoDia += "-LOGSMS.log"
        Else
            nomeArquivoDia += ".log"
        End If
        Dim sw As System.IO.StreamWriter = Nothing
        Dim vStrPath As String = ""
        Try
            strPath = System.Windows.Forms.Application.StartupPath & "\logs"

            If strPath <> "" Then
                ' Same month and day layout as EscreveLogEmArquivo, but the root is always the
                ' logs folder, whatever the format.
                vStrPath = strPath & "\" & logNomePastaLog & "\" & month
                System.IO.Directory.CreateDirectory(vStrPath)
                'verifica se o diretorio existe
                'Acrescenta nome do arquivo ao caminho
                logFile = vStrPath & "\" & nomeArquivoDia
                If System.IO.File.Exists(logFile) Then
                    'abre arquivo para gravacao
                    sw = New System.IO.StreamWriter(logFile, True)
                    sw.WriteLine(TextoEscrever)
                Else
                    TextoEscrever = "{" & TextoEscrever
                End If
            End If
        Catch
        Finally
            'fecha arquivo
            If sw IsNot Nothing Then
                sw.Close()
                sw = Nothing
            End If
            logNomePastaLog = ""
            logLinhaEscrever = ""
        End Try
    End Sub


    ''' <summary>
    ''' Builds the pipe-separated error line and writes it with the format the caller chooses. For
    ''' example, CodGeneric "X" and message "timeout" give the field "CodGeneric: X- Erro: timeout"
    ''' between the summary and ExtraInfos.
    ''' </summary>
    Public Shared Sub EscreveLogErroGeral(ByVal TipoErro As EnumFormatoLog, ByVal NomeClasse As String, NomeMetodo As String, Etapa As String, Resumo As String, CodGeneric As String, MensagemCompleta As String, ExtraInfos As String)
        logLinhaEscrever = ""


        Try
            ' MensagemCompleta is passed ByVal, so this rewrite changes only the local copy.
            MensagemCompleta = "CodGeneric: " + CodGeneric + "- Erro: " + MensagemCompleta
            Dim logLine As String = Now.ToString("yyyyMMdd") + "|" + Now.ToString("HH:mm:ss") + "|" + NomeClasse + "|" + NomeMetodo + "|" + Etapa + "|" + Resumo + "|" + MensagemCompleta + "|" + ExtraInfos

            logLinhaEscrever = logLine
            EscreveLogEmArquivo(TipoErro)
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Same line layout as EscreveLogErroGeral, but the agenda code goes into the message and the
    ''' format is always eFormatoErro. When ExtraInfos is omitted, the line ends with an empty field
    ''' after the last pipe.
    ''' </summary>
    Public Shared Sub EscreveLogErroAgendas(ByVal NomeClasse As String, NomeMetodo As String, Etapa As String, Resumo As String, CodAgendamento As Integer, MensagemCompleta As String, Optional ExtraInfos As String = "")
        logLinhaEscrever = ""

        Try
            MensagemCompleta = "CodAgendamento: " + CodAgendamento.ToString + "- Erro: " + MensagemCompleta
            Dim logLine As String = Now.ToString("yyyyMMdd") + "|" + Now.ToString("HH:mm:ss") + "|" + NomeClasse + "|" + NomeMetodo + "|" + Etapa + "|" + Resumo + "|" + MensagemCompleta + "|" + ExtraInfos

            logLinhaEscrever = logLine
            EscreveLogEmArquivo(EnumFormatoLog.eFormatoErro)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same layout, with the SMS sequence id put in front of the message, written to the
    ''' error-format file.
    ''' </summary>
    Public Shared Sub EscreveLogErroEnvioSMS(ByVal NomeClasse As String, NomeMetodo As String, Etapa As String, Resumo As String, CodIdSeqSMS As Integer, MensagemCompleta As String, Optional ExtraInfos As String = "")
        logLinhaEscrever = ""

        Try
            MensagemCompleta = "Cod IDSEQ objeto SMS: " + CodIdSeqSMS.ToString + "- Erro: " + MensagemCompleta
            Dim logLine As String = Now.ToString("yyyyMMdd") + "|" + Now.ToString("HH:mm:ss") + "|" + NomeClasse + "|" + NomeMetodo + "|" + Etapa + "|" + Resumo + "|" + MensagemCompleta + "|" + ExtraInfos

            logLinhaEscrever = logLine
            EscreveLogEmArquivo(EnumFormatoLog.eFormatoErro)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same layout, with the WPP sequence id put in front of the message, written to the
    ''' error-format file.
    ''' </summary>
    Public Shared Sub EscreveLogErroEnvioWPP(ByVal NomeClasse As String, NomeMetodo As String, Etapa As String, Resumo As String, CodIdSeqWPP As Integer, MensagemCompleta As String, Optional ExtraInfos As String = "")
        logLinhaEscrever = ""

        Try
            MensagemCompleta = "Cod IDSEQ objeto WPP: " + CodIdSeqWPP.ToString + "- Erro: " + MensagemCompleta
            Dim logLine As String = Now.ToString("yyyyMMdd") + "|" + Now.ToString("HH:mm:ss") + "|" + NomeClasse + "|" + NomeMetodo + "|" + Etapa + "|" + Resumo + "|" + MensagemCompleta + "|" + ExtraInfos

            logLinhaEscrever = logLine
            EscreveLogEmArquivo(EnumFormatoLog.eFormatoErro)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes Linha to the daily error-format log in the folder NomePastaLog.
    ''' </summary>
    Public Shared Sub EscreveLogEmArquivo(ByVal NomePastaLog As String, ByVal Linha As String)
        ' Both shared fields are set just before the write, because EscreveLogEmArquivo reads them
        ' and then clears them.
        logNomePastaLog = NomePastaLog
        logLinhaEscrever = Linha
        EscreveLogEmArquivo(EnumFormatoLog.eFormatoErro)
    End Sub
    ''' <summary>
    ''' The JSON text goes into the -LOGSMS daily file. The folder is whatever logNomePastaLog
    ''' holds, which is empty after any earlier write.
    ''' </summary>
    Public Shared Sub RegistraEnvioSMSModoLog(ByVal TextoJson As String)
        logLinhaEscrever = TextoJson
        EscreveLogEmArquivo(EnumFormatoLog.eFormatoLOGSms)
    End Sub
    ''' <summary>
    ''' Each entry is the text followed by tab, DORREVEX, tab, date, tab, time and a newline. Empty
    ''' text writes nothing.
    ''' </summary>
    Public Shared Sub RegistraDiarioUpdate(ByVal texto As String)
        Dim linhaBase As String = vbTab + "DORREVEX" + vbTab + Now.ToString("dd/MM/yyyy") + vbTab + Now.ToString("HH:mm:ss") + vbNewLine

        Try
            If texto.Length > 0 Then

                ' The file sits directly in the system directory from Globals, not in the dated
                ' log folders.
                Dim vpath As String = DorreVex.Globals.DiretorioSistema + "\UPDATE.LOG"

                'acrescentar data e hora ao comando para gerar linha de log
                texto = texto + linhaBase

                ' Both branches append. A StreamWriter opened with append True creates the missing
                ' file, and AppendAllText adds to an existing one.
                If Not System.IO.File.Exists(vpath) Then
                    'Gera arquivo
                    Dim sw = New System.IO.StreamWriter(vpath, True)
                    sw.Write(texto)
                    sw.Dispose()
                Else
                    System.IO.File.AppendAllText(vpath, texto)
                End If

            End If
        Catch ex As Exception
            ' A Nothing texto fails at the Length check above and lands here too. It is rethrown
            ' as a plain Exception whose message is the full text of the original, including its
            ' stack trace.
            Throw New Exception(ex.ToString)
        End Try

    End Sub
    Public Shared Function GetLogJson(ByVal ArqPath As String, ByVal QtLinhas As Integer) As String

    End Function

End Class
