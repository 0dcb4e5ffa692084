' Declares a Windows Forms form's constants and instance state: interval settings, status,
' client-type and result-type codes, fixed access strings, and fields for a connection, current
' task, client, timestamps and message senders.
Imports PribeVio
Imports System.Threading
Imports System.ComponentModel
Imports DorreVex.cmdHandlers
Imports Newtonsoft.Json
Imports DorreVex.Api.DoctorsApi
Imports ZenleTro

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmUsuarioRemoteServer
    Inherits System.Windows.Forms.Form

    Const cIntervaloVerificacaoOciosidade As Integer = 3
    Const cTempoMaximoVerificacaoTarefas As Integer = 5
    Const cTempoPadraoVerificacaoTarefas As Integer = 1
    Const cTempoIntervaloUpdateVariaveisGlobais As Integer = 3600

    Const cIntervaloPingDoctorsINI As Integer = 60

    ''' <summary>
    ''' Task status codes are the distinct values 0, 1 and 2, so each state is told apart only by
    ''' its number.
    ''' </summary>
    Const cStatusTarefaEncaminhada As Integer = 0
    Const cStatusTarefaProcessando As Integer = 1
    Const cStatusTarefaProcessada As Integer = 2
    Private Const cTipoClienteDorreVex As Integer = 1
    Private Const cTipoClienteGeral As Integer = 2
    Private Const cTipoClienteRevenda As Integer = 3
    Private Const cTipoClienteDegustacao As Integer = 4
    ''' <summary>
    ''' This result code is negative, outside the ranges the other code groups use.
    ''' </summary>
    Private Const cResultadoPendenciaFinanceira As Integer = -2
    Private Const cSenhaAcessoManutencao As String = "<maintenance-password>"
    Private Const cSenhaDorreVex As String = "<server-password>"
    Private Const cSenhaAcessoDireto As String = "<direct-access-password>"
    ''' <summary>
    ''' Result-type codes run 0 to 3, one value per result form.
    ''' </summary>
    Private Const cTipoResultadoString As Integer = 0
    Private Const cTipoResultadoByteArray As Integer = 1
    Private Const cTipoResultadoDataSet As Integer = 2
    Private Const cTipoResultadoZip As Integer = 3
    Const cClienteDorreVexNaoLogado As Integer = 1
    Const cSenhaAcessoManutencaoInvalida As Integer = 2

    Const cTipoDorreVexClinica As Integer = 1
    Const cTipoDorreVexUsuarios As Integer = 2

    Const EnviarResultado As Integer = 3

    ''' <summary>
    ''' The connection is Nothing until assigned.
    ''' </summary>
    Dim Cn As BtrvConnection
    Private VersaoDoctors As String
    Private MensagemErro As String
    Private Tarefa As ServicosDoctors.ClasseTarefa
    ''' <summary>
    ''' All three Date fields start at Date.MinValue until set.
    ''' </summary>
    Private DataHoraInicio, DataHoraUsuario, DataHoraConfiguracao As Date
    ''' <summary>
    ''' Both counters start at zero.
    ''' </summary>
    Private TempoOcioso, TempoRelogin As Integer
    Private Cliente As ServicosDoctors.ClasseCliente
    Private ChecarAtualizacoes As Boolean

    Private daoSMS As cmdEnvioSMS
    Private daoWPP As cmdEnvioWpps
    Private daoPesquisa As cmdEnvioPesquisa

    Private components As System.ComponentModel.IContainer

End Class
