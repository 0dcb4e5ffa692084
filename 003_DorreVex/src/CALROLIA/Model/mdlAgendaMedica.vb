' Represents one medical agenda appointment as text and small numbers, filled from a DataRow,
' copied from another instance, or left at defaults. The row constructor writes each date column
' as dd/MM/yyyy text, or as "" when isMinDate returns True. The date helpers then parse that text
' back into Date values or reorder it, so they depend on the format the row constructor wrote.
' ConverteDataTableToList runs the row constructor once per row to build the list the interface
' asks for.
Namespace CALROLIA.Model
Public Class mdlAgendaMedica
    Inherits mdlBase
    Implements ImdlDoctors(Of mdlAgendaMedica)

    Public Property Data() As String
    Public Property Hora() As String
    Public Property NomePaciente() As String
    Public Property Atendente() As String
    Public Property PacienteConfirmado() As String
    Public Property TemObs() As String
    Public Property Convenio() As Short
    Public Property TemFicha() As Short
    Public Property Tipo() As String
    Public Property HoraChegada() As Short
    Public Property CodPaciente() As Integer
    Public Property Efetivada() As String
    Public Property Telefone() As String
    Public Property UsrMarcacao() As String
    Public Property DtMarcacao() As String
    Public Property HoraMarcacao() As String
    Public Property UsrConfirmacao() As String
    Public Property DtConfirmacao() As String
    Public Property HoraConfirmacao() As String
    Public Property DtUltimaAlteracao() As String
    Public Property HoraUltimaAlteracao() As String
    Public Property CodAgendamento() As Integer
    Public Property NomeAgenda() As String
    Public Property EnviarSMS() As String
    Public Property EnviarEmail() As String
    Public Property Email() As String
    Public Property Telefone2() As String
    Public Property NumAgendamento() As Short
    Public Property QntAgendamentos() As Short
    Public Property CodProximoAgendamento() As Integer
    Public Property TipoAgendamento() As String
    Public Property EnviarPesquisa() As String
    Public Property Filler() As String
    Public Property Observacao() As String

    ''' <summary>
    ''' Sets most text properties to "" and the numeric ones to 0, so the row constructor starts
    ''' from known values.
    ''' </summary>
    Sub New()
        Data = ""
        Hora = ""
        NomePaciente = ""
        Atendente = ""
        PacienteConfirmado = ""
        TemObs = ""
        Convenio = 0
        TemFicha = 0
        Tipo = ""
        HoraChegada = 0
        CodPaciente = 0
        Efetivada = ""
        Telefone = ""
        UsrMarcacao = ""
        DtMarcacao = ""
        HoraMarcacao = ""
        UsrConfirmacao = ""
        DtConfirmacao = ""
        HoraConfirmacao = ""
        DtUltimaAlteracao = ""
        HoraUltimaAlteracao = ""
        CodAgendamento = 0
        NomeAgenda = ""
        EnviarSMS = ""
        EnviarEmail = ""
        Email = ""
        Telefone2 = ""
        NumAgendamento = 0
        QntAgendamentos = 0
        CodProximoAgendamento = 0
        Filler = ""
        Observacao = ""
    End Sub
    Sub New(ByVal r As DataRow)
        ' Runs the defaults first; every column is then read by name, and a missing column throws.
        Me.New()
        ' The column is cast to Date before anything else, so a DBNull or non-date value throws.
        ' IIf evaluates both branches, so the format call also runs when isMinDate is True. A
        ' value with day 5 and month 3 becomes "05/03/" followed by the four-digit year.
        Data = IIf(isMinDate(CType(r("DATA"), Date)) = True, "", CType(r("DATA"), Date).ToString("dd/MM/yyyy"))
        Hora = r("HORA").ToString
        NomePaciente = r("NOMEPACIENTE").ToString
        Atendente = r("ATENDENTE").ToString
        PacienteConfirmado = r("PACIENTECONFIRMADO").ToString
        TemObs = r("TEMOBS").ToString
        ' Convert.ToInt16 throws on DBNull and on values outside the Short range.
        Convenio = Convert.ToInt16(r("CONVENIO"))
        ' The text is converted implicitly to Short, so non-numeric text throws here.
        TemFicha = r("TEMFICHA").ToString
        Tipo = r("TIPO").ToString
        HoraChegada = Convert.ToInt16(r("HORACHEGADA"))
        CodPaciente = Convert.ToInt32(r("CODPACIENTE"))
        Efetivada = r("EFETIVADA").ToString
        Telefone = r("TELEFONE").ToString
        UsrMarcacao = r("USRMARCACAO").ToString
        DtMarcacao = IIf(isMinDate(CType(r("DTMARCACAO"), Date)) = True, "", CType(r("DTMARCACAO"), Date).ToString("dd/MM/yyyy"))
        CodAgendamento = Convert.ToInt32(r("CODAGENDAMENTO"))
        HoraMarcacao = r("HORAMARCACAO").ToString
        UsrConfirmacao = r("USRCONFIRMACAO").ToString
        DtConfirmacao = IIf(isMinDate(CType(r("DTCONFIRMACAO"), Date)) = True, "", CType(r("DTCONFIRMACAO"), Date).ToString("dd/MM/yyyy"))
        HoraConfirmacao = r("HORACONFIRMACAO").ToString
        DtUltimaAlteracao = IIf(isMinDate(CType(r("DTULTIMAALTERACAO"), Date)) = True, "", CType(r("DTULTIMAALTERACAO"), Date).ToString("dd/MM/yyyy"))
        HoraUltimaAlteracao = r("HORAULTIMAALTERACAO").ToString
        NomeAgenda = r("NOMEAGENDA").ToString
        EnviarSMS = r("ENVIARSMS").ToString
        EnviarEmail = r("ENVIAREMAIL").ToString
        Email = r("EMAIL").ToString
        Telefone2 = r("TELEFONE2").ToString
        NumAgendamento = Convert.ToInt16(r("NUMAGENDAMENTO"))
        QntAgendamentos = Convert.ToInt16(r("QNTAGENDAMENTOS"))
        CodProximoAgendamento = Convert.ToInt32(r("CODPROXIMOAGENDAMENTO"))
        TipoAgendamento = r("TIPOAGENDAMENTO").ToString
        EnviarPesquisa = r("ENVIARPESQUISA").ToString
        Filler = r("FILLER").ToString
        Observacao = r("OBSERVACAO").ToString
    End Sub
    ''' <summary>
    ''' Does not call Me.New(), so a property that is Nothing in obj stays Nothing here.
    ''' </summary>
    Sub New(ByVal obj As mdlAgendaMedica)
        Data = obj.Data
        Hora = obj.Hora
        NomePaciente = obj.NomePaciente
        Atendente = obj.Atendente
        PacienteConfirmado = obj.PacienteConfirmado
        TemObs = obj.TemObs
        Convenio = obj.Convenio
        TemFicha = obj.TemFicha
        Tipo = obj.Tipo
        HoraChegada = obj.HoraChegada
        CodPaciente = obj.CodPaciente
        Efetivada = obj.Efetivada
        Telefone = obj.Telefone
        UsrMarcacao = obj.UsrMarcacao
        DtMarcacao = obj.DtMarcacao
        CodAgendamento = obj.CodAgendamento
        HoraMarcacao = obj.HoraMarcacao
        UsrConfirmacao = obj.UsrConfirmacao
        DtConfirmacao = obj.DtConfirmacao
        HoraConfirmacao = obj.HoraConfirmacao
        DtUltimaAlteracao = obj.DtUltimaAlteracao
        HoraUltimaAlteracao = obj.HoraUltimaAlteracao
        NomeAgenda = obj.NomeAgenda
        EnviarSMS = obj.EnviarSMS
        EnviarEmail = obj.EnviarEmail
        Email = obj.Email
        Telefone2 = obj.Telefone2
        NumAgendamento = obj.NumAgendamento
        QntAgendamentos = obj.QntAgendamentos
        CodProximoAgendamento = obj.CodProximoAgendamento
        TipoAgendamento = obj.TipoAgendamento
        EnviarPesquisa = obj.EnviarPesquisa
        Filler = obj.Filler
        Observacao = obj.Observacao
    End Sub

    ''' <summary>
    ''' Eight characters with no slash are read as yyyyMMdd. Characters 7–8 become the day, 5–6 the
    ''' month and 1–4 the year, and they are rejoined as dd/MM/yyyy. Convert.ToDateTime parses with
    ''' the current culture, so that order reads correctly only under a day-first culture. Any other
    ''' text, including "", goes through CType, which throws when the text is not a date.
    ''' </summary>
    Public Function getDataNormal() As Date
        If Data.Contains("/") = False And Len(Data) = 8 Then
            Return Convert.ToDateTime(Data.Substring(6, 2) + "/" + Data.Substring(4, 2) + "/" + Data.Substring(0, 4))
        Else
            Return CType(Data, Date)
        End If
    End Function
    Public Function getDataInvertida() As String
        ' Only text longer than 8 characters with a slash is converted, such as the dd/MM/yyyy
        ' that the row constructor stores. "" and an 8-character yyyyMMdd come back unchanged.
        If Data.Length > 8 And Data.Contains("/") = True Then
            ' Parsing uses the current culture. In "yyyy/MM/dd", the slash is replaced by the
            ' culture's date separator.
            Return Convert.ToDateTime(Data).ToString("yyyy/MM/dd")
        Else
            Return Data
        End If
    End Function
    ''' <summary>
    ''' Falls back to today's date and to 00:00. DtUltimaAlteracao is read by fixed positions: day
    ''' at 0–1, month at 3–4, year at 6–9, which matches the dd/MM/yyyy that the row constructor
    ''' writes.
    ''' </summary>
    Public Function getDataHoraUltimaAlteracao() As Date
        Dim _year As Integer = Now.Year
        Dim _month As Integer = Now.Month
        Dim _day As Integer = Now.Day
        Dim _hour As Integer = 0
        Dim _minute As Integer = 0

        Try
            ' And evaluates all three TryParse calls. Text shorter than 10 characters, such as "",
            ' makes Substring throw, and the Catch returns Nothing, which for a Date is
            ' Date.MinValue.
            If Integer.TryParse(DtUltimaAlteracao.Substring(6, 4), _year) = True And _
               Integer.TryParse(DtUltimaAlteracao.Substring(3, 2), _month) = True And _
               Integer.TryParse(DtUltimaAlteracao.Substring(0, 2), _day) = True Then
                ' "14:30" gives hour 14 and minute 30, and "9" gives hour 9. Text with more than
                ' one colon, or a part that fails to parse, leaves the hour or minute at 0.
                Dim _h() As String = HoraUltimaAlteracao.Split(CChar(":"))

                If _h.Length = 2 Then
                    Integer.TryParse(_h(0), _hour)
                    Integer.TryParse(_h(1), _minute)

                ElseIf _h.Length = 1 Then
                    Integer.TryParse(_h(0), _hour)
                End If

                ' An impossible day, such as 31 in month 2, makes the Date constructor throw, and
                ' the Catch below returns Nothing.
                Return New Date(_year, _month, _day, _hour, _minute, 0)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Uses only the table, not this instance's properties. An empty table gives an empty list. An
    ''' exception from any row's constructor propagates, and no list is returned.
    ''' </summary>
    Public Function ConverteDataTableToList(dt As DataTable) As List(Of mdlAgendaMedica) Implements ImdlDoctors(Of mdlAgendaMedica).ConverteDataTableToList
        Dim _List As New List(Of mdlAgendaMedica)
        Dim obj As mdlAgendaMedica

        For Each Row As DataRow In dt.Rows
            obj = New mdlAgendaMedica(Row)
            _List.Add(obj)
        Next
        Return _List
    End Function
End Class
End Namespace
