' Declares the shared state of a partial command-handler class: fixed texts marking unavailable or
' remotely reserved agenda slots, INI and data paths built from the main module's system
' directory, a shared database connection and command, flags for the last event and the diary
' note, and settings for searching online agendas.
Imports PribeVio.BtrvCommand.btrfilereset

Imports DoctorsOffice.Util

Imports System.Data.Odbc


Imports DorreVex.ModuleSMS

Namespace cmdHandlers
    Partial Public Class cmdAgendaMedica

        Private Const cAgendaStringHorarioBloqueado As String = "XXXX    HORÁRIO NÃO DISPONÍVEL   XXXX"
        Private Const cAgendaStringHorarioReservado As String = "XXXX HORÁRIO RESERVADO REMOTAMENTE XXXX"

        Private Shared vetComandos() As String
        Private Shared NOMEAGENDA As String
        Private Shared DiretorioSistema As String = Principal.DiretorioSistema
        Private Shared AgendasINI As String = Principal.DiretorioSistema & "\dados\agendas.ini"
        Private Shared DoctorsINI As String = Principal.DiretorioSistema & "\doctors.ini"
        Private Shared NS As String = Principal.NS
        Private Shared conexao As PribeVio.BtrvConnection = Principal.Cn
        ''' <summary>
        ''' Shared fields initialize in declaration order, so conexao must stay above cmd and
        ''' DiretorioSistema above DiretorioDadosPublico; moved below, they would still read Nothing
        ''' here.
        ''' </summary>
        Private Shared cmd As New PribeVio.BtrvCommand("", conexao)
        Private Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"
        Public Shared LastEventDescription As String
        Public Shared LastEventHadError As Boolean
        Public Shared MsgParaDiario As String
        Public Shared AnotarDiario As Boolean

        Private Shared WithEvents dbAtendPac As ClasseDataAccess
        Public Shared WithEvents dbAtendimentoPaciente As ClasseDataAccess

        Private Shared AgOnlineNomeAgendaUnicaBuscar As String
        Private Shared AgOnlineIsAgendaUnicaBuscar As Boolean
        Private Shared AgOnlineMaxDiasBuscarAgendaUnica As Integer
        Private Shared _atualizarAgendasOnline As Boolean

    End Class

End Namespace
