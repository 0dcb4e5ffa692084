' Acts as a SOAP client proxy for a remote scheduling service. Each remote operation gets a
' blocking function, two asynchronous overloads and a private completion handler. The blocking
' function hands the operation name and its arguments, in signature order, to the inherited
' Invoke. Invoke builds a document/literal wrapped request, posts it and returns the reply values,
' and the first value is cast to ClasseResultado. An asynchronous overload creates a per-operation
' callback delegate on first use and starts InvokeAsync with it; when the reply arrives, that
' callback raises the matching Completed event with the results, error, cancellation flag and the
' caller's userState.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServicosDoctors
    
    Partial Public Class Servicos
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Blocking call to the remote CalroliaApiAgOnlineGetPacienteByCPF operation. The attribute
        ''' fixes the SOAP action URI and the request and response namespaces. Wrapped style sends
        ''' key, ns and cpf as child elements named after these parameters inside one element named
        ''' after the operation, so renaming a parameter changes what goes on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.agenda.example/CalroliaApiAgOnlineGetPacienteByCPF", RequestNamespace:="http://www.agenda.example/", ResponseNamespace:="http://www.agenda.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiAgOnlineGetPacienteByCPF(ByVal key As String, ByVal ns As String, ByVal cpf As String) As ClasseResultado
            ' The string must equal this method's own name, because Invoke looks up the calling
            ' method by that name to read its SOAP attribute. Renaming the function without the
            ' string makes the call fail. Array order must follow the parameter list, since values
            ' are bound to parameters by position.
            Dim results() As Object = Me.Invoke("CalroliaApiAgOnlineGetPacienteByCPF", New Object() {key, ns, cpf})
            ' Invoke returns the return value in slot 0, followed by any out values. A SOAP fault
            ' is thrown from Invoke as a SoapException before this cast is reached.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Starts the request with no caller state. The reply reaches the caller only through the
        ''' CalroliaApiAgOnlineGetPacienteByCPFCompleted event, whose args will carry Nothing as
        ''' UserState.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineGetPacienteByCPFAsync(ByVal key As String, ByVal ns As String, ByVal cpf As String)
            Me.CalroliaApiAgOnlineGetPacienteByCPFAsync(key, ns, cpf, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once, without waiting for the reply. userState is handed back unchanged in
        ''' the event args, which is how a caller tells replies apart when several requests of this
        ''' operation are in flight.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineGetPacienteByCPFAsync(ByVal key As String, ByVal ns As String, ByVal cpf As String, ByVal userState As Object)
            ' The callback delegate is created on the first async call and kept in a field of this
            ' instance, so later calls reuse it instead of creating a new delegate each time.
            If (Me.CalroliaApiAgOnlineGetPacienteByCPFOperationCompleted Is Nothing) Then
                Me.CalroliaApiAgOnlineGetPacienteByCPFOperationCompleted = AddressOf Me.OnCalroliaApiAgOnlineGetPacienteByCPFOperationCompleted
            End If
            ' InvokeAsync sends the same argument array as the blocking call and later invokes the
            ' stored delegate with an InvokeCompletedEventArgs. The callback is posted through the
            ' synchronization context that was current when this method ran, so a UI caller
            ' receives the event on its own thread.
            Me.InvokeAsync("CalroliaApiAgOnlineGetPacienteByCPF", New Object() {key, ns, cpf}, Me.CalroliaApiAgOnlineGetPacienteByCPFOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the untyped completion callback into the typed event. It runs once for each
        ''' finished async request, whether it succeeded, failed or was cancelled.
        ''' </summary>
        Private Sub OnCalroliaApiAgOnlineGetPacienteByCPFOperationCompleted(ByVal arg As Object)
            ' The Event-suffixed field is the event's backing delegate and is Nothing when no
            ' handler is attached. In that case the reply, including any error it carries, is
            ' discarded without notice.
            If (Not (Me.CalroliaApiAgOnlineGetPacienteByCPFCompletedEvent) Is Nothing) Then
                ' The delegate signature takes a single Object, so the InvokeCompletedEventArgs
                ' produced by InvokeAsync arrives untyped and is cast back here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers of this event should check Error and Cancelled before using the result,
                ' since the same event reports failures as well as replies.
                RaiseEvent CalroliaApiAgOnlineGetPacienteByCPFCompleted(Me, New CalroliaApiAgOnlineGetPacienteByCPFCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a command described entirely by strings (CommandType, CommandDescription,
        ''' CommandParams, ExtraInfos) plus two integers. The client passes them through untouched,
        ''' so any structure inside CommandParams is a matter between the caller and the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.agenda.example/CalroliaApiCallGenericHandler", RequestNamespace:="http://www.agenda.example/", ResponseNamespace:="http://www.agenda.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiCallGenericHandler(ByVal key As String, ByVal ns As String, ByVal Usuario As String, ByVal Origem As String, ByVal CommandType As String, ByVal CommandDescription As String, ByVal CommandParams As String, ByVal ExtraInfos As String, ByVal TipoResposta As Integer, ByVal Timeout As Integer) As ClasseResultado
            ' Timeout here is only a value in the request body. It does not change the proxy's own
            ' Timeout property inherited from WebClientProtocol, and that property still limits
            ' how long Invoke waits for the reply.
            Dim results() As Object = Me.Invoke("CalroliaApiCallGenericHandler", New Object() {key, ns, Usuario, Origem, CommandType, CommandDescription, CommandParams, ExtraInfos, TipoResposta, Timeout})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards all ten arguments, in the same order, to the userState overload. Adding a
        ''' parameter means updating this forwarding call, the overload below and both argument
        ''' arrays together.
        ''' </summary>
        Public Overloads Sub CalroliaApiCallGenericHandlerAsync(ByVal key As String, ByVal ns As String, ByVal Usuario As String, ByVal Origem As String, ByVal CommandType As String, ByVal CommandDescription As String, ByVal CommandParams As String, ByVal ExtraInfos As String, ByVal TipoResposta As Integer, ByVal Timeout As Integer)
            Me.CalroliaApiCallGenericHandlerAsync(key, ns, Usuario, Origem, CommandType, CommandDescription, CommandParams, ExtraInfos, TipoResposta, Timeout, Nothing)
        End Sub
        
        Public Overloads Sub CalroliaApiCallGenericHandlerAsync(ByVal key As String, ByVal ns As String, ByVal Usuario As String, ByVal Origem As String, ByVal CommandType As String, ByVal CommandDescription As String, ByVal CommandParams As String, ByVal ExtraInfos As String, ByVal TipoResposta As Integer, ByVal Timeout As Integer, ByVal userState As Object)
            ' Each operation has its own callback field, so a completion of this operation is
            ' never routed to another operation's handler.
            If (Me.CalroliaApiCallGenericHandlerOperationCompleted Is Nothing) Then
                Me.CalroliaApiCallGenericHandlerOperationCompleted = AddressOf Me.OnCalroliaApiCallGenericHandlerOperationCompleted
            End If
            ' TipoResposta and Timeout are Integers and are always serialized. Leaving them unset
            ' in the caller sends 0 rather than omitting the elements.
            Me.InvokeAsync("CalroliaApiCallGenericHandler", New Object() {key, ns, Usuario, Origem, CommandType, CommandDescription, CommandParams, ExtraInfos, TipoResposta, Timeout}, Me.CalroliaApiCallGenericHandlerOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalroliaApiCallGenericHandlerOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiCallGenericHandlerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Every concurrent call of this operation raises this one event, so all handlers
                ' attached to it see all replies and must filter by UserState when that matters.
                RaiseEvent CalroliaApiCallGenericHandlerCompleted(Me, New CalroliaApiCallGenericHandlerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Blocking call that sends nine values. agenda, data and horarios are plain strings, so no
        ''' date or time parsing, formatting or validation happens on the client side.
        ''' CodAgendamento is the only integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.agenda.example/CalroliaApiAgOnlineBloquearHorario", RequestNamespace:="http://www.agenda.example/", ResponseNamespace:="http://www.agenda.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiAgOnlineBloquearHorario(ByVal key As String, ByVal ns As String, ByVal agenda As String, ByVal data As String, ByVal horarios As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodAgendamento As Integer, ByVal ExtraParams As String) As ClasseResultado
            ' The positions of Usuario, Origem and CodAgendamento in this array decide which
            ' request elements they fill. Swapping two string arguments would still compile and
            ' send, only under the wrong element names.
            Dim results() As Object = Me.Invoke("CalroliaApiAgOnlineBloquearHorario", New Object() {key, ns, agenda, data, horarios, Usuario, Origem, CodAgendamento, ExtraParams})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as userState. It behaves otherwise like the
        ''' full overload below.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineBloquearHorarioAsync(ByVal key As String, ByVal ns As String, ByVal agenda As String, ByVal data As String, ByVal horarios As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodAgendamento As Integer, ByVal ExtraParams As String)
            Me.CalroliaApiAgOnlineBloquearHorarioAsync(key, ns, agenda, data, horarios, Usuario, Origem, CodAgendamento, ExtraParams, Nothing)
        End Sub
        
        Public Overloads Sub CalroliaApiAgOnlineBloquearHorarioAsync(ByVal key As String, ByVal ns As String, ByVal agenda As String, ByVal data As String, ByVal horarios As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodAgendamento As Integer, ByVal ExtraParams As String, ByVal userState As Object)
            If (Me.CalroliaApiAgOnlineBloquearHorarioOperationCompleted Is Nothing) Then
                Me.CalroliaApiAgOnlineBloquearHorarioOperationCompleted = AddressOf Me.OnCalroliaApiAgOnlineBloquearHorarioOperationCompleted
            End If
            ' This array must match the one in the blocking function in both order and content. If
            ' the two diverge, the blocking and async paths send different requests for the same
            ' operation.
            Me.InvokeAsync("CalroliaApiAgOnlineBloquearHorario", New Object() {key, ns, agenda, data, horarios, Usuario, Origem, CodAgendamento, ExtraParams}, Me.CalroliaApiAgOnlineBloquearHorarioOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalroliaApiAgOnlineBloquearHorarioOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiAgOnlineBloquearHorarioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args are built from the generic completion data, and this operation's
                ' typed args type is chosen here. Copying this block for another operation
                ' requires changing both the event name and the args type.
                RaiseEvent CalroliaApiAgOnlineBloquearHorarioCompleted(Me, New CalroliaApiAgOnlineBloquearHorarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Blocking call with five string arguments. The date and hour travel as text in whatever
        ''' format the caller supplies, and nothing here normalizes them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.agenda.example/CalroliaApiAgOnlineReservarHorario", RequestNamespace:="http://www.agenda.example/", ResponseNamespace:="http://www.agenda.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiAgOnlineReservarHorario(ByVal key As String, ByVal ns As String, ByVal agenda As String, ByVal data As String, ByVal hora As String) As ClasseResultado
            ' Like the other blocking functions, the call runs on the calling thread and holds it
            ' for the full round trip to the service.
            Dim results() As Object = Me.Invoke("CalroliaApiAgOnlineReservarHorario", New Object() {key, ns, agenda, data, hora})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub CalroliaApiAgOnlineReservarHorarioAsync(ByVal key As String, ByVal ns As String, ByVal agenda As String, ByVal data As String, ByVal hora As String)
            Me.CalroliaApiAgOnlineReservarHorarioAsync(key, ns, agenda, data, hora, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same shape as the other async starters. The delegate field checked below belongs to this
        ''' operation alone.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineReservarHorarioAsync(ByVal key As String, ByVal ns As String, ByVal agenda As String, ByVal data As String, ByVal hora As String, ByVal userState As Object)
            If (Me.CalroliaApiAgOnlineReservarHorarioOperationCompleted Is Nothing) Then
                Me.CalroliaApiAgOnlineReservarHorarioOperationCompleted = AddressOf Me.OnCalroliaApiAgOnlineReservarHorarioOperationCompleted
            End If
            ' No reply value is returned from this method. The ClasseResultado for this request
            ' becomes available only to CalroliaApiAgOnlineReservarHorarioCompleted handlers.
            Me.InvokeAsync("CalroliaApiAgOnlineReservarHorario", New Object() {key, ns, agenda, data, hora}, Me.CalroliaApiAgOnlineReservarHorarioOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalroliaApiAgOnlineReservarHorarioOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiAgOnlineReservarHorarioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' With no handler attached, the check above skips this raise, so the outcome of an
                ' async request of this operation is lost.
                RaiseEvent CalroliaApiAgOnlineReservarHorarioCompleted(Me, New CalroliaApiAgOnlineReservarHorarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Has the same six-argument signature as CalroliaApiAgOnlineCancelarReserva. Only the
        ''' method name, the action URI and the Invoke string tell them apart, so code copied from
        ''' one to the other needs all three changed together.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.agenda.example/CalroliaApiAgOnlineRenovarReserva", RequestNamespace:="http://www.agenda.example/", ResponseNamespace:="http://www.agenda.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiAgOnlineRenovarReserva(ByVal key As String, ByVal ns As String, ByVal agenda As String, ByVal data As String, ByVal hora As String, ByVal codReserva As Integer) As ClasseResultado
            ' codReserva is the only integer and goes last in the array, matching its place in the
            ' signature.
            Dim results() As Object = Me.Invoke("CalroliaApiAgOnlineRenovarReserva", New Object() {key, ns, agenda, data, hora, codReserva})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so a caller that starts several renewals this way cannot
        ''' match each reply to its request.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineRenovarReservaAsync(ByVal key As String, ByVal ns As String, ByVal agenda As String, ByVal data As String, ByVal hora As String, ByVal codReserva As Integer)
            Me.CalroliaApiAgOnlineRenovarReservaAsync(key, ns, agenda, data, hora, codReserva, Nothing)
        End Sub
        
        Public Overloads Sub CalroliaApiAgOnlineRenovarReservaAsync(ByVal key As String, ByVal ns As String, ByVal agenda As String, ByVal data As String, ByVal hora As String, ByVal codReserva As Integer, ByVal userState As Object)
            If (Me.CalroliaApiAgOnlineRenovarReservaOperationCompleted Is Nothing) Then
                Me.CalroliaApiAgOnlineRenovarReservaOperationCompleted = AddressOf Me.OnCalroliaApiAgOnlineRenovarReservaOperationCompleted
            End If
            ' Uses the same six values in the same order as the blocking
            ' CalroliaApiAgOnlineRenovarReserva above.
            Me.InvokeAsync("CalroliaApiAgOnlineRenovarReserva", New Object() {key, ns, agenda, data, hora, codReserva}, Me.CalroliaApiAgOnlineRenovarReservaOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalroliaApiAgOnlineRenovarReservaOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiAgOnlineRenovarReservaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiAgOnlineRenovarReservaCompleted(Me, New CalroliaApiAgOnlineRenovarReservaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uses the same parameters as the renewal call above but a distinct SOAP action. The
        ''' service tells the two requests apart by the action and wrapper element, not by their
        ''' arguments.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.agenda.example/CalroliaApiAgOnlineCancelarReserva", RequestNamespace:="http://www.agenda.example/", ResponseNamespace:="http://www.agenda.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiAgOnlineCancelarReserva(ByVal key As String, ByVal ns As String, ByVal agenda As String, ByVal data As String, ByVal hora As String, ByVal codReserva As Integer) As ClasseResultado
            ' The operation name string here has to match this function's name exactly, as in
            ' every other blocking call of this class.
            Dim results() As Object = Me.Invoke("CalroliaApiAgOnlineCancelarReserva", New Object() {key, ns, agenda, data, hora, codReserva})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub CalroliaApiAgOnlineCancelarReservaAsync(ByVal key As String, ByVal ns As String, ByVal agenda As String, ByVal data As String, ByVal hora As String, ByVal codReserva As Integer)
            Me.CalroliaApiAgOnlineCancelarReservaAsync(key, ns, agenda, data, hora, codReserva, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate assigned below points at this operation's own completion handler. Pointing
        ''' it at another handler would raise the wrong operation's event.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineCancelarReservaAsync(ByVal key As String, ByVal ns As String, ByVal agenda As String, ByVal data As String, ByVal hora As String, ByVal codReserva As Integer, ByVal userState As Object)
            If (Me.CalroliaApiAgOnlineCancelarReservaOperationCompleted Is Nothing) Then
                Me.CalroliaApiAgOnlineCancelarReservaOperationCompleted = AddressOf Me.OnCalroliaApiAgOnlineCancelarReservaOperationCompleted
            End If
            ' The action URI sent comes from the attribute on the blocking function named in the
            ' first argument, so both async and blocking calls use the same action.
            Me.InvokeAsync("CalroliaApiAgOnlineCancelarReserva", New Object() {key, ns, agenda, data, hora, codReserva}, Me.CalroliaApiAgOnlineCancelarReservaOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalroliaApiAgOnlineCancelarReservaOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiAgOnlineCancelarReservaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiAgOnlineCancelarReservaCompleted(Me, New CalroliaApiAgOnlineCancelarReservaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Blocking call with fifteen parameters: patient data as strings, followed by four integer
        ''' codes. The client checks none of the patient fields, so an empty or malformed CPF,
        ''' phone, email or birth date is sent exactly as supplied.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.agenda.example/CalroliaApiAgOnlineRealizaAgendamento", RequestNamespace:="http://www.agenda.example/", ResponseNamespace:="http://www.agenda.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiAgOnlineRealizaAgendamento(ByVal key As String, ByVal ns As String, ByVal agenda As String, ByVal data As String, ByVal hora As String, ByVal paciCPF As String, ByVal paciNome As String, ByVal paciFoneCel As String, ByVal paciFone2 As String, ByVal paciEmail As String, ByVal paciDtNasc As String, ByVal codConvenio As Integer, ByVal codReserva As Integer, ByVal codPaciente As Integer, ByVal codTipoAgendamentoWeb As Integer) As ClasseResultado
            ' The integers codConvenio, codReserva, codPaciente and codTipoAgendamentoWeb occupy
            ' the last four slots. Swapping any two of them would still compile and send,
            ' delivering each code under the wrong element name.
            Dim results() As Object = Me.Invoke("CalroliaApiAgOnlineRealizaAgendamento", New Object() {key, ns, agenda, data, hora, paciCPF, paciNome, paciFoneCel, paciFone2, paciEmail, paciDtNasc, codConvenio, codReserva, codPaciente, codTipoAgendamentoWeb})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards all fifteen arguments plus Nothing as userState. Keep its order in step with
        ''' the full overload when the signature changes.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineRealizaAgendamentoAsync(ByVal key As String, ByVal ns As String, ByVal agenda As String, ByVal data As String, ByVal hora As String, ByVal paciCPF As String, ByVal paciNome As String, ByVal paciFoneCel As String, ByVal paciFone2 As String, ByVal paciEmail As String, ByVal paciDtNasc As String, ByVal codConvenio As Integer, ByVal codReserva As Integer, ByVal codPaciente As Integer, ByVal codTipoAgendamentoWeb As Integer)
            Me.CalroliaApiAgOnlineRealizaAgendamentoAsync(key, ns, agenda, data, hora, paciCPF, paciNome, paciFoneCel, paciFone2, paciEmail, paciDtNasc, codConvenio, codReserva, codPaciente, codTipoAgendamentoWeb, Nothing)
        End Sub
        
        Public Overloads Sub CalroliaApiAgOnlineRealizaAgendamentoAsync(ByVal key As String, ByVal ns As String, ByVal agenda As String, ByVal data As String, ByVal hora As String, ByVal paciCPF As String, ByVal paciNome As String, ByVal paciFoneCel As String, ByVal paciFone2 As String, ByVal paciEmail As String, ByVal paciDtNasc As String, ByVal codConvenio As Integer, ByVal codReserva As Integer, ByVal codPaciente As Integer, ByVal codTipoAgendamentoWeb As Integer, ByVal userState As Object)
            If (Me.CalroliaApiAgOnlineRealizaAgendamentoOperationCompleted Is Nothing) Then
                Me.CalroliaApiAgOnlineRealizaAgendamentoOperationCompleted = AddressOf Me.OnCalroliaApiAgOnlineRealizaAgendamentoOperationCompleted
            End If
            ' This async request is identical on the wire to the blocking one; only the way the
            ' reply is delivered differs.
            Me.InvokeAsync("CalroliaApiAgOnlineRealizaAgendamento", New Object() {key, ns, agenda, data, hora, paciCPF, paciNome, paciFoneCel, paciFone2, paciEmail, paciDtNasc, codConvenio, codReserva, codPaciente, codTipoAgendamentoWeb}, Me.CalroliaApiAgOnlineRealizaAgendamentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalroliaApiAgOnlineRealizaAgendamentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiAgOnlineRealizaAgendamentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args raised here wrap the same results array the blocking call would
                ' return. Its first element is the operation's ClasseResultado.
                RaiseEvent CalroliaApiAgOnlineRealizaAgendamentoCompleted(Me, New CalroliaApiAgOnlineRealizaAgendamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A separate remote operation with its own action URI, not an overload of the first. It
        ''' adds Usuario and Origem after ns, and observacoes, tiposAtend and extraInfos at the end,
        ''' and has no codTipoAgendamentoWeb. Moving a caller between the two means building a
        ''' different argument list.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.agenda.example/CalroliaApiAgOnlineRealizaAgendamentoV2", RequestNamespace:="http://www.agenda.example/", ResponseNamespace:="http://www.agenda.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiAgOnlineRealizaAgendamentoV2(ByVal key As String, ByVal ns As String, ByVal Usuario As String, ByVal Origem As String, ByVal agenda As String, ByVal data As String, ByVal hora As String, ByVal paciCPF As String, ByVal paciNome As String, ByVal paciFoneCel As String, ByVal paciFone2 As String, ByVal paciEmail As String, ByVal paciDtNasc As String, ByVal codConvenio As Integer, ByVal codReserva As Integer, ByVal codPaciente As Integer, ByVal observacoes As String, ByVal tiposAtend As String, ByVal extraInfos As String) As ClasseResultado
            ' Nineteen values in signature order. The three integers sit in slots fourteen to
            ' sixteen, between paciDtNasc and observacoes, rather than at the end as in the first
            ' version.
            Dim results() As Object = Me.Invoke("CalroliaApiAgOnlineRealizaAgendamentoV2", New Object() {key, ns, Usuario, Origem, agenda, data, hora, paciCPF, paciNome, paciFoneCel, paciFone2, paciEmail, paciDtNasc, codConvenio, codReserva, codPaciente, observacoes, tiposAtend, extraInfos})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Overload without userState. It forwards all nineteen arguments unchanged and adds
        ''' Nothing.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineRealizaAgendamentoV2Async(ByVal key As String, ByVal ns As String, ByVal Usuario As String, ByVal Origem As String, ByVal agenda As String, ByVal data As String, ByVal hora As String, ByVal paciCPF As String, ByVal paciNome As String, ByVal paciFoneCel As String, ByVal paciFone2 As String, ByVal paciEmail As String, ByVal paciDtNasc As String, ByVal codConvenio As Integer, ByVal codReserva As Integer, ByVal codPaciente As Integer, ByVal observacoes As String, ByVal tiposAtend As String, ByVal extraInfos As String)
            Me.CalroliaApiAgOnlineRealizaAgendamentoV2Async(key, ns, Usuario, Origem, agenda, data, hora, paciCPF, paciNome, paciFoneCel, paciFone2, paciEmail, paciDtNasc, codConvenio, codReserva, codPaciente, observacoes, tiposAtend, extraInfos, Nothing)
        End Sub
        
        Public Overloads Sub CalroliaApiAgOnlineRealizaAgendamentoV2Async(ByVal key As String, ByVal ns As String, ByVal Usuario As String, ByVal Origem As String, ByVal agenda As String, ByVal data As String, ByVal hora As String, ByVal paciCPF As String, ByVal paciNome As String, ByVal paciFoneCel As String, ByVal paciFone2 As String, ByVal paciEmail As String, ByVal paciDtNasc As String, ByVal codConvenio As Integer, ByVal codReserva As Integer, ByVal codPaciente As Integer, ByVal observacoes As String, ByVal tiposAtend As String, ByVal extraInfos As String, ByVal userState As Object)
            If (Me.CalroliaApiAgOnlineRealizaAgendamentoV2OperationCompleted Is Nothing) Then
                Me.CalroliaApiAgOnlineRealizaAgendamentoV2OperationCompleted = AddressOf Me.OnCalroliaApiAgOnlineRealizaAgendamentoV2OperationCompleted
            End If
            ' The delegate passed here is the one created above for this operation, so the V2
            ' completion never reaches the first version's handler or event.
            Me.InvokeAsync("CalroliaApiAgOnlineRealizaAgendamentoV2", New Object() {key, ns, Usuario, Origem, agenda, data, hora, paciCPF, paciNome, paciFoneCel, paciFone2, paciEmail, paciDtNasc, codConvenio, codReserva, codPaciente, observacoes, tiposAtend, extraInfos}, Me.CalroliaApiAgOnlineRealizaAgendamentoV2OperationCompleted, userState)
        End Sub
        
        Private Sub OnCalroliaApiAgOnlineRealizaAgendamentoV2OperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiAgOnlineRealizaAgendamentoV2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises the V2 event only. Handlers attached to
                ' CalroliaApiAgOnlineRealizaAgendamentoCompleted are not notified of V2 requests.
                RaiseEvent CalroliaApiAgOnlineRealizaAgendamentoV2Completed(Me, New CalroliaApiAgOnlineRealizaAgendamentoV2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a single integer code along with key and ns. The reply comes back in the same
        ''' ClasseResultado type as every other operation here, and the caller reads whatever the
        ''' service put in it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.agenda.example/CalroliaApiAgOnlineObtemImagemByCod", RequestNamespace:="http://www.agenda.example/", ResponseNamespace:="http://www.agenda.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiAgOnlineObtemImagemByCod(ByVal key As String, ByVal ns As String, ByVal codImagem As Integer) As ClasseResultado
            ' codImagem is an Integer, so the request always carries a value for it, 0 if the
            ' caller passed none.
            Dim results() As Object = Me.Invoke("CalroliaApiAgOnlineObtemImagemByCod", New Object() {key, ns, codImagem})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub CalroliaApiAgOnlineObtemImagemByCodAsync(ByVal key As String, ByVal ns As String, ByVal codImagem As Integer)
            Me.CalroliaApiAgOnlineObtemImagemByCodAsync(key, ns, codImagem, Nothing)
        End Sub
        
        ''' <summary>
        ''' The full async overload. userState is kept by the underlying async machinery until
        ''' completion and is then returned in the event args.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineObtemImagemByCodAsync(ByVal key As String, ByVal ns As String, ByVal codImagem As Integer, ByVal userState As Object)
            If (Me.CalroliaApiAgOnlineObtemImagemByCodOperationCompleted Is Nothing) Then
                Me.CalroliaApiAgOnlineObtemImagemByCodOperationCompleted = AddressOf Me.OnCalroliaApiAgOnlineObtemImagemByCodOperationCompleted
            End If
            ' Three values in the same order as the blocking call.
            Me.InvokeAsync("CalroliaApiAgOnlineObtemImagemByCod", New Object() {key, ns, codImagem}, Me.CalroliaApiAgOnlineObtemImagemByCodOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalroliaApiAgOnlineObtemImagemByCodOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiAgOnlineObtemImagemByCodCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiAgOnlineObtemImagemByCodCompleted(Me, New CalroliaApiAgOnlineObtemImagemByCodCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the Calrolia operations, the first two parameters are ApiKeyV2 and NS. Request
        ''' element names follow these parameter names, so the wire names differ from key and ns
        ''' used elsewhere in this class.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.agenda.example/ConsumidorAgendaOnlineObterConfig", RequestNamespace:="http://www.agenda.example/", ResponseNamespace:="http://www.agenda.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAgendaOnlineObterConfig(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' TipoResultado and TimeOut fill the last two slots, mirroring TipoResposta and
            ' Timeout of the generic handler but under different element names. TimeOut does not
            ' change the proxy's HTTP timeout.
            Dim results() As Object = Me.Invoke("ConsumidorAgendaOnlineObterConfig", New Object() {ApiKeyV2, NS, Usuario, Origem, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorAgendaOnlineObterConfigAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorAgendaOnlineObterConfigAsync(ApiKeyV2, NS, Usuario, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Takes the same seven request values as the blocking function, plus userState for
        ''' matching the reply.
        ''' </summary>
        Public Overloads Sub ConsumidorAgendaOnlineObterConfigAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorAgendaOnlineObterConfigOperationCompleted Is Nothing) Then
                Me.ConsumidorAgendaOnlineObterConfigOperationCompleted = AddressOf Me.OnConsumidorAgendaOnlineObterConfigOperationCompleted
            End If
            Me.InvokeAsync("ConsumidorAgendaOnlineObterConfig", New Object() {ApiKeyV2, NS, Usuario, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorAgendaOnlineObterConfigOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorAgendaOnlineObterConfigOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorAgendaOnlineObterConfigCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised with the ObterConfig args type, whose result is the ClasseResultado from
                ' the reply.
                RaiseEvent ConsumidorAgendaOnlineObterConfigCompleted(Me, New ConsumidorAgendaOnlineObterConfigCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' mdlInfoAgendaJSON is sent as a plain string element. The client neither builds nor
        ''' checks the JSON, so malformed text reaches the service as is.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.agenda.example/ConsumidorAgendaOnlineSetarConfig", RequestNamespace:="http://www.agenda.example/", ResponseNamespace:="http://www.agenda.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAgendaOnlineSetarConfig(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal mdlInfoAgendaJSON As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' The order differs from ObterConfig: mdlInfoAgendaJSON sits fourth, between Usuario
            ' and Origem. Code adapted from ObterConfig must insert it there rather than appending
            ' it.
            Dim results() As Object = Me.Invoke("ConsumidorAgendaOnlineSetarConfig", New Object() {ApiKeyV2, NS, Usuario, mdlInfoAgendaJSON, Origem, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorAgendaOnlineSetarConfigAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal mdlInfoAgendaJSON As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorAgendaOnlineSetarConfigAsync(ApiKeyV2, NS, Usuario, mdlInfoAgendaJSON, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Eight request values plus userState. Keep the order here identical to the blocking
        ''' function above.
        ''' </summary>
        Public Overloads Sub ConsumidorAgendaOnlineSetarConfigAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal mdlInfoAgendaJSON As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorAgendaOnlineSetarConfigOperationCompleted Is Nothing) Then
                Me.ConsumidorAgendaOnlineSetarConfigOperationCompleted = AddressOf Me.OnConsumidorAgendaOnlineSetarConfigOperationCompleted
            End If
            Me.InvokeAsync("ConsumidorAgendaOnlineSetarConfig", New Object() {ApiKeyV2, NS, Usuario, mdlInfoAgendaJSON, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorAgendaOnlineSetarConfigOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorAgendaOnlineSetarConfigOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorAgendaOnlineSetarConfigCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers should confirm that the call succeeded before trusting the result. An
                ' error from the service arrives through this same event rather than as a thrown
                ' exception.
                RaiseEvent ConsumidorAgendaOnlineSetarConfigCompleted(Me, New ConsumidorAgendaOnlineSetarConfigCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The smallest operation in the class: only key and ns are sent, and a ClasseResultado
        ''' comes back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.agenda.example/CalroliaApiCacheEliminaCliente", RequestNamespace:="http://www.agenda.example/", ResponseNamespace:="http://www.agenda.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiCacheEliminaCliente(ByVal key As String, ByVal ns As String) As ClasseResultado
            ' The reply's first value is the result, as in every other blocking call here.
            Dim results() As Object = Me.Invoke("CalroliaApiCacheEliminaCliente", New Object() {key, ns})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState to the full overload.
        ''' </summary>
        Public Overloads Sub CalroliaApiCacheEliminaClienteAsync(ByVal key As String, ByVal ns As String)
            Me.CalroliaApiCacheEliminaClienteAsync(key, ns, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same lazy-delegate pattern as the other async starters, using this
        ''' operation's own callback field.
        ''' </summary>
        Public Overloads Sub CalroliaApiCacheEliminaClienteAsync(ByVal key As String, ByVal ns As String, ByVal userState As Object)
            If (Me.CalroliaApiCacheEliminaClienteOperationCompleted Is Nothing) Then
                Me.CalroliaApiCacheEliminaClienteOperationCompleted = AddressOf Me.OnCalroliaApiCacheEliminaClienteOperationCompleted
            End If
            ' Only two values are sent. The reply is delivered through the stored callback once
            ' the service answers.
            Me.InvokeAsync("CalroliaApiCacheEliminaCliente", New Object() {key, ns}, Me.CalroliaApiCacheEliminaClienteOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
