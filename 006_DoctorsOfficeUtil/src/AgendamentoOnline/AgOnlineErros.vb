Namespace AgendamentoOnline
''' <summary>
''' Error codes of the online agenda and the other remote tasks, with the text sent back to the
''' caller as "DRA_<code> - <description>".
''' </summary>
Public Class AgOnlineErros
    ''' <summary>
    ''' Each member's value is its own number, so CInt of a member gives the digits that follow
    ''' "DRA_" in the returned text.
    ''' </summary>
    Public Enum Erros
        DRA_8101 = 8101
        DRA_8103 = 8103
        DRA_8107 = 8107
        DRA_8120 = 8120
    End Enum

    ''' <summary>
    ''' Readable aliases with the same values as Erros, which lets getErrorFullDescriptionByEnum
    ''' pass CInt(Codigo) straight to the numeric lookup.
    ''' </summary>
    Public Enum ErrosCodigos
        HorarioOcupado = Erros.DRA_8101
        AgendamentoNaoEncontrado = Erros.DRA_8103
        CotacaoIndisponivel = Erros.DRA_8107
        ErroGetCfgInstituicao = Erros.DRA_8120
    End Enum

    Public Shared Function getErrorFullDescriptionByCode(ByVal Codigo As Integer) As String
        Dim Descricao As String
        ' The Integer is matched against the Erros values; any other number, e.g. 9999, still
        ' gives "DRA_9999 - Erro desconhecido".
        Select Case Codigo
            Case Erros.DRA_8101 : Descricao = "Horário já ocupado por outro paciente"
            Case Erros.DRA_8103 : Descricao = "Agendamento não encontrado"
            Case Erros.DRA_8107 : Descricao = "Cotação encerrada ou indisponível para resposta"
            Case Erros.DRA_8120 : Descricao = "Erro ao obter as configurações da instituição"
            Case Else : Descricao = "Erro desconhecido"
        End Select
        Return "DRA_" & Codigo.ToString & " - " & Descricao
    End Function

    Public Shared Function getErrorFullDescriptionByEnum(ByVal Codigo As ErrosCodigos) As String
        Return getErrorFullDescriptionByCode(CInt(Codigo))
    End Function
End Class
End Namespace
