' Holds shared status fields and a shared ClasseDataAccess handle for agenda data access.
Imports System.Web
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms
Imports DoctorsOffice.Util.Utils
Imports DorreVex.CALROLIA
Imports PribeVio

Namespace cmdHandlers

    Public Class cmdAgendaMedicaDA

        Public Shared LastEventDescription As String
        Public Shared LastEventHadError As Boolean
        Public Shared MsgParaDiario As String  ' informar quando existir alguma mensagem a ser enviada ao Agendador
        Public Shared AnotarDiario As Boolean
        Private Shared DiretorioSistema As String = Principal.DiretorioSistema
        ''' <summary>
        ''' Built once when the type initializes, from Principal.DiretorioSistema; for example,
        ''' C:\Sys gives C:\Sys\DADOS.
        ''' </summary>
        Private Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"

        Public Shared dbAgenda As DoctorsOffice.Util.ClasseDataAccess


        Public Shared Function GetAgendamentosPorPeriodo(NomeAgenda As String, DtInicio As String, DtFim As String, ByRef ColSaida As Collection) As Boolean

            LastEventDescription = ""
            LastEventHadError = False

        End Function

        ''' <summary>
        ''' Instance method that replaces the shared dbAgenda for every caller and points the shared
        ''' ClasseDataAccess.DataBasePath at the DADOS folder; it returns True without opening any
        ''' table.
        ''' </summary>
        Public Function AbrirConexao() As Boolean
            dbAgenda = New ClasseDataAccess
            ClasseDataAccess.DataBasePath = DiretorioDadosPublico
            Return True

        End Function


    End Class

End Namespace
