Partial Public Class frmUsuarioRemoteServer
    Inherits System.Windows.Forms.Form

    Friend WithEvents btSQL As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbIntervalo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TimerOcioso As System.Windows.Forms.Timer
    Friend WithEvents TheadObterTarefas As System.ComponentModel.BackgroundWorker
    Friend WithEvents TrayIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents MenuTrayIcon As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ItemInformacoes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents itemFechar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btFechar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents itemAbrir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkIniciarAutomatico As System.Windows.Forms.CheckBox
    Friend WithEvents btReiniciar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ThreadExecutarTarefa As System.ComponentModel.BackgroundWorker
    Friend WithEvents btAtualizarDorreVex As System.Windows.Forms.ToolStripButton
    Friend WithEvents picChecarAtualizacoes As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbVersao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbServer As System.Windows.Forms.Label
    Friend WithEvents TimerAtualizaAgendasOnline As System.Windows.Forms.Timer
    Friend WithEvents TimerAgOnlineChecaReservasOrfas As System.Windows.Forms.Timer
    Friend WithEvents btAtualizaAgendas As System.Windows.Forms.ToolStripButton
    Friend WithEvents btDebug As System.Windows.Forms.ToolStripButton
    Friend WithEvents ThreadEnvioSMS As System.ComponentModel.BackgroundWorker
    Friend WithEvents btTestesDebug As System.Windows.Forms.Button
    Friend WithEvents ThreadSMSConfirmacaoAgendamento As System.ComponentModel.BackgroundWorker
    Friend WithEvents lbVersaoDoctors As System.Windows.Forms.Label
    Friend WithEvents ThreadSMSAniversarios As System.ComponentModel.BackgroundWorker
    Friend WithEvents ThreadUpdateGlobalVariables As System.ComponentModel.BackgroundWorker
    Friend WithEvents ThreadChecaUpdatesDoctors As System.ComponentModel.BackgroundWorker
    Friend WithEvents lbFormatoDataHora As System.Windows.Forms.Label
    Friend WithEvents ThreadEnvioWPPs As System.ComponentModel.BackgroundWorker
    Friend WithEvents ThreadWPPConfirmacaoAgendamento As System.ComponentModel.BackgroundWorker
    Friend WithEvents ThreadEnviaBKP_Nuvem As System.ComponentModel.BackgroundWorker
    Friend WithEvents ThreadEnvioPesquisa As System.ComponentModel.BackgroundWorker
    Friend WithEvents ThreadPesquisaAgendamento As System.ComponentModel.BackgroundWorker
End Class
