Imports DoctorsOffice.DB.model.base
Imports System.Data.SqlClient
Imports DoctorsOffice.Util.Objetos
Imports DoctorsOffice.DB.model
Imports DorreVex.DB.DAL
Imports DoctorsOffice.Util


Namespace ServicosDoctors

#Region "Delegates"

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaAlteraStatusAgendamentoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaAlteraStatusAgendamentoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaAtualizaHorariosAgendaOnlineCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaAtualizaHorariosAgendaOnlineCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaBloquearHorarioCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaBloquearHorarioCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaConfirmarAgendamentoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaConfirmarAgendamentoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaConfirmarAgendamentoExCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaConfirmarAgendamentoExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaExcluirAgendamentoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaExcluirAgendamentoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaExcluirBloqueioHorarioCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaExcluirBloqueioHorarioCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaExcluirReservaHorarioCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaExcluirReservaHorarioCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaInserirAgendamentoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaInserirAgendamentoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaObterAgendaCompletaCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaObterAgendaCompletaCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaObterAgendamentoCodigoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaObterAgendamentoCodigoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaObterAgendamentoCodigoExCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaObterAgendamentoCodigoExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaObterAgendamentosCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaObterAgendamentosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaObterAgendamentosHorarioCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaObterAgendamentosHorarioCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaObterAgendamentosParaSMSCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaObterAgendamentosParaSMSCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaObterConfiguracaoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaObterConfiguracaoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaObterHorariosAgendaCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaObterHorariosAgendaCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaObterHorariosLivresCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaObterHorariosLivresCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaObterHorariosLivresExCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaObterHorariosLivresExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaObterListaAgendasCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaObterListaAgendasCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaObterListaAgendasUsuarioCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaObterListaAgendasUsuarioCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaObterListaAgendasUsuarioExCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaObterListaAgendasUsuarioExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaObterListaTiposDeAtendimentoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaObterListaTiposDeAtendimentoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaOnlineObterConfigCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaOnlineObterConfigCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaOnlineSetarConfigCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaOnlineSetarConfigCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaProcurarPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaProcurarPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaRemarcarAgendamentoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaRemarcarAgendamentoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaReservarHorarioCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaReservarHorarioCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAgendaSMSMarcarEnviadosCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAgendaSMSMarcarEnviadosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAnexosObterAnexoByIDCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAnexosObterAnexoByIDCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAnexosObterAnexosByFiterDataCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAnexosObterAnexosByFiterDataCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAnexosObterArquivoAnexoByIDCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAnexosObterArquivoAnexoByIDCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
    Public Delegate Sub ConsumidorAnexosObterCodigoAcessoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAnexosObterCodigoAcessoCompletedEventArgs)

#End Region

End Namespace
