Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServicosDoctors
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServicosSoap", [Namespace]:="http://www.calrolia.com.br/")>  _
    Partial Public Class Servicos
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One private callback field per web method, each paired with the public event declared
        ''' below that has the same base name plus "Completed". The field has no initializer, so it
        ''' holds Nothing until something assigns it, and any code that invokes it has to allow for
        ''' that. Because the class is Partial, Private still lets every other part of Servicos read
        ''' and set these fields. When an operation is added or removed, add or remove the field and
        ''' its event together and keep the two names identical apart from the suffix.
        ''' </summary>
        Private ConsumidorGeralPossuiAPIWhatsappOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' SendOrPostCallback is the single-argument delegate that SynchronizationContext.Post and
        ''' AsyncOperation.Post accept. Whatever a completion needs has to travel in that one Object
        ''' argument. When it is posted through a context, the target runs on that context's thread,
        ''' which under Windows Forms is the UI thread.
        ''' </summary>
        Private ConsumidorHistoricoAnexarImagemExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This plain operation and its Ex variant above each have their own field and their own
        ''' event. They are two separate server methods, so one field cannot serve both without
        ''' mixing up which event a completion belongs to.
        ''' </summary>
        Private ConsumidorHistoricoAnexarImagemOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Paired only with the ConsumidorHistoricoObterListaHistoricosCompleted event, whose
        ''' handlers must be compatible with
        ''' ConsumidorHistoricoObterListaHistoricosCompletedEventHandler. The field is Private, so
        ''' renaming it touches only code inside Servicos, while renaming the Public event breaks
        ''' every subscriber outside the class.
        ''' </summary>
        Private ConsumidorHistoricoObterListaHistoricosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' A text search for the base name ConsumidorHistoricoObterListaHistoricos finds both this
        ''' field and the plain one above. Confirm the full name, including the Ex before
        ''' OperationCompleted, before editing either.
        ''' </summary>
        Private ConsumidorHistoricoObterListaHistoricosExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The base name ConsumidorHistoricoObterHistorico is the start of five other base names in
        ''' this list: the FormatadoEx, FormatadoComPosicoes, FormatadoComPosicoesEX and Formatado
        ''' fields, and ObterHistoricosPaciente. A find-and-replace on it therefore reaches six
        ''' fields and their six events.
        ''' </summary>
        Private ConsumidorHistoricoObterHistoricoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Its plain counterpart, ConsumidorHistoricoObterHistoricoFormatado, is declared well
        ''' below rather than next to it. The two are matched to different events, and neither field
        ''' is touched when the other operation's event is handled.
        ''' </summary>
        Private ConsumidorHistoricoObterHistoricoFormatadoExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The field right after repeats this base name with EX appended. A rename that changes the
        ''' shared part has to be carried into four names: both fields and both Completed events.
        ''' </summary>
        Private ConsumidorHistoricoObterHistoricoFormatadoComPosicoesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Visual Basic identifiers are case-insensitive, so the "EX" ending here and the "Ex"
        ''' ending on the other fields are the same suffix to the compiler. A new field whose name
        ''' differs from an existing one only in letter case will not compile, and neither will an
        ''' event name that does.
        ''' </summary>
        Private ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Shares the LinhaHistorico stem with the Atualizar field below, but each is its own
        ''' delegate reference. Storing a callback in one leaves the other at whatever it held,
        ''' which is Nothing by default.
        ''' </summary>
        Private ConsumidorHistoricoObterLinhaHistoricoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Assigning a new SendOrPostCallback here replaces the previous one outright. Keeping two
        ''' targets would need Delegate.Combine, because plain assignment never merges delegates the
        ''' way AddHandler does for the event.
        ''' </summary>
        Private ConsumidorHistoricoAtualizarLinhaHistoricoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' One of two ConsumidorPreConsulta fields. The other, ConsumidorPreConsultaObterFormato,
        ''' sits several declarations further down, so searching on the group prefix is the way to
        ''' find both.
        ''' </summary>
        Private ConsumidorPreConsultaInsertPreConsultaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The target of a SendOrPostCallback is a Sub that takes one Object and returns nothing.
        ''' Whatever result this completion hands to ConsumidorHistoricoInsertHistoricoCompleted
        ''' handlers therefore has to arrive inside that single argument.
        ''' </summary>
        Private ConsumidorHistoricoInsertHistoricoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Here the Ex field comes before the plain ConsumidorHistoricoObterFormato field. Both
        ''' also differ from ConsumidorHistoricoObterFormatos, whose plural base name gives it an
        ''' event of its own.
        ''' </summary>
        Private ConsumidorHistoricoObterFormatoExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Calling Invoke on this field while it is still Nothing throws a NullReferenceException.
        ''' RaiseEvent on ConsumidorHistoricoObterFormatoCompleted with no handlers attached simply
        ''' does nothing, so the field and the event fail differently when unset.
        ''' </summary>
        Private ConsumidorHistoricoObterFormatoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Has the same ObterFormato ending as the Historico fields above but a different group
        ''' prefix. It is therefore a separate field with a separate event,
        ''' ConsumidorPreConsultaObterFormatoCompleted.
        ''' </summary>
        Private ConsumidorPreConsultaObterFormatoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Plain counterpart of the FormatadoEx field higher up. Because Visual Basic ignores case
        ''' in identifiers, a new field that differs from this one only in the case of Formatado
        ''' would collide with it instead of adding a member.
        ''' </summary>
        Private ConsumidorHistoricoObterHistoricoFormatadoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Historicos is plural here, as it is in ObterListaHistoricos above but in a different
        ''' position. The names are distinct members, and each keeps its own Completed event.
        ''' </summary>
        Private ConsumidorHistoricoObterHistoricosPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Each Servicos instance owns its own copy of this field. A callback stored on one proxy
        ''' object is never seen by another proxy object of the same class.
        ''' </summary>
        Private ConsumidorHistoricoObterImagensHistoricoPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Belongs to the ConsumidorHistorico group even though its name also contains Anexo. The
        ''' ConsumidorAnexos fields further down are separate members with separate events.
        ''' </summary>
        Private ConsumidorHistoricoObterAnexoHistoricoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Ex variant of the TextoAnexo pair, declared before the plain field. The two map to
        ''' ConsumidorHistoricoObterTextoAnexoExCompleted and
        ''' ConsumidorHistoricoObterTextoAnexoCompleted respectively.
        ''' </summary>
        Private ConsumidorHistoricoObterTextoAnexoExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' With Option Explicit On, a misspelled reference to this field anywhere in Servicos fails
        ''' to compile instead of silently creating a new variable. That check matters here, given
        ''' how closely the names in this list resemble each other.
        ''' </summary>
        Private ConsumidorHistoricoObterTextoAnexoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Plural base name. A rename that dropped the final s would make it collide with the
        ''' singular ConsumidorHistoricoObterFormato field declared above.
        ''' </summary>
        Private ConsumidorHistoricoObterFormatosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Last ConsumidorHistorico field in the list. Its event is
        ''' ConsumidorHistoricoAdicionarLembreteCompleted, typed by the handler whose name is the
        ''' event name plus EventHandler.
        ''' </summary>
        Private ConsumidorHistoricoAdicionarLembreteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The CalroliaApi fields are spread through the list rather than kept together, so a
        ''' search on the CalroliaApi prefix is the only dependable way to gather them. This one
        ''' pairs with CalroliaApiImagesGetByPathCompleted.
        ''' </summary>
        Private CalroliaApiImagesGetByPathOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The only ConsumidorImagens field in the list. Its single paired event is
        ''' ConsumidorImagensObterImagemDetalhePessoaCompleted.
        ''' </summary>
        Private ConsumidorImagensObterImagemDetalhePessoaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Ends in ByID with a capital D, while the Laudo group uses ById. Visual Basic compares
        ''' identifiers without regard to case, so a new ConsumidorAnexosObterAnexoById field would
        ''' clash with this one.
        ''' </summary>
        Private ConsumidorAnexosObterAnexoByIDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Uses the same ByID ending as the field above, but ObterArquivoAnexo and ObterAnexo are
        ''' different base names. Each therefore has its own callback and its own event.
        ''' </summary>
        Private ConsumidorAnexosObterArquivoAnexoByIDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Part of the ConsumidorAnexos group, whose eight fields are split between this spot and a
        ''' second run after the Receita fields.
        ''' </summary>
        Private ConsumidorAnexosObterCodigoAcessoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The "Impresos", "ImpGerais" and "Impressos" groups are spelled differently from each
        ''' other. Each spelling must match its own event name. Do not merge them on the assumption
        ''' that they are the same prefix.
        ''' </summary>
        Private ConsumidorImpresosGeraisObterModeloAtestadoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Shares the Impresos spelling with the field above, and its Completed event repeats that
        ''' spelling. Handlers attach with AddHandler to
        ''' ConsumidorImpresosGeraisObterAtestadoCompleted.
        ''' </summary>
        Private ConsumidorImpresosGeraisObterAtestadoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The ImpGerais prefix here is shorter than Impresos. CabecalhoOuRodapeAtestado and the
        ''' CabecalhoOuRodapeImpressos field on the next line are two members that differ only in
        ''' their last word.
        ''' </summary>
        Private ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Its last word is Impressos with a double s, unlike the Impresos group prefix on the
        ''' fields around it. The matching event uses the same double s.
        ''' </summary>
        Private ConsumidorImpGeraisObterCabecalhoOuRodapeImpressosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' GpExames here and ExamesFromGp on the next line hold the same words in different orders.
        ''' They are separate members with separate events.
        ''' </summary>
        Private ConsumidorImpresosGeraisObterGpExamesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Handlers attached to ConsumidorImpresosGeraisObterExamesFromGpCompleted are referenced
        ''' from the proxy. They stay reachable as long as the Servicos instance does, unless they
        ''' are removed with RemoveHandler.
        ''' </summary>
        Private ConsumidorImpresosGeraisObterExamesFromGpOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The event for this field is declared As a named delegate type, so AddHandler accepts
        ''' only methods compatible with
        ''' ConsumidorImpresosGeraisObterExamesRotinasCompletedEventHandler.
        ''' </summary>
        Private ConsumidorImpresosGeraisObterExamesRotinasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Carries the ConsumidorReceita prefix although it sits among the Impresos fields. Its
        ''' event, ConsumidorReceitaObterConfiguracaoImpressosCompleted, keeps the Receita prefix,
        ''' so a search by that prefix finds it together with the seven other Receita fields.
        ''' </summary>
        Private ConsumidorReceitaObterConfiguracaoImpressosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The Impressos spelling here matches neither Impresos nor ImpGerais. Its event,
        ''' ConsumidorImpressosColocarWPPFilaPendentesCompleted, repeats it exactly.
        ''' </summary>
        Private ConsumidorImpressosColocarWPPFilaPendentesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The CalroliaApiLaudo fields are distinct from the ConsumidorLaudo ones. Handlers on
        ''' either group's events receive only that group's completions.
        ''' </summary>
        Private CalroliaApiLaudoGetByPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Shares the GetBy start with the field above but not the rest of the name. A callback
        ''' stored here has no effect on what CalroliaApiLaudoGetByPacienteCompleted handlers
        ''' receive.
        ''' </summary>
        Private CalroliaApiLaudoGetByCodExamPaciOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' "Exbicao" appears here and in the matching event and the ById variant below. Keep the
        ''' spelling identical across all four names if any of them is touched.
        ''' </summary>
        Private ConsumidorLaudoObterLaudosExbicaoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Paired with ConsumidorLaudoObterLaudoExbicaoByIdCompleted. Because identifiers are
        ''' compared case-insensitively, it could not coexist with a field spelled ByID on the same
        ''' base name.
        ''' </summary>
        Private ConsumidorLaudoObterLaudoExbicaoByIdOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The eight ConsumidorNuvem callbacks each map to one Completed event. File operations
        ''' such as copy, rename and delete do not share a completion path.
        ''' </summary>
        Private ConsumidorNuvemObterEspacoLivreDataCenterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Code can subscribe to ConsumidorNuvemObterListaArquivosCompleted with a Handles clause
        ''' only if it holds the Servicos instance in a WithEvents variable. Otherwise AddHandler is
        ''' required.
        ''' </summary>
        Private ConsumidorNuvemObterListaArquivosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ConsumidorNuvemObterArquivo and the ConsumidorGeralObterArquivo field further down share
        ''' an ending but not a prefix. They are unrelated members with different events.
        ''' </summary>
        Private ConsumidorNuvemObterArquivoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Eliminar also appears in the ConsumidorMensagem and Servidor names further down. Each of
        ''' those has its own field, so none of them shares a callback with this one.
        ''' </summary>
        Private ConsumidorNuvemEliminarArquivoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Under Option Strict Off, implicit narrowing is allowed. Assigning an Object-typed value
        ''' to this field compiles and is checked only at run time, where a value that is not a
        ''' SendOrPostCallback raises InvalidCastException.
        ''' </summary>
        Private ConsumidorNuvemCopiarArquivoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorNuvemRenomearArquivoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' CriarPasta here and CompartilharPasta on the next line both end in Pasta. Each maps only
        ''' to its own Completed event.
        ''' </summary>
        Private ConsumidorNuvemCriarPastaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorNuvemCompartilharPastaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' These ConsumidorPaciente callbacks cover lookup by several keys, images and updates, and
        ''' each has its own event. Listening to ObterPaciente does not catch completions of
        ''' ObterPacienteNome or ObterPacienteCodigo.
        ''' </summary>
        Private ConsumidorPacienteObterPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterPacienteNome extends the ObterPaciente base name above. A blanket replace of
        ''' ConsumidorPacienteObterPaciente would therefore also rewrite this field, the Codigo
        ''' field and both of their events.
        ''' </summary>
        Private ConsumidorPacienteObterPacienteNomeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorPacienteObterPacienteCodigoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This field and the six after it all contain Imagem or Imagens. They are told apart by
        ''' Obter or Enviar and by whether Ficha, Principal or Lista appears, so read each full name
        ''' before wiring a handler.
        ''' </summary>
        Private ConsumidorPacienteObterImagemPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorPacienteObterImagemFichaPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorPacienteObterImagemPrincipalFichaPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorPacienteObterListaImagensFichaPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorPacienteObterListaImagensPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The Enviar image pair here is separate from the AnexarImagem fields in the
        ''' ConsumidorHistorico group. Completing one never raises the other's event.
        ''' </summary>
        Private ConsumidorPacienteEnviarImagemPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorPacienteEnviarImagemFichaPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Paired with ConsumidorPacienteAutocompleteNomePacienteCompleted. It shares no field with
        ''' the ObterPacienteNome lookup, even though both names mention Nome.
        ''' </summary>
        Private ConsumidorPacienteAutocompleteNomePacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorPacienteAdicionarObservacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Last of the thirteen ConsumidorPaciente fields. Its event is
        ''' ConsumidorPacienteInsertUpdatePacienteCompleted.
        ''' </summary>
        Private ConsumidorPacienteInsertUpdatePacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Starts a run of seven consecutive ConsumidorReceita fields. The eighth Receita field
        ''' sits earlier, among the Impresos fields.
        ''' </summary>
        Private ConsumidorReceitaObterArquivoRCEOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorReceitaObterConfiguracaoReceitaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Setar and the Obter field on the next line share the TipoListaRemedio stem. A completion
        ''' stored through one is never delivered to the other's handlers.
        ''' </summary>
        Private ConsumidorReceitaSetarTipoListaRemedioOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorReceitaObterTipoListaRemedioOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterListaMedicamentos and ObterDetalheMedicamento on the next line differ in both the
        ''' verb phrase and the plural. Each has its own event.
        ''' </summary>
        Private ConsumidorReceitaObterListaMedicamentosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorReceitaObterDetalheMedicamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' CabecalhoOuRodape also appears in two ImpGerais fields, where it is followed by Atestado
        ''' or Impressos. Here nothing follows Rodape, and the event carries the ConsumidorReceita
        ''' prefix.
        ''' </summary>
        Private ConsumidorReceitaObterCabecalhoOuRodapeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Begins the second run of ConsumidorAnexos fields. SalvarArquivoAnexo here and its Ex
        ''' variant two declarations down are separate members.
        ''' </summary>
        Private ConsumidorAnexosSalvarArquivoAnexoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Paired with ConsumidorAnexosObterCodigoPDFCriadoCompleted. A rename must keep the PDF
        ''' capitals in the same place as in the event name.
        ''' </summary>
        Private ConsumidorAnexosObterCodigoPDFCriadoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' UpdateAnexo and ObterAnexoByID higher up both contain Anexo but are separate operations.
        ''' A handler on one event is not called for the other.
        ''' </summary>
        Private ConsumidorAnexosUpdateAnexoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Ex variant of SalvarArquivoAnexo, separated from the plain field by two other
        ''' declarations. Its event is ConsumidorAnexosSalvarArquivoAnexoExCompleted.
        ''' </summary>
        Private ConsumidorAnexosSalvarArquivoAnexoExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The spelling of this name is repeated exactly in the
        ''' ConsumidorAnexosObterAnexosByFiterDataCompleted event. Renaming one without the other
        ''' breaks the one-to-one naming between callbacks and events that the rest of the class
        ''' follows.
        ''' </summary>
        Private ConsumidorAnexosObterAnexosByFiterDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The only field with the ConsumidorSMS prefix. The ObterAgendamentosParaSMS and
        ''' SMSMarcarEnviados fields further down belong to the ConsumidorAgenda group and complete
        ''' through that group's events.
        ''' </summary>
        Private ConsumidorSMSColocarSMSFilaPendentesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This begins the CalroliaApiAgOnline group. Each of these booking operations (block,
        ''' reserve, renew, cancel, book, V2) has its own field. Attach a handler to every event
        ''' whose completion matters, because none of them relays to another.
        ''' </summary>
        Private CalroliaApiAgOnlineGetDadosClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' GetTodasAgendas and GetAgendaEspecifica on the next line both read agendas under the
        ''' same prefix. Each still has its own callback and its own event.
        ''' </summary>
        Private CalroliaApiAgOnlineGetTodasAgendasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalroliaApiAgOnlineGetAgendaEspecificaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Lacks the AgOnline segment although it is declared among the AgOnline fields. A search
        ''' on CalroliaApiAgOnline will not find it or its event, CalroliaApiGetObsGeralCompleted.
        ''' </summary>
        Private CalroliaApiGetObsGeralOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' GetByFilters, GetAgendasByNS, GetByCbo and GetPacienteByCPF all begin with
        ''' CalroliaApiAgOnlineGet. Only the part after Get tells their fields and events apart.
        ''' </summary>
        Private CalroliaApiAgOnlineGetByFiltersOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalroliaApiAgOnlineGetAgendasByNSOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalroliaApiAgOnlineGetByCboOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalroliaApiAgOnlineGetPacienteByCPFOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Like GetObsGeral, this name omits AgOnline while sitting in the AgOnline run. Its event
        ''' is CalroliaApiCallGenericHandlerCompleted.
        ''' </summary>
        Private CalroliaApiCallGenericHandlerOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' BloquearHorario also ends a ConsumidorAgenda field further down. The two differ only by
        ''' prefix, and each pairs with its own event.
        ''' </summary>
        Private CalroliaApiAgOnlineBloquearHorarioOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ReservarHorario likewise has a ConsumidorAgenda namesake. Handlers attached to
        ''' CalroliaApiAgOnlineReservarHorarioCompleted do not see completions of the Agenda one.
        ''' </summary>
        Private CalroliaApiAgOnlineReservarHorarioOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' RenovarReserva and CancelarReserva on the next line both act on a reserva under the
        ''' AgOnline prefix. They have no shared field.
        ''' </summary>
        Private CalroliaApiAgOnlineRenovarReservaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalroliaApiAgOnlineCancelarReservaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' RealizaAgendamento is the leading part of the V2 base name declared next. A
        ''' find-and-replace on this name also alters the V2 field and its event.
        ''' </summary>
        Private CalroliaApiAgOnlineRealizaAgendamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The V2 operation sits beside the original RealizaAgendamento with its own field and
        ''' event. Handlers attached to one event are not called for the other.
        ''' </summary>
        Private CalroliaApiAgOnlineRealizaAgendamentoV2OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Uses Obtem rather than Obter, so a search for ObterImagem misses this field and
        ''' CalroliaApiAgOnlineObtemImagemByCodCompleted.
        ''' </summary>
        Private CalroliaApiAgOnlineObtemImagemByCodOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The ConsumidorAgendaOnline prefix begins with ConsumidorAgenda, so a search for the
        ''' Agenda group prefix also matches this field and the SetarConfig one.
        ''' </summary>
        Private ConsumidorAgendaOnlineObterConfigOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterConfig and SetarConfig are independent callbacks. Both differ from
        ''' ConsumidorAgendaObterConfiguracao, which has the shorter prefix and its own event.
        ''' </summary>
        Private ConsumidorAgendaOnlineSetarConfigOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The two CalroliaApiCache callbacks are paired only with their own events. Handlers for
        ''' one are not notified of the other's completion.
        ''' </summary>
        Private CalroliaApiCacheEliminaClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Paired with CalroliaApiCacheAlteraStatusClienteCompleted. AlteraStatus also begins a
        ''' ConsumidorAgenda field name, which has a different prefix and a different event.
        ''' </summary>
        Private CalroliaApiCacheAlteraStatusClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' First of four ConsumidorChat fields. ObterListaUsuarios also ends two ConsumidorGeral
        ''' field names, which belong to different events.
        ''' </summary>
        Private ConsumidorChatObterListaUsuariosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorChatObterConversasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterMensagensConversas and the NLidas field on the next line differ only by NLidas
        ''' inserted into the name. Each has a separate event.
        ''' </summary>
        Private ConsumidorChatObterMensagensConversasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorChatObterMensagensNLidasConversasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The UsuarioEfetuarLogin pair is distinct from the ConsumidorEfetuarLogin pair further
        ''' down, even though the names overlap. Each of the four has a separate field and a
        ''' separate Completed event.
        ''' </summary>
        Private UsuarioEfetuarLoginOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Ex variant of UsuarioEfetuarLogin. A new field differing from this one only by letter
        ''' case, such as an EX ending, would not compile.
        ''' </summary>
        Private UsuarioEfetuarLoginExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterListaTarefas and ObterProximaTarefa on the next line both concern tarefas under the
        ''' Usuario prefix. The Servidor and ConsumidorObterStatusTarefa fields that also mention
        ''' Tarefa are separate.
        ''' </summary>
        Private UsuarioObterListaTarefasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UsuarioObterProximaTarefaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' UsuarioEnviarResultadoTarefa is the leading part of four other field base names:
        ''' StringEx, ByteArray and Ex, besides this String one. A replace on the shorter name
        ''' reaches all five fields and their events.
        ''' </summary>
        Private UsuarioEnviarResultadoTarefaStringOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' StringEx pairs with UsuarioEnviarResultadoTarefaStringExCompleted. Setting this field
        ''' does not set the plain String field above.
        ''' </summary>
        Private UsuarioEnviarResultadoTarefaStringExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is one of five UsuarioEnviarResultadoTarefa variants (String, StringEx, ByteArray,
        ''' plain and Ex). Each has its own callback and event, so listening on one Completed event
        ''' does not observe the others.
        ''' </summary>
        Private UsuarioEnviarResultadoTarefaByteArrayOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The plain base name, with no suffix after Tarefa. Its event is
        ''' UsuarioEnviarResultadoTarefaCompleted, and a handler there is not called for the String,
        ''' StringEx, ByteArray or Ex variants.
        ''' </summary>
        Private UsuarioEnviarResultadoTarefaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UsuarioEnviarResultadoTarefaExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The only Buffer field in the list. Its event is UsuarioObterBufferCompleted.
        ''' </summary>
        Private UsuarioObterBufferOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' UsuarioEnviarMensagem pairs only with UsuarioEnviarMensagemCompleted. The
        ''' ConsumidorMensagem fields below do not share it.
        ''' </summary>
        Private UsuarioEnviarMensagemOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Each of the three CalroliaApiEstoque operations has its own field and event. Updating a
        ''' cotacao item and updating a fornecedor complete separately.
        ''' </summary>
        Private CalroliaApiEstoqueGetItensCotacaoUmFornecedorOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' UpdateCotacaoItem and UpdateFornecedor on the next line both start with
        ''' CalroliaApiEstoqueUpdate. Only the last word decides which event a handler receives.
        ''' </summary>
        Private CalroliaApiEstoqueUpdateCotacaoItemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalroliaApiEstoqueUpdateFornecedorOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' These ConsumidorGeral user-list callbacks are separate from the
        ''' ConsumidorChatObterListaUsuarios callback and from the Servidor active-user callbacks.
        ''' Same-sounding lists still complete through different events.
        ''' </summary>
        Private ConsumidorGeralObterListaUsuariosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Ex variant of ConsumidorGeralObterListaUsuarios. ObterListaUsuariosAtivos on the next
        ''' line extends the same base name, so a rename of the plain name can spill into both.
        ''' </summary>
        Private ConsumidorGeralObterListaUsuariosExOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorGeralObterListaUsuariosAtivosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterDetalheUsuario is singular, unlike the list fields around it. Its event is
        ''' ConsumidorGeralObterDetalheUsuarioCompleted.
        ''' </summary>
        Private ConsumidorGeralObterDetalheUsuarioOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterListaMedicos and ObterListaConvenios on the next line share the
        ''' ConsumidorGeralObterLista start. CalroliaApiGetConveniosNaoANS further down is a
        ''' separate member with its own event.
        ''' </summary>
        Private ConsumidorGeralObterListaMedicosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorGeralObterListaConveniosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The four ConsumidorMensagem callbacks are separate from UsuarioEnviarMensagem above.
        ''' Sending through one does not raise the other's Completed event.
        ''' </summary>
        Private ConsumidorMensagemObterMensagensOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterEliminarMensagens and EliminarMensagem on the next line differ by the Obter prefix
        ''' and by the plural. Each has its own event.
        ''' </summary>
        Private ConsumidorMensagemObterEliminarMensagensOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorMensagemEliminarMensagemOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ConsumidorMensagemEnviarMensagem and UsuarioEnviarMensagem end alike. Only the prefix
        ''' separates their events.
        ''' </summary>
        Private ConsumidorMensagemEnviarMensagemOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterArquivo and EnviarArquivo on the next line are separate ConsumidorGeral operations.
        ''' Neither shares a callback with the ConsumidorNuvem file fields.
        ''' </summary>
        Private ConsumidorGeralObterArquivoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorGeralEnviarArquivoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterListaExames is the leading part of the ObterListaExamesPaciente base name on the
        ''' next line. Search results for one include the other.
        ''' </summary>
        Private ConsumidorLaudoObterListaExamesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorLaudoObterListaExamesPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterLaudoPaciente sits apart from the Exbicao Laudo fields higher up. The three
        ''' ConsumidorLaudo entries here each pair with their own event.
        ''' </summary>
        Private ConsumidorLaudoObterLaudoPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ConsumidorGeralObterAtualizacaoArquivo is the leading part of the Direto and DiretoDS
        ''' base names that follow. A rename here affects three fields and three events.
        ''' </summary>
        Private ConsumidorGeralObterAtualizacaoArquivoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Direto variant, declared between the plain field and the DS field. Its event is
        ''' ConsumidorGeralObterAtualizacaoArquivoDiretoCompleted.
        ''' </summary>
        Private ConsumidorGeralObterAtualizacaoArquivoDiretoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The DS variants here and at ConsumidorGeralChecarAtualizacoesDS are separate operations
        ''' from the non-DS versions. Each keeps its own field and event.
        ''' </summary>
        Private ConsumidorGeralObterAtualizacaoArquivoDiretoDSOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ChecarAtualizacoes and its DS variant differ only by the trailing DS. Each still keeps
        ''' its own field.
        ''' </summary>
        Private ConsumidorGeralChecarAtualizacoesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorGeralChecarAtualizacoesDSOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterListaLogins is the last ConsumidorGeral field in the list. The
        ''' ConsumidorEfetuarLogin fields further down belong to a different prefix.
        ''' </summary>
        Private ConsumidorGeralObterListaLoginsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Begins a run of four consecutive CalroliaApi fields. The run is separate from the
        ''' CalroliaApiAgOnline group despite the shared start.
        ''' </summary>
        Private CalroliaApiGetClientesByRevendaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' PingCliente pairs only with CalroliaApiPingClienteCompleted.
        ''' </summary>
        Private CalroliaApiPingClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' EnviarDadosDebug pairs with CalroliaApiEnviarDadosDebugCompleted. Enviar here is
        ''' unrelated to the Enviar fields in the Usuario and ConsumidorGeral groups.
        ''' </summary>
        Private CalroliaApiEnviarDadosDebugOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The NaoANS segment has to match the event name CalroliaApiGetConveniosNaoANSCompleted
        ''' exactly, apart from letter case.
        ''' </summary>
        Private CalroliaApiGetConveniosNaoANSOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is separate from the UsuarioEfetuarLogin callback. A handler attached to
        ''' ConsumidorEfetuarLoginCompleted is not reached by completions of the Usuario login
        ''' operations.
        ''' </summary>
        Private ConsumidorEfetuarLoginOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Ex variant of ConsumidorEfetuarLogin. Like its plain partner, it is not reached by
        ''' completions of the Usuario login operations.
        ''' </summary>
        Private ConsumidorEfetuarLoginExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ConsumidorObterDadosCliente and CalroliaApiAgOnlineGetDadosCliente both mention
        ''' DadosCliente. They are different members with different events.
        ''' </summary>
        Private ConsumidorObterDadosClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This task operation and ConsumidorObterStatusTarefa below complete independently. Each
        ''' raises only its own Completed event.
        ''' </summary>
        Private ConsumidorEnviarTarefaAguardarRetornoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Paired with ConsumidorObterStatusTarefaCompleted. It has no link to the Usuario tarefa
        ''' fields.
        ''' </summary>
        Private ConsumidorObterStatusTarefaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The three ServidorEliminarTarefa operations (single task, per client, and Antigas) have
        ''' separate callbacks. A handler on one Completed event does not fire for the other two.
        ''' </summary>
        Private ServidorEliminarTarefaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' EliminarTarefasCliente uses the plural Tarefas, unlike the single ServidorEliminarTarefa
        ''' above. The two base names are distinct and do not collide.
        ''' </summary>
        Private ServidorEliminarTarefasClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Antigas variant. Its event is ServidorEliminarTarefasAntigasCompleted.
        ''' </summary>
        Private ServidorEliminarTarefasAntigasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the first of five ServidorObterListaUsuariosAtivos variants (plain, Resumo, Ex,
        ''' Resultado and the JSON client list). Each is paired only with its own event.
        ''' </summary>
        Private ServidorObterListaUsuariosAtivosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Resumo extends the ServidorObterListaUsuariosAtivos base name. Renaming that base name
        ''' also renames this field, the Ex field and the Resultado field.
        ''' </summary>
        Private ServidorObterListaUsuariosAtivosResumoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Uses Obtem rather than Obter, so searches for ServidorObter miss this field and
        ''' ServidorObtemQuantidadeClientesAtivosCompleted.
        ''' </summary>
        Private ServidorObtemQuantidadeClientesAtivosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterInformacaoClienteWS pairs with ServidorObterInformacaoClienteWSCompleted. The
        ''' trailing WS is part of both names.
        ''' </summary>
        Private ServidorObterInformacaoClienteWSOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterListaClientesAtivosJson pairs only with its own event,
        ''' ServidorObterListaClientesAtivosJsonCompleted.
        ''' </summary>
        Private ServidorObterListaClientesAtivosJsonOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Ex variant of the Servidor active-user list, declared apart from the plain and Resumo
        ''' fields. It keeps its own event.
        ''' </summary>
        Private ServidorObterListaUsuariosAtivosExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Resultado variant. Its event is ServidorObterListaUsuariosAtivosResultadoCompleted.
        ''' </summary>
        Private ServidorObterListaUsuariosAtivosResultadoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ForcarLogin is a Servidor operation. Its event does not relay to the Usuario or
        ''' Consumidor login events.
        ''' </summary>
        Private ServidorForcarLoginOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' A lone CalroliaApi field between the Servidor and ConsumidorAgenda runs. Its event is
        ''' CalroliaApiGetInfoCliCompleted.
        ''' </summary>
        Private CalroliaApiGetInfoCliOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' First of twenty-seven ConsumidorAgenda fields. ObterListaAgendas is also the leading
        ''' part of the ObterListaAgendasUsuario and ObterListaAgendasUsuarioEx base names.
        ''' </summary>
        Private ConsumidorAgendaObterListaAgendasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterListaTiposDeAtendimento pairs with
        ''' ConsumidorAgendaObterListaTiposDeAtendimentoCompleted. The De in the middle is part of
        ''' the identifier.
        ''' </summary>
        Private ConsumidorAgendaObterListaTiposDeAtendimentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorAgendaObterListaAgendasUsuarioOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Ex variant of ObterListaAgendasUsuario. Setting this field leaves the plain field
        ''' untouched.
        ''' </summary>
        Private ConsumidorAgendaObterListaAgendasUsuarioExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ConsumidorAgendaObterConfiguracao is distinct from the ConsumidorAgendaOnline
        ''' ObterConfig field, both in name and in event.
        ''' </summary>
        Private ConsumidorAgendaObterConfiguracaoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterAgendamentos is plural. The ObterAgendamentoCodigo fields that follow use the
        ''' singular, while ObterAgendamentosHorario and ObterAgendamentosParaSMS extend this plural
        ''' name.
        ''' </summary>
        Private ConsumidorAgendaObterAgendamentosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Singular Agendamento followed by Codigo. Its Ex variant is documented separately.
        ''' </summary>
        Private ConsumidorAgendaObterAgendamentoCodigoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This Ex variant and the plain ConsumidorAgendaObterAgendamentoCodigo above are
        ''' independent operations with independent events.
        ''' </summary>
        Private ConsumidorAgendaObterAgendamentoCodigoExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterAgendamentosHorario extends the plural ObterAgendamentos base name. It is not the
        ''' same member as ObterHorariosAgenda further down, even though both use the words Horario
        ''' and Agenda.
        ''' </summary>
        Private ConsumidorAgendaObterAgendamentosHorarioOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ProcurarPaciente belongs to the Agenda group. Its completion does not raise any
        ''' ConsumidorPaciente event.
        ''' </summary>
        Private ConsumidorAgendaProcurarPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterAgendaCompleta ends with Completa. The event name therefore reads
        ''' ConsumidorAgendaObterAgendaCompletaCompleted, and both words have to survive any rename.
        ''' </summary>
        Private ConsumidorAgendaObterAgendaCompletaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The Ex variant is declared before the plain ConsumidorAgendaObterHorariosLivres.
        ''' Declaration order of fields has no effect on behaviour, so new fields can go anywhere,
        ''' as long as each keeps its matching event.
        ''' </summary>
        Private ConsumidorAgendaObterHorariosLivresExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Plain ObterHorariosLivres, declared after its Ex variant. Its event is
        ''' ConsumidorAgendaObterHorariosLivresCompleted.
        ''' </summary>
        Private ConsumidorAgendaObterHorariosLivresOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterHorariosAgenda pairs only with ConsumidorAgendaObterHorariosAgendaCompleted.
        ''' </summary>
        Private ConsumidorAgendaObterHorariosAgendaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterAgendamentosParaSMS and SMSMarcarEnviados on the next line both mention SMS but are
        ''' separate fields. Neither is related to ConsumidorSMSColocarSMSFilaPendentes.
        ''' </summary>
        Private ConsumidorAgendaObterAgendamentosParaSMSOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' SMSMarcarEnviados pairs with ConsumidorAgendaSMSMarcarEnviadosCompleted.
        ''' </summary>
        Private ConsumidorAgendaSMSMarcarEnviadosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The Agenda reserve, block and delete-block/delete-reserve operations here are separate
        ''' from the CalroliaApiAgOnline ones above. Completions of one group do not raise the other
        ''' group's events.
        ''' </summary>
        Private ConsumidorAgendaReservarHorarioOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' BloquearHorario under the ConsumidorAgenda prefix. ExcluirBloqueioHorario on the next
        ''' line is a separate member with its own event.
        ''' </summary>
        Private ConsumidorAgendaBloquearHorarioOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ExcluirBloqueioHorario and ExcluirReservaHorario differ only in the middle word. A
        ''' handler must be attached to the right one.
        ''' </summary>
        Private ConsumidorAgendaExcluirBloqueioHorarioOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorAgendaExcluirReservaHorarioOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' RemarcarAgendamento and ExcluirAgendamento on the next line each pair with their own
        ''' Completed event.
        ''' </summary>
        Private ConsumidorAgendaRemarcarAgendamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorAgendaExcluirAgendamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' AlteraStatusAgendamento pairs with ConsumidorAgendaAlteraStatusAgendamentoCompleted.
        ''' CalroliaApiCacheAlteraStatusCliente is unrelated.
        ''' </summary>
        Private ConsumidorAgendaAlteraStatusAgendamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' InserirAgendamento is a separate member from CalroliaApiAgOnlineRealizaAgendamento, and
        ''' each has its own event.
        ''' </summary>
        Private ConsumidorAgendaInserirAgendamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ConfirmarAgendamento is the leading part of the Ex base name on the next line. A rename
        ''' here can reach both fields.
        ''' </summary>
        Private ConsumidorAgendaConfirmarAgendamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorAgendaConfirmarAgendamentoExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' AtualizaHorariosAgendaOnline contains AgendaOnline inside its name but carries the
        ''' ConsumidorAgenda prefix. It is not one of the ConsumidorAgendaOnline fields.
        ''' </summary>
        Private ConsumidorAgendaAtualizaHorariosAgendaOnlineOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The Espera, Visitas and Telefones groups that follow keep the same one-field-one-event
        ''' rule. The Ex variants stay independent of their plain counterparts.
        ''' </summary>
        Private ConsumidorEsperaObterListasEsperaUsuarioOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterListaEspera is singular, while ObterListasEsperaUsuario above uses Listas. The two
        ''' names are distinct members.
        ''' </summary>
        Private ConsumidorEsperaObterListaEsperaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Ex variant of ObterListaEspera. Its event is
        ''' ConsumidorEsperaObterListaEsperaExCompleted.
        ''' </summary>
        Private ConsumidorEsperaObterListaEsperaExOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This Ex variant is declared before the plain ObterListaAtendimentos field, and each
        ''' keeps its own event.
        ''' </summary>
        Private ConsumidorVisitasObterListaAtendimentosExOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorVisitasObterListaAtendimentosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' ObterVisitasPaciente and ObterDetalheVisitaPaciente on the next line differ by Detalhe
        ''' and by the plural. Each pairs with its own event.
        ''' </summary>
        Private ConsumidorVisitasObterVisitasPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsumidorVisitasObterDetalheVisitaPacienteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' First of four ConsumidorTelefones fields. They form a two-by-two set of Geral or Medico,
        ''' with or without Aniversariantes.
        ''' </summary>
        Private ConsumidorTelefonesObterAgendaTelefonicaGeralOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Medico counterpart of the Geral field above. Its event is
        ''' ConsumidorTelefonesObterAgendaTelefonicaMedicoCompleted.
        ''' </summary>
        Private ConsumidorTelefonesObterAgendaTelefonicaMedicoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Aniversariantes inserted before AgendaTelefonicaGeral. A search on AgendaTelefonicaGeral
        ''' finds both this field and the plain Geral field.
        ''' </summary>
        Private ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Last of the ConsumidorTelefones fields. It pairs with
        ''' ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoCompleted, and the Private
        ''' useDefaultCredentialsSetExplicitly flag follows it.
        ''' </summary>
        Private ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Starts False in every new proxy instance because the field has no initializer. Nothing
        ''' in this declaration ties it to the UseDefaultCredentials property inherited from the web
        ''' client base class, so its value alone does not show which credentials a request will
        ''' send.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Event ConsumidorGeralPossuiAPIWhatsappCompleted As ConsumidorGeralPossuiAPIWhatsappCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoAnexarImagemExCompleted As ConsumidorHistoricoAnexarImagemExCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoAnexarImagemCompleted As ConsumidorHistoricoAnexarImagemCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterListaHistoricosCompleted As ConsumidorHistoricoObterListaHistoricosCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterListaHistoricosExCompleted As ConsumidorHistoricoObterListaHistoricosExCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterHistoricoCompleted As ConsumidorHistoricoObterHistoricoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterHistoricoFormatadoExCompleted As ConsumidorHistoricoObterHistoricoFormatadoExCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterHistoricoFormatadoComPosicoesCompleted As ConsumidorHistoricoObterHistoricoFormatadoComPosicoesCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXCompleted As ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterLinhaHistoricoCompleted As ConsumidorHistoricoObterLinhaHistoricoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoAtualizarLinhaHistoricoCompleted As ConsumidorHistoricoAtualizarLinhaHistoricoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorPreConsultaInsertPreConsultaCompleted As ConsumidorPreConsultaInsertPreConsultaCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoInsertHistoricoCompleted As ConsumidorHistoricoInsertHistoricoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterFormatoExCompleted As ConsumidorHistoricoObterFormatoExCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterFormatoCompleted As ConsumidorHistoricoObterFormatoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorPreConsultaObterFormatoCompleted As ConsumidorPreConsultaObterFormatoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterHistoricoFormatadoCompleted As ConsumidorHistoricoObterHistoricoFormatadoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterHistoricosPacienteCompleted As ConsumidorHistoricoObterHistoricosPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterImagensHistoricoPacienteCompleted As ConsumidorHistoricoObterImagensHistoricoPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterAnexoHistoricoCompleted As ConsumidorHistoricoObterAnexoHistoricoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterTextoAnexoExCompleted As ConsumidorHistoricoObterTextoAnexoExCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterTextoAnexoCompleted As ConsumidorHistoricoObterTextoAnexoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoObterFormatosCompleted As ConsumidorHistoricoObterFormatosCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorHistoricoAdicionarLembreteCompleted As ConsumidorHistoricoAdicionarLembreteCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiImagesGetByPathCompleted As CalroliaApiImagesGetByPathCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorImagensObterImagemDetalhePessoaCompleted As ConsumidorImagensObterImagemDetalhePessoaCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAnexosObterAnexoByIDCompleted As ConsumidorAnexosObterAnexoByIDCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAnexosObterArquivoAnexoByIDCompleted As ConsumidorAnexosObterArquivoAnexoByIDCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAnexosObterCodigoAcessoCompleted As ConsumidorAnexosObterCodigoAcessoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorImpresosGeraisObterModeloAtestadoCompleted As ConsumidorImpresosGeraisObterModeloAtestadoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorImpresosGeraisObterAtestadoCompleted As ConsumidorImpresosGeraisObterAtestadoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoCompleted As ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorImpGeraisObterCabecalhoOuRodapeImpressosCompleted As ConsumidorImpGeraisObterCabecalhoOuRodapeImpressosCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorImpresosGeraisObterGpExamesCompleted As ConsumidorImpresosGeraisObterGpExamesCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorImpresosGeraisObterExamesFromGpCompleted As ConsumidorImpresosGeraisObterExamesFromGpCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorImpresosGeraisObterExamesRotinasCompleted As ConsumidorImpresosGeraisObterExamesRotinasCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorReceitaObterConfiguracaoImpressosCompleted As ConsumidorReceitaObterConfiguracaoImpressosCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorImpressosColocarWPPFilaPendentesCompleted As ConsumidorImpressosColocarWPPFilaPendentesCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiLaudoGetByPacienteCompleted As CalroliaApiLaudoGetByPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiLaudoGetByCodExamPaciCompleted As CalroliaApiLaudoGetByCodExamPaciCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorLaudoObterLaudosExbicaoCompleted As ConsumidorLaudoObterLaudosExbicaoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorLaudoObterLaudoExbicaoByIdCompleted As ConsumidorLaudoObterLaudoExbicaoByIdCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorNuvemObterEspacoLivreDataCenterCompleted As ConsumidorNuvemObterEspacoLivreDataCenterCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorNuvemObterListaArquivosCompleted As ConsumidorNuvemObterListaArquivosCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorNuvemObterArquivoCompleted As ConsumidorNuvemObterArquivoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorNuvemEliminarArquivoCompleted As ConsumidorNuvemEliminarArquivoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorNuvemCopiarArquivoCompleted As ConsumidorNuvemCopiarArquivoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorNuvemRenomearArquivoCompleted As ConsumidorNuvemRenomearArquivoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorNuvemCriarPastaCompleted As ConsumidorNuvemCriarPastaCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorNuvemCompartilharPastaCompleted As ConsumidorNuvemCompartilharPastaCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorPacienteObterPacienteCompleted As ConsumidorPacienteObterPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorPacienteObterPacienteNomeCompleted As ConsumidorPacienteObterPacienteNomeCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorPacienteObterPacienteCodigoCompleted As ConsumidorPacienteObterPacienteCodigoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorPacienteObterImagemPacienteCompleted As ConsumidorPacienteObterImagemPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorPacienteObterImagemFichaPacienteCompleted As ConsumidorPacienteObterImagemFichaPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorPacienteObterImagemPrincipalFichaPacienteCompleted As ConsumidorPacienteObterImagemPrincipalFichaPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorPacienteObterListaImagensFichaPacienteCompleted As ConsumidorPacienteObterListaImagensFichaPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorPacienteObterListaImagensPacienteCompleted As ConsumidorPacienteObterListaImagensPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorPacienteEnviarImagemPacienteCompleted As ConsumidorPacienteEnviarImagemPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorPacienteEnviarImagemFichaPacienteCompleted As ConsumidorPacienteEnviarImagemFichaPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorPacienteAutocompleteNomePacienteCompleted As ConsumidorPacienteAutocompleteNomePacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorPacienteAdicionarObservacaoCompleted As ConsumidorPacienteAdicionarObservacaoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorPacienteInsertUpdatePacienteCompleted As ConsumidorPacienteInsertUpdatePacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorReceitaObterArquivoRCECompleted As ConsumidorReceitaObterArquivoRCECompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorReceitaObterConfiguracaoReceitaCompleted As ConsumidorReceitaObterConfiguracaoReceitaCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorReceitaSetarTipoListaRemedioCompleted As ConsumidorReceitaSetarTipoListaRemedioCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorReceitaObterTipoListaRemedioCompleted As ConsumidorReceitaObterTipoListaRemedioCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorReceitaObterListaMedicamentosCompleted As ConsumidorReceitaObterListaMedicamentosCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorReceitaObterDetalheMedicamentoCompleted As ConsumidorReceitaObterDetalheMedicamentoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorReceitaObterCabecalhoOuRodapeCompleted As ConsumidorReceitaObterCabecalhoOuRodapeCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAnexosSalvarArquivoAnexoCompleted As ConsumidorAnexosSalvarArquivoAnexoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAnexosObterCodigoPDFCriadoCompleted As ConsumidorAnexosObterCodigoPDFCriadoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAnexosUpdateAnexoCompleted As ConsumidorAnexosUpdateAnexoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAnexosSalvarArquivoAnexoExCompleted As ConsumidorAnexosSalvarArquivoAnexoExCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAnexosObterAnexosByFiterDataCompleted As ConsumidorAnexosObterAnexosByFiterDataCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorSMSColocarSMSFilaPendentesCompleted As ConsumidorSMSColocarSMSFilaPendentesCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiAgOnlineGetDadosClienteCompleted As CalroliaApiAgOnlineGetDadosClienteCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiAgOnlineGetTodasAgendasCompleted As CalroliaApiAgOnlineGetTodasAgendasCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiAgOnlineGetAgendaEspecificaCompleted As CalroliaApiAgOnlineGetAgendaEspecificaCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiGetObsGeralCompleted As CalroliaApiGetObsGeralCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiAgOnlineGetByFiltersCompleted As CalroliaApiAgOnlineGetByFiltersCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiAgOnlineGetAgendasByNSCompleted As CalroliaApiAgOnlineGetAgendasByNSCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiAgOnlineGetByCboCompleted As CalroliaApiAgOnlineGetByCboCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiAgOnlineGetPacienteByCPFCompleted As CalroliaApiAgOnlineGetPacienteByCPFCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiCallGenericHandlerCompleted As CalroliaApiCallGenericHandlerCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiAgOnlineBloquearHorarioCompleted As CalroliaApiAgOnlineBloquearHorarioCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiAgOnlineReservarHorarioCompleted As CalroliaApiAgOnlineReservarHorarioCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiAgOnlineRenovarReservaCompleted As CalroliaApiAgOnlineRenovarReservaCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiAgOnlineCancelarReservaCompleted As CalroliaApiAgOnlineCancelarReservaCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiAgOnlineRealizaAgendamentoCompleted As CalroliaApiAgOnlineRealizaAgendamentoCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiAgOnlineRealizaAgendamentoV2Completed As CalroliaApiAgOnlineRealizaAgendamentoV2CompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiAgOnlineObtemImagemByCodCompleted As CalroliaApiAgOnlineObtemImagemByCodCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaOnlineObterConfigCompleted As ConsumidorAgendaOnlineObterConfigCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaOnlineSetarConfigCompleted As ConsumidorAgendaOnlineSetarConfigCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiCacheEliminaClienteCompleted As CalroliaApiCacheEliminaClienteCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiCacheAlteraStatusClienteCompleted As CalroliaApiCacheAlteraStatusClienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorChatObterListaUsuariosCompleted As ConsumidorChatObterListaUsuariosCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorChatObterConversasCompleted As ConsumidorChatObterConversasCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorChatObterMensagensConversasCompleted As ConsumidorChatObterMensagensConversasCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorChatObterMensagensNLidasConversasCompleted As ConsumidorChatObterMensagensNLidasConversasCompletedEventHandler
        
        '''<remarks/>
        Public Event UsuarioEfetuarLoginCompleted As UsuarioEfetuarLoginCompletedEventHandler
        
        '''<remarks/>
        Public Event UsuarioEfetuarLoginExCompleted As UsuarioEfetuarLoginExCompletedEventHandler
        
        '''<remarks/>
        Public Event UsuarioObterListaTarefasCompleted As UsuarioObterListaTarefasCompletedEventHandler
        
        '''<remarks/>
        Public Event UsuarioObterProximaTarefaCompleted As UsuarioObterProximaTarefaCompletedEventHandler
        
        '''<remarks/>
        Public Event UsuarioEnviarResultadoTarefaStringCompleted As UsuarioEnviarResultadoTarefaStringCompletedEventHandler
        
        '''<remarks/>
        Public Event UsuarioEnviarResultadoTarefaStringExCompleted As UsuarioEnviarResultadoTarefaStringExCompletedEventHandler
        
        '''<remarks/>
        Public Event UsuarioEnviarResultadoTarefaByteArrayCompleted As UsuarioEnviarResultadoTarefaByteArrayCompletedEventHandler
        
        '''<remarks/>
        Public Event UsuarioEnviarResultadoTarefaCompleted As UsuarioEnviarResultadoTarefaCompletedEventHandler
        
        '''<remarks/>
        Public Event UsuarioEnviarResultadoTarefaExCompleted As UsuarioEnviarResultadoTarefaExCompletedEventHandler
        
        '''<remarks/>
        Public Event UsuarioObterBufferCompleted As UsuarioObterBufferCompletedEventHandler
        
        '''<remarks/>
        Public Event UsuarioEnviarMensagemCompleted As UsuarioEnviarMensagemCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiEstoqueGetItensCotacaoUmFornecedorCompleted As CalroliaApiEstoqueGetItensCotacaoUmFornecedorCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiEstoqueUpdateCotacaoItemCompleted As CalroliaApiEstoqueUpdateCotacaoItemCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiEstoqueUpdateFornecedorCompleted As CalroliaApiEstoqueUpdateFornecedorCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorGeralObterListaUsuariosCompleted As ConsumidorGeralObterListaUsuariosCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorGeralObterListaUsuariosExCompleted As ConsumidorGeralObterListaUsuariosExCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorGeralObterListaUsuariosAtivosCompleted As ConsumidorGeralObterListaUsuariosAtivosCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorGeralObterDetalheUsuarioCompleted As ConsumidorGeralObterDetalheUsuarioCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorGeralObterListaMedicosCompleted As ConsumidorGeralObterListaMedicosCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorGeralObterListaConveniosCompleted As ConsumidorGeralObterListaConveniosCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorMensagemObterMensagensCompleted As ConsumidorMensagemObterMensagensCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorMensagemObterEliminarMensagensCompleted As ConsumidorMensagemObterEliminarMensagensCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorMensagemEliminarMensagemCompleted As ConsumidorMensagemEliminarMensagemCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorMensagemEnviarMensagemCompleted As ConsumidorMensagemEnviarMensagemCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorGeralObterArquivoCompleted As ConsumidorGeralObterArquivoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorGeralEnviarArquivoCompleted As ConsumidorGeralEnviarArquivoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorLaudoObterListaExamesCompleted As ConsumidorLaudoObterListaExamesCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorLaudoObterListaExamesPacienteCompleted As ConsumidorLaudoObterListaExamesPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorLaudoObterLaudoPacienteCompleted As ConsumidorLaudoObterLaudoPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorGeralObterAtualizacaoArquivoCompleted As ConsumidorGeralObterAtualizacaoArquivoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorGeralObterAtualizacaoArquivoDiretoCompleted As ConsumidorGeralObterAtualizacaoArquivoDiretoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorGeralObterAtualizacaoArquivoDiretoDSCompleted As ConsumidorGeralObterAtualizacaoArquivoDiretoDSCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorGeralChecarAtualizacoesCompleted As ConsumidorGeralChecarAtualizacoesCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorGeralChecarAtualizacoesDSCompleted As ConsumidorGeralChecarAtualizacoesDSCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorGeralObterListaLoginsCompleted As ConsumidorGeralObterListaLoginsCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiGetClientesByRevendaCompleted As CalroliaApiGetClientesByRevendaCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiPingClienteCompleted As CalroliaApiPingClienteCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiEnviarDadosDebugCompleted As CalroliaApiEnviarDadosDebugCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiGetConveniosNaoANSCompleted As CalroliaApiGetConveniosNaoANSCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorEfetuarLoginCompleted As ConsumidorEfetuarLoginCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorEfetuarLoginExCompleted As ConsumidorEfetuarLoginExCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorObterDadosClienteCompleted As ConsumidorObterDadosClienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorEnviarTarefaAguardarRetornoCompleted As ConsumidorEnviarTarefaAguardarRetornoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorObterStatusTarefaCompleted As ConsumidorObterStatusTarefaCompletedEventHandler
        
        '''<remarks/>
        Public Event ServidorEliminarTarefaCompleted As ServidorEliminarTarefaCompletedEventHandler
        
        '''<remarks/>
        Public Event ServidorEliminarTarefasClienteCompleted As ServidorEliminarTarefasClienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ServidorEliminarTarefasAntigasCompleted As ServidorEliminarTarefasAntigasCompletedEventHandler
        
        '''<remarks/>
        Public Event ServidorObterListaUsuariosAtivosCompleted As ServidorObterListaUsuariosAtivosCompletedEventHandler
        
        '''<remarks/>
        Public Event ServidorObterListaUsuariosAtivosResumoCompleted As ServidorObterListaUsuariosAtivosResumoCompletedEventHandler
        
        '''<remarks/>
        Public Event ServidorObtemQuantidadeClientesAtivosCompleted As ServidorObtemQuantidadeClientesAtivosCompletedEventHandler
        
        '''<remarks/>
        Public Event ServidorObterInformacaoClienteWSCompleted As ServidorObterInformacaoClienteWSCompletedEventHandler
        
        '''<remarks/>
        Public Event ServidorObterListaClientesAtivosJsonCompleted As ServidorObterListaClientesAtivosJsonCompletedEventHandler
        
        '''<remarks/>
        Public Event ServidorObterListaUsuariosAtivosExCompleted As ServidorObterListaUsuariosAtivosExCompletedEventHandler
        
        '''<remarks/>
        Public Event ServidorObterListaUsuariosAtivosResultadoCompleted As ServidorObterListaUsuariosAtivosResultadoCompletedEventHandler
        
        '''<remarks/>
        Public Event ServidorForcarLoginCompleted As ServidorForcarLoginCompletedEventHandler
        
        '''<remarks/>
        Public Event CalroliaApiGetInfoCliCompleted As CalroliaApiGetInfoCliCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaObterListaAgendasCompleted As ConsumidorAgendaObterListaAgendasCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaObterListaTiposDeAtendimentoCompleted As ConsumidorAgendaObterListaTiposDeAtendimentoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaObterListaAgendasUsuarioCompleted As ConsumidorAgendaObterListaAgendasUsuarioCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaObterListaAgendasUsuarioExCompleted As ConsumidorAgendaObterListaAgendasUsuarioExCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaObterConfiguracaoCompleted As ConsumidorAgendaObterConfiguracaoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaObterAgendamentosCompleted As ConsumidorAgendaObterAgendamentosCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaObterAgendamentoCodigoCompleted As ConsumidorAgendaObterAgendamentoCodigoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaObterAgendamentoCodigoExCompleted As ConsumidorAgendaObterAgendamentoCodigoExCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaObterAgendamentosHorarioCompleted As ConsumidorAgendaObterAgendamentosHorarioCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaProcurarPacienteCompleted As ConsumidorAgendaProcurarPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaObterAgendaCompletaCompleted As ConsumidorAgendaObterAgendaCompletaCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaObterHorariosLivresExCompleted As ConsumidorAgendaObterHorariosLivresExCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaObterHorariosLivresCompleted As ConsumidorAgendaObterHorariosLivresCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaObterHorariosAgendaCompleted As ConsumidorAgendaObterHorariosAgendaCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaObterAgendamentosParaSMSCompleted As ConsumidorAgendaObterAgendamentosParaSMSCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaSMSMarcarEnviadosCompleted As ConsumidorAgendaSMSMarcarEnviadosCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaReservarHorarioCompleted As ConsumidorAgendaReservarHorarioCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaBloquearHorarioCompleted As ConsumidorAgendaBloquearHorarioCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaExcluirBloqueioHorarioCompleted As ConsumidorAgendaExcluirBloqueioHorarioCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaExcluirReservaHorarioCompleted As ConsumidorAgendaExcluirReservaHorarioCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaRemarcarAgendamentoCompleted As ConsumidorAgendaRemarcarAgendamentoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaExcluirAgendamentoCompleted As ConsumidorAgendaExcluirAgendamentoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaAlteraStatusAgendamentoCompleted As ConsumidorAgendaAlteraStatusAgendamentoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaInserirAgendamentoCompleted As ConsumidorAgendaInserirAgendamentoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaConfirmarAgendamentoCompleted As ConsumidorAgendaConfirmarAgendamentoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaConfirmarAgendamentoExCompleted As ConsumidorAgendaConfirmarAgendamentoExCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorAgendaAtualizaHorariosAgendaOnlineCompleted As ConsumidorAgendaAtualizaHorariosAgendaOnlineCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorEsperaObterListasEsperaUsuarioCompleted As ConsumidorEsperaObterListasEsperaUsuarioCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorEsperaObterListaEsperaCompleted As ConsumidorEsperaObterListaEsperaCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorEsperaObterListaEsperaExCompleted As ConsumidorEsperaObterListaEsperaExCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorVisitasObterListaAtendimentosExCompleted As ConsumidorVisitasObterListaAtendimentosExCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorVisitasObterListaAtendimentosCompleted As ConsumidorVisitasObterListaAtendimentosCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorVisitasObterVisitasPacienteCompleted As ConsumidorVisitasObterVisitasPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorVisitasObterDetalheVisitaPacienteCompleted As ConsumidorVisitasObterDetalheVisitaPacienteCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorTelefonesObterAgendaTelefonicaGeralCompleted As ConsumidorTelefonesObterAgendaTelefonicaGeralCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorTelefonesObterAgendaTelefonicaMedicoCompleted As ConsumidorTelefonesObterAgendaTelefonicaMedicoCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralCompleted As ConsumidorTelefonesObterAniversariantesAgendaTelefonicaGeralCompletedEventHandler
        
        '''<remarks/>
        Public Event ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoCompleted As ConsumidorTelefonesObterAniversariantesAgendaTelefonicaMedicoCompletedEventHandler
        
    End Class
    
End Namespace
