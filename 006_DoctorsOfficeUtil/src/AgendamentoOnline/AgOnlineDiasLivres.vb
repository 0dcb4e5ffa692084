Imports System.Globalization
Imports System.Threading
Namespace AgendamentoOnline
Public Class AgOnlineDiasLivres
    Public Header As AgOnlineHeader
    Public DatasLivres As List(Of DataLivre)

End Class
Public Class DataLivre
    Public Property Data As DateTime
    Public Property HorasLivres As String

    ''' <summary>
    '''Retorna Nome abreviado do dia (Sex, Seg, Ter, Qua...)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getDiaNomeCurto() As String
        ' Changes the thread's culture, which stays pt-BR after return and affects all later
        ' formatting on this thread; "ddd" then gives Portuguese abbreviations.
        Dim ptbr As New CultureInfo("pt-BR")
        Thread.CurrentThread.CurrentCulture = ptbr
        Thread.CurrentThread.CurrentUICulture = ptbr

        Return Me.Data.ToString("ddd")
    End Function
    ''' <summary>
    ''' Retorna Nome Completo (Segunda-Feira, Terça-Feira, Quarta-Feira)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getDiaNomeLongo() As String
        ' Same lasting culture change as getDiaNomeCurto.
        Dim ptbr As New CultureInfo("pt-BR")

        Thread.CurrentThread.CurrentCulture = ptbr
        Thread.CurrentThread.CurrentUICulture = ptbr

        Return Me.Data.ToString("dddd")
    End Function

    ''' <summary>
    ''' Retorna números de dias à frente de hoje
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getDiasAFrente() As String
        ' Midnight today, so the current time of day is ignored; a Data three days ahead gives "3
        ' dias".
        Dim hoje As New DateTime(Now.Year, Now.Month, Now.Day)

        Dim diasAFrente As Long = DateDiff(DateInterval.Day, hoje, Me.Data)

        If diasAFrente = 0 Then
            Return "hoje"
        ElseIf diasAFrente = 1 Then
            Return "amanhã"
        Else
            Return diasAFrente.ToString() + " dias"
        End If

    End Function
End Class
End Namespace
