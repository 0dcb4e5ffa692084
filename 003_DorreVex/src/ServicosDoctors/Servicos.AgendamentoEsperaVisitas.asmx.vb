' Forwards the agenda, waiting-list and visit operations of a remote SOAP web service through the
' SoapHttpClientProtocol base class, returning each reply as a ClasseResultado. Most operations
' come in three parts. A blocking function passes the operation name and a positional argument
' array to Invoke and casts the first returned element. A short Async overload forwards Nothing as
' userState. A long Async overload creates a completion delegate on first use and passes it to
' InvokeAsync. When an asynchronous call finishes, the base class calls a private handler, which
' wraps the outcome in typed event args and raises the matching Completed event only if a handler
' is attached.
Imports System.Web.Services.Description
Imports System.Web.Services.Protocols

Namespace ServicosDoctors
	Partial Public Class Servicos
		Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

		''' <summary>
		''' Inserir Agendamento do Consumidor
		''' </summary>
		Public Sub ConsumidorAgendaInserirAgendamentoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal CPFPaciente As String, ByVal NomePaciente As String, ByVal FonePaciente As String, ByVal EmailPaciente As String, ByVal CodigoPaciente As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
			' With Nothing as userState, the completion event's UserState is Nothing, so a handler
			' cannot use it to tell overlapping calls made through this overload apart.
			ConsumidorAgendaInserirAgendamentoAsync(NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, CPFPaciente, NomePaciente, FonePaciente, EmailPaciente, CodigoPaciente, TipoResultado, TimeOut, Nothing)
		End Sub

		''' <summary>
		''' Inserir Agendamento do Consumidor
		''' </summary>
		Public Sub ConsumidorAgendaInserirAgendamentoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal CPFPaciente As String, ByVal NomePaciente As String, ByVal FonePaciente As String, ByVal EmailPaciente As String, ByVal CodigoPaciente As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
			' The delegate is built once and stored, so later calls pass the same instance to
			' InvokeAsync instead of creating a new one each time; it always points at the private
			' completion handler below.
			If (Me.ConsumidorAgendaInserirAgendamentoOperationCompleted Is Nothing) Then
				Me.ConsumidorAgendaInserirAgendamentoOperationCompleted = AddressOf Me.OnConsumidorAgendaInserirAgendamentoOperationCompleted
			End If
			' The array is positional: 14 elements, with NS at index 0, Data at 5, Hora at 6,
			' CodigoPaciente at 11, TipoResultado at 12 and TimeOut at 13. The base class
			' serializes the elements in order into the operation's parameters, so swapping two
			' String entries such as Data and Hora raises no error but sends the wrong values.
			Me.InvokeAsync("ConsumidorAgendaInserirAgendamento", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, CPFPaciente, NomePaciente, FonePaciente, EmailPaciente, CodigoPaciente, TipoResultado, TimeOut}, Me.ConsumidorAgendaInserirAgendamentoOperationCompleted, userState)
		End Sub

		''' <summary>
		''' The base class calls this when the request finishes, failed or cancelled, posting it to
		''' the synchronization context captured at InvokeAsync time. On a UI thread, for example,
		''' handlers run back on that thread.
		''' </summary>
		Private Sub OnConsumidorAgendaInserirAgendamentoOperationCompleted(ByVal arg As Object)
			' VB gives each event a hidden delegate field named after the event plus "Event".
			' Nothing here means no handler is attached, so no event is raised and the call's
			' result or error is not reported anywhere.
			If (Not (Me.ConsumidorAgendaInserirAgendamentoCompletedEvent) Is Nothing) Then
				' The base class hands over an InvokeCompletedEventArgs typed as Object; the CType
				' restores the real type and would throw InvalidCastException for anything else.
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Results, Error, Cancelled and UserState are copied unchanged, so a handler must
				' check Error and Cancelled before it relies on the results.
				RaiseEvent ConsumidorAgendaInserirAgendamentoCompleted(Me, New ConsumidorAgendaInserirAgendamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub

		''' <summary>
		''' Confirmar Agendamento do Consumidor
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.clinicservice.example/ConsumidorAgendaConfirmarAgendamento", RequestNamespace:="http://www.clinicservice.example/", ResponseNamespace:="http://www.clinicservice.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
		Public Function ConsumidorAgendaConfirmarAgendamento(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal CodAgendamento As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
			' Invoke blocks until the reply arrives. A server fault comes back as a SoapException,
			' and transport failures surface as exceptions from the HTTP layer. The name string
			' must equal this function's name, because the base class uses it to find the SOAP
			' attribute above. Eight elements: CodAgendamento, at index 5, goes as a String.
			Dim results() As Object = Me.Invoke("ConsumidorAgendaConfirmarAgendamento", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, CodAgendamento, TipoResultado, TimeOut})
			' In a wrapped literal reply, the single return value lands in results(0). A reply
			' without that element yields Nothing, and CType passes Nothing through instead of
			' throwing.
			Return CType(results(0), ClasseResultado)
		End Function

		''' <summary>
		''' Confirmar Agendamento do Consumidor
		''' </summary>
		Public Sub ConsumidorAgendaConfirmarAgendamentoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal CodAgendamento As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
			' Forwards with Nothing as userState, just like the insertion overload.
			ConsumidorAgendaConfirmarAgendamentoAsync(NS, Usuario, PWD, Origem, NomeAgenda, CodAgendamento, TipoResultado, TimeOut, Nothing)
		End Sub

		''' <summary>
		''' Confirmar Agendamento do Consumidor
		''' </summary>
		Public Sub ConsumidorAgendaConfirmarAgendamentoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal CodAgendamento As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
			' Same build-once delegate as the other operations; it is stored separately per
			' operation, so one operation's handler never receives another's completion.
			If (Me.ConsumidorAgendaConfirmarAgendamentoOperationCompleted Is Nothing) Then
				Me.ConsumidorAgendaConfirmarAgendamentoOperationCompleted = AddressOf Me.OnConsumidorAgendaConfirmarAgendamentoOperationCompleted
			End If
			' Uses the same operation name and the same 8-element order as the blocking function,
			' so both routes send an identical request.
			Me.InvokeAsync("ConsumidorAgendaConfirmarAgendamento", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, CodAgendamento, TipoResultado, TimeOut}, Me.ConsumidorAgendaConfirmarAgendamentoOperationCompleted, userState)
		End Sub

		Private Sub OnConsumidorAgendaConfirmarAgendamentoOperationCompleted(ByVal arg As Object)
			' No attached handler means the outcome of this asynchronous confirmation is dropped
			' here.
			If (Not (Me.ConsumidorAgendaConfirmarAgendamentoCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' The event args type is specific to this operation, so handlers for plain and Ex
				' confirmation are not interchangeable.
				RaiseEvent ConsumidorAgendaConfirmarAgendamentoCompleted(Me, New ConsumidorAgendaConfirmarAgendamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub

		''' <summary>
		''' Confirmar Agendamento do Consumidor
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.clinicservice.example/ConsumidorAgendaConfirmarAgendamentoEx", RequestNamespace:="http://www.clinicservice.example/", ResponseNamespace:="http://www.clinicservice.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
		Public Function ConsumidorAgendaConfirmarAgendamentoEx(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal CodAgendamento As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
			' The parameter list and types match ConsumidorAgendaConfirmarAgendamento exactly;
			' only the operation name and SOAP action differ, so this string alone decides which
			' server routine runs.
			Dim results() As Object = Me.Invoke("ConsumidorAgendaConfirmarAgendamentoEx", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, CodAgendamento, TipoResultado, TimeOut})
			' Same handling as the plain confirmation: the first element is cast, and a missing
			' result becomes Nothing.
			Return CType(results(0), ClasseResultado)
		End Function

		''' <summary>
		''' Confirmar Agendamento do Consumidor
		''' </summary>
		Public Sub ConsumidorAgendaConfirmarAgendamentoExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal CodAgendamento As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
			' Short overload; userState becomes Nothing.
			ConsumidorAgendaConfirmarAgendamentoExAsync(NS, Usuario, PWD, Origem, NomeAgenda, CodAgendamento, TipoResultado, TimeOut, Nothing)
		End Sub

		''' <summary>
		''' Confirmar Agendamento do Consumidor
		''' </summary>
		Public Sub ConsumidorAgendaConfirmarAgendamentoExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal CodAgendamento As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
			' Kept apart from the plain confirmation's delegate, so Ex completions route only to
			' the Ex handler.
			If (Me.ConsumidorAgendaConfirmarAgendamentoExOperationCompleted Is Nothing) Then
				Me.ConsumidorAgendaConfirmarAgendamentoExOperationCompleted = AddressOf Me.OnConsumidorAgendaConfirmarAgendamentoExOperationCompleted
			End If
			' Same name string as the Ex function; if the two drift apart, the asynchronous call
			' would target a different operation from the blocking one.
			Me.InvokeAsync("ConsumidorAgendaConfirmarAgendamentoEx", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, CodAgendamento, TipoResultado, TimeOut}, Me.ConsumidorAgendaConfirmarAgendamentoExOperationCompleted, userState)
		End Sub

		Private Sub OnConsumidorAgendaConfirmarAgendamentoExOperationCompleted(ByVal arg As Object)
			' Raises only when a handler is attached to the Ex completion event.
			If (Not (Me.ConsumidorAgendaConfirmarAgendamentoExCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' The four InvokeCompletedEventArgs values are copied into the Ex-specific args.
				RaiseEvent ConsumidorAgendaConfirmarAgendamentoExCompleted(Me, New ConsumidorAgendaConfirmarAgendamentoExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub

		''' <summary>
		''' Atualiza os horários da agenda online.
		''' </summary>
		<SoapDocumentMethod("http://www.clinicservice.example/ConsumidorAgendaAtualizaHorariosAgendaOnline", RequestNamespace:="http://www.clinicservice.example/", ResponseNamespace:="http://www.clinicservice.example/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
		Public Function ConsumidorAgendaAtualizaHorariosAgendaOnline(ByVal NS As String, ByVal PWD As String, ByVal VersaoDorreVex As String, ByVal cli As ClasseCliente, ByVal extraInfos As String) As ClasseResultado
			' This operation has its own argument shape: 5 elements, with no Usuario, Origem,
			' TipoResultado or TimeOut. The cli argument is a ClasseCliente object, which the base
			' class serializes to a nested XML element instead of a scalar value.
			Dim results() As Object = Invoke("ConsumidorAgendaAtualizaHorariosAgendaOnline", New Object() {NS, PWD, VersaoDorreVex, cli, extraInfos})
			' Same extraction of the single result as the other operations.
			Return CType(results(0), ClasseResultado)
		End Function

		''' <summary>
		''' Atualiza os horários da agenda online.
		''' </summary>
		Public Sub ConsumidorAgendaAtualizaHorariosAgendaOnlineAsync(ByVal NS As String, ByVal PWD As String, ByVal VersaoDorreVex As String, ByVal cli As ClasseCliente, ByVal extraInfos As String)
			' Forwards with Nothing as userState; the other four arguments pass through untouched.
			ConsumidorAgendaAtualizaHorariosAgendaOnlineAsync(NS, PWD, VersaoDorreVex, cli, extraInfos, Nothing)
		End Sub

		''' <summary>
		''' Atualiza os horários da agenda online.
		''' </summary>
		Public Sub ConsumidorAgendaAtualizaHorariosAgendaOnlineAsync(ByVal NS As String, ByVal PWD As String, ByVal VersaoDorreVex As String, ByVal cli As ClasseCliente, ByVal extraInfos As String, ByVal userState As Object)
			' The delegate is created on the first asynchronous call of this operation and reused
			' afterwards.
			If (Me.ConsumidorAgendaAtualizaHorariosAgendaOnlineOperationCompleted Is Nothing) Then
				Me.ConsumidorAgendaAtualizaHorariosAgendaOnlineOperationCompleted = AddressOf Me.OnConsumidorAgendaAtualizaHorariosAgendaOnlineOperationCompleted
			End If
			' Keep this order in step with the synchronous method: NS, PWD, VersaoDorreVex, cli,
			' extraInfos.
			Me.InvokeAsync("ConsumidorAgendaAtualizaHorariosAgendaOnline", New Object() {NS, PWD, VersaoDorreVex, cli, extraInfos}, Me.ConsumidorAgendaAtualizaHorariosAgendaOnlineOperationCompleted, userState)
		End Sub

		Private Sub OnConsumidorAgendaAtualizaHorariosAgendaOnlineOperationCompleted(ByVal arg As Object)
			' Without a subscriber, the outcome of the agenda refresh is not reported.
			If (Not (Me.ConsumidorAgendaAtualizaHorariosAgendaOnlineCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Copies the outcome into the args type for this operation's completed event.
				RaiseEvent ConsumidorAgendaAtualizaHorariosAgendaOnlineCompleted(Me, New ConsumidorAgendaAtualizaHorariosAgendaOnlineCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub

		''' <summary>
		''' Literal use with the Wrapped style means the request body is one element named after the
		''' operation, in the given request namespace, with one child per parameter in array order.
		''' The first attribute argument is sent as the SOAPAction header.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.clinicservice.example/ConsumidorEsperaObterListasEsperaUsuario", RequestNamespace:="http://www.clinicservice.example/", ResponseNamespace:="http://www.clinicservice.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
		Public Function ConsumidorEsperaObterListasEsperaUsuario(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
			' Six elements: NS, Usuario, PWD, Origem, TipoResultado, TimeOut. None of them selects
			' a particular list, so the server decides what to return from the credentials and
			' Origem.
			Dim results() As Object = Me.Invoke("ConsumidorEsperaObterListasEsperaUsuario", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut})
			' results(0) is the single return value of the wrapped reply.
			Return CType(results(0), ClasseResultado)
		End Function

		Public Sub ConsumidorEsperaObterListasEsperaUsuarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
			' Short form; passes Nothing as userState.
			ConsumidorEsperaObterListasEsperaUsuarioAsync(NS, Usuario, PWD, Origem, TipoResultado, TimeOut, Nothing)
		End Sub

		Public Sub ConsumidorEsperaObterListasEsperaUsuarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
			' Same build-once delegate, stored for this operation only.
			If (Me.ConsumidorEsperaObterListasEsperaUsuarioOperationCompleted Is Nothing) Then
				Me.ConsumidorEsperaObterListasEsperaUsuarioOperationCompleted = AddressOf Me.OnConsumidorEsperaObterListasEsperaUsuarioOperationCompleted
			End If
			' The same six-element order as the blocking function.
			Me.InvokeAsync("ConsumidorEsperaObterListasEsperaUsuario", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut}, Me.ConsumidorEsperaObterListasEsperaUsuarioOperationCompleted, userState)
		End Sub

		Private Sub OnConsumidorEsperaObterListasEsperaUsuarioOperationCompleted(ByVal arg As Object)
			' Skips raising when no handler is attached.
			If (Not (Me.ConsumidorEsperaObterListasEsperaUsuarioCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' The handler receives Results, Error, Cancelled and UserState exactly as the base
				' class reported them.
				RaiseEvent ConsumidorEsperaObterListasEsperaUsuarioCompleted(Me, New ConsumidorEsperaObterListasEsperaUsuarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub

		''' <summary>
		''' Same binding settings as the other operations; only the action name differs.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.clinicservice.example/ConsumidorEsperaObterListaEspera", RequestNamespace:="http://www.clinicservice.example/", ResponseNamespace:="http://www.clinicservice.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
		Public Function ConsumidorEsperaObterListaEspera(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeEspera As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
			' Seven elements: NomeEspera sits at index 4, between Origem and TipoResultado, and
			' names the list the call is scoped to.
			Dim results() As Object = Me.Invoke("ConsumidorEsperaObterListaEspera", New Object() {NS, Usuario, PWD, Origem, NomeEspera, TipoResultado, TimeOut})
			' The cast of the first result element matches the other operations.
			Return CType(results(0), ClasseResultado)
		End Function

		Public Sub ConsumidorEsperaObterListaEsperaAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeEspera As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
			' Short form; passes Nothing as userState.
			ConsumidorEsperaObterListaEsperaAsync(NS, Usuario, PWD, Origem, NomeEspera, TipoResultado, TimeOut, Nothing)
		End Sub

		Public Sub ConsumidorEsperaObterListaEsperaAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeEspera As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
			' The delegate is created once and kept for later calls.
			If (Me.ConsumidorEsperaObterListaEsperaOperationCompleted Is Nothing) Then
				Me.ConsumidorEsperaObterListaEsperaOperationCompleted = AddressOf Me.OnConsumidorEsperaObterListaEsperaOperationCompleted
			End If
			' Same seven-element order as the blocking function; NomeEspera stays at index 4.
			Me.InvokeAsync("ConsumidorEsperaObterListaEspera", New Object() {NS, Usuario, PWD, Origem, NomeEspera, TipoResultado, TimeOut}, Me.ConsumidorEsperaObterListaEsperaOperationCompleted, userState)
		End Sub

		Private Sub OnConsumidorEsperaObterListaEsperaOperationCompleted(ByVal arg As Object)
			' No handler attached means the result is not delivered.
			If (Not (Me.ConsumidorEsperaObterListaEsperaCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Wraps the outcome in this operation's own args type.
				RaiseEvent ConsumidorEsperaObterListaEsperaCompleted(Me, New ConsumidorEsperaObterListaEsperaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub

		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.clinicservice.example/ConsumidorEsperaObterListaEsperaEx", RequestNamespace:="http://www.clinicservice.example/", ResponseNamespace:="http://www.clinicservice.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
		Public Function ConsumidorEsperaObterListaEsperaEx(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeEspera As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
			' Identical parameters to ConsumidorEsperaObterListaEspera; only the operation name
			' sent differs.
			Dim results() As Object = Me.Invoke("ConsumidorEsperaObterListaEsperaEx", New Object() {NS, Usuario, PWD, Origem, NomeEspera, TipoResultado, TimeOut})
			' Same single-result extraction.
			Return CType(results(0), ClasseResultado)
		End Function

		Public Sub ConsumidorEsperaObterListaEsperaExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeEspera As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
			' Short form; passes Nothing as userState.
			ConsumidorEsperaObterListaEsperaExAsync(NS, Usuario, PWD, Origem, NomeEspera, TipoResultado, TimeOut, Nothing)
		End Sub

		Public Sub ConsumidorEsperaObterListaEsperaExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeEspera As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
			' Separate from the non-Ex waiting-list delegate, so the two completions never cross.
			If (Me.ConsumidorEsperaObterListaEsperaExOperationCompleted Is Nothing) Then
				Me.ConsumidorEsperaObterListaEsperaExOperationCompleted = AddressOf Me.OnConsumidorEsperaObterListaEsperaExOperationCompleted
			End If
			' Uses the Ex operation name, matching the Ex blocking function.
			Me.InvokeAsync("ConsumidorEsperaObterListaEsperaEx", New Object() {NS, Usuario, PWD, Origem, NomeEspera, TipoResultado, TimeOut}, Me.ConsumidorEsperaObterListaEsperaExOperationCompleted, userState)
		End Sub

		Private Sub OnConsumidorEsperaObterListaEsperaExOperationCompleted(ByVal arg As Object)
			' Raises only for attached handlers.
			If (Not (Me.ConsumidorEsperaObterListaEsperaExCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Typed args for the Ex waiting-list completion.
				RaiseEvent ConsumidorEsperaObterListaEsperaExCompleted(Me, New ConsumidorEsperaObterListaEsperaExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub

		''' <summary>
		''' Same literal, wrapped binding; this operation carries the longest argument list in the
		''' group.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.clinicservice.example/ConsumidorVisitasObterListaAtendimentosEx", RequestNamespace:="http://www.clinicservice.example/", ResponseNamespace:="http://www.clinicservice.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
		Public Function ConsumidorVisitasObterListaAtendimentosEx(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataInicial As String, ByVal DataFinal As String, ByVal CodMedico As Integer, ByVal CodConvenio As Integer, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
			' Eleven elements: DataInicial (index 4) and DataFinal (5) go as Strings exactly as
			' passed, with no date formatting here. CodMedico (6) and CodConvenio (7) are
			' Integers, Campos is at 8, and TimeOut at 10 travels only as a parameter. Nothing
			' here sets the base class Timeout, which alone limits how long the HTTP call waits.
			Dim results() As Object = Me.Invoke("ConsumidorVisitasObterListaAtendimentosEx", New Object() {NS, Usuario, PWD, Origem, DataInicial, DataFinal, CodMedico, CodConvenio, Campos, TipoResultado, TimeOut})
			' The first element of the reply is returned as ClasseResultado.
			Return CType(results(0), ClasseResultado)
		End Function

		Public Sub ConsumidorVisitasObterListaAtendimentosExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataInicial As String, ByVal DataFinal As String, ByVal CodMedico As Integer, ByVal CodConvenio As Integer, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
			' Short form; passes Nothing as userState.
			ConsumidorVisitasObterListaAtendimentosExAsync(NS, Usuario, PWD, Origem, DataInicial, DataFinal, CodMedico, CodConvenio, Campos, TipoResultado, TimeOut, Nothing)
		End Sub

		Public Sub ConsumidorVisitasObterListaAtendimentosExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataInicial As String, ByVal DataFinal As String, ByVal CodMedico As Integer, ByVal CodConvenio As Integer, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
			' The delegate is built once and stored for this operation.
			If (Me.ConsumidorVisitasObterListaAtendimentosExOperationCompleted Is Nothing) Then
				Me.ConsumidorVisitasObterListaAtendimentosExOperationCompleted = AddressOf Me.OnConsumidorVisitasObterListaAtendimentosExOperationCompleted
			End If
			' Same eleven-element order as the blocking function; a swap of DataInicial and
			' DataFinal would go through unnoticed.
			Me.InvokeAsync("ConsumidorVisitasObterListaAtendimentosEx", New Object() {NS, Usuario, PWD, Origem, DataInicial, DataFinal, CodMedico, CodConvenio, Campos, TipoResultado, TimeOut}, Me.ConsumidorVisitasObterListaAtendimentosExOperationCompleted, userState)
		End Sub

		Private Sub OnConsumidorVisitasObterListaAtendimentosExOperationCompleted(ByVal arg As Object)
			' No handler attached means the result is dropped.
			If (Not (Me.ConsumidorVisitasObterListaAtendimentosExCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Wraps the outcome in the AtendimentosEx args type.
				RaiseEvent ConsumidorVisitasObterListaAtendimentosExCompleted(Me, New ConsumidorVisitasObterListaAtendimentosExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub

		''' <summary>
		''' The short attribute and enum names resolve through the Imports of
		''' System.Web.Services.Protocols and System.Web.Services.Description at the top; without
		''' them this line would not compile.
		''' </summary>
		<SoapDocumentMethod("http://www.clinicservice.example/ConsumidorVisitasObterListaAtendimentos", RequestNamespace:="http://www.clinicservice.example/", ResponseNamespace:="http://www.clinicservice.example/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
		Public Function ConsumidorVisitasObterListaAtendimentos(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataInicial As String, ByVal DataFinal As String, ByVal CodMedico As Integer, ByVal CodConvenio As Integer, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
			' Same eleven parameters as the Ex variant; only the operation name differs, so
			' callers switch server routines by switching methods.
			Dim results() As Object = Me.Invoke("ConsumidorVisitasObterListaAtendimentos", New Object() {NS, Usuario, PWD, Origem, DataInicial, DataFinal, CodMedico, CodConvenio, Campos, TipoResultado, TimeOut})
			' Single-result extraction, as elsewhere.
			Return CType(results(0), ClasseResultado)
		End Function

		Public Sub ConsumidorVisitasObterListaAtendimentosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataInicial As String, ByVal DataFinal As String, ByVal CodMedico As Integer, ByVal CodConvenio As Integer, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
			' The Me qualifier does not change which overload runs; the call lands in the
			' userState overload below.
			Me.ConsumidorVisitasObterListaAtendimentosAsync(NS, Usuario, PWD, Origem, DataInicial, DataFinal, CodMedico, CodConvenio, Campos, TipoResultado, TimeOut, Nothing)
		End Sub

		Public Sub ConsumidorVisitasObterListaAtendimentosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal DataInicial As String, ByVal DataFinal As String, ByVal CodMedico As Integer, ByVal CodConvenio As Integer, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
			' Same build-once delegate pattern as the other operations.
			If (Me.ConsumidorVisitasObterListaAtendimentosOperationCompleted Is Nothing) Then
				Me.ConsumidorVisitasObterListaAtendimentosOperationCompleted = AddressOf Me.OnConsumidorVisitasObterListaAtendimentosOperationCompleted
			End If
			' Uses the non-Ex operation name, matching the blocking function above.
			Me.InvokeAsync("ConsumidorVisitasObterListaAtendimentos", New Object() {NS, Usuario, PWD, Origem, DataInicial, DataFinal, CodMedico, CodConvenio, Campos, TipoResultado, TimeOut}, Me.ConsumidorVisitasObterListaAtendimentosOperationCompleted, userState)
		End Sub

		Private Sub OnConsumidorVisitasObterListaAtendimentosOperationCompleted(ByVal arg As Object)
			' Skips raising when there is no handler.
			If (Not (Me.ConsumidorVisitasObterListaAtendimentosCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Copies the outcome into the args type for this operation.
				RaiseEvent ConsumidorVisitasObterListaAtendimentosCompleted(Me, New ConsumidorVisitasObterListaAtendimentosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub

		''' <summary>
		''' This operation identifies the patient by an Integer code, whereas insertion identifies
		''' one by CPF, name, phone and email plus a code.
		''' </summary>
		<SoapDocumentMethod("http://www.clinicservice.example/ConsumidorVisitasObterVisitasPaciente", RequestNamespace:="http://www.clinicservice.example/", ResponseNamespace:="http://www.clinicservice.example/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
		Public Function ConsumidorVisitasObterVisitasPaciente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
			' Seven elements: CodPaciente at index 4 is sent as an Integer, followed by
			' TipoResultado and TimeOut.
			Dim results() As Object = Me.Invoke("ConsumidorVisitasObterVisitasPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, TipoResultado, TimeOut})
			' Returns the first reply element cast to ClasseResultado.
			Return CType(results(0), ClasseResultado)
		End Function

		Public Sub ConsumidorVisitasObterVisitasPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
			' Short form; passes Nothing as userState.
			Me.ConsumidorVisitasObterVisitasPacienteAsync(NS, Usuario, PWD, Origem, CodPaciente, TipoResultado, TimeOut, Nothing)
		End Sub

		Public Sub ConsumidorVisitasObterVisitasPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
			' The delegate is created once and reused for later calls.
			If (Me.ConsumidorVisitasObterVisitasPacienteOperationCompleted Is Nothing) Then
				Me.ConsumidorVisitasObterVisitasPacienteOperationCompleted = AddressOf Me.OnConsumidorVisitasObterVisitasPacienteOperationCompleted
			End If
			' Same seven-element order as the blocking function.
			Me.InvokeAsync("ConsumidorVisitasObterVisitasPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, TipoResultado, TimeOut}, Me.ConsumidorVisitasObterVisitasPacienteOperationCompleted, userState)
		End Sub

		Private Sub OnConsumidorVisitasObterVisitasPacienteOperationCompleted(ByVal arg As Object)
			' No handler attached means the result is not delivered.
			If (Not (Me.ConsumidorVisitasObterVisitasPacienteCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Typed args for the patient-visits completion.
				RaiseEvent ConsumidorVisitasObterVisitasPacienteCompleted(Me, New ConsumidorVisitasObterVisitasPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub

		''' <summary>
		''' Same binding settings; the SOAP action here names the visit-detail operation.
		''' </summary>
		<SoapDocumentMethod("http://www.clinicservice.example/ConsumidorVisitasObterDetalheVisitaPaciente", RequestNamespace:="http://www.clinicservice.example/", ResponseNamespace:="http://www.clinicservice.example/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
		Public Function ConsumidorVisitasObterDetalheVisitaPaciente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataConsulta As String, ByVal HoraConsulta As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
			' Ten elements: the visit is picked by CodPaciente (index 4), DataConsulta (5) and
			' HoraConsulta (6). The last two go as Strings exactly as passed, so their format must
			' match what the service expects.
			Dim results() As Object = Me.Invoke("ConsumidorVisitasObterDetalheVisitaPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataConsulta, HoraConsulta, Campos, TipoResultado, TimeOut})
			' Same cast of results(0); a missing result comes back as Nothing.
			Return CType(results(0), ClasseResultado)
		End Function

		Public Sub ConsumidorVisitasObterDetalheVisitaPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataConsulta As String, ByVal HoraConsulta As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
			' Forwards to the userState overload with Nothing.
			Me.ConsumidorVisitasObterDetalheVisitaPacienteAsync(NS, Usuario, PWD, Origem, CodPaciente, DataConsulta, HoraConsulta, Campos, TipoResultado, TimeOut, Nothing)
		End Sub

		Public Sub ConsumidorVisitasObterDetalheVisitaPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataConsulta As String, ByVal HoraConsulta As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
			' The delegate is built on the first asynchronous detail request and kept.
			If (Me.ConsumidorVisitasObterDetalheVisitaPacienteOperationCompleted Is Nothing) Then
				Me.ConsumidorVisitasObterDetalheVisitaPacienteOperationCompleted = AddressOf Me.OnConsumidorVisitasObterDetalheVisitaPacienteOperationCompleted
			End If
			' Same ten-element order as the blocking function; DataConsulta and HoraConsulta must
			' not be swapped.
			Me.InvokeAsync("ConsumidorVisitasObterDetalheVisitaPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataConsulta, HoraConsulta, Campos, TipoResultado, TimeOut}, Me.ConsumidorVisitasObterDetalheVisitaPacienteOperationCompleted, userState)
		End Sub

		Private Sub OnConsumidorVisitasObterDetalheVisitaPacienteOperationCompleted(ByVal arg As Object)
			' Raises only when a handler is attached.
			If (Not (Me.ConsumidorVisitasObterDetalheVisitaPacienteCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Wraps Results, Error, Cancelled and UserState in the visit-detail args type and
				' raises the event with this proxy as sender.
				RaiseEvent ConsumidorVisitasObterDetalheVisitaPacienteCompleted(Me, New ConsumidorVisitasObterDetalheVisitaPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub

	End Class
End Namespace
