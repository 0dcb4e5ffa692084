Option Strict Off
Option Explicit On

Namespace ServicosDoctors

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorGeralPossuiAPIWhatsappCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorGeralPossuiAPIWhatsappCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoAnexarImagemExCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoAnexarImagemExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoAnexarImagemCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoAnexarImagemCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterListaHistoricosCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterListaHistoricosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterListaHistoricosExCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterListaHistoricosExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterHistoricoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterHistoricoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterHistoricoFormatadoExCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterHistoricoFormatadoExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterHistoricoFormatadoComPosicoesCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterHistoricoFormatadoComPosicoesCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterLinhaHistoricoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterLinhaHistoricoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoAtualizarLinhaHistoricoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoAtualizarLinhaHistoricoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorPreConsultaInsertPreConsultaCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorPreConsultaInsertPreConsultaCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoInsertHistoricoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoInsertHistoricoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterFormatoExCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterFormatoExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterFormatoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterFormatoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorPreConsultaObterFormatoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorPreConsultaObterFormatoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterHistoricoFormatadoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterHistoricoFormatadoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterHistoricosPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterHistoricosPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterImagensHistoricoPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterImagensHistoricoPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterAnexoHistoricoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterAnexoHistoricoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterTextoAnexoExCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterTextoAnexoExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterTextoAnexoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterTextoAnexoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoObterFormatosCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoObterFormatosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorHistoricoAdicionarLembreteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorHistoricoAdicionarLembreteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiImagesGetByPathCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiImagesGetByPathCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorImagensObterImagemDetalhePessoaCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorImagensObterImagemDetalhePessoaCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorImpresosGeraisObterModeloAtestadoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorImpresosGeraisObterModeloAtestadoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorImpresosGeraisObterAtestadoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorImpresosGeraisObterAtestadoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorImpGeraisObterCabecalhoOuRodapeImpressosCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorImpGeraisObterCabecalhoOuRodapeImpressosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorImpresosGeraisObterGpExamesCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorImpresosGeraisObterGpExamesCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorImpresosGeraisObterExamesFromGpCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorImpresosGeraisObterExamesFromGpCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorImpresosGeraisObterExamesRotinasCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorImpresosGeraisObterExamesRotinasCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorReceitaObterConfiguracaoImpressosCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorReceitaObterConfiguracaoImpressosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorImpressosColocarWPPFilaPendentesCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorImpressosColocarWPPFilaPendentesCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiLaudoGetByPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiLaudoGetByPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiLaudoGetByCodExamPaciCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiLaudoGetByCodExamPaciCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorLaudoObterLaudosExbicaoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorLaudoObterLaudosExbicaoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorLaudoObterLaudoExbicaoByIdCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorLaudoObterLaudoExbicaoByIdCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorNuvemObterEspacoLivreDataCenterCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorNuvemObterEspacoLivreDataCenterCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorNuvemObterListaArquivosCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorNuvemObterListaArquivosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorNuvemObterArquivoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorNuvemObterArquivoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorNuvemEliminarArquivoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorNuvemEliminarArquivoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorNuvemCopiarArquivoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorNuvemCopiarArquivoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorNuvemRenomearArquivoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorNuvemRenomearArquivoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorNuvemCriarPastaCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorNuvemCriarPastaCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorNuvemCompartilharPastaCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorNuvemCompartilharPastaCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorPacienteObterPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorPacienteObterPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorPacienteObterPacienteNomeCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorPacienteObterPacienteNomeCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorPacienteObterPacienteCodigoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorPacienteObterPacienteCodigoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorPacienteObterImagemPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorPacienteObterImagemPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorPacienteObterImagemFichaPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorPacienteObterImagemFichaPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorPacienteObterImagemPrincipalFichaPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorPacienteObterImagemPrincipalFichaPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorPacienteObterListaImagensFichaPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorPacienteObterListaImagensFichaPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorPacienteObterListaImagensPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorPacienteObterListaImagensPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorPacienteEnviarImagemPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorPacienteEnviarImagemPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorPacienteEnviarImagemFichaPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorPacienteEnviarImagemFichaPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorPacienteAutocompleteNomePacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorPacienteAutocompleteNomePacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorPacienteAdicionarObservacaoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorPacienteAdicionarObservacaoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorPacienteInsertUpdatePacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorPacienteInsertUpdatePacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorReceitaObterArquivoRCECompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorReceitaObterArquivoRCECompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorReceitaObterConfiguracaoReceitaCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorReceitaObterConfiguracaoReceitaCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorReceitaSetarTipoListaRemedioCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorReceitaSetarTipoListaRemedioCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorReceitaObterTipoListaRemedioCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorReceitaObterTipoListaRemedioCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorReceitaObterListaMedicamentosCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorReceitaObterListaMedicamentosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorReceitaObterDetalheMedicamentoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorReceitaObterDetalheMedicamentoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorReceitaObterCabecalhoOuRodapeCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorReceitaObterCabecalhoOuRodapeCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorAnexosSalvarArquivoAnexoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAnexosSalvarArquivoAnexoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorAnexosObterCodigoPDFCriadoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAnexosObterCodigoPDFCriadoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorAnexosUpdateAnexoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAnexosUpdateAnexoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorAnexosSalvarArquivoAnexoExCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorAnexosSalvarArquivoAnexoExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorSMSColocarSMSFilaPendentesCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorSMSColocarSMSFilaPendentesCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiAgOnlineGetDadosClienteCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiAgOnlineGetDadosClienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiAgOnlineGetTodasAgendasCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiAgOnlineGetTodasAgendasCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiAgOnlineGetAgendaEspecificaCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiAgOnlineGetAgendaEspecificaCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiGetObsGeralCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiGetObsGeralCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiAgOnlineGetByFiltersCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiAgOnlineGetByFiltersCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiAgOnlineGetAgendasByNSCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiAgOnlineGetAgendasByNSCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiAgOnlineGetByCboCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiAgOnlineGetByCboCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiAgOnlineGetByCboCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the raw values of the finished call; only element 0 is ever read, as the string
        ''' result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly builds these arguments, passing the return values
        ''' together with the call's fault, cancel flag and user state.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps these as Error, Cancelled and UserState, and
            ' RaiseExceptionIfNecessary checks the first two before Result is read.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference it was given rather than a copy of the elements.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws TargetInvocationException wrapping Error when the call failed, or
                ' InvalidOperationException when it was cancelled; in either case results is never
                ' read.
                Me.RaiseExceptionIfNecessary
                ' With Option Strict Off, CType to String uses VB conversion: Nothing stays
                ' Nothing, and a non-string value such as a number becomes its text instead of
                ' failing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiAgOnlineGetPacienteByCPFCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiAgOnlineGetPacienteByCPFCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiAgOnlineGetPacienteByCPFCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same single-slot store; here slot 0 is expected to hold a ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The exception argument is Nothing on success; any non-Nothing value makes every
            ' later Result read throw.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Read Result only inside or after the completion handler; after a failed call it
                ' rethrows the failure instead of returning Nothing.
                Me.RaiseExceptionIfNecessary
                ' A cast to a class type succeeds only when slot 0 holds a ClasseResultado or
                ' Nothing; any other object throws InvalidCastException.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiCallGenericHandlerCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiCallGenericHandlerCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiCallGenericHandlerCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' One array per completed call; the array is not shared with other argument objects unless
        ''' the caller passes the same one twice.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' userState is whatever the caller attached to the async request, so a handler serving
        ''' several parallel calls can match this event to its request through UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Error is checked before Cancelled, so when both are set the caller sees the
                ' wrapped error rather than the cancel.
                Me.RaiseExceptionIfNecessary
                ' Returns the object held in slot 0 itself, so a handler that changes its members
                ' changes what any other handler reading these arguments sees.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiAgOnlineBloquearHorarioCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiAgOnlineBloquearHorarioCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiAgOnlineBloquearHorarioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result array for one completed call; the object in slot 0 is returned by every Result
        ''' read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Does no checks of its own; an empty or Nothing array is only noticed when Result is read
        ''' after the error and cancel checks pass.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Cancelled and UserState stay readable without any exception; only Result
                ' enforces the success check.
                Me.RaiseExceptionIfNecessary
                ' If results is an empty array, this index throws IndexOutOfRangeException once
                ' the checks above have passed.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiAgOnlineReservarHorarioCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiAgOnlineReservarHorarioCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiAgOnlineReservarHorarioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only slot 0 matters; any further elements the call returns are kept but never read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' exception, cancelled and userState pass straight to AsyncCompletedEventArgs without
        ''' change.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' The original fault is the InnerException of the thrown
                ' TargetInvocationException, so a handler that needs the underlying error must
                ' unwrap it.
                Me.RaiseExceptionIfNecessary
                ' A Nothing in slot 0 is returned as Nothing without error, so a caller must test
                ' for Nothing as well as catch exceptions.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiAgOnlineRenovarReservaCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiAgOnlineRenovarReservaCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiAgOnlineRenovarReservaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same single-result store, here with a ClasseResultado in slot 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Called once per completed request; the created object is then handed to the matching
        ''' completion handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Every read repeats both checks, so a handler reading Result several times pays
                ' for them each time; keep it in a local when used repeatedly.
                Me.RaiseExceptionIfNecessary
                ' Result has no setter, so handlers cannot replace the value; they can only change
                ' the members of the returned object.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiAgOnlineCancelarReservaCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiAgOnlineCancelarReservaCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiAgOnlineCancelarReservaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 is expected to be a ClasseResultado or Nothing.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The cancelled flag set here is what makes Result throw InvalidOperationException later.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' A handler should test Error and Cancelled first when it wants to avoid handling
                ' exceptions from this property.
                Me.RaiseExceptionIfNecessary
                ' Any object other than a ClasseResultado in slot 0 throws InvalidCastException
                ' here, not when the arguments are built.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiAgOnlineRealizaAgendamentoCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiAgOnlineRealizaAgendamentoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiAgOnlineRealizaAgendamentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the finished call's return values, read only through Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores the inputs without validation; all checks are deferred to the Result getter.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' The success check runs before the array is touched, so a failed call whose
                ' results is Nothing still reports its real error rather than a
                ' NullReferenceException.
                Me.RaiseExceptionIfNecessary
                ' The cast is a reference conversion: the same instance as slot 0 comes back, not
                ' a copy.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiAgOnlineRealizaAgendamentoV2CompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiAgOnlineRealizaAgendamentoV2CompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiAgOnlineRealizaAgendamentoV2CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Separate arguments type from RealizaAgendamento, though its Result is also a
        ''' ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same construction order as the other arguments: base state first, then the results
        ''' array.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' After a cancelled call, reading Result throws InvalidOperationException even if
                ' results holds a value.
                Me.RaiseExceptionIfNecessary
                ' Slot 0 must hold a ClasseResultado or Nothing for this cast to succeed.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiAgOnlineObtemImagemByCodCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiAgOnlineObtemImagemByCodCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiAgOnlineObtemImagemByCodCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only the first element of this array is exposed.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The exception argument here becomes Error on the base class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' A handler that ignores Error and reads Result directly still gets an exception
                ' on failure rather than a silent Nothing.
                Me.RaiseExceptionIfNecessary
                ' Returns Nothing when the call succeeded but put Nothing in slot 0.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAgendaOnlineObterConfigCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for this config read; slot 0 holds the ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Because the constructor is Friend, these arguments are only built by code in this
        ''' assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Reads after a failure rethrow, so the handler decides between using Error and
                ' catching from Result.
                Me.RaiseExceptionIfNecessary
                ' InvalidCastException here means slot 0 held something other than a
                ' ClasseResultado.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAgendaOnlineSetarConfigCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the config write; its value is still a ClasseResultado in slot 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' userState passes through unchanged, so UserState is the same object the request was
        ''' tagged with.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Error is wrapped, not thrown as is; catch TargetInvocationException to handle a
                ' failed call through Result.
                Me.RaiseExceptionIfNecessary
                ' No conversion beyond a type check; the same ClasseResultado instance is
                ' returned.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiCacheEliminaClienteCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiCacheEliminaClienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiCacheEliminaClienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the values returned by the cache elimination call; only the first is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Arguments are only built by code in this assembly, and only once per finished request.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Cancelled is checked only when Error is Nothing, so a call that both failed and
                ' was cancelled reports the failure.
                Me.RaiseExceptionIfNecessary
                ' An empty results array makes this line throw IndexOutOfRangeException after the
                ' checks succeed.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiCacheAlteraStatusClienteCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiCacheAlteraStatusClienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiCacheAlteraStatusClienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Single-slot return store for the status change call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The base constructor runs first, so Error and Cancelled are set before results.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' After a successful call this check throws nothing and costs little; it throws
                ' only for a failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 comes back as Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorChatObterListaUsuariosCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorChatObterListaUsuariosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorChatObterListaUsuariosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result array of the chat user list call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' userState lets one handler tell apart several list requests in flight.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' InvalidOperationException from here signals a cancelled call,
                ' TargetInvocationException a failed one.
                Me.RaiseExceptionIfNecessary
                ' Returns the ClasseResultado in slot 0 by reference.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorChatObterConversasCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorChatObterConversasCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorChatObterConversasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the finished call's values; slot 0 carries the ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' No copy of results is made; the stored array is the one the caller passed.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Read after completion only; the check uses the Error and Cancelled the
                ' constructor set.
                Me.RaiseExceptionIfNecessary
                ' A wrong object type in slot 0 surfaces here as InvalidCastException.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorChatObterMensagensConversasCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorChatObterMensagensConversasCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorChatObterMensagensConversasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Single result slot for the messages-of-conversations call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Cancelled and exception are stored on the base class for RaiseExceptionIfNecessary.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' A handler gets the wrapped fault by reading Result, or the plain fault by
                ' reading Error.
                Me.RaiseExceptionIfNecessary
                ' Slot 0 is returned without any conversion beyond a type check.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorChatObterMensagensNLidasConversasCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorChatObterMensagensNLidasConversasCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorChatObterMensagensNLidasConversasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the unread messages call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same four-argument shape as every other arguments type here, so one construction path
        ''' serves them all.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Throws before reading slot 0 whenever Error is set.
                Me.RaiseExceptionIfNecessary
                ' Returns Nothing rather than throwing when slot 0 is Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub UsuarioEfetuarLoginCompletedEventHandler(ByVal sender As Object, ByVal e As UsuarioEfetuarLoginCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class UsuarioEfetuarLoginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 of this array holds a ClasseCliente, not a ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built once per finished login request, with that request's user state.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseCliente
            Get
                ' A failed login call surfaces as TargetInvocationException from this getter, with
                ' the original fault inside.
                Me.RaiseExceptionIfNecessary
                ' The cast accepts only a ClasseCliente or Nothing in slot 0.
                Return CType(Me.results(0),ClasseCliente)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub UsuarioEfetuarLoginExCompletedEventHandler(ByVal sender As Object, ByVal e As UsuarioEfetuarLoginExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class UsuarioEfetuarLoginExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The Ex login variant also returns a ClasseCliente in slot 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Error and Cancelled come from the same async operation as results.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseCliente
            Get
                ' Cancelling the request makes this throw InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                ' Returns the same ClasseCliente instance the array holds.
                Return CType(Me.results(0),ClasseCliente)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub UsuarioObterListaTarefasCompletedEventHandler(ByVal sender As Object, ByVal e As UsuarioObterListaTarefasCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class UsuarioObterListaTarefasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds a whole array of ClasseTarefa, not a single object.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The results array is the outer container; the task array is its first element.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseTarefa()
            Get
                ' Checks run before the task array is reached.
                Me.RaiseExceptionIfNecessary
                ' The cast needs slot 0 to be a ClasseTarefa array or Nothing; the array itself is
                ' returned, so changing its elements changes what other readers see.
                Return CType(Me.results(0),ClasseTarefa())
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub UsuarioObterProximaTarefaCompletedEventHandler(ByVal sender As Object, ByVal e As UsuarioObterProximaTarefaCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class UsuarioObterProximaTarefaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds a single ClasseTarefa here, unlike the list call above.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores the array unchanged for the Result getter.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseTarefa
            Get
                ' Throws instead of returning when the call failed or was cancelled.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 comes back as Nothing, so a handler cannot tell "no task"
                ' apart from a missing value by this property alone.
                Return CType(Me.results(0),ClasseTarefa)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub UsuarioEnviarResultadoTarefaStringCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub UsuarioEnviarResultadoTarefaStringExCompletedEventHandler(ByVal sender As Object, ByVal e As UsuarioEnviarResultadoTarefaStringExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class UsuarioEnviarResultadoTarefaStringExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the call's Integer return value, boxed as Object.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The boxed Integer stays in the array until Result unboxes it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' The checks come first, so a failed call never produces a 0 through the
                ' conversion below.
                Me.RaiseExceptionIfNecessary
                ' With Option Strict Off this uses VB conversion: a boxed Integer unboxes, Nothing
                ' becomes 0, and a numeric string such as "12" becomes 12.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub UsuarioEnviarResultadoTarefaByteArrayCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub UsuarioEnviarResultadoTarefaCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub UsuarioEnviarResultadoTarefaExCompletedEventHandler(ByVal sender As Object, ByVal e As UsuarioEnviarResultadoTarefaExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class UsuarioEnviarResultadoTarefaExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Integer result store for the Ex send-result call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same construction as the other Integer-returning arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Error is wrapped in TargetInvocationException; Cancelled gives
                ' InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                ' A Double in slot 0 would be rounded by VB conversion (2.5 becomes 2, 3.5 becomes
                ' 4) instead of throwing; a value out of Integer range throws OverflowException.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub UsuarioObterBufferCompletedEventHandler(ByVal sender As Object, ByVal e As UsuarioObterBufferCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class UsuarioObterBufferCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the buffer as a Byte array.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The byte array is kept inside results as given.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' No bytes are returned when the call failed or was cancelled; the getter throws
                ' instead.
                Me.RaiseExceptionIfNecessary
                ' The array returned is the one in slot 0, so a handler that writes into it
                ' changes what any other reader of these arguments gets.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub UsuarioEnviarMensagemCompletedEventHandler(ByVal sender As Object, ByVal e As UsuarioEnviarMensagemCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class UsuarioEnviarMensagemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Integer return value of the send-message call sits in slot 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Constructed by code in this assembly only, once the send finishes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Checked on every read, not only the first.
                Me.RaiseExceptionIfNecessary
                ' A Nothing in slot 0 converts to 0, the same value as a real 0 result.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiEstoqueGetItensCotacaoUmFornecedorCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiEstoqueGetItensCotacaoUmFornecedorCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiEstoqueGetItensCotacaoUmFornecedorCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the items-of-a-quote call; slot 0 is a ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same base-then-results order as elsewhere.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' A handler catching from this getter gets the original fault through
                ' InnerException.
                Me.RaiseExceptionIfNecessary
                ' The ClasseResultado in slot 0 is returned by reference.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiEstoqueUpdateCotacaoItemCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiEstoqueUpdateCotacaoItemCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiEstoqueUpdateCotacaoItemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Single-slot store for the quote item update.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores exactly the array produced for this request.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Cancelled requests throw here even when a value was returned.
                Me.RaiseExceptionIfNecessary
                ' Only a ClasseResultado or Nothing in slot 0 passes this cast.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiEstoqueUpdateFornecedorCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiEstoqueUpdateFornecedorCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiEstoqueUpdateFornecedorCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the supplier update's ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' UserState is the tag of the request that finished.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' No value is returned on failure; the getter rethrows.
                Me.RaiseExceptionIfNecessary
                ' Same instance as slot 0, not a copy.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorGeralObterListaUsuariosCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorGeralObterListaUsuariosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorGeralObterListaUsuariosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the user list call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' One of several user-list arguments types; each keeps its own results.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Both checks run before the list is returned.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 comes back as Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorGeralObterListaUsuariosExCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorGeralObterListaUsuariosExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorGeralObterListaUsuariosExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the Ex user list call; same ClasseResultado slot.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' exception is Nothing when the call succeeded.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Reading after a cancelled call throws InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                ' An unexpected type in slot 0 throws InvalidCastException.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorGeralObterListaUsuariosAtivosCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorGeralObterListaUsuariosAtivosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorGeralObterListaUsuariosAtivosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the active users list.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stored once and not changed afterwards; no member of this type writes results again.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Each read checks Error first.
                Me.RaiseExceptionIfNecessary
                ' Returns the ClasseResultado held in slot 0.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorGeralObterDetalheUsuarioCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorGeralObterDetalheUsuarioCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorGeralObterDetalheUsuarioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the user detail call's result in slot 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, used once per finished detail request.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Failure rethrows here as TargetInvocationException.
                Me.RaiseExceptionIfNecessary
                ' Slot 0 must be a ClasseResultado or Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorGeralObterListaMedicosCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorGeralObterListaMedicosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorGeralObterListaMedicosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the doctor list call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Base state first, results second.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Cancelled calls throw here.
                Me.RaiseExceptionIfNecessary
                ' Returned by reference from slot 0.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorGeralObterListaConveniosCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorGeralObterListaConveniosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorGeralObterListaConveniosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the health-plan list call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' userState is kept for handlers that match the event to a request.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' No value is exposed until the success check passes.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 is returned as Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorMensagemObterMensagensCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorMensagemObterMensagensCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorMensagemObterMensagensCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the message fetch.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The array is kept as passed.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Error wins over Cancelled when both are set.
                Me.RaiseExceptionIfNecessary
                ' InvalidCastException if slot 0 holds another type.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorMensagemObterEliminarMensagensCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorMensagemObterEliminarMensagensCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorMensagemObterEliminarMensagensCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the fetch-and-delete messages call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same shape as the other message arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Reading Result after a failure throws rather than returning stale data.
                Me.RaiseExceptionIfNecessary
                ' The same ClasseResultado instance as slot 0.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorMensagemEliminarMensagemCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorMensagemEliminarMensagemCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorMensagemEliminarMensagemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for deleting one message.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built only inside this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' TargetInvocationException wraps the failure.
                Me.RaiseExceptionIfNecessary
                ' Returns Nothing when slot 0 is Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorMensagemEnviarMensagemCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorMensagemEnviarMensagemCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorMensagemEnviarMensagemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for sending a message; unlike UsuarioEnviarMensagem, this one returns a
        ''' ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Error, Cancelled and UserState come from the base class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Throws InvalidOperationException when the send was cancelled.
                Me.RaiseExceptionIfNecessary
                ' Cast accepts ClasseResultado or Nothing only.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorGeralObterArquivoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorGeralObterArquivoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorGeralObterArquivoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for fetching a file; slot 0 is a ClasseResultado, not raw bytes.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The array is not copied.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Success check before any access to results.
                Me.RaiseExceptionIfNecessary
                ' The same object as slot 0 is returned.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorGeralEnviarArquivoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorGeralEnviarArquivoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorGeralEnviarArquivoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the file upload call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same construction as the fetch counterpart.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' A failed upload rethrows here.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 comes back as Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorLaudoObterListaExamesCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorLaudoObterListaExamesCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorLaudoObterListaExamesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the exam list call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Constructed once per finished exam list request.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Cancelled requests throw InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                ' Returns slot 0 by reference.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorLaudoObterListaExamesPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorLaudoObterListaExamesPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorLaudoObterListaExamesPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for a patient's exam list.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' userState identifies which patient request finished, if the caller tagged it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Checks run on every read.
                Me.RaiseExceptionIfNecessary
                ' InvalidCastException for a non-ClasseResultado slot 0.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorLaudoObterLaudoPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorLaudoObterLaudoPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorLaudoObterLaudoPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for a patient's report.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Base state stored before the results array.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Failure gives TargetInvocationException with the fault inside.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 is returned as Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorGeralObterAtualizacaoArquivoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorGeralObterAtualizacaoArquivoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorGeralObterAtualizacaoArquivoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds raw bytes here, unlike the two Direto variants below, which return a
        ''' ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The byte array stays inside results.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' No bytes are handed out for a failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Returns the array in slot 0 itself; a handler that modifies it changes what
                ' later readers see.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorGeralObterAtualizacaoArquivoDiretoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorGeralObterAtualizacaoArquivoDiretoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorGeralObterAtualizacaoArquivoDiretoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the direct update call; slot 0 is a ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same construction as the other update arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Throws before reading slot 0 on failure.
                Me.RaiseExceptionIfNecessary
                ' Only ClasseResultado or Nothing passes the cast.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorGeralObterAtualizacaoArquivoDiretoDSCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorGeralObterAtualizacaoArquivoDiretoDSCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorGeralObterAtualizacaoArquivoDiretoDSCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the DS variant of the direct update.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Kept separate from the non-DS arguments, though both hold a ClasseResultado.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Cancelled calls throw InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                ' The slot 0 object is returned as is.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorGeralChecarAtualizacoesCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorGeralChecarAtualizacoesCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorGeralChecarAtualizacoesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the update check.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built once the check finishes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' A failed check rethrows through this getter.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 comes back as Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorGeralChecarAtualizacoesDSCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorGeralChecarAtualizacoesDSCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorGeralChecarAtualizacoesDSCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the DS update check.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The array is kept without copying.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Error is checked before Cancelled.
                Me.RaiseExceptionIfNecessary
                ' InvalidCastException if slot 0 is not a ClasseResultado.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorGeralObterListaLoginsCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorGeralObterListaLoginsCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorGeralObterListaLoginsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the login list call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same four inputs as every arguments type here.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Success check on every read.
                Me.RaiseExceptionIfNecessary
                ' The same ClasseResultado instance as slot 0.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiGetClientesByRevendaCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiGetClientesByRevendaCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiGetClientesByRevendaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the clients-by-reseller call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' userState passes through unchanged.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' TargetInvocationException on failure, InvalidOperationException on cancel.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 is returned as Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiPingClienteCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiPingClienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiPingClienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the client ping.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built once per finished ping.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' A failed ping surfaces here, not when the event is raised.
                Me.RaiseExceptionIfNecessary
                ' Returns slot 0 by reference.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiEnviarDadosDebugCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiEnviarDadosDebugCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiEnviarDadosDebugCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the debug data upload.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same base-then-results order.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Throws before any access to results when the call did not succeed.
                Me.RaiseExceptionIfNecessary
                ' Only ClasseResultado or Nothing passes.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiGetConveniosNaoANSCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiGetConveniosNaoANSCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiGetConveniosNaoANSCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the health-plan list call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The array is stored as given.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Cancelled requests throw here.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 comes back as Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorEfetuarLoginCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorEfetuarLoginCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorEfetuarLoginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds a ClasseCliente for this login call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built only inside this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseCliente
            Get
                ' A failed login rethrows here, wrapped.
                Me.RaiseExceptionIfNecessary
                ' Cast accepts ClasseCliente or Nothing only; a ClasseResultado here would throw
                ' InvalidCastException.
                Return CType(Me.results(0),ClasseCliente)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorEfetuarLoginExCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorEfetuarLoginExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorEfetuarLoginExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds a ClasseInformacoes, the only arguments type here with that result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same construction as the other login arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseInformacoes
            Get
                ' The success check comes first, as for every Result.
                Me.RaiseExceptionIfNecessary
                ' Returns the ClasseInformacoes instance from slot 0.
                Return CType(Me.results(0),ClasseInformacoes)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorObterDadosClienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorObterDadosClienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorObterDadosClienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the client data as a ClasseCliente.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The user state of the request is kept for the handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseCliente
            Get
                ' Throws on a failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 comes back as Nothing.
                Return CType(Me.results(0),ClasseCliente)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorEnviarTarefaAguardarRetornoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorEnviarTarefaAguardarRetornoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorEnviarTarefaAguardarRetornoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for sending a task and waiting for its answer; slot 0 is a ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Created only once the wait has finished and the completion is reported.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' A timeout or fault reported through Error rethrows here.
                Me.RaiseExceptionIfNecessary
                ' The same ClasseResultado as slot 0 is returned.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorObterStatusTarefaCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorObterStatusTarefaCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorObterStatusTarefaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the task status as a boxed Integer.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The boxed value stays in the array until Result converts it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Checks first, so a failed call never yields a status of 0 through the conversion
                ' below.
                Me.RaiseExceptionIfNecessary
                ' VB conversion: Nothing becomes 0 and a numeric string converts, so 0 can mean
                ' either a real status or no value.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ServidorEliminarTarefaCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ServidorEliminarTarefasClienteCompletedEventHandler(ByVal sender As Object, ByVal e As ServidorEliminarTarefasClienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ServidorEliminarTarefasClienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds an Integer returned by the delete-client-tasks call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same construction as the other Integer arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Throws InvalidOperationException after a cancel.
                Me.RaiseExceptionIfNecessary
                ' Unboxes slot 0; a value outside Integer range throws OverflowException.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ServidorEliminarTarefasAntigasCompletedEventHandler(ByVal sender As Object, ByVal e As ServidorEliminarTarefasAntigasCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ServidorEliminarTarefasAntigasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the Integer returned by the old-task cleanup call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The array is kept without copying.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' A failed cleanup rethrows here.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 becomes 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ServidorObterListaUsuariosAtivosCompletedEventHandler(ByVal sender As Object, ByVal e As ServidorObterListaUsuariosAtivosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ServidorObterListaUsuariosAtivosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds an array of ClasseCliente.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The client array is the first element of results, not results itself.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseCliente()
            Get
                ' Checks run before the array is reached.
                Me.RaiseExceptionIfNecessary
                ' Needs slot 0 to be a ClasseCliente array or Nothing; the same array instance is
                ' returned.
                Return CType(Me.results(0),ClasseCliente())
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ServidorObterListaUsuariosAtivosResumoCompletedEventHandler(ByVal sender As Object, ByVal e As ServidorObterListaUsuariosAtivosResumoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ServidorObterListaUsuariosAtivosResumoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds a System.Data.DataTable, the only table-typed result here.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The DataTable is kept inside results as passed.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' A failed or cancelled call throws before the table is handed out.
                Me.RaiseExceptionIfNecessary
                ' Returns the DataTable instance itself; rows a handler adds or removes are seen
                ' by any other reader.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ServidorObtemQuantidadeClientesAtivosCompletedEventHandler(ByVal sender As Object, ByVal e As ServidorObtemQuantidadeClientesAtivosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ServidorObtemQuantidadeClientesAtivosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the active client count as an Integer.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The count stays boxed in the array until read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' The check guards against reading a count from a failed call.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 becomes 0, which reads the same as no active clients.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ServidorObterInformacaoClienteWSCompletedEventHandler(ByVal sender As Object, ByVal e As ServidorObterInformacaoClienteWSCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ServidorObterInformacaoClienteWSCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the client information call; slot 0 is a ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same construction as the other ClasseResultado arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' TargetInvocationException on failure.
                Me.RaiseExceptionIfNecessary
                ' Returned by reference.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ServidorObterListaClientesAtivosJsonCompletedEventHandler(ByVal sender As Object, ByVal e As ServidorObterListaClientesAtivosJsonCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ServidorObterListaClientesAtivosJsonCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the JSON client list; the JSON travels inside the ClasseResultado in
        ''' slot 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' userState passes through for request matching.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Cancelled calls throw here.
                Me.RaiseExceptionIfNecessary
                ' Only ClasseResultado or Nothing passes the cast.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ServidorObterListaUsuariosAtivosExCompletedEventHandler(ByVal sender As Object, ByVal e As ServidorObterListaUsuariosAtivosExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ServidorObterListaUsuariosAtivosExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the list as a String.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The string stays in results until read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Checks come before the string is read.
                Me.RaiseExceptionIfNecessary
                ' With Option Strict Off, a non-string slot 0 is turned into text rather than
                ' rejected, and Nothing stays Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ServidorObterListaUsuariosAtivosResultadoCompletedEventHandler(ByVal sender As Object, ByVal e As ServidorObterListaUsuariosAtivosResultadoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ServidorObterListaUsuariosAtivosResultadoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the Resultado variant of the active users list; slot 0 is a
        ''' ClasseResultado.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built only inside this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' A failed call rethrows here.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 comes back as Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ServidorForcarLoginCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub CalroliaApiGetInfoCliCompletedEventHandler(ByVal sender As Object, ByVal e As CalroliaApiGetInfoCliCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CalroliaApiGetInfoCliCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the client info call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same base-then-results order.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Error is checked before Cancelled.
                Me.RaiseExceptionIfNecessary
                ' Returns the ClasseResultado from slot 0.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAgendaObterListaAgendasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the schedule list call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The array is stored as given.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Throws on failure or cancel.
                Me.RaiseExceptionIfNecessary
                ' InvalidCastException if slot 0 is another type.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAgendaObterListaTiposDeAtendimentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the appointment-type list.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' userState kept for the handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' The success check runs on every read.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 is returned as Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAgendaObterListaAgendasUsuarioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for one user's schedules.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built once per finished request.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' A failed call rethrows, wrapped.
                Me.RaiseExceptionIfNecessary
                ' Same instance as slot 0.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAgendaObterListaAgendasUsuarioExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the Ex variant of a user's schedules.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same construction as the non-Ex variant.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Cancelled requests throw InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                ' Only ClasseResultado or Nothing passes.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAgendaObterConfiguracaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the schedule configuration call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The array is kept without copying.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Throws before reading slot 0 on failure.
                Me.RaiseExceptionIfNecessary
                ' Returns the ClasseResultado by reference.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAgendaObterAgendamentosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the appointments call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same four inputs as the other arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Error wins over Cancelled.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 comes back as Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAgendaObterAgendamentoCodigoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for fetching one appointment by code.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built only inside this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' A failed lookup rethrows here.
                Me.RaiseExceptionIfNecessary
                ' InvalidCastException for a wrong type in slot 0.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAgendaObterAgendamentoCodigoExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the Ex variant of the appointment-by-code call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' userState passes through unchanged.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Checks before any access to results.
                Me.RaiseExceptionIfNecessary
                ' Same ClasseResultado instance as slot 0.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAgendaObterAgendamentosHorarioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for appointments at a given time.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Base state first, then results.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Cancelled calls throw here.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 is returned as Nothing.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAgendaProcurarPacienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the patient search.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The array is stored as passed.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' A failed search rethrows as TargetInvocationException.
                Me.RaiseExceptionIfNecessary
                ' Only ClasseResultado or Nothing passes.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAgendaObterAgendaCompletaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the full schedule call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same construction as the other schedule arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' Throws on a failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Returns slot 0 by reference.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsumidorAgendaObterHorariosLivresExCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result store for the free time slots call, last of the ClasseResultado arguments.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built once per finished request.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ClasseResultado
            Get
                ' The success check runs before the free slots are exposed.
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 comes back as Nothing; any other type throws
                ' InvalidCastException.
                Return CType(Me.results(0),ClasseResultado)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorEsperaObterListasEsperaUsuarioCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorEsperaObterListasEsperaUsuarioCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorEsperaObterListaEsperaCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorEsperaObterListaEsperaCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorEsperaObterListaEsperaExCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorEsperaObterListaEsperaExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorVisitasObterListaAtendimentosExCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorVisitasObterListaAtendimentosExCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorVisitasObterListaAtendimentosCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorVisitasObterListaAtendimentosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorVisitasObterVisitasPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorVisitasObterVisitasPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorVisitasObterDetalheVisitaPacienteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorVisitasObterDetalheVisitaPacienteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorTelefonesObterAgendaTelefonicaGeralCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorTelefonesObterAgendaTelefonicaGeralCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorTelefonesObterAgendaTelefonicaMedicoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorTelefonesObterAgendaTelefonicaMedicoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoCompletedEventArgs)

End Namespace
