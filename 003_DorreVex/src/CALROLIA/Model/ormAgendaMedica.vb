' Holds one medical agenda appointment as a flat object, with most dates and times kept as text.
' The DataRow constructor reads each named column and turns the date columns into "dd/MM/yyyy"
' text, or "" when the value equals Date.MinValue according to the inherited isMinDate.
' ConverteDataTableToList applies that constructor row by row. The copy constructor duplicates
' another instance, and getDataNormal and getDataInvertida turn the Data text back into a Date or
' a year-first string.
Namespace CALROLIA.Model

    Public Class ormAgendaMedica
        Inherits ormBase
        Implements ImdlDoctors(Of ormAgendaMedica)

        ''' <summary>
        ''' Holds the appointment date as text: the DataRow constructor writes "dd/MM/yyyy" or "",
        ''' while getDataNormal also accepts an eight-digit year-first form.
        ''' </summary>
        Public Property Data As String
        Public Property Hora As String
        Public Property NomePaciente As String
        Public Property Atendente As String
        Public Property PacienteConfirmado As String
        Public Property TemObs As String
        Public Property Convenio As Short
        Public Property TemFicha As Short
        Public Property Tipo As String
        Public Property HoraChegada As Short
        Public Property CodPaciente As Integer
        Public Property Efetivada As String
        Public Property Telefone As String
        Public Property UsrMarcacao As String
        Public Property DtMarcacao As String
        Public Property HoraMarcacao As String
        Public Property UsrConfirmacao As String
        Public Property DtConfirmacao As String
        Public Property HoraConfirmacao As String
        Public Property DtUltimaAlteracao As String
        Public Property HoraUltimaAlteracao As String
        Public Property CodAgendamento As Integer
        Public Property NomeAgenda As String
        Public Property EnviarSMS As String
        Public Property EnviarEmail As String
        Public Property Email As String
        Public Property Telefone2 As String
        Public Property NumAgendamento As Short
        Public Property QntAgendamentos As Short
        Public Property CodProximoAgendamento As Integer
        Public Property Filler As String
        Public Property Observacao As String

#Region " Construtores "

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Each column is read by name, so a missing column makes the DataRow indexer throw. Text
        ''' columns use ToString, which gives "" for DBNull. Numeric columns go through
        ''' Convert.ToInt16 or ToInt32, which throw on DBNull; Int16 also throws on values outside
        ''' -32768 to 32767.
        ''' </summary>
        Public Sub New(ByVal r As DataRow)
            With Me
                ' DirectCast needs the column to hold a Date. Date.MinValue is stored as "" rather
                ' than as a formatted date, and the "/" in the format is the culture's date
                ' separator; the same rule applies to the other three date columns.
                .Data = IIf(isMinDate(DirectCast(r("DATA"), Date)), "", DirectCast(r("DATA"), Date).ToString("dd/MM/yyyy"))
                .Hora = r("HORA").ToString
                .NomePaciente = r("NOMEPACIENTE").ToString
                .Atendente = r("ATENDENTE").ToString
                .PacienteConfirmado = r("PACIENTECONFIRMADO").ToString
                .TemObs = r("TEMOBS").ToString
                .Convenio = Convert.ToInt16(r("CONVENIO"))
                ' TemFicha is a Short, so the text from ToString is converted to a number when it
                ' is assigned.
                .TemFicha = r("TEMFICHA").ToString
                .Tipo = r("TIPO").ToString
                .HoraChegada = Convert.ToInt16(r("HORACHEGADA"))
                .CodPaciente = Convert.ToInt32(r("CODPACIENTE"))
                .Efetivada = r("EFETIVADA").ToString
                .Telefone = r("TELEFONE").ToString
                .UsrMarcacao = r("USRMARCACAO").ToString
                .DtMarcacao = IIf(isMinDate(DirectCast(r("DTMARCACAO"), Date)), "", DirectCast(r("DTMARCACAO"), Date).ToString("dd/MM/yyyy"))
                .CodAgendamento = Convert.ToInt32(r("CODAGENDAMENTO"))
                .HoraMarcacao = r("HORAMARCACAO").ToString
                .UsrConfirmacao = r("USRCONFIRMACAO").ToString
                .DtConfirmacao = IIf(isMinDate(DirectCast(r("DTCONFIRMACAO"), Date)), "", DirectCast(r("DTCONFIRMACAO"), Date).ToString("dd/MM/yyyy"))
                .HoraConfirmacao = r("HORACONFIRMACAO").ToString
                .DtUltimaAlteracao = IIf(isMinDate(DirectCast(r("DTULTIMAALTERACAO"), Date)), "", DirectCast(r("DTULTIMAALTERACAO"), Date).ToString("dd/MM/yyyy"))
                .HoraUltimaAlteracao = r("HORAULTIMAALTERACAO").ToString
                .NomeAgenda = r("NOMEAGENDA").ToString
                .EnviarSMS = r("ENVIARSMS").ToString
                .EnviarEmail = r("ENVIAREMAIL").ToString
                .Email = r("EMAIL").ToString
                .Telefone2 = r("TELEFONE2").ToString
                .NumAgendamento = Convert.ToInt16(r("NUMAGENDAMENTO"))
                .QntAgendamentos = Convert.ToInt16(r("QNTAGENDAMENTOS"))
                .CodProximoAgendamento = Convert.ToInt32(r("CODPROXIMOAGENDAMENTO"))
                .Filler = r("FILLER").ToString
                .Observacao = r("OBSERVACAO").ToString
            End With
        End Sub

        ''' <summary>
        ''' Copies every property one at a time. All of them are strings or value types, so
        ''' assigning a property on either object later leaves the other unchanged.
        ''' </summary>
        Public Sub New(ByVal obj As ormAgendaMedica)
            With Me
                .Data = obj.Data
                .Hora = obj.Hora
                .NomePaciente = obj.NomePaciente
                .Atendente = obj.Atendente
                .PacienteConfirmado = obj.PacienteConfirmado
                .TemObs = obj.TemObs
                .Convenio = obj.Convenio
                .TemFicha = obj.TemFicha
                .Tipo = obj.Tipo
                .HoraChegada = obj.HoraChegada
                .CodPaciente = obj.CodPaciente
                .Efetivada = obj.Efetivada
                .Telefone = obj.Telefone
                .UsrMarcacao = obj.UsrMarcacao
                .DtMarcacao = obj.DtMarcacao
                .CodAgendamento = obj.CodAgendamento
                .HoraMarcacao = obj.HoraMarcacao
                .UsrConfirmacao = obj.UsrConfirmacao
                .DtConfirmacao = obj.DtConfirmacao
                .HoraConfirmacao = obj.HoraConfirmacao
                .DtUltimaAlteracao = obj.DtUltimaAlteracao
                .HoraUltimaAlteracao = obj.HoraUltimaAlteracao
                .NomeAgenda = obj.NomeAgenda
                .EnviarSMS = obj.EnviarSMS
                .EnviarEmail = obj.EnviarEmail
                .Email = obj.Email
                .Telefone2 = obj.Telefone2
                .NumAgendamento = obj.NumAgendamento
                .QntAgendamentos = obj.QntAgendamentos
                .CodProximoAgendamento = obj.CodProximoAgendamento
                .Filler = obj.Filler
                .Observacao = obj.Observacao
            End With
        End Sub

