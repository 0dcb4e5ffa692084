' Turns an agenda's configuration row into the list of appointment times for one day, and merges
' booked appointments into that list. GetTodosHorariosDeUmDia reads the morning, afternoon and
' evening start, end and interval for the weekday. PreencheHorarios expands each period into
' "HH:mm" strings, repeated per slot, using FormataHora, ObtemValorHorario and getHorarioAsSingle
' to turn text into minutes. MontaAgendaCompleta turns that list into a table of slot rows, lets
' InsereAgendamentos place each booking on a matching free row or append it, and returns the rows
' sorted by date and hour. MontaHorariosLivresAgenda instead removes booked hours from the list
' and returns the rest joined by ';'. ConverteConfigDiaEmConfigDeAgenda folds a special-day range
' string into a copy of the normal configuration and adds the NUMREPETICAOHORARIOS and
' BLOQUEARATENDIMENTO columns that the other methods look for.
Imports DorreVex.Atendimentos
Imports DorreVex.Pacientes
Imports DorreVex.Cadastros

Namespace cmdHandlers
Partial Public Class cmdAgendaMedica


    ' Inclui os dados de ConfigDia no registro 0 do dataTables(0)
    ' O registro 0 do DataTable de configuração de agenda, guarda os diversos parâmetros e as regras de bloqueio de agenda (marcações futuras).
    ' Este método foi necessário implementar como forma de tratar a exceção gerada pelo SPF quando da geração de um RecordSet com mais de 1 registro (dia especial e normal)
    ' A implementação em .Net, por enquanto, aceita tabéla com dia especial + dia normal, colocando todos os valores no dia normal, sem a necessidade de se criar um 
    ' dataTable novo, derivando hora de início, hora final, intervalo, etc, etc, etc.. e retornando este dataTable. (Prática também totalmente ineficiente)
    Private Shared Function ConverteConfigDiaEmConfigDeAgenda(ByVal dtCfgEspecial As DataTable, _
                                                             ByVal dtCfgNormal As DataTable) As DataTable
        Try
            ' A missing or empty table yields Nothing, not the normal table; only the exception
            ' path below falls back to dtCfgNormal.
            If dtCfgEspecial Is Nothing Or dtCfgNormal Is Nothing Then Return Nothing
            If dtCfgEspecial.Rows.Count <= 0 Or dtCfgNormal.Rows.Count <= 0 Then Return Nothing


            Dim dtNew As New DataTable
            ' Copy duplicates both schema and rows, so the edits and added columns below land on a
            ' new table and dtCfgNormal itself is left unchanged.
            dtNew = dtCfgNormal.Copy()

            Dim fxHorarios As String
            Dim fxAtend() As String
            Dim fxManha() As String
            Dim fxTarde() As String
            Dim fxNoite() As String

            '------> dtCfgEspecial.Rows(0)("FAIXAHORARIOATEND")});<PI>07:00|11:00|00:15,<PI>14:00|18:00|00:15,<PI>19:00|23:00|00:15
            fxHorarios = dtCfgEspecial.Rows(0)("FAIXAHORARIOATEND").ToString.Replace("<PI>", "|").Trim   ' 07:00|11:00|00:15,14:00|18:00|00:30,<PI>|<PI>|
            ' The string needs at least three comma-separated groups (morning, afternoon,
            ' evening), each with three pipe-separated parts, because index 2 is read at both
            ' levels; with fewer, the IndexOutOfRangeException sends control to the Catch.
            fxAtend = fxHorarios.Split(",")                                                             ' Array => fxAtend( 07:00|11:00|00:15 , 14:00|18:00|00:30 )
            ' Agrupamento Horários
            fxManha = fxAtend(0).Split("|")  'manhã x(0) = Inicio, x(1) = Fim, x(2)= Intervalo
            fxTarde = fxAtend(1).Split("|")  'tarde x(0) = Inicio, x(1) = Fim, x(2)= Intervalo
            fxNoite = fxAtend(2).Split("|")  'noite x(0) = Inicio, x(1) = Fim, x(2)= Intervalo

            '----- Pegar intervalos
            If IsNumeric(fxNoite(2)) Then
                ' A plain number is taken as minutes; text such as "00:30" goes through
                ' ObtemValorHorario, which returns 0*60+30 = 30, and the 0..120 bounds apply only
                ' to text without a colon.
                dtNew.Rows(0)("INTERVALONOITE") = Convert.ToInt32(fxNoite(2))
            Else
                dtNew.Rows(0)("INTERVALONOITE") = Convert.ToInt32(ObtemValorHorario(fxNoite(2), 0, 120))
            End If
            If IsNumeric(fxManha(2)) Then
                dtNew.Rows(0)("INTERVALOMANHA") = Convert.ToInt32(fxManha(2))
            Else
                dtNew.Rows(0)("INTERVALOMANHA") = Convert.ToInt32(ObtemValorHorario(fxManha(2), 0, 120))
            End If
            If IsNumeric(fxTarde(2)) Then
                dtNew.Rows(0)("INTERVALOTARDE") = Convert.ToInt32(fxTarde(2))
            Else
                dtNew.Rows(0)("INTERVALOTARDE") = Convert.ToInt32(ObtemValorHorario(fxTarde(2), 0, 120))
            End If
            ' 07:00|11:00|00:30,14:00|18:00|00:30,19:00|23:00|00:30 => original
            ' 07:00|12:00|||<PI>14:00|19:00|||<PI>20:00|22:00|||

            dtNew.Rows(0)("INICIONOITE") = fxNoite(0)
            dtNew.Rows(0)("INICIOMANHA") = fxManha(0)
            dtNew.Rows(0)("INICIOTARDE") = fxTarde(0)

            dtNew.Rows(0)("FIMNOITE") = fxNoite(1)
            dtNew.Rows(0)("FIMMANHA") = fxManha(1)
            dtNew.Rows(0)("FIMTARDE") = fxTarde(1)

            ' Adding these columns marks the table: GetTodosHorariosDeUmDia and
            ' MontaAgendaCompleta test Columns.Contains for them before reading the repetition
            ' count and the blocking flag. Add throws if the column is already present, which also
            ' ends in the Catch.
            dtNew.Columns.Add("NUMREPETICAOHORARIOS", System.Type.GetType("System.Int32"))
            dtNew.Rows(0)("NUMREPETICAOHORARIOS") = dtCfgEspecial.Rows(0)("NUMREPETICAOHORARIOS")

            dtNew.Columns.Add("BLOQUEARATENDIMENTO", System.Type.GetType("System.String"))
            dtNew.Rows(0)("BLOQUEARATENDIMENTO") = dtCfgEspecial.Rows(0)("BLOQUEARATENDIMENTO")


            Return dtNew
        Catch ex As Exception
            ' Any failure, such as too few groups in the range string or an interval like "15.5"
            ' that passes IsNumeric but not Convert.ToInt32, returns the caller's normal table
            ' itself, without any special-day values.
            Dim msg As String = ex.ToString
            Return dtCfgNormal
        End Try
    End Function

    ''' <summary>
    ''' Returns the "HH:mm" slot times for Dia, one entry per repetition, or Nothing when no
    ''' configuration row is found or Dia's weekday is not a working day. dtCfgAgenda may be passed
    ''' in, for example the output of ConverteConfigDiaEmConfigDeAgenda; otherwise it is loaded by
    ''' agenda name and a dd/MM/yyyy date string.
    ''' </summary>
    Public Shared Function GetTodosHorariosDeUmDia(ByVal NomeAgenda As String, _
                                                   ByVal Dia As DateTime, _
                                                   Optional ByVal dtCfgAgenda As DataTable = Nothing) As List(Of String)
        If (dtCfgAgenda Is Nothing) OrElse (dtCfgAgenda.Rows.Count <= 0) Then
            dtCfgAgenda = cmdAgendaMedica.GetConfiguracaoAgenda(NomeAgenda, Dia.ToString("dd/MM/yyyy"))
        End If

        If (dtCfgAgenda Is Nothing) OrElse (dtCfgAgenda.Rows.Count <= 0) Then
            Return Nothing
        End If

        Dim Horarios As New List(Of String)

        Dim DiaSemana As Integer
        Dim HoraInicioManha, HoraInicioTarde, HoraInicioNoite As String
        Dim HoraFimManha, HoraFimTarde, HoraFimNoite As String
        Dim IntervaloManha, IntervaloTarde, IntervaloNoite As String
        ' Both arrays are indexed by DayOfWeek, where Sunday is 0, so they must stay Sunday-first;
        ' the second holds the names of the per-day columns in the configuration row.
        Dim NomesDiasSemanaCols() As String = {"Dom", "Seg", "Ter", "Qua", "Qui", "Sex", "Sáb"}
        Dim NomesDiasSemanaClasse() As String = {"Domingo", "Segunda", "Terca", "Quarta", "Quinta", "Sexta", "Sabado"}
        Dim DiaSemanaTxt As String
        Dim HorariosAgendamento As String
        Dim DsMarcacao As DataSet = Nothing
        Dim Registro As DataRow
        Dim EhDiaDeTrabalho As Boolean
        Dim RepetirHorarios As Integer = 1
        Dim BloquearAtendimento As Boolean = False

        Dim DiaTrabalho As String
        Dim HouveAlteracao As Boolean = False

        EhDiaDeTrabalho = True
        DiaSemana = Dia.DayOfWeek
        ' The "ddd" abbreviation comes from the current culture, so DiasTrabalho must hold
        ' abbreviations in that culture; the match is a lower-cased substring test.
        DiaTrabalho = Dia.ToString("ddd").ToLower
        DiaSemanaTxt = NomesDiasSemanaClasse(DiaSemana)

        HorariosAgendamento = NomesDiasSemanaCols(DiaSemana)

        If (dtCfgAgenda.Rows(0)("DiasTrabalho").ToString.ToLower.Contains(DiaTrabalho) = False) Then
            EhDiaDeTrabalho = False
        End If

        ' Only a table carrying this column sets the repetition count here; non-numeric text keeps
        ' the default of 1.
        If dtCfgAgenda.Columns.Contains("NUMREPETICAOHORARIOS") Then
            HouveAlteracao = True
            If IsNumeric(dtCfgAgenda.Rows(0)("NUMREPETICAOHORARIOS").ToString) Then RepetirHorarios = Convert.ToInt32(dtCfgAgenda.Rows(0)("NUMREPETICAOHORARIOS").ToString)
        End If
        If dtCfgAgenda.Columns.Contains("BLOQUEARATENDIMENTO") Then
            HouveAlteracao = True
            If dtCfgAgenda.Rows(0)("BLOQUEARATENDIMENTO").ToString = "S" Then BloquearAtendimento = True
        End If
        If EhDiaDeTrabalho = True Then
            Registro = dtCfgAgenda.Rows(0)

            ' The weekday column holds the day's ranges separated by <PI>. Appending nine slashes
            ' guarantees at least ten pieces after Split, so indexes 0 to 8 always exist. Example:
            ' "08:00<PI>12:00" becomes "08:00/12:00/////////" and splits into "08:00", "12:00" and
            ' nine empty strings.
            Dim Temp As String = Registro(DiaSemanaTxt).ToString.Trim.Replace("<PI>", "/") + "/////////"

            ' Caso a agenda esteja com todos os horários liberados ou o valor seja nulo
            If (Temp = "Todos/////////") Or (Temp = "/////////") Then

                HoraInicioManha = Registro("InicioManha")
                HoraFimManha = Registro("FimManha")
                IntervaloManha = Registro("IntervaloManha")
                HoraInicioTarde = Registro("InicioTarde")
                HoraFimTarde = Registro("FimTarde")
                IntervaloTarde = Registro("IntervaloTarde")
                HoraInicioNoite = Registro("InicioNoite")
                HoraFimNoite = Registro("FimNoite")
                IntervaloNoite = Registro("IntervaloNoite")

            Else
                ' Because of the padding, each GetUpperBound test below succeeds, so these
                ' defaults are replaced, by an empty string when a piece is missing. In the
                ' example above the afternoon and evening get empty starts and are skipped later,
                ' and the empty morning interval becomes 30 inside PreencheHorarios.
                HoraInicioManha = "8"
                HoraFimManha = "12"
                IntervaloManha = "30"
                HoraInicioTarde = "14"
                HoraFimTarde = "18"
                IntervaloTarde = "30"
                HoraInicioNoite = "19"
                HoraFimNoite = "23"
                IntervaloNoite = "30"

                Dim Temp2() As String = Temp.Split("/")
                If Temp2 IsNot Nothing Then

                    ' Piece order is morning start, morning end, afternoon start, afternoon end,
                    ' morning interval, afternoon interval, evening start, evening end, evening
                    ' interval.
                    If Temp2.GetUpperBound(0) >= 0 Then HoraInicioManha = Temp2(0).Trim
                    If Temp2.GetUpperBound(0) >= 1 Then HoraFimManha = Temp2(1).Trim
                    If Temp2.GetUpperBound(0) >= 4 Then IntervaloManha = Temp2(4).Trim

                    If Temp2.GetUpperBound(0) >= 2 Then HoraInicioTarde = Temp2(2).Trim
                    If Temp2.GetUpperBound(0) >= 3 Then HoraFimTarde = Temp2(3).Trim
                    If Temp2.GetUpperBound(0) >= 5 Then IntervaloTarde = Temp2(5).Trim

                    If Temp2.GetUpperBound(0) >= 6 Then HoraInicioNoite = Temp2(6).Trim
                    If Temp2.GetUpperBound(0) >= 7 Then HoraFimNoite = Temp2(7).Trim
                    If Temp2.GetUpperBound(0) >= 8 Then IntervaloNoite = Temp2(8).Trim
                End If

                ' A non-empty per-day repetition value overrides the one from
                ' NUMREPETICAOHORARIOS; Convert.ToInt32 throws on non-integer text, and nothing in
                ' this method catches it.
                Select Case DiaSemanaTxt
                    Case "Segunda"
                        If Registro IsNot Nothing Then
                            If Registro("RepetirHSegunda").ToString.Length > 0 Then
                                RepetirHorarios = Convert.ToInt32(Registro("RepetirHSegunda").ToString)
                            End If
                        End If
                    Case "Terca"
                        If Registro IsNot Nothing Then
                            If Registro("RepetirHTerca").ToString.Length > 0 Then
                                RepetirHorarios = Convert.ToInt32(Registro("RepetirHTerca").ToString)
                            End If
                        End If
                    Case "Quarta"
                        If Registro IsNot Nothing Then
                            If Registro("RepetirHQuarta").ToString.Length > 0 Then
                                RepetirHorarios = Convert.ToInt32(Registro("RepetirHQuarta").ToString)
                            End If
                        End If
                    Case "Quinta"
                        If Registro IsNot Nothing Then
                            If Registro("RepetirHQuinta").ToString.Length > 0 Then
                                RepetirHorarios = Convert.ToInt32(Registro("RepetirHQuinta").ToString)
                            End If
                        End If
                    Case "Sexta"
                        If Registro IsNot Nothing Then
                            If Registro("RepetirHSexta").ToString.Length > 0 Then
                                RepetirHorarios = Convert.ToInt32(Registro("RepetirHSexta").ToString)
                            End If
                        End If
                    Case "Sabado"
                        If Registro IsNot Nothing Then
                            If Registro("RepetirHSabado").ToString.Length > 0 Then
                                RepetirHorarios = Convert.ToInt32(Registro("RepetirHSabado").ToString)
                            End If
                        End If
                    Case "Domingo"
                        If Registro IsNot Nothing Then
                            If Registro("RepetirHDomingo").ToString.Length > 0 Then
                                RepetirHorarios = Convert.ToInt32(Registro("RepetirHDomingo").ToString)
                            End If
                        End If
                End Select
            End If

            ' A period is generated only when both its start and end are non-empty.
            ' getHorarioAsSingle derives hour bounds from the texts (an end of "12:00" becomes
            ' 13), but ObtemValorHorario applies them only to values without a colon, and
            ' FormataHora adds a colon to any one- or two-character hour.
            If HoraInicioManha <> "" AndAlso HoraFimManha <> "" Then
                PreencheHorarios(Horarios, HoraInicioManha, HoraFimManha, IntervaloManha, Dia.ToString("dd/MM/yyyy"), getHorarioAsSingle(HoraInicioManha, 8), getHorarioAsSingle(HoraFimManha, 12, True), RepetirHorarios, BloquearAtendimento)
            End If
            If HoraInicioTarde <> "" AndAlso HoraFimTarde <> "" Then
                PreencheHorarios(Horarios, HoraInicioTarde, HoraFimTarde, IntervaloTarde, Dia.ToString("dd/MM/yyyy"), getHorarioAsSingle(HoraInicioTarde, 14), getHorarioAsSingle(HoraFimTarde, 18, True), RepetirHorarios, BloquearAtendimento)
            End If
            If HoraInicioNoite <> "" AndAlso HoraFimNoite <> "" Then
                PreencheHorarios(Horarios, HoraInicioNoite, HoraFimNoite, IntervaloNoite, Dia.ToString("dd/MM/yyyy"), getHorarioAsSingle(HoraInicioNoite, 19), getHorarioAsSingle(HoraFimNoite, 23, True), RepetirHorarios, BloquearAtendimento)
            End If
            ' Periods are appended morning, afternoon, evening, so the list is in time order only
            ' if the configured periods are.
            Return Horarios
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Appends one "HH:mm" string per step from Inicio to Fim inclusive, each repeated Repeticoes
    ''' times. Example: "8", "12", "30" become 480, 720 and 30 minutes, giving 08:00, 08:30 up to
    ''' 12:00, nine entries with one repetition. A start after the end adds nothing.
    ''' </summary>
    Private Shared Sub PreencheHorarios(ByVal Lista As List(Of String), ByVal Inicio As String, ByVal Fim As String, ByVal Intervalo As String, ByVal Data As String, ByVal HoraMin As Single, ByVal HoraMax As Single, ByVal Repeticoes As Integer, ByVal Bloqueado As Boolean)
        Dim ValorHora, ValorInicio, ValorFim, ValorIntervalo As Single
        Dim Hora, Minuto As Integer
        Dim HorarioStr As String
        Dim Num As Integer = 1

        If Repeticoes < 1 Then Repeticoes = 1

        ValorInicio = ObtemValorHorario(FormataHora(Inicio), HoraMin, HoraMax)
        ValorFim = ObtemValorHorario(FormataHora(Fim), HoraMin, HoraMax)
        ' The interval is read as minutes: a colon form such as "00:15" gives 15, and a missing or
        ' unparseable value gives 0, which the next line turns into 30.
        ValorIntervalo = ObtemValorHorario(Intervalo, 0, 120)

        If ValorIntervalo = 0 Then ValorIntervalo = 30

        For ValorHora = ValorInicio To ValorFim Step ValorIntervalo
            ' Integer division and Mod split the minute count back into hour and minute, and
            ' Format pads both to two digits, which keeps the string comparisons in
            ' InsereAgendamentos in time order.
            Hora = (ValorHora \ 60)
            Minuto = (ValorHora Mod 60)
            HorarioStr = Format(Hora, "00") & ":" & Format(Minuto, "00")

            For Num = 1 To Repeticoes
                Lista.Add(HorarioStr)
            Next Num
        Next ValorHora

    End Sub

    ''' <summary>
    ''' Converts a time text to minutes. With a colon the result is hours*60 + minutes and is
    ''' returned at once without the clamp. Without one, the text is parsed as a plain number, 0 if
    ''' it does not parse, and then clamped to ValorMinimo..ValorMaximo. Example: "07:45" gives 465,
    ''' and "150" with bounds 0 and 120 gives 120.
    ''' </summary>
    Private Shared Function ObtemValorHorario(ByVal Horario As String, ByVal ValorMinimo As Single, ByVal ValorMaximo As Single) As Single
        Dim Pos As Integer
        Dim HH, MM As String

        Dim Minutos As Single
        Dim ValorMM As Single

        Horario = Horario.Trim
        If Horario <> "" Then

            Pos = Horario.IndexOf(":")
            If Pos <> -1 Then 'Se pode ser convertido para data, 
                ' Only the first two pieces are used, so "08:30:00" still gives 510; an
                ' unparseable piece counts as 0.
                Dim H() As String = Horario.Split(":")
                HH = H(0).Trim
                MM = H(1).Trim

                Minutos = 0
                If HH <> "" Then
                    If Not Single.TryParse(HH, Minutos) Then Minutos = 0
                End If
                If MM <> "" Then
                    If Not Single.TryParse(MM, ValorMM) Then ValorMM = 0
                End If

                Minutos = (Minutos * 60) + ValorMM
                Return Minutos
                '--------------------------------------------------------------
            Else

                If Not Single.TryParse(Horario, Minutos) Then Minutos = 0
            End If
        Else
            Minutos = 0
        End If

        Return Intervalo(Minutos, ValorMinimo, ValorMaximo)

    End Function
    ''' <summary>
    ''' Clamps Valor into VMin..VMax; when VMin exceeds VMax, the second test always wins and VMax
    ''' is returned.
    ''' </summary>
    Private Shared Function Intervalo(ByVal Valor As Single, ByVal VMin As Single, ByVal VMax As Single) As Single

        If Valor < VMin Then Valor = VMin
        If Valor > VMax Then Valor = VMax

        Return Valor
    End Function

    ''' <summary>
    ''' Normalises short hour texts to "HH:mm": "8" becomes "08:00", "14" becomes "14:00" and "8:30"
    ''' becomes "08:30"; anything else is returned unchanged. Horario must not be Nothing, since
    ''' Length is read first.
    ''' </summary>
    Private Shared Function FormataHora(ByVal Horario As String) As String
        Dim Retorno As String = ""
        If Horario.Length = 1 Then
            Retorno = "0" & Horario & ":" & "00"
            Return Retorno
        ElseIf Horario.Length = 2 Then
            Retorno = Horario & ":" & "00"
            Return Retorno
        ElseIf Horario.Contains(":") = True Then
            If Horario.Length = 4 Then
                Retorno = "0" & Horario
                Return Retorno
            End If
        End If
        Return Horario
    End Function

    ''' <summary>
    ''' Returns an hour number for use as a bound. A numeric text is returned as its value. A colon
    ''' text gives its hour part, plus one when isFinal is set. Text of neither kind, or any
    ''' exception, returns valueIfFail.
    ''' </summary>
    Private Shared Function getHorarioAsSingle(ByVal horario As String, ByVal valueIfFail As Single, Optional ByVal isFinal As Boolean = False) As Single
        Dim ret As Single = valueIfFail
        Try
            If IsNumeric(horario) Then Return Val(horario)

            Dim pos As Integer = horario.IndexOf(":")
            If pos <> -1 Then
                Dim h() As String = horario.Split(":")
                ' h(0) + 1 adds numerically because one operand is a number, so "12" + 1 gives 13.
                ret = IIf(isFinal, Val(h(0) + 1), h(0))
            End If
        Catch ex As Exception
            Return ret
        End Try
        Return ret
    End Function
    ' Inclui na lista de todos os horários possíveis os programados, bem como os encaixados.
    Private Shared Function MontaAgendaCompleta(ByVal dtAgendamentos As DataTable, _
                                       ByVal dtConfigAgenda As DataTable, _
                                       ByVal ListaTodosHorariosAgenda As List(Of String), _
                                       ByVal Dia As DateTime, _
                                       Optional ByVal Campos As String = "*") As DataTable
        ' Builds the full day table: one row per generated slot, then the bookings merged in by
        ' InsereAgendamentos, sorted by date and hour. With Campos "*" the table copies the
        ' bookings' schema; otherwise it has the listed fields, DATA and HORA when they are not
        ' listed, and CODAGENDAMENTO.
        Dim data As String = Dia.ToString("dd/MM/yyyy")
        Dim RepeticoesHorarios As Integer = 1
        Dim DtAgenda As DataTable
        Dim DtNewRow As DataRow
        Dim Linha As Integer
        Dim Data1 As Date
        Dim Coluna As DataColumn
        Dim CamposCopy As String
        Dim NecessitaCopiarDados As Boolean
        NecessitaCopiarDados = (Campos = "*")
        CamposCopy = Campos.ToUpper
        ' The repetition count decides how many bookings InsereAgendamentos may place on rows of
        ' the same hour; without the column, or with non-integer text, it stays 1. Reading it
        ' requires at least one configuration row.
        If dtConfigAgenda.Columns.Contains("NUMREPETICAOHORARIOS") Then
            If Integer.TryParse(dtConfigAgenda.Rows(0)("NUMREPETICAOHORARIOS").ToString, RepeticoesHorarios) = False Then
                RepeticoesHorarios = 1
            End If
        End If

        If NecessitaCopiarDados Then
            ' Clone copies the schema without rows, so the table holds only the slot rows added
            ' below; PERIODO and OCUPADO are added for the values set in the loop and by
            ' InsereAgendamentos.
            DtAgenda = dtAgendamentos.Clone
            Coluna = New DataColumn("PERIODO", System.Type.GetType("System.String"))
            DtAgenda.Columns.Add(Coluna)
            Coluna = New DataColumn("OCUPADO", System.Type.GetType("System.Boolean"))
            DtAgenda.Columns.Add(Coluna)
        Else
            DtAgenda = New DataTable
            CriarColunasAgenda(DtAgenda, Campos)
            Coluna = New DataColumn("CODAGENDAMENTO", System.Type.GetType("System.String"))
            DtAgenda.Columns.Add(Coluna)
        End If

        If ListaTodosHorariosAgenda IsNot Nothing Then
            For Linha = 0 To ListaTodosHorariosAgenda.Count - 1
                DtNewRow = DtAgenda.NewRow
                If (NecessitaCopiarDados) OrElse DtAgenda.Columns.Contains("DATA") Then
                    ' The date travels as a dd/MM/yyyy string and is parsed with the current
                    ' culture; if it does not parse, DATA stays null on every row.
                    If DateTime.TryParse(data, Data1) Then
                        DtNewRow!DATA = Data1
                    End If
                End If
                If (NecessitaCopiarDados) OrElse DtAgenda.Columns.Contains("HORA") Then
                    DtNewRow!HORA = ListaTodosHorariosAgenda(Linha)
                End If
                If (NecessitaCopiarDados) OrElse (CamposCopy.IndexOf("PERIODO") <> -1) Then
                    DtNewRow!PERIODO = ""
                End If
                If (NecessitaCopiarDados) OrElse (CamposCopy.IndexOf("OCUPADO") <> -1) Then
                    DtNewRow!OCUPADO = False
                End If
                DtAgenda.Rows.Add(DtNewRow)
            Next Linha
        End If
        ' InsereAgendamentos catches its own exceptions; either way, a failing merge leaves the
        ' slot rows plus whatever bookings were placed before the failure.
        Try
            InsereAgendamentos(DtAgenda, dtAgendamentos, Campos, RepeticoesHorarios)
        Catch ex As Exception

        End Try

        Try
            ' With a full copy, USRALTERACAO receives each row's ATENDENTE, and an empty ATENDENTE
            ' is filled from USRMARCACAO. If a needed column is missing or already present, the
            ' exception ends this step for all remaining rows.
            If NecessitaCopiarDados Then 'e a referência circular destes valores para dar prioridadeao atendente da consulta. 
                Coluna = New DataColumn("USRALTERACAO", System.Type.GetType("System.String"))
                DtAgenda.Columns.Add(Coluna)
                For Linha = 0 To DtAgenda.Rows.Count - 1
                    If (NecessitaCopiarDados) OrElse (CamposCopy.IndexOf("USRALTERACAO") <> -1) Then
                        DtAgenda.Rows(Linha)!USRALTERACAO = DtAgenda.Rows(Linha)!ATENDENTE
                    End If
                    If (NecessitaCopiarDados) OrElse (CamposCopy.IndexOf("ATENDENTE") <> -1) Then
                        If DtAgenda.Rows(Linha)!ATENDENTE.ToString.Trim = "" Then
                            DtAgenda.Rows(Linha)!ATENDENTE = DtAgenda.Rows(Linha)!USRMARCACAO
                        End If
                    End If
                Next Linha
            End If
        Catch ex As Exception

        End Try

        Dim SortStr As String
        SortStr = ""
        ' The sort fields follow the same substring tests used for the columns; when neither is
        ' named, the empty sort string keeps insertion order, with appended bookings after the
        ' slots.
        If (NecessitaCopiarDados) OrElse (CamposCopy.IndexOf("DATA") <> -1) Then
            SortStr = "Data"
        End If
        If (NecessitaCopiarDados OrElse (CamposCopy.IndexOf("HORA") <> -1)) Then
            If SortStr <> "" Then SortStr &= ",Hora" Else SortStr = "Hora"
        End If

        Dim sortedDV As DataView = New DataView(DtAgenda, "", SortStr, DataViewRowState.CurrentRows)
        ' ToTable materialises the sorted view as a new DataTable, which is what the caller
        ' receives.
        Return sortedDV.ToTable
    End Function

    ' Retorna lista de horários livres, sendo horário pecúliar com o texto 'encaixe' e separador ';'.
    ' Os encaixes podem ser de 2 tipos: sempre no início ou final da agenda (tipos 'MM:MM' e 'TT:TT', respectivamente)
    ' ou podendo haver um conflito entre horários de encaixe com o horário programado.
    ' Quando um horário programado possui um valor de 'Repetir horários' maior que 1 é possível que dois pacientes tenham
    ' o mesmo horário, sendo agendados em Especial. Neste caso, o horário é eliminado da lista de livre com tantas vezes quanto
    ' sua repetição.
    ' Portanto, o uso da informação de horários livres da agenda deve ser um uso que permita intervenções como esta.
    Private Shared Function MontaHorariosLivresAgenda(ByVal dtAgendamentos As DataTable, _
                                   ByVal dtConfigAgenda As DataTable, _
                                   ByVal ListaTodosHorariosAgenda As List(Of String), _
                                   ByVal Dia As DateTime, _
                                   Optional ByVal Campos As String = "*") As String
        Dim HorarioOcupado As String
        Dim Retorno As String = ""
        ' Any exception, such as a Nothing list at the first Remove, is swallowed, and the method
        ' returns whatever was joined so far, usually an empty string.
        Try
            ' Remove drops only the first equal entry and ignores hours not in the list, and it
            ' changes the caller's list in place. Example: 08:00, 08:00, 08:30 with one booking at
            ' 08:00 yields "08:00;08:30".
            For Linha As Integer = 0 To dtAgendamentos.Rows.Count - 1
                HorarioOcupado = dtAgendamentos.Rows(Linha)!Hora
                ListaTodosHorariosAgenda.Remove(HorarioOcupado)
            Next Linha
            If ListaTodosHorariosAgenda IsNot Nothing Then
                For Linha As Integer = 0 To ListaTodosHorariosAgenda.Count - 1
                    If Retorno = "" Then
                        Retorno = ListaTodosHorariosAgenda(Linha)
                    Else
                        Retorno &= ";" & ListaTodosHorariosAgenda(Linha)
                    End If
                Next Linha
            End If
            Return Retorno
        Catch ex As Exception

        End Try
        Return Retorno
    End Function


    ''' <summary>
    ''' Creates columns from a select-style field list such as "NOME as Paciente, DATA". ' as ' or '
    ''' AS ' separates the source field from the alias. The alias names the column, and the source
    ''' field becomes its Caption, which CopiaDados also matches on.
    ''' </summary>
    Private Shared Sub CriarColunasAgenda(ByVal dt As DataTable, _
                                           ByVal Campos As String)
        Try
            Campos = Campos.Replace(" as ", "|")
            Campos = Campos.Replace(" AS ", "|")
            Dim Coluna As DataColumn
            Dim CamposArr() As String = Campos.Split(",")
            Dim CamposArr2() As String = Campos.ToUpper.Split(",")
            Dim CampoTabela As String
            Dim CampoAlias As String
            Dim Pos As Integer
            ' The test is a substring search over the whole list, so any field or alias containing
            ' DATA counts as present.
            If Campos.ToUpper.IndexOf("DATA") = -1 Then
                Coluna = New DataColumn("DATA", System.Type.GetType("System.DateTime"))
                dt.Columns.Add(Coluna)
            End If
            If Campos.ToUpper.IndexOf("HORA") = -1 Then
                Coluna = New DataColumn("HORA", System.Type.GetType("System.String"))
                dt.Columns.Add(Coluna)
            End If
            For Coluna2 As Integer = 0 To CamposArr.Length - 1
                Pos = CamposArr2(Coluna2).IndexOf("|")
                If Pos <> -1 Then
                    Dim m() As String = CamposArr(Coluna2).Split("|")
                    CampoTabela = m(0).Trim
                    CampoAlias = m(1).Trim
                Else
                    CampoTabela = CamposArr(Coluna2).Trim
                    CampoAlias = CampoTabela
                End If
                ' The column type follows the alias: DateTime when it contains DATA, Boolean when
                ' it contains OCUPADO, String otherwise. A duplicate name makes Add throw, and the
                ' Catch then leaves the remaining fields without columns.
                If CampoAlias.ToUpper.IndexOf("DATA") <> -1 Then
                    Coluna = New DataColumn(CampoAlias, System.Type.GetType("System.DateTime"))
                ElseIf CampoAlias.ToUpper.IndexOf("OCUPADO") <> -1 Then
                    Coluna = New DataColumn(CampoAlias, System.Type.GetType("System.Boolean"))
                Else
                    Coluna = New DataColumn(CampoAlias, System.Type.GetType("System.String"))
                End If
                Coluna.Caption = CampoTabela
                dt.Columns.Add(Coluna)
            Next Coluna2

        Catch ex As Exception
            Dim msg As String = ex.ToString
        End Try
    End Sub
    ''' <summary>
    ''' Merges the bookings in DtOrigem into the slot rows of DtDestino, matching on the Hora text
    ''' compared as strings, which orders zero-padded HH:mm values by time. Example with slots
    ''' 08:00, 08:30 and last slot 12:00: a booking at 08:15 passes 08:00, is smaller than 08:30 and
    ''' is appended as an extra row, while a booking at 13:00 is larger than 12:00 and is appended
    ''' as soon as the first slot is checked.
    ''' </summary>
    Private Shared Sub InsereAgendamentos(ByVal DtDestino As DataTable, ByVal DtOrigem As DataTable, ByVal Campos As String, Optional ByVal maxRepeticoes As Integer = 1)
        Try

            Dim NewRow As DataRow
            Dim ValorDestino, ValorOrigem, ValorLinhaAnterior As String
            Dim Lista As New List(Of String)
            Dim qtEncaixes As Integer = 0
            Dim bCopiaCompleta As Boolean = Campos = "*"


            ' The last slot's hour marks the end of the agenda, and bookings later than it are
            ' appended. With an empty slot table every booking is appended as its own row.
            Dim bSemHorarios As Boolean = (DtDestino.Rows.Count = 0)
            If Not bSemHorarios Then ValorLinhaAnterior = DtDestino.Rows(DtDestino.Rows.Count - 1)!Hora

            For LinhaOrigem As Integer = 0 To DtOrigem.Rows.Count - 1
                ValorOrigem = DtOrigem.Rows(LinhaOrigem)!Hora
                If bSemHorarios Then
                    NewRow = DtDestino.NewRow
                    DtDestino.Rows.Add(NewRow)
                    CopiaDados(DtDestino, DtDestino.Rows.IndexOf(NewRow), DtOrigem, LinhaOrigem)
                    If bCopiaCompleta OrElse (Campos.ToUpper.IndexOf("OCUPADO") <> -1) Then
                        NewRow!Ocupado = True
                    End If
                    Continue For
                End If

                ' The upper bound is read once when the loop starts, so rows appended while
                ' placing this booking are not scanned for it.
                For LinhaDestino As Integer = 0 To DtDestino.Rows.Count - 1

                    ValorDestino = DtDestino.Rows(LinhaDestino)!Hora
                    If ValorOrigem = ValorDestino Then

                        ' Lista counts how many bookings have already landed on each hour. Up to
                        ' maxRepeticoes bookings fill the hour's slots in turn (a repeated hour's
                        ' rows lie together), and any more at the same hour are appended as extra
                        ' rows.
                        Dim LinhaLivre As Integer = LinhaDestino + QtOcorrencias(Lista, ValorDestino.ToString)
                        ' Example with maxRepeticoes 2 and slot rows 08:00, 08:00: the first
                        ' booking at 08:00 fills the first row, the second finds one occurrence
                        ' and fills the next row, and a third finds two and is appended.
                        If QtOcorrencias(Lista, ValorDestino.ToString) < maxRepeticoes AndAlso LinhaLivre < DtDestino.Rows.Count AndAlso DtDestino.Rows(LinhaLivre)!Hora = ValorDestino Then
                            CopiaDados(DtDestino, LinhaLivre, DtOrigem, LinhaOrigem)
                            Lista.Add(ValorDestino.ToString)
                            If bCopiaCompleta OrElse (Campos.ToUpper.IndexOf("OCUPADO") <> -1) Then
                                DtDestino.Rows(LinhaLivre)!Ocupado = True
                            End If

                        Else
                            NewRow = DtDestino.NewRow
                            DtDestino.Rows.Add(NewRow)
                            CopiaDados(DtDestino, DtDestino.Rows.IndexOf(NewRow), DtOrigem, LinhaOrigem)
                            If bCopiaCompleta OrElse (Campos.ToUpper.IndexOf("OCUPADO") <> -1) Then
                                NewRow!Ocupado = True
                            End If
                        End If
                        Exit For
                    ElseIf ValorOrigem < ValorDestino Then
                        ' A booking earlier than this slot and not equal to any earlier slot has
                        ' no row of its own, so it gets an extra row; the sort in
                        ' MontaAgendaCompleta later moves it into place.
                        NewRow = DtDestino.NewRow
                        DtDestino.Rows.Add(NewRow)
                        CopiaDados(DtDestino, DtDestino.Rows.IndexOf(NewRow), DtOrigem, LinhaOrigem)
                        If bCopiaCompleta OrElse (Campos.ToUpper.IndexOf("OCUPADO") <> -1) Then
                            NewRow!Ocupado = True
                        End If
                        Lista.Add(ValorOrigem.ToString)
                        Exit For
                    ElseIf ValorOrigem.ToUpper.Trim = "TT:TT" Or ValorOrigem.ToUpper.Trim = "MM:MM" Then
                        ' "TT:TT" and "MM:MM" sort above digit hours, so they reach this branch on
                        ' the first slot row, before the after-last test, and are appended by
                        ' CopiaDadosEncaixe without setting Ocupado.
                        qtEncaixes += 1
                        CopiaDadosEncaixe(DtDestino, DtOrigem, LinhaOrigem)
                        Exit For

                    ElseIf ValorOrigem > ValorLinhaAnterior Then
                        ' Bookings later than the last slot's hour go to new rows at the end.
                        NewRow = DtDestino.NewRow
                        DtDestino.Rows.Add(NewRow)
                        CopiaDados(DtDestino, DtDestino.Rows.IndexOf(NewRow), DtOrigem, LinhaOrigem)
                        If bCopiaCompleta OrElse (Campos.ToUpper.IndexOf("OCUPADO") <> -1) Then
                            NewRow!Ocupado = True
                        End If
                        Lista.Add(ValorOrigem.ToString)
                        Exit For

                    End If



                Next LinhaDestino
            Next LinhaOrigem
        Catch ex As Exception
            ' Any exception stops the merge, so bookings after the failing one are left out of the
            ' table.
            Dim msg As String = ex.ToString
        End Try
    End Sub


    ''' <summary>
    ''' Counts the entries of lista equal to valor; the count is the number of bookings already
    ''' placed on that hour.
    ''' </summary>
    Private Shared Function QtOcorrencias(ByVal lista As List(Of String), ByVal valor As String) As Integer
        Try
            Dim cont As Integer = 0
            For Each r As String In lista
                If r = valor Then cont += 1
            Next
            Return cont
        Catch ex As Exception
            Dim msg As String = ex.ToString
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Copies one booking row into a destination row. Each source column goes to the first
    ''' destination column whose name or caption matches it case-insensitively. Null source values
    ''' leave the destination as it was, so a slot row keeps its own DATA or HORA when the booking's
    ''' is null.
    ''' </summary>
    Private Shared Sub CopiaDados(ByVal Destino As DataTable, ByVal LinhaDestino As Integer, ByVal Origem As DataTable, ByVal LinhaOrigem As Integer)
        Dim Msg As String = ""
        ' An error on one column, such as a value the destination type rejects, ends the copy and
        ' leaves the remaining columns unset.
        Try
            For ColOrigem As Integer = 0 To Origem.Columns.Count - 1
                For ColDestino As Integer = 0 To Destino.Columns.Count - 1
                    Msg = ""
                    If Destino.Columns(ColDestino).ColumnName.ToUpper = Origem.Columns(ColOrigem).ColumnName.ToUpper Or Destino.Columns(ColDestino).Caption.ToUpper = Origem.Columns(ColOrigem).Caption.ToUpper Then
                        If Not IsDBNull(Origem.Rows(LinhaOrigem)(ColOrigem)) Then
                            ' Observation text is stored with carriage returns, line feeds and '|'
                            ' replaced by the tokens <CR>, <LF> and <PI>; <PI> is the same token
                            ' that the configuration strings use as a separator.
                            If Destino.Columns(ColDestino).Caption.ToUpper.Contains("OBSERVACAO") AndAlso Origem.Columns(ColOrigem).Caption.ToUpper.Contains("OBSERVACAO") Then
                                Destino.Rows(LinhaDestino)(ColDestino) = Origem.Rows(LinhaOrigem)(ColOrigem).ToString.Replace(vbCr, "<CR>").Replace(vbLf, "<LF>").Replace("|", "<PI>")
                            Else
                                Destino.Rows(LinhaDestino)(ColDestino) = Origem.Rows(LinhaOrigem)(ColOrigem)
                            End If
                        End If
                        Exit For
                    End If
                Next ColDestino
            Next ColOrigem
        Catch ex As Exception
            Dim msg2 As String = ex.ToString
        End Try
    End Sub
    ''' <summary>
    ''' Appends a new row for a fit-in booking and copies its non-null values with the same
    ''' name-or-caption matching as CopiaDados, but without escaping observation text and without
    ''' setting Ocupado.
    ''' </summary>
    Private Shared Sub CopiaDadosEncaixe(ByVal Destino As DataTable, ByVal Origem As DataTable, ByVal LinhaOrigem As Integer)
        Try
            Dim NewRow As DataRow
            Dim LinhaDestino As Integer
            NewRow = Destino.NewRow
            Destino.Rows.Add(NewRow)
            LinhaDestino = Destino.Rows.IndexOf(NewRow)
            For ColOrigem As Integer = 0 To Origem.Columns.Count - 1
                For ColDestino As Integer = 0 To Destino.Columns.Count - 1
                    If Destino.Columns(ColDestino).ColumnName.ToUpper = Origem.Columns(ColOrigem).ColumnName.ToUpper Or Destino.Columns(ColDestino).Caption.ToUpper = Origem.Columns(ColOrigem).Caption.ToUpper Then
                        If Not IsDBNull(Origem.Rows(LinhaOrigem)(ColOrigem)) Then
                            Destino.Rows(LinhaDestino)(ColDestino) = Origem.Rows(LinhaOrigem)(ColOrigem)
                        End If
                        Exit For
                    End If
                Next ColDestino
            Next ColOrigem
        Catch ex As Exception
            Dim msg As String = ex.ToString
        End Try
    End Sub

End Class
End Namespace
