' Client-side proxy methods that call remote SOAP operations over HTTP to read patient history,
' history attachments and images, and to add reminders, with each call returning a
' ClasseResultado. Most operations come as a set: a blocking function that calls Invoke and casts
' the first result, two Async overloads where the shorter one forwards Nothing as userState to the
' fuller one, and a private callback that turns the framework's completion object into a typed
' event. The fuller Async overload creates its callback delegate on first use and stores it in a
' field, so later calls reuse it. A completion event is raised only when a handler is attached;
' otherwise the async result is dropped. Option Strict Off allows implicit conversions, so a type
' mismatch in these calls appears at run time rather than at build time.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServicosDoctors
    
    Partial Public Class Servicos
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for the formatted-history operation: it receives the framework's
        ''' completion object and re-raises it as the typed
        ''' ConsumidorHistoricoObterHistoricoFormatadoCompleted event.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterHistoricoFormatadoOperationCompleted(ByVal arg As Object)
            ' ConsumidorHistoricoObterHistoricoFormatadoCompletedEvent is the hidden delegate
            ' field that VB creates for the event. When it is Nothing, no handler is attached, so
            ' no event args are built and the result is discarded.
            If (Not (Me.ConsumidorHistoricoObterHistoricoFormatadoCompletedEvent) Is Nothing) Then
                ' The argument is typed Object because SendOrPostCallback takes Object. The cast
                ' throws at run time if anything other than InvokeCompletedEventArgs is passed in.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState pass through unchanged. A failed or
                ' cancelled request still raises the event, and the handler must check Error and
                ' Cancelled before it uses the result.
                RaiseEvent ConsumidorHistoricoObterHistoricoFormatadoCompleted(Me, New ConsumidorHistoricoObterHistoricoFormatadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Blocking call that returns after the reply arrives or the client's own Timeout elapses.
        ''' The first attribute string becomes the SOAPAction header. Literal plus Wrapped means the
        ''' body holds one element named after the operation, with one child per VB parameter named
        ''' exactly after that parameter. Renaming a parameter therefore changes the XML that is
        ''' sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorHistoricoObterHistoricosPaciente", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterHistoricosPaciente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Invoke finds this method's serialization metadata by the name string, so the string
            ' must match the function name exactly. The array must follow declaration order; for
            ' example, CodPaciente sits at index 4 and TimeOut at index 7. TimeOut travels only as
            ' a body value and does not change the client's Timeout property.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterHistoricosPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, TipoResultado, TimeOut})
            ' A wrapped response carries the return value as the first entry of the results array.
            ' A SOAP fault is thrown as an exception from Invoke before this line runs. A
            ' deserialized value of another type makes the cast throw InvalidCastException.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as userState. Without a distinct token, the
        ''' call can't be singled out later through CancelAsync(userState) or told apart in the
        ''' completed event.
        ''' </summary>
        Public Overloads Sub ConsumidorHistoricoObterHistoricosPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Forwards every argument unchanged and adds Nothing as the final userState.
            Me.ConsumidorHistoricoObterHistoricosPacienteAsync(NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once. The result arrives later through the
        ''' ConsumidorHistoricoObterHistoricosPacienteCompleted event, and the handler gets
        ''' userState back in its event args.
        ''' </summary>
        Public Overloads Sub ConsumidorHistoricoObterHistoricosPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The callback delegate is created on the first async call on this client instance and
            ' then reused by every later call, so repeated calls don't allocate a new delegate
            ' each time.
            If (Me.ConsumidorHistoricoObterHistoricosPacienteOperationCompleted Is Nothing) Then
                Me.ConsumidorHistoricoObterHistoricosPacienteOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterHistoricosPacienteOperationCompleted
            End If
            ' Same operation name and argument order as the blocking version. InvokeAsync posts
            ' completion through the synchronization context that was current when the call
            ' started, so in a UI application the handler runs on the thread that began the
            ' request.
            Me.InvokeAsync("ConsumidorHistoricoObterHistoricosPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, TipoResultado, TimeOut}, Me.ConsumidorHistoricoObterHistoricosPacienteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when a history-list request started by the Async overloads finishes, whether it
        ''' succeeded, failed or was cancelled.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterHistoricosPacienteOperationCompleted(ByVal arg As Object)
            ' Checks the event's hidden delegate field, so a result with no subscriber is dropped
            ' without building args.
            If (Not (Me.ConsumidorHistoricoObterHistoricosPacienteCompletedEvent) Is Nothing) Then
                ' The framework supplies InvokeCompletedEventArgs here. The Object parameter
                ' exists only to fit the SendOrPostCallback signature.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array goes into the typed args unchanged. Error, Cancelled and
                ' UserState come along, so a handler can detect a failed call and match the call
                ' to its token.
                RaiseEvent ConsumidorHistoricoObterHistoricosPacienteCompleted(Me, New ConsumidorHistoricoObterHistoricosPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Blocking image-history call with ten parameters. Formato here is a String, unlike the
        ''' Integer Formato of the Ex text call. Because the binding is wrapped, each parameter name
        ''' becomes the name of its XML element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorHistoricoObterImagensHistoricoPaciente", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterImagensHistoricoPaciente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Formato As String, ByVal Atributo As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' The ten-element array follows declaration order, with Formato at index 6, Atributo
            ' at index 7 and TimeOut at index 9. Swapping two neighbouring String values, such as
            ' Formato and Atributo, would still compile but would send each value under the
            ' other's element.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterImagensHistoricoPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, Formato, Atributo, TipoResultado, TimeOut})
            ' Takes the single wrapped return value and casts it. The cast throws if the
            ' deserialized object is not a ClasseResultado.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Convenience form that passes Nothing as userState to the full overload below.
        ''' </summary>
        Public Overloads Sub ConsumidorHistoricoObterImagensHistoricoPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Formato As String, ByVal Atributo As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorHistoricoObterImagensHistoricoPacienteAsync(NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, Formato, Atributo, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the image request without blocking. Completion comes back through
        ''' ConsumidorHistoricoObterImagensHistoricoPacienteCompleted, with userState carried
        ''' through to the handler.
        ''' </summary>
        Public Overloads Sub ConsumidorHistoricoObterImagensHistoricoPacienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Formato As String, ByVal Atributo As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Creates the delegate on first use; every later call on this instance reuses the one
            ' held in the field.
            If (Me.ConsumidorHistoricoObterImagensHistoricoPacienteOperationCompleted Is Nothing) Then
                Me.ConsumidorHistoricoObterImagensHistoricoPacienteOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterImagensHistoricoPacienteOperationCompleted
            End If
            ' Operation name and argument order must match the blocking call, or the request is
            ' serialized against the wrong method.
            Me.InvokeAsync("ConsumidorHistoricoObterImagensHistoricoPaciente", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, Formato, Atributo, TipoResultado, TimeOut}, Me.ConsumidorHistoricoObterImagensHistoricoPacienteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the framework's completion object for the image request into the typed event,
        ''' and only if a handler is attached.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterImagensHistoricoPacienteOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorHistoricoObterImagensHistoricoPacienteCompletedEvent) Is Nothing) Then
                ' A cast from the Object that InvokeAsync's callback delivers. Any other argument
                ' type throws here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState go into the args unchanged, so handlers see
                ' failures rather than an exception thrown on this path.
                RaiseEvent ConsumidorHistoricoObterImagensHistoricoPacienteCompleted(Me, New ConsumidorHistoricoObterImagensHistoricoPacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Blocking attachment-history call that sends ApiKeyV2 first and takes no PWD parameter,
        ''' unlike the history calls above. PosicaoHistoricoDia is an Integer and ExtraInfos a
        ''' String. Parameter names become element names in the wrapped body.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorHistoricoObterAnexoHistorico", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterAnexoHistorico(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosicaoHistoricoDia As Integer, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Eleven entries, with ApiKeyV2 at index 0, PosicaoHistoricoDia at index 7 and TimeOut
            ' at index 10. Atributo and ExtraInfos are both strings, so reordering them compiles
            ' silently but sends each value under the wrong element.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterAnexoHistorico", New Object() {ApiKeyV2, NS, Usuario, Origem, CodPaciente, DataHistorico, Atributo, PosicaoHistoricoDia, ExtraInfos, TipoResultado, TimeOut})
            ' The return value is the first results entry, cast to ClasseResultado.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState; callers that need to cancel or tell calls apart should use
        ''' the full overload.
        ''' </summary>
        Public Overloads Sub ConsumidorHistoricoObterAnexoHistoricoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosicaoHistoricoDia As Integer, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorHistoricoObterAnexoHistoricoAsync(ApiKeyV2, NS, Usuario, Origem, CodPaciente, DataHistorico, Atributo, PosicaoHistoricoDia, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking form of the attachment-history call. The result surfaces through
        ''' ConsumidorHistoricoObterAnexoHistoricoCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorHistoricoObterAnexoHistoricoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosicaoHistoricoDia As Integer, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Lazy, one-time creation of the delegate that InvokeAsync will call back through.
            If (Me.ConsumidorHistoricoObterAnexoHistoricoOperationCompleted Is Nothing) Then
                Me.ConsumidorHistoricoObterAnexoHistoricoOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterAnexoHistoricoOperationCompleted
            End If
            ' The argument array must stay identical in order to the blocking call's array,
            ' because both are serialized against the same method metadata.
            Me.InvokeAsync("ConsumidorHistoricoObterAnexoHistorico", New Object() {ApiKeyV2, NS, Usuario, Origem, CodPaciente, DataHistorico, Atributo, PosicaoHistoricoDia, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorHistoricoObterAnexoHistoricoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Relays the attachment-history completion to subscribers, if there are any.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterAnexoHistoricoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorHistoricoObterAnexoHistoricoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A cancelled or failed call still reaches handlers, with Cancelled or Error set
                ' alongside Results.
                RaiseEvent ConsumidorHistoricoObterAnexoHistoricoCompleted(Me, New ConsumidorHistoricoObterAnexoHistoricoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same inputs as ConsumidorHistoricoObterTextoAnexo plus an Integer Formato placed between
        ''' PosicaoHistoricoDia and TipoResultado. It is a separate operation with its own
        ''' SOAPAction, not an overload of the plain call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorHistoricoObterTextoAnexoEx", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterTextoAnexoEx(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosicaoHistoricoDia As Integer, ByVal Formato As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Eleven entries, with Formato at index 8, TipoResultado at 9 and TimeOut at 10.
            ' Dropping Formato here would shift the later values and misalign them against the
            ' method's parameters.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterTextoAnexoEx", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, Atributo, PosicaoHistoricoDia, Formato, TipoResultado, TimeOut})
            ' The first results entry holds the wrapped return value.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Convenience overload; userState is fixed to Nothing.
        ''' </summary>
        Public Overloads Sub ConsumidorHistoricoObterTextoAnexoExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosicaoHistoricoDia As Integer, ByVal Formato As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorHistoricoObterTextoAnexoExAsync(NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, Atributo, PosicaoHistoricoDia, Formato, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the extended text request without blocking; completion arrives on
        ''' ConsumidorHistoricoObterTextoAnexoExCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorHistoricoObterTextoAnexoExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosicaoHistoricoDia As Integer, ByVal Formato As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Delegate created once per client instance and reused afterwards.
            If (Me.ConsumidorHistoricoObterTextoAnexoExOperationCompleted Is Nothing) Then
                Me.ConsumidorHistoricoObterTextoAnexoExOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterTextoAnexoExOperationCompleted
            End If
            ' Uses the "Ex" operation name. Using the plain name with this eleven-element array
            ' would not match that method's ten parameters.
            Me.InvokeAsync("ConsumidorHistoricoObterTextoAnexoEx", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, Atributo, PosicaoHistoricoDia, Formato, TipoResultado, TimeOut}, Me.ConsumidorHistoricoObterTextoAnexoExOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Re-raises the extended-text completion as a typed event when a handler exists.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterTextoAnexoExOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorHistoricoObterTextoAnexoExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied across as received.
                RaiseEvent ConsumidorHistoricoObterTextoAnexoExCompleted(Me, New ConsumidorHistoricoObterTextoAnexoExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Blocking text-attachment call with ten parameters. It has the same inputs as the Ex
        ''' variant except that there is no Formato.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorHistoricoObterTextoAnexo", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterTextoAnexo(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosicaoHistoricoDia As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Ten entries, with PosicaoHistoricoDia at index 7, TipoResultado at 8 and TimeOut at
            ' 9.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterTextoAnexo", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, Atributo, PosicaoHistoricoDia, TipoResultado, TimeOut})
            ' Casts the single wrapped return value.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorHistoricoObterTextoAnexoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosicaoHistoricoDia As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorHistoricoObterTextoAnexoAsync(NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, Atributo, PosicaoHistoricoDia, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking variant; the result is delivered through
        ''' ConsumidorHistoricoObterTextoAnexoCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorHistoricoObterTextoAnexoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosicaoHistoricoDia As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' One delegate per instance, created on first need.
            If (Me.ConsumidorHistoricoObterTextoAnexoOperationCompleted Is Nothing) Then
                Me.ConsumidorHistoricoObterTextoAnexoOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterTextoAnexoOperationCompleted
            End If
            ' Argument order matches the blocking call's array exactly.
            Me.InvokeAsync("ConsumidorHistoricoObterTextoAnexo", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, Atributo, PosicaoHistoricoDia, TipoResultado, TimeOut}, Me.ConsumidorHistoricoObterTextoAnexoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Relays completion of the text-attachment call to any subscribers.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterTextoAnexoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorHistoricoObterTextoAnexoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Failed and cancelled calls are reported through Error and Cancelled rather than
                ' thrown.
                RaiseEvent ConsumidorHistoricoObterTextoAnexoCompleted(Me, New ConsumidorHistoricoObterTextoAnexoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Has the same ten parameters as ConsumidorHistoricoObterTextoAnexo; only the operation
        ''' name and SOAPAction differ. Copying the wrong name string would therefore still
        ''' serialize without error but call a different operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorHistoricoObterFormatos", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterFormatos(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosicaoHistoricoDia As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' The argument array is identical to the text-attachment call's array; the name string
            ' alone selects the operation.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterFormatos", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, Atributo, PosicaoHistoricoDia, TipoResultado, TimeOut})
            ' Returns the first results entry as ClasseResultado.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorHistoricoObterFormatosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosicaoHistoricoDia As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorHistoricoObterFormatosAsync(NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, Atributo, PosicaoHistoricoDia, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking format query; completion comes through
        ''' ConsumidorHistoricoObterFormatosCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorHistoricoObterFormatosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal Atributo As String, ByVal PosicaoHistoricoDia As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Delegate created lazily and cached in the field.
            If (Me.ConsumidorHistoricoObterFormatosOperationCompleted Is Nothing) Then
                Me.ConsumidorHistoricoObterFormatosOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterFormatosOperationCompleted
            End If
            ' Keeps the same name and argument order as the blocking call.
            Me.InvokeAsync("ConsumidorHistoricoObterFormatos", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, Atributo, PosicaoHistoricoDia, TipoResultado, TimeOut}, Me.ConsumidorHistoricoObterFormatosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises the typed formats event only when someone is subscribed.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterFormatosOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorHistoricoObterFormatosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Status fields travel with Results so that handlers can tell success from
                ' failure.
                RaiseEvent ConsumidorHistoricoObterFormatosCompleted(Me, New ConsumidorHistoricoObterFormatosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Blocking call that sends a reminder text for the patient. It is the only operation here
        ''' that takes a Lembrete string, and it returns ClasseResultado like the read calls.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorHistoricoAdicionarLembrete", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoAdicionarLembrete(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal Lembrete As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Eight entries, with CodPaciente at index 4 and Lembrete at index 5. Both
            ' integer/string neighbours must stay in declaration order.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoAdicionarLembrete", New Object() {NS, Usuario, PWD, Origem, CodPaciente, Lembrete, TipoResultado, TimeOut})
            ' Casts the single wrapped return value.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorHistoricoAdicionarLembreteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal Lembrete As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorHistoricoAdicionarLembreteAsync(NS, Usuario, PWD, Origem, CodPaciente, Lembrete, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking reminder call; the outcome arrives through
        ''' ConsumidorHistoricoAdicionarLembreteCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorHistoricoAdicionarLembreteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal Lembrete As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' One delegate per instance, created on the first async call.
            If (Me.ConsumidorHistoricoAdicionarLembreteOperationCompleted Is Nothing) Then
                Me.ConsumidorHistoricoAdicionarLembreteOperationCompleted = AddressOf Me.OnConsumidorHistoricoAdicionarLembreteOperationCompleted
            End If
            ' Argument order mirrors the blocking call exactly.
            Me.InvokeAsync("ConsumidorHistoricoAdicionarLembrete", New Object() {NS, Usuario, PWD, Origem, CodPaciente, Lembrete, TipoResultado, TimeOut}, Me.ConsumidorHistoricoAdicionarLembreteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Relays reminder-call completion to any handlers that are attached.
        ''' </summary>
        Private Sub OnConsumidorHistoricoAdicionarLembreteOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorHistoricoAdicionarLembreteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled let handlers detect a reminder that was not confirmed.
                RaiseEvent ConsumidorHistoricoAdicionarLembreteCompleted(Me, New ConsumidorHistoricoAdicionarLembreteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The shortest operation here, with three string parameters and no TimeOut or
        ''' TipoResultado. The lowercase names key, ns and pathImg are sent as element names in the
        ''' wrapped body, so changing their case changes the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/CalroliaApiImagesGetByPath", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiImagesGetByPath(ByVal key As String, ByVal ns As String, ByVal pathImg As String) As ClasseResultado
            ' Three entries in declaration order: key, ns, then pathImg.
            Dim results() As Object = Me.Invoke("CalroliaApiImagesGetByPath", New Object() {key, ns, pathImg})
            ' Takes the first results entry as the return value.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub CalroliaApiImagesGetByPathAsync(ByVal key As String, ByVal ns As String, ByVal pathImg As String)
            Me.CalroliaApiImagesGetByPathAsync(key, ns, pathImg, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking path-based image fetch; its result arrives through the matching completed
        ''' event.
        ''' </summary>
        Public Overloads Sub CalroliaApiImagesGetByPathAsync(ByVal key As String, ByVal ns As String, ByVal pathImg As String, ByVal userState As Object)
            ' Delegate created once and reused by every later call on this instance.
            If (Me.CalroliaApiImagesGetByPathOperationCompleted Is Nothing) Then
                Me.CalroliaApiImagesGetByPathOperationCompleted = AddressOf Me.OnCalroliaApiImagesGetByPathOperationCompleted
            End If
            ' Same name string and three-element array as the blocking call.
            Me.InvokeAsync("CalroliaApiImagesGetByPath", New Object() {key, ns, pathImg}, Me.CalroliaApiImagesGetByPathOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CalroliaApiImagesGetByPathCompleted only if it has subscribers.
        ''' </summary>
        Private Sub OnCalroliaApiImagesGetByPathOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiImagesGetByPathCompletedEvent) Is Nothing) Then
                ' Casts the Object delivered by InvokeAsync's callback to the framework's
                ' completion type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies Results and the status fields into the typed args for the handler.
                RaiseEvent CalroliaApiImagesGetByPathCompleted(Me, New CalroliaApiImagesGetByPathCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Image-detail call that takes no patient code or TipoResultado: it sends ApiKeyV2, NS,
        ''' Usuario, Origem, ExtraInfos and TimeOut, six values in all.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorImagensObterImagemDetalhePessoa", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorImagensObterImagemDetalhePessoa(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TimeOut As Integer) As ClasseResultado
            ' Six entries, with ExtraInfos at index 4 and TimeOut at index 5.
            Dim results() As Object = Me.Invoke("ConsumidorImagensObterImagemDetalhePessoa", New Object() {ApiKeyV2, NS, Usuario, Origem, ExtraInfos, TimeOut})
            ' Casts the single wrapped return value.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorImagensObterImagemDetalhePessoaAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TimeOut As Integer)
            Me.ConsumidorImagensObterImagemDetalhePessoaAsync(ApiKeyV2, NS, Usuario, Origem, ExtraInfos, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking variant; completion surfaces on
        ''' ConsumidorImagensObterImagemDetalhePessoaCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorImagensObterImagemDetalhePessoaAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The delegate is cached after first creation.
            If (Me.ConsumidorImagensObterImagemDetalhePessoaOperationCompleted Is Nothing) Then
                Me.ConsumidorImagensObterImagemDetalhePessoaOperationCompleted = AddressOf Me.OnConsumidorImagensObterImagemDetalhePessoaOperationCompleted
            End If
            ' Keeps the blocking call's name and argument order.
            Me.InvokeAsync("ConsumidorImagensObterImagemDetalhePessoa", New Object() {ApiKeyV2, NS, Usuario, Origem, ExtraInfos, TimeOut}, Me.ConsumidorImagensObterImagemDetalhePessoaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Relays image-detail completion when a handler is attached.
        ''' </summary>
        Private Sub OnConsumidorImagensObterImagemDetalhePessoaOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorImagensObterImagemDetalhePessoaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results and status fields pass through unchanged.
                RaiseEvent ConsumidorImagensObterImagemDetalhePessoaCompleted(Me, New ConsumidorImagensObterImagemDetalhePessoaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Fetches an attachment by its integer CodigoAnexo. Unlike the history calls, the
        ''' identifier comes before Origem rather than after it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAnexosObterAnexoByID", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAnexosObterAnexoByID(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoAnexo As Integer, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Eight entries, with CodigoAnexo at index 3, Origem at 4, ExtraInfos at 5,
            ' TipoResultado at 6 and TimeOut at 7.
            Dim results() As Object = Me.Invoke("ConsumidorAnexosObterAnexoByID", New Object() {ApiKeyV2, NS, Usuario, CodigoAnexo, Origem, ExtraInfos, TipoResultado, TimeOut})
            ' Returns the first results entry as ClasseResultado.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosObterAnexoByIDAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoAnexo As Integer, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorAnexosObterAnexoByIDAsync(ApiKeyV2, NS, Usuario, CodigoAnexo, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking form; the result is delivered through
        ''' ConsumidorAnexosObterAnexoByIDCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosObterAnexoByIDAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoAnexo As Integer, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Delegate created on first use and reused.
            If (Me.ConsumidorAnexosObterAnexoByIDOperationCompleted Is Nothing) Then
                Me.ConsumidorAnexosObterAnexoByIDOperationCompleted = AddressOf Me.OnConsumidorAnexosObterAnexoByIDOperationCompleted
            End If
            ' Same argument order as the blocking call, with CodigoAnexo at index 3.
            Me.InvokeAsync("ConsumidorAnexosObterAnexoByID", New Object() {ApiKeyV2, NS, Usuario, CodigoAnexo, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorAnexosObterAnexoByIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Re-raises attachment-by-ID completion for any subscribers.
        ''' </summary>
        Private Sub OnConsumidorAnexosObterAnexoByIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorAnexosObterAnexoByIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled accompany Results so handlers can branch on the outcome.
                RaiseEvent ConsumidorAnexosObterAnexoByIDCompleted(Me, New ConsumidorAnexosObterAnexoByIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same eight parameters and order as ConsumidorAnexosObterAnexoByID; only the operation
        ''' name and SOAPAction differ.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAnexosObterArquivoAnexoByID", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAnexosObterArquivoAnexoByID(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoAnexo As Integer, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' CodigoAnexo sits at index 3 here too. The name string is what separates this request
            ' from the attachment-by-ID one.
            Dim results() As Object = Me.Invoke("ConsumidorAnexosObterArquivoAnexoByID", New Object() {ApiKeyV2, NS, Usuario, CodigoAnexo, Origem, ExtraInfos, TipoResultado, TimeOut})
            ' Casts the single wrapped return value to ClasseResultado.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosObterArquivoAnexoByIDAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoAnexo As Integer, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Forwards every argument unchanged and appends Nothing as the final userState.
            Me.ConsumidorAnexosObterArquivoAnexoByIDAsync(ApiKeyV2, NS, Usuario, CodigoAnexo, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
    End Class
    
End Namespace