#End Region

#Region " Métodos "

        ''' <summary>
        ''' Reads Data back as a Date. An eight-character value without "/" is taken as year, month
        ''' and day: "20240315" is rebuilt as "15/03/2024" and parsed by Convert.ToDateTime under
        ''' the current culture, so it means 15 March only where that culture reads the day first.
        ''' </summary>
        Public Function getDataNormal() As Date
            If Not Data.Contains("/") And Len(Data) = 8 Then
                Return Convert.ToDateTime(Data.Substring(6, 2) & "/" & Data.Substring(4, 2) & "/" & Data.Substring(0, 4))
            Else
                ' Any other text, such as the "dd/MM/yyyy" form the DataRow constructor writes,
                ' goes to CDate, which also parses by the current culture. Data must therefore
                ' hold date text here.
                Return CDate(Data)
            End If
        End Function

        ''' <summary>
        ''' Only values longer than 8 characters with "/" are reparsed, so "15/03/2024" gives
        ''' "2024/03/15". The "/" in the format is the culture's date separator. Other values, such
        ''' as "" or "20240315", come back unchanged.
        ''' </summary>
        Public Function getDataInvertida() As String
            If Data.Length > 8 And Data.Contains("/") Then
                Return Convert.ToDateTime(Data).ToString("yyyy/MM/dd")
            Else
                Return Data
            End If
        End Function

        ''' <summary>
        ''' Builds one ormAgendaMedica per row through the DataRow constructor and keeps the table's
        ''' row order; an empty table gives an empty list. The method reads nothing from the
        ''' instance it is called on, so an instance made with New() can serve.
        ''' </summary>
        Public Function ConverteDataTableToList(ByVal dt As DataTable) As List(Of ormAgendaMedica) Implements ImdlDoctors(Of ormAgendaMedica).ConverteDataTableToList
            Dim List As List(Of ormAgendaMedica)

            List = New List(Of ormAgendaMedica)

            Dim obj As ormAgendaMedica
            For Each r As DataRow In dt.Rows
                obj = New ormAgendaMedica(r)
                List.Add(obj)
            Next

            Return List
        End Function
#End Region

    End Class

End Namespace
