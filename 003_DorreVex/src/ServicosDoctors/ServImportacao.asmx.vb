' Client proxy for a SOAP web service that reads agenda data: agenda lists for a user, agenda
' configuration, appointments by date range, by code or by time, patient searches, full-day
' listings and free slots. Most operations come as a blocking function plus two Async overloads.
' The blocking function calls Invoke with the operation name and an ordered argument array, then
' casts the first reply element to ClasseResultado. The Async overloads start InvokeAsync with a
' completion delegate that is created on first use. When the call ends, a private
' On...OperationCompleted handler unwraps InvokeCompletedEventArgs and raises the matching
' Completed event, and each operation keeps its own delegate field and event, shared by every call
' of that operation on one instance.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

Namespace ServicosDoctors
Partial Public Class Servicos
    Inherits SoapHttpClientProtocol

    ''' <summary>
    ''' Shorthand overload that forwards to the userState overload with Nothing as the state. A call
    ''' with ("ns", "u", "p", "o", 1, 30) becomes the seven-argument call with Nothing last, so the
    ''' Completed event later reports Nothing in UserState.
    ''' </summary>
    Public Sub ConsumidorAgendaObterListaAgendasUsuarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        Me.ConsumidorAgendaObterListaAgendasUsuarioAsync(NS, Usuario, PWD, Origem, TipoResultado, TimeOut, Nothing)

    End Sub

    ''' <summary>
    ''' Starts the ListaAgendasUsuario request without blocking the caller. Its reply, or any fault,
    ''' arrives later through ConsumidorAgendaObterListaAgendasUsuarioCompleted rather than as a
    ''' return value or a thrown exception.
    ''' </summary>
    Public Sub ConsumidorAgendaObterListaAgendasUsuarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)

        ' The completion delegate is built only on the first async call and kept in the field.
        ' Later calls reuse that one delegate instead of allocating a new one each time.
        If (Me.ConsumidorAgendaObterListaAgendasUsuarioOperationCompleted Is Nothing) Then

            Me.ConsumidorAgendaObterListaAgendasUsuarioOperationCompleted = AddressOf Me.OnConsumidorAgendaObterListaAgendasUsuarioOperationCompleted

        End If

        ' The name string must match a proxy method carrying SoapDocumentMethodAttribute, because
        ' the protocol looks up the SOAP action and message shape by that name. The array must
        ' follow that method's parameter order, since Wrapped parameters are written positionally.
        ' Here NS, Usuario, PWD, Origem, TipoResultado and TimeOut become six child elements in
        ' that order.
        Me.InvokeAsync("ConsumidorAgendaObterListaAgendasUsuario", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut}, Me.ConsumidorAgendaObterListaAgendasUsuarioOperationCompleted, userState)

    End Sub


    ''' <summary>
    ''' Called by the protocol once the asynchronous call has finished. arg is the
    ''' InvokeCompletedEventArgs the protocol built, and this handler rewraps it in the type
    ''' specific to this operation.
    ''' </summary>
    Private Sub OnConsumidorAgendaObterListaAgendasUsuarioOperationCompleted(ByVal arg As Object)
        ' Testing the event's backing field skips building event args when nobody has subscribed.
        ' With no subscriber, the result and any error of this call are simply dropped.
        If (Not (Me.ConsumidorAgendaObterListaAgendasUsuarioCompletedEvent) Is Nothing) Then

            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)

            ' Results, Error, Cancelled and UserState pass through unchanged. A server fault or
            ' transport failure therefore reaches subscribers as Error instead of being thrown on
            ' this thread.
            RaiseEvent ConsumidorAgendaObterListaAgendasUsuarioCompleted(Me, New ConsumidorAgendaObterListaAgendasUsuarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))

        End If

    End Sub


    ''' <summary>
    ''' Blocking form of the Ex list call. The attribute fixes the SOAPAction and the request and
    ''' response namespaces. With Literal use and Wrapped style, the six arguments are placed inside
    ''' one element named after the operation.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaObterListaAgendasUsuarioEx", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Function ConsumidorAgendaObterListaAgendasUsuarioEx(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' Invoke blocks until the reply arrives and throws on a SOAP fault or HTTP failure.
        ' TimeOut here is only a message argument for the service; this proxy does not apply it to
        ' the HTTP request.
        Dim results() As Object = Me.Invoke("ConsumidorAgendaObterListaAgendasUsuarioEx", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut})
        ' The reply carries one return part, so results(0) holds it. An empty return element
        ' deserializes to Nothing, and CType passes that through as a Nothing ClasseResultado.
        Return CType(results(0), ClasseResultado)
    End Function



    ''' <summary>
    ''' Shorthand for the overload below with Nothing as userState.
    ''' </summary>
    Public Sub ConsumidorAgendaObterListaAgendasUsuarioExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        Me.ConsumidorAgendaObterListaAgendasUsuarioExAsync(NS, Usuario, PWD, Origem, TipoResultado, TimeOut, Nothing)

    End Sub

    ''' <summary>
    ''' Async counterpart of ConsumidorAgendaObterListaAgendasUsuarioEx. It returns at once and
    ''' reports through ConsumidorAgendaObterListaAgendasUsuarioExCompleted.
    ''' </summary>
    Public Sub ConsumidorAgendaObterListaAgendasUsuarioExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)

        ' The Ex operation keeps its own delegate field, so its completions are routed to the Ex
        ' event and never to the non-Ex one.
        If (Me.ConsumidorAgendaObterListaAgendasUsuarioExOperationCompleted Is Nothing) Then

            Me.ConsumidorAgendaObterListaAgendasUsuarioExOperationCompleted = AddressOf Me.OnConsumidorAgendaObterListaAgendasUsuarioExOperationCompleted

        End If

        ' userState is carried untouched to the completion handler, which hands it back as
        ' UserState. Callers with several requests in flight can use it to match each reply to its
        ' request.
        Me.InvokeAsync("ConsumidorAgendaObterListaAgendasUsuarioEx", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut}, Me.ConsumidorAgendaObterListaAgendasUsuarioExOperationCompleted, userState)

    End Sub


    ''' <summary>
    ''' Completion handler for the Ex list call; it follows the same unwrap-and-raise steps as the
    ''' other handlers in this class.
    ''' </summary>
    Private Sub OnConsumidorAgendaObterListaAgendasUsuarioExOperationCompleted(ByVal arg As Object)
        ' Without a subscriber, no event args are built and the reply is discarded.
        If (Not (Me.ConsumidorAgendaObterListaAgendasUsuarioExCompletedEvent) Is Nothing) Then

            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)

            ' The Ex-specific args type receives the raw Results array; the first element is the
            ' ClasseResultado the server returned.
            RaiseEvent ConsumidorAgendaObterListaAgendasUsuarioExCompleted(Me, New ConsumidorAgendaObterListaAgendasUsuarioExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))

        End If

    End Sub


    ''' <summary>
    ''' Reads the configuration of the agenda named by NomeAgenda, which sits fifth in the message,
    ''' between Origem and TipoResultado.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaObterConfiguracao", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Function ConsumidorAgendaObterConfiguracao(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' Seven arguments in parameter order. Reordering the array without reordering the
        ' parameters would send values under the wrong element names, or fail serialization when a
        ' String and an Integer swap places.
        Dim results() As Object = Me.Invoke("ConsumidorAgendaObterConfiguracao", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, TipoResultado, TimeOut})
        ' A Nothing result is returned as Nothing, not as an empty ClasseResultado.
        Return CType(results(0), ClasseResultado)
    End Function

    Public Sub ConsumidorAgendaObterConfiguracaoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        ' Passes Nothing as the state, so handlers of this event see Nothing in UserState.
        Me.ConsumidorAgendaObterConfiguracaoAsync(NS, Usuario, PWD, Origem, NomeAgenda, TipoResultado, TimeOut, Nothing)

    End Sub

    ''' <summary>
    ''' Non-blocking form of the configuration call; it needs the same seven arguments plus the
    ''' state object.
    ''' </summary>
    Public Sub ConsumidorAgendaObterConfiguracaoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)

        ' The delegate is assigned once per instance and reused by every later configuration
        ' request.
        If (Me.ConsumidorAgendaObterConfiguracaoOperationCompleted Is Nothing) Then

            Me.ConsumidorAgendaObterConfiguracaoOperationCompleted = AddressOf Me.OnConsumidorAgendaObterConfiguracaoOperationCompleted

        End If

        ' The name here must stay identical to the one used by the blocking
        ' ConsumidorAgendaObterConfiguracao, since both address the same SOAP operation.
        Me.InvokeAsync("ConsumidorAgendaObterConfiguracao", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, TipoResultado, TimeOut}, Me.ConsumidorAgendaObterConfiguracaoOperationCompleted, userState)

    End Sub


    ''' <summary>
    ''' Turns the generic completion data into ConsumidorAgendaObterConfiguracaoCompletedEventArgs
    ''' for subscribers.
    ''' </summary>
    Private Sub OnConsumidorAgendaObterConfiguracaoOperationCompleted(ByVal arg As Object)
        ' Skips the event when there are no listeners.
        If (Not (Me.ConsumidorAgendaObterConfiguracaoCompletedEvent) Is Nothing) Then

            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)

            ' A cancelled call still raises the event, with Cancelled set; the handler does not
            ' filter it out.
            RaiseEvent ConsumidorAgendaObterConfiguracaoCompleted(Me, New ConsumidorAgendaObterConfiguracaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))

        End If

    End Sub


    ''' <summary>
    ''' Lists appointments of agenda NomeAgenda between DtInicial and DtFinal. The dates travel as
    ''' plain strings, so this proxy does no date parsing or formatting and the text is sent exactly
    ''' as given. Campos is passed through untouched as well.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaObterAgendamentos", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Function ConsumidorAgendaObterAgendamentos(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal DtInicial As String, ByVal DtFinal As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' Ten arguments. DtInicial and DtFinal keep their slots, sixth and seventh, so swapping
        ' them would only be visible in the server's reply.
        Dim results() As Object = Me.Invoke("ConsumidorAgendaObterAgendamentos", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, DtInicial, DtFinal, Campos, TipoResultado, TimeOut})
        ' The appointments come back inside ClasseResultado; their shape depends on that class and
        ' on TipoResultado, not on this proxy.
        Return CType(results(0), ClasseResultado)
    End Function

    Public Sub ConsumidorAgendaObterAgendamentosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal DtInicial As String, ByVal DtFinal As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        ' Forwards with Nothing as userState.
        Me.ConsumidorAgendaObterAgendamentosAsync(NS, Usuario, PWD, Origem, NomeAgenda, DtInicial, DtFinal, Campos, TipoResultado, TimeOut, Nothing)

    End Sub

    ''' <summary>
    ''' Same ten arguments as the blocking appointment query, plus userState, which is returned
    ''' unchanged in the Completed event.
    ''' </summary>
    Public Sub ConsumidorAgendaObterAgendamentosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal DtInicial As String, ByVal DtFinal As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)

        ' The first async appointment query creates the delegate; later ones reuse it.
        If (Me.ConsumidorAgendaObterAgendamentosOperationCompleted Is Nothing) Then

            Me.ConsumidorAgendaObterAgendamentosOperationCompleted = AddressOf Me.OnConsumidorAgendaObterAgendamentosOperationCompleted

        End If

        ' The argument array must mirror the one in ConsumidorAgendaObterAgendamentos so both
        ' forms send identical messages.
        Me.InvokeAsync("ConsumidorAgendaObterAgendamentos", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, DtInicial, DtFinal, Campos, TipoResultado, TimeOut}, Me.ConsumidorAgendaObterAgendamentosOperationCompleted, userState)

    End Sub


    ''' <summary>
    ''' Completion handler for the async appointment query.
    ''' </summary>
    Private Sub OnConsumidorAgendaObterAgendamentosOperationCompleted(ByVal arg As Object)
        ' Raising only when subscribed avoids building args that no one reads.
        If (Not (Me.ConsumidorAgendaObterAgendamentosCompletedEvent) Is Nothing) Then

            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)

            ' Error is set instead of Results when the call failed, and both are forwarded as
            ' received.
            RaiseEvent ConsumidorAgendaObterAgendamentosCompleted(Me, New ConsumidorAgendaObterAgendamentosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))

        End If

    End Sub


    ''' <summary>
    ''' Fetches one appointment by its Integer CodAgendamento. Campos and Opcoes are sent alongside
    ''' it, after NomeAgenda and before TipoResultado.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaObterAgendamentoCodigo", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Function ConsumidorAgendaObterAgendamentoCodigo(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal CodAgendamento As Integer, ByVal Campos As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' CodAgendamento and Opcoes are boxed Integers in the Object array and are serialized as
        ' integers by the parameter metadata.
        Dim results() As Object = Me.Invoke("ConsumidorAgendaObterAgendamentoCodigo", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, CodAgendamento, Campos, Opcoes, TipoResultado, TimeOut})
        ' Casts the single reply element; a reply of another type would make CType throw
        ' InvalidCastException here.
        Return CType(results(0), ClasseResultado)
    End Function

    Public Sub ConsumidorAgendaObterAgendamentoCodigoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal CodAgendamento As Integer, ByVal Campos As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        ' Shorthand overload with Nothing as the state.
        Me.ConsumidorAgendaObterAgendamentoCodigoAsync(NS, Usuario, PWD, Origem, NomeAgenda, CodAgendamento, Campos, Opcoes, TipoResultado, TimeOut, Nothing)

    End Sub

    ''' <summary>
    ''' Non-blocking lookup by appointment code; results arrive through
    ''' ConsumidorAgendaObterAgendamentoCodigoCompleted.
    ''' </summary>
    Public Sub ConsumidorAgendaObterAgendamentoCodigoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal CodAgendamento As Integer, ByVal Campos As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)

        ' The delegate is created once per proxy instance and shared by all pending code lookups.
        If (Me.ConsumidorAgendaObterAgendamentoCodigoOperationCompleted Is Nothing) Then

            Me.ConsumidorAgendaObterAgendamentoCodigoOperationCompleted = AddressOf Me.OnConsumidorAgendaObterAgendamentoCodigoOperationCompleted

        End If

        ' The operation name routes this call to the non-Ex code lookup, even though the arguments
        ' are identical to the Ex version.
        Me.InvokeAsync("ConsumidorAgendaObterAgendamentoCodigo", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, CodAgendamento, Campos, Opcoes, TipoResultado, TimeOut}, Me.ConsumidorAgendaObterAgendamentoCodigoOperationCompleted, userState)

    End Sub


    ''' <summary>
    ''' Wraps the completion data for the code lookup event.
    ''' </summary>
    Private Sub OnConsumidorAgendaObterAgendamentoCodigoOperationCompleted(ByVal arg As Object)
        ' No subscribers means no args object and no event.
        If (Not (Me.ConsumidorAgendaObterAgendamentoCodigoCompletedEvent) Is Nothing) Then

            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)

            ' UserState from the original call lets a handler tell which code lookup this reply
            ' answers.
            RaiseEvent ConsumidorAgendaObterAgendamentoCodigoCompleted(Me, New ConsumidorAgendaObterAgendamentoCodigoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))

        End If

    End Sub

    ''' <summary>
    ''' Ex variant of the code lookup. It takes exactly the same ten parameters, so at this layer
    ''' only the operation name and SOAP action differ, and the server decides what changes in the
    ''' result.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaObterAgendamentoCodigoEx", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Function ConsumidorAgendaObterAgendamentoCodigoEx(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal CodAgendamento As Integer, ByVal Campos As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' Same argument order as the non-Ex lookup; only the name passed to Invoke changes.
        Dim results() As Object = Me.Invoke("ConsumidorAgendaObterAgendamentoCodigoEx", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, CodAgendamento, Campos, Opcoes, TipoResultado, TimeOut})
        ' Returns the first reply element as ClasseResultado.
        Return CType(results(0), ClasseResultado)
    End Function

    Public Sub ConsumidorAgendaObterAgendamentoCodigoExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal CodAgendamento As Integer, ByVal Campos As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        ' Forwards with Nothing as userState.
        Me.ConsumidorAgendaObterAgendamentoCodigoExAsync(NS, Usuario, PWD, Origem, NomeAgenda, CodAgendamento, Campos, Opcoes, TipoResultado, TimeOut, Nothing)

    End Sub

    ''' <summary>
    ''' Async Ex code lookup; its completions use their own field and event, separate from the
    ''' non-Ex lookup.
    ''' </summary>
    Public Sub ConsumidorAgendaObterAgendamentoCodigoExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal CodAgendamento As Integer, ByVal Campos As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)

        ' The Ex lookup's delegate is built lazily, like the others.
        If (Me.ConsumidorAgendaObterAgendamentoCodigoExOperationCompleted Is Nothing) Then

            Me.ConsumidorAgendaObterAgendamentoCodigoExOperationCompleted = AddressOf Me.OnConsumidorAgendaObterAgendamentoCodigoExOperationCompleted

        End If

        ' Ten arguments in parameter order, under the Ex operation name.
        Me.InvokeAsync("ConsumidorAgendaObterAgendamentoCodigoEx", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, CodAgendamento, Campos, Opcoes, TipoResultado, TimeOut}, Me.ConsumidorAgendaObterAgendamentoCodigoExOperationCompleted, userState)

    End Sub


    ''' <summary>
    ''' Completion handler for the Ex code lookup.
    ''' </summary>
    Private Sub OnConsumidorAgendaObterAgendamentoCodigoExOperationCompleted(ByVal arg As Object)
        ' Without listeners the reply is dropped.
        If (Not (Me.ConsumidorAgendaObterAgendamentoCodigoExCompletedEvent) Is Nothing) Then

            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)

            ' Forwards results, error, cancel flag and state unchanged.
            RaiseEvent ConsumidorAgendaObterAgendamentoCodigoExCompleted(Me, New ConsumidorAgendaObterAgendamentoCodigoExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))

        End If

    End Sub


    '<summary>
    'Consumidor - Agenda - Obter agendamentos por horario
    '</summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaObterAgendamentosHorario", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Function ConsumidorAgendaObterAgendamentosHorario(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' Data and Hora are sent as plain strings, side by side, after NomeAgenda. The proxy does
        ' not combine or validate them.
        Dim results() As Object = Me.Invoke("ConsumidorAgendaObterAgendamentosHorario", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, Campos, TipoResultado, TimeOut})
        ' The reply's single return part becomes the method result.
        Return CType(results(0), ClasseResultado)
    End Function

    Public Sub ConsumidorAgendaObterAgendamentosHorarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        ' Forwards with Nothing as the state.
        Me.ConsumidorAgendaObterAgendamentosHorarioAsync(NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, Campos, TipoResultado, TimeOut, Nothing)

    End Sub

    ''' <summary>
    ''' Non-blocking appointments-by-time query; the result comes through
    ''' ConsumidorAgendaObterAgendamentosHorarioCompleted.
    ''' </summary>
    Public Sub ConsumidorAgendaObterAgendamentosHorarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)

        ' Delegate creation happens on the first call only.
        If (Me.ConsumidorAgendaObterAgendamentosHorarioOperationCompleted Is Nothing) Then

            Me.ConsumidorAgendaObterAgendamentosHorarioOperationCompleted = AddressOf Me.OnConsumidorAgendaObterAgendamentosHorarioOperationCompleted

        End If

        ' Argument order must match the blocking ConsumidorAgendaObterAgendamentosHorario exactly.
        Me.InvokeAsync("ConsumidorAgendaObterAgendamentosHorario", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, Campos, TipoResultado, TimeOut}, Me.ConsumidorAgendaObterAgendamentosHorarioOperationCompleted, userState)

    End Sub


    ''' <summary>
    ''' Completion handler for the appointments-by-time query.
    ''' </summary>
    Private Sub OnConsumidorAgendaObterAgendamentosHorarioOperationCompleted(ByVal arg As Object)
        ' Skips event creation when the event has no handlers.
        If (Not (Me.ConsumidorAgendaObterAgendamentosHorarioCompletedEvent) Is Nothing) Then

            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)

            ' A transport failure surfaces here as Error rather than as an exception on the
            ' caller.
            RaiseEvent ConsumidorAgendaObterAgendamentosHorarioCompleted(Me, New ConsumidorAgendaObterAgendamentosHorarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))

        End If

    End Sub

    ''' <summary>
    ''' Searches an agenda for a patient by NomePaciente, starting from DataInicial. Both values are
    ''' plain strings passed as given.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaProcurarPaciente", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Function ConsumidorAgendaProcurarPaciente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal DataInicial As String, ByVal NomePaciente As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' DataInicial comes before NomePaciente in the array, matching the parameter order.
        Dim results() As Object = Me.Invoke("ConsumidorAgendaProcurarPaciente", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, DataInicial, NomePaciente, Campos, TipoResultado, TimeOut})
        ' Casts the first reply element to ClasseResultado.
        Return CType(results(0), ClasseResultado)
    End Function

    Public Sub ConsumidorAgendaProcurarPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal DataInicial As String, ByVal NomePaciente As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        ' Shorthand with Nothing as the state.
        Me.ConsumidorAgendaProcurarPacienteAsync(NS, Usuario, PWD, Origem, NomeAgenda, DataInicial, NomePaciente, Campos, TipoResultado, TimeOut, Nothing)

    End Sub

    ''' <summary>
    ''' Non-blocking patient search; several searches may run at once and are told apart by
    ''' userState.
    ''' </summary>
    Public Sub ConsumidorAgendaProcurarPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal DataInicial As String, ByVal NomePaciente As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)

        ' The patient-search delegate is created once and then reused.
        If (Me.ConsumidorAgendaProcurarPacienteOperationCompleted Is Nothing) Then

            Me.ConsumidorAgendaProcurarPacienteOperationCompleted = AddressOf Me.OnConsumidorAgendaProcurarPacienteOperationCompleted

        End If

        ' Uses the same operation name and argument order as the blocking search.
        Me.InvokeAsync("ConsumidorAgendaProcurarPaciente", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, DataInicial, NomePaciente, Campos, TipoResultado, TimeOut}, Me.ConsumidorAgendaProcurarPacienteOperationCompleted, userState)

    End Sub


    ''' <summary>
    ''' Completion handler for the patient search.
    ''' </summary>
    Private Sub OnConsumidorAgendaProcurarPacienteOperationCompleted(ByVal arg As Object)
        ' No subscriber means nothing is raised.
        If (Not (Me.ConsumidorAgendaProcurarPacienteCompletedEvent) Is Nothing) Then

            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)

            ' The search outcome, or its error, is forwarded with the caller's state.
            RaiseEvent ConsumidorAgendaProcurarPacienteCompleted(Me, New ConsumidorAgendaProcurarPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))

        End If

    End Sub


    '<summary>
    'Consumidor - Agenda - Obter lista de horários da agenda data
    '</summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaObterAgendaCompleta", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Function ConsumidorAgendaObterAgendaCompleta(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' Nine arguments: Data selects the day and Campos the fields, sent after NomeAgenda.
        Dim results() As Object = Me.Invoke("ConsumidorAgendaObterAgendaCompleta", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Campos, TipoResultado, TimeOut})
        ' The day's listing is returned inside ClasseResultado.
        Return CType(results(0), ClasseResultado)
    End Function

    Public Sub ConsumidorAgendaObterAgendaCompletaAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        ' Forwards with Nothing as userState.
        Me.ConsumidorAgendaObterAgendaCompletaAsync(NS, Usuario, PWD, Origem, NomeAgenda, Data, Campos, TipoResultado, TimeOut, Nothing)

    End Sub

    ''' <summary>
    ''' Non-blocking full-agenda query for one day.
    ''' </summary>
    Public Sub ConsumidorAgendaObterAgendaCompletaAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)

        ' The delegate is assigned on first use.
        If (Me.ConsumidorAgendaObterAgendaCompletaOperationCompleted Is Nothing) Then

            Me.ConsumidorAgendaObterAgendaCompletaOperationCompleted = AddressOf Me.OnConsumidorAgendaObterAgendaCompletaOperationCompleted

        End If

        ' The array mirrors the blocking full-agenda call.
        Me.InvokeAsync("ConsumidorAgendaObterAgendaCompleta", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Campos, TipoResultado, TimeOut}, Me.ConsumidorAgendaObterAgendaCompletaOperationCompleted, userState)

    End Sub


    ''' <summary>
    ''' Completion handler for the full-agenda query.
    ''' </summary>
    Private Sub OnConsumidorAgendaObterAgendaCompletaOperationCompleted(ByVal arg As Object)
        ' The event is raised only when someone listens.
        If (Not (Me.ConsumidorAgendaObterAgendaCompletaCompletedEvent) Is Nothing) Then

            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)

            ' Passes results and status through unchanged.
            RaiseEvent ConsumidorAgendaObterAgendaCompletaCompleted(Me, New ConsumidorAgendaObterAgendaCompletaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))

        End If

    End Sub

    '<summary>
    'Consumidor - Agenda - Obter os horários disponíveis para agendamento por data - V2 para buscar por período
    '</summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaObterHorariosLivresEx", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Function ConsumidorAgendaObterHorariosLivresEx(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal DataIncial As String, ByVal DataFinal As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' ApiKeyV2 goes first in the array because it is the first parameter. This is the only
        ' operation here whose message starts with it instead of NS. DataIncial and DataFinal give
        ' the period as plain strings.
        Dim results() As Object = Me.Invoke("ConsumidorAgendaObterHorariosLivresEx", New Object() {ApiKeyV2, NS, Usuario, PWD, Origem, NomeAgenda, DataIncial, DataFinal, TipoResultado, TimeOut})
        ' Returns the single reply part cast to ClasseResultado.
        Return CType(results(0), ClasseResultado)
    End Function

    Public Sub ConsumidorAgendaObterHorariosLivresExAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal DataIncial As String, ByVal DataFinal As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        ' Forwards with Nothing as the state, keeping ApiKeyV2 in first position.
        Me.ConsumidorAgendaObterHorariosLivresExAsync(ApiKeyV2, NS, Usuario, PWD, Origem, NomeAgenda, DataIncial, DataFinal, TipoResultado, TimeOut, Nothing)

    End Sub

    ''' <summary>
    ''' Non-blocking free-slot search over a period; the reply arrives through
    ''' ConsumidorAgendaObterHorariosLivresExCompleted.
    ''' </summary>
    Public Sub ConsumidorAgendaObterHorariosLivresExAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal DataIncial As String, ByVal DataFinal As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)

        ' A lazily created delegate that is separate from the one used by the single-date
        ' free-slot call.
        If (Me.ConsumidorAgendaObterHorariosLivresExOperationCompleted Is Nothing) Then

            Me.ConsumidorAgendaObterHorariosLivresExOperationCompleted = AddressOf Me.OnConsumidorAgendaObterHorariosLivresExOperationCompleted

        End If

        ' Ten arguments, starting with ApiKeyV2; the order must match the blocking Ex method.
        Me.InvokeAsync("ConsumidorAgendaObterHorariosLivresEx", New Object() {ApiKeyV2, NS, Usuario, PWD, Origem, NomeAgenda, DataIncial, DataFinal, TipoResultado, TimeOut}, Me.ConsumidorAgendaObterHorariosLivresExOperationCompleted, userState)

    End Sub


    '<summary>
    'Consumidor - Agenda - Obter os horários disponíveis para agendamento por data - V2 para buscar por período
    '</summary>
    Private Sub OnConsumidorAgendaObterHorariosLivresExOperationCompleted(ByVal arg As Object)
        ' Builds no args when the event has no subscribers.
        If (Not (Me.ConsumidorAgendaObterHorariosLivresExCompletedEvent) Is Nothing) Then

            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)

            ' Results, Error, Cancelled and UserState reach subscribers unchanged.
            RaiseEvent ConsumidorAgendaObterHorariosLivresExCompleted(Me, New ConsumidorAgendaObterHorariosLivresExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))

        End If

    End Sub
    '<summary>
    'Consumidor - Agenda - Obter os horários disponíveis para agendamento por data
    '</summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaObterHorariosLivres", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
    Public Function ConsumidorAgendaObterHorariosLivres(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
        ' The single-date free-slot call takes Data and Campos and no ApiKeyV2, unlike the Ex
        ' form, which takes a start and end date and no Campos.
        Dim results() As Object = Me.Invoke("ConsumidorAgendaObterHorariosLivres", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Campos, TipoResultado, TimeOut})
        ' Casts the first reply element.
        Return CType(results(0), ClasseResultado)
    End Function

    Public Sub ConsumidorAgendaObterHorariosLivresAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
        ' Shorthand with Nothing as userState.
        Me.ConsumidorAgendaObterHorariosLivresAsync(NS, Usuario, PWD, Origem, NomeAgenda, Data, Campos, TipoResultado, TimeOut, Nothing)

    End Sub

    ''' <summary>
    ''' Non-blocking single-date free-slot query.
    ''' </summary>
    Public Sub ConsumidorAgendaObterHorariosLivresAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)

        ' The delegate is created on the first call only.
        If (Me.ConsumidorAgendaObterHorariosLivresOperationCompleted Is Nothing) Then

            Me.ConsumidorAgendaObterHorariosLivresOperationCompleted = AddressOf Me.OnConsumidorAgendaObterHorariosLivresOperationCompleted

        End If

        ' The array follows the parameter order of ConsumidorAgendaObterHorariosLivres.
        Me.InvokeAsync("ConsumidorAgendaObterHorariosLivres", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Campos, TipoResultado, TimeOut}, Me.ConsumidorAgendaObterHorariosLivresOperationCompleted, userState)

    End Sub


    ''' <summary>
    ''' Completion handler for the single-date free-slot query.
    ''' </summary>
    Private Sub OnConsumidorAgendaObterHorariosLivresOperationCompleted(ByVal arg As Object)
        ' Skipped entirely when nobody listens.
        If (Not (Me.ConsumidorAgendaObterHorariosLivresCompletedEvent) Is Nothing) Then

            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)

            ' Forwards the reply and its status with the caller's state.
            RaiseEvent ConsumidorAgendaObterHorariosLivresCompleted(Me, New ConsumidorAgendaObterHorariosLivresCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))

        End If

    End Sub

End Class
End Namespace
