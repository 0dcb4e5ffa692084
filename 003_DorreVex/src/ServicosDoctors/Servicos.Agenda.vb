' Wraps the remote SOAP scheduling service so the program can call its operations as ordinary
' methods. Each public function packs its arguments into an object array and hands it to the
' inherited Invoke, which serializes a document/literal wrapped request, posts it over HTTP, and
' returns the decoded response, whose first element is cast to ClasseResultado. For every
' operation except the last, a pair of Async overloads is present: the shorter one forwards with a
' Nothing userState, and the longer one lazily caches a per-operation SendOrPostCallback and calls
' InvokeAsync. A private On...Completed handler then turns the framework's
' InvokeCompletedEventArgs into that operation's typed event arguments and raises its event. Every
' operation takes NS, Usuario, PWD and Origem first and TipoResultado and TimeOut last, so callers
' supply them on each call.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServicosDoctors
    
    Partial Public Class Servicos
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The attribute binds this function to its SOAP action and to the request and response
        ''' namespaces. With Wrapped style the parameters become child elements of a single element
        ''' named after the operation, so each parameter name here is the XML element name the
        ''' server reads; renaming a parameter changes what goes on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaObterHorariosAgenda", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAgendaObterHorariosAgenda(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Invoke finds the operation by the name string and serializes this array by position
            ' against the method's own parameters, so the array must list the values in exactly
            ' the signature's order. A SOAP fault returned by the server surfaces here as a
            ' SoapException, not as a ClasseResultado.
            Dim results() As Object = Me.Invoke("ConsumidorAgendaObterHorariosAgenda", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Campos, TipoResultado, TimeOut})
            ' results(0) is the deserialized return element. If the response carries no result
            ' content it is Nothing, which CType passes through unchanged, so callers receive
            ' Nothing instead of an exception.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with userState = Nothing. Concurrent calls started through this overload
        ''' therefore cannot be told apart in the completed event by UserState, nor singled out for
        ''' CancelAsync.
        ''' </summary>
        Public Overloads Sub ConsumidorAgendaObterHorariosAgendaAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorAgendaObterHorariosAgendaAsync(NS, Usuario, PWD, Origem, NomeAgenda, Data, Campos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorAgendaObterHorariosAgendaAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Campos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The delegate is built only on the first async call of this operation and then kept
            ' in the field. Every later call reuses the same instance, and each completion is
            ' routed to the same private handler.
            If (Me.ConsumidorAgendaObterHorariosAgendaOperationCompleted Is Nothing) Then
                Me.ConsumidorAgendaObterHorariosAgendaOperationCompleted = AddressOf Me.OnConsumidorAgendaObterHorariosAgendaOperationCompleted
            End If
            ' InvokeAsync returns at once and runs the HTTP exchange in the background. When it
            ' finishes, the framework invokes the cached callback with an
            ' InvokeCompletedEventArgs, posted through the synchronization context captured at
            ' this call (for example, back onto a UI thread). userState rides along unchanged and
            ' identifies this call to CancelAsync.
            Me.InvokeAsync("ConsumidorAgendaObterHorariosAgenda", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Campos, TipoResultado, TimeOut}, Me.ConsumidorAgendaObterHorariosAgendaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the raw completion from InvokeAsync and republishes it as this operation's
        ''' typed event; it runs on the context captured when the call started.
        ''' </summary>
        Private Sub OnConsumidorAgendaObterHorariosAgendaOperationCompleted(ByVal arg As Object)
            ' The ...CompletedEvent field is the event's hidden backing delegate and is Nothing
            ' while no handler is attached. In that case the result and any error are discarded
            ' without notice.
            If (Not (Me.ConsumidorAgendaObterHorariosAgendaCompletedEvent) Is Nothing) Then
                ' This cast always holds, because InvokeAsync hands this callback an
                ' InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied into the typed arguments. A
                ' handler must check Error and Cancelled before relying on Results, which are
                ' empty when the call failed or was cancelled.
                RaiseEvent ConsumidorAgendaObterHorariosAgendaCompleted(Me, New ConsumidorAgendaObterHorariosAgendaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same binding scheme, but under this operation's own action and element name. DtInicial
        ''' and DtFinal travel as plain strings, so the proxy neither parses nor orders the range;
        ''' the server alone decides whether a given format or reversed bounds are accepted.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaObterAgendamentosParaSMS", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAgendaObterAgendamentosParaSMS(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal DtInicial As String, ByVal DtFinal As String, ByVal TipoSMS As String, ByVal Params As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Eleven values here map one to one onto the eleven parameters. TimeOut is just
            ' another element of the message and has no effect on this proxy's own HTTP Timeout
            ' property, which stays at its inherited value (100 seconds unless changed) and
            ' governs how long Invoke blocks.
            Dim results() As Object = Me.Invoke("ConsumidorAgendaObterAgendamentosParaSMS", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, DtInicial, DtFinal, TipoSMS, Params, TipoResultado, TimeOut})
            ' The return element is cast directly to ClasseResultado. A response holding some
            ' other type would fail here with InvalidCastException instead of reaching the caller.
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorAgendaObterAgendamentosParaSMSAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal DtInicial As String, ByVal DtFinal As String, ByVal TipoSMS As String, ByVal Params As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Defaults userState to Nothing and otherwise passes every argument through in the
            ' same order as the longer overload expects.
            Me.ConsumidorAgendaObterAgendamentosParaSMSAsync(NS, Usuario, PWD, Origem, NomeAgenda, DtInicial, DtFinal, TipoSMS, Params, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorAgendaObterAgendamentosParaSMSAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal DtInicial As String, ByVal DtFinal As String, ByVal TipoSMS As String, ByVal Params As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Checked on every call, so the handler is wired up regardless of which overload runs
            ' first.
            If (Me.ConsumidorAgendaObterAgendamentosParaSMSOperationCompleted Is Nothing) Then
                Me.ConsumidorAgendaObterAgendamentosParaSMSOperationCompleted = AddressOf Me.OnConsumidorAgendaObterAgendamentosParaSMSOperationCompleted
            End If
            ' The operation name string here must match the one in the synchronous Invoke and in
            ' the SOAP action. If only one of them is edited, the async and blocking paths will
            ' call different server operations.
            Me.InvokeAsync("ConsumidorAgendaObterAgendamentosParaSMS", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, DtInicial, DtFinal, TipoSMS, Params, TipoResultado, TimeOut}, Me.ConsumidorAgendaObterAgendamentosParaSMSOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorAgendaObterAgendamentosParaSMSOperationCompleted(ByVal arg As Object)
            ' As with the other handlers, with no subscriber attached, a completed SMS query is
            ' lost, including any failure reported in Error.
            If (Not (Me.ConsumidorAgendaObterAgendamentosParaSMSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorAgendaObterAgendamentosParaSMSCompleted(Me, New ConsumidorAgendaObterAgendamentosParaSMSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Agendamentos is a single string. Whatever set of items the server expects must be
        ''' encoded into it by the caller, because the proxy forwards it untouched and adds no
        ''' separators or validation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaSMSMarcarEnviados", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAgendaSMSMarcarEnviados(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Agendamentos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Seven values, with Agendamentos in fifth position between Origem and TipoResultado,
            ' matching the signature.
            Dim results() As Object = Me.Invoke("ConsumidorAgendaSMSMarcarEnviados", New Object() {NS, Usuario, PWD, Origem, Agendamentos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorAgendaSMSMarcarEnviadosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Agendamentos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Supplies Nothing as userState. If a caller needs to match a completion to a batch it
            ' marked as sent, it must use the longer overload with its own state object.
            Me.ConsumidorAgendaSMSMarcarEnviadosAsync(NS, Usuario, PWD, Origem, Agendamentos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorAgendaSMSMarcarEnviadosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Agendamentos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorAgendaSMSMarcarEnviadosOperationCompleted Is Nothing) Then
                Me.ConsumidorAgendaSMSMarcarEnviadosOperationCompleted = AddressOf Me.OnConsumidorAgendaSMSMarcarEnviadosOperationCompleted
            End If
            ' userState reappears in the completed event's UserState, which is the only link back
            ' to the call when several mark-as-sent requests are in flight at once.
            Me.InvokeAsync("ConsumidorAgendaSMSMarcarEnviados", New Object() {NS, Usuario, PWD, Origem, Agendamentos, TipoResultado, TimeOut}, Me.ConsumidorAgendaSMSMarcarEnviadosOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorAgendaSMSMarcarEnviadosOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorAgendaSMSMarcarEnviadosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args wrap the generic completion values; the event fires with Me as
                ' sender, so one handler can serve several proxy instances.
                RaiseEvent ConsumidorAgendaSMSMarcarEnviadosCompleted(Me, New ConsumidorAgendaSMSMarcarEnviadosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Opcoes is an Integer sent as-is; since it is a value type, an omitted intent still
        ''' travels as 0, never as an absent element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaReservarHorario", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAgendaReservarHorario(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Ten values: the target agenda, date and time sit between Origem and Opcoes. Hora is
            ' singular here, while the blocking operation below sends Horarios, so the two request
            ' schemas differ even though the shapes look alike.
            Dim results() As Object = Me.Invoke("ConsumidorAgendaReservarHorario", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, Opcoes, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorAgendaReservarHorarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Passes Nothing for userState, so this overload behaves exactly like the longer one
            ' called with no state.
            Me.ConsumidorAgendaReservarHorarioAsync(NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, Opcoes, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorAgendaReservarHorarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorAgendaReservarHorarioOperationCompleted Is Nothing) Then
                Me.ConsumidorAgendaReservarHorarioOperationCompleted = AddressOf Me.OnConsumidorAgendaReservarHorarioOperationCompleted
            End If
            ' The reservation request starts in the background; until the completed event fires,
            ' the caller has no confirmation of whether the slot was taken.
            Me.InvokeAsync("ConsumidorAgendaReservarHorario", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, Opcoes, TipoResultado, TimeOut}, Me.ConsumidorAgendaReservarHorarioOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorAgendaReservarHorarioOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorAgendaReservarHorarioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised only when a handler is attached; a failed reservation that nobody is
                ' listening for leaves no trace in the program.
                RaiseEvent ConsumidorAgendaReservarHorarioCompleted(Me, New ConsumidorAgendaReservarHorarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Horarios is a single string, but it is named as the plural of Hora; any grouping of
        ''' several times inside it is the caller's job, as the proxy forwards the string verbatim.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaBloquearHorario", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAgendaBloquearHorario(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Horarios As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' The array order Data, Horarios, Opcoes mirrors the signature. Swapping Horarios and
            ' Data would compile but send each value under the other's element name.
            Dim results() As Object = Me.Invoke("ConsumidorAgendaBloquearHorario", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Horarios, Opcoes, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorAgendaBloquearHorarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Horarios As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorAgendaBloquearHorarioAsync(NS, Usuario, PWD, Origem, NomeAgenda, Data, Horarios, Opcoes, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorAgendaBloquearHorarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Horarios As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorAgendaBloquearHorarioOperationCompleted Is Nothing) Then
                Me.ConsumidorAgendaBloquearHorarioOperationCompleted = AddressOf Me.OnConsumidorAgendaBloquearHorarioOperationCompleted
            End If
            ' Uses its own cached callback field, so completions of blocking requests never reach
            ' the reservation handler even when both run concurrently on one proxy.
            Me.InvokeAsync("ConsumidorAgendaBloquearHorario", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Horarios, Opcoes, TipoResultado, TimeOut}, Me.ConsumidorAgendaBloquearHorarioOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorAgendaBloquearHorarioOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorAgendaBloquearHorarioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorAgendaBloquearHorarioCompleted(Me, New ConsumidorAgendaBloquearHorarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ExcluirBloqueioHorario, ExcluirReservaHorario and ExcluirAgendamento share an identical
        ''' parameter list. Only the SOAP action, the operation name strings and the event types
        ''' tell them apart, so a copied block must have all of these changed together.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaExcluirBloqueioHorario", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAgendaExcluirBloqueioHorario(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal CodigoAgendamento As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' CodigoAgendamento, an Integer, follows Hora. A caller who does not know it still
            ' sends 0, and how the server reads 0 is up to the server.
            Dim results() As Object = Me.Invoke("ConsumidorAgendaExcluirBloqueioHorario", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, CodigoAgendamento, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorAgendaExcluirBloqueioHorarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal CodigoAgendamento As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorAgendaExcluirBloqueioHorarioAsync(NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, CodigoAgendamento, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorAgendaExcluirBloqueioHorarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal CodigoAgendamento As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorAgendaExcluirBloqueioHorarioOperationCompleted Is Nothing) Then
                Me.ConsumidorAgendaExcluirBloqueioHorarioOperationCompleted = AddressOf Me.OnConsumidorAgendaExcluirBloqueioHorarioOperationCompleted
            End If
            ' The name string must stay identical to the one in the synchronous call above, or the
            ' async path reaches a different server operation.
            Me.InvokeAsync("ConsumidorAgendaExcluirBloqueioHorario", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, CodigoAgendamento, TipoResultado, TimeOut}, Me.ConsumidorAgendaExcluirBloqueioHorarioOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorAgendaExcluirBloqueioHorarioOperationCompleted(ByVal arg As Object)
            ' A removal that completes with no subscriber is dropped, and so is any error the
            ' server returned.
            If (Not (Me.ConsumidorAgendaExcluirBloqueioHorarioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorAgendaExcluirBloqueioHorarioCompleted(Me, New ConsumidorAgendaExcluirBloqueioHorarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same signature as the bloqueio removal above but bound to a different action; confusing
        ''' the two compiles cleanly and calls the wrong server operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaExcluirReservaHorario", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAgendaExcluirReservaHorario(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal CodigoAgendamento As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Ten values in signature order; only the first string argument of Invoke differs from
            ' the bloqueio removal.
            Dim results() As Object = Me.Invoke("ConsumidorAgendaExcluirReservaHorario", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, CodigoAgendamento, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorAgendaExcluirReservaHorarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal CodigoAgendamento As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorAgendaExcluirReservaHorarioAsync(NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, CodigoAgendamento, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorAgendaExcluirReservaHorarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal CodigoAgendamento As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorAgendaExcluirReservaHorarioOperationCompleted Is Nothing) Then
                Me.ConsumidorAgendaExcluirReservaHorarioOperationCompleted = AddressOf Me.OnConsumidorAgendaExcluirReservaHorarioOperationCompleted
            End If
            ' As elsewhere, the cached delegate field is shared by all async calls of this
            ' operation on this instance.
            Me.InvokeAsync("ConsumidorAgendaExcluirReservaHorario", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, CodigoAgendamento, TipoResultado, TimeOut}, Me.ConsumidorAgendaExcluirReservaHorarioOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorAgendaExcluirReservaHorarioOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorAgendaExcluirReservaHorarioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args class is specific to this operation, so handlers for the bloqueio
                ' removal and the reserva removal cannot be swapped without changing their
                ' signatures.
                RaiseEvent ConsumidorAgendaExcluirReservaHorarioCompleted(Me, New ConsumidorAgendaExcluirReservaHorarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The current slot (NomeAgendaAtual, DataAtual, HoraAtual, CodigoAgendamento) comes first,
        ''' then the destination (NomeAgendaDestino, NovaData, NovoHorario). Moving within one
        ''' agenda means repeating the same name in both agenda arguments, since the proxy fills in
        ''' nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaRemarcarAgendamento", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAgendaRemarcarAgendamento(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgendaAtual As String, ByVal DataAtual As String, ByVal HoraAtual As String, ByVal CodigoAgendamento As Integer, ByVal NomeAgendaDestino As String, ByVal NovaData As String, ByVal NovoHorario As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Thirteen values, the longest array in this class. Keeping the current and
            ' destination groups in signature order matters: exchanging DataAtual and NovaData
            ' would still serialize, but would move the wrong appointment.
            Dim results() As Object = Me.Invoke("ConsumidorAgendaRemarcarAgendamento", New Object() {NS, Usuario, PWD, Origem, NomeAgendaAtual, DataAtual, HoraAtual, CodigoAgendamento, NomeAgendaDestino, NovaData, NovoHorario, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorAgendaRemarcarAgendamentoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgendaAtual As String, ByVal DataAtual As String, ByVal HoraAtual As String, ByVal CodigoAgendamento As Integer, ByVal NomeAgendaDestino As String, ByVal NovaData As String, ByVal NovoHorario As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' userState defaults to Nothing; all twelve other arguments pass through in the same
            ' order as the longer overload.
            Me.ConsumidorAgendaRemarcarAgendamentoAsync(NS, Usuario, PWD, Origem, NomeAgendaAtual, DataAtual, HoraAtual, CodigoAgendamento, NomeAgendaDestino, NovaData, NovoHorario, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorAgendaRemarcarAgendamentoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgendaAtual As String, ByVal DataAtual As String, ByVal HoraAtual As String, ByVal CodigoAgendamento As Integer, ByVal NomeAgendaDestino As String, ByVal NovaData As String, ByVal NovoHorario As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorAgendaRemarcarAgendamentoOperationCompleted Is Nothing) Then
                Me.ConsumidorAgendaRemarcarAgendamentoOperationCompleted = AddressOf Me.OnConsumidorAgendaRemarcarAgendamentoOperationCompleted
            End If
            ' The reschedule runs in the background; the caller must not assume the old slot has
            ' been freed until the completed event reports success.
            Me.InvokeAsync("ConsumidorAgendaRemarcarAgendamento", New Object() {NS, Usuario, PWD, Origem, NomeAgendaAtual, DataAtual, HoraAtual, CodigoAgendamento, NomeAgendaDestino, NovaData, NovoHorario, TipoResultado, TimeOut}, Me.ConsumidorAgendaRemarcarAgendamentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorAgendaRemarcarAgendamentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorAgendaRemarcarAgendamentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive Results, Error and Cancelled exactly as the framework reported
                ' them, with nothing interpreted along the way.
                RaiseEvent ConsumidorAgendaRemarcarAgendamentoCompleted(Me, New ConsumidorAgendaRemarcarAgendamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameter layout as both Excluir operations above, bound to its own action. Only
        ''' the name strings and the attribute distinguish it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaExcluirAgendamento", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAgendaExcluirAgendamento(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal CodigoAgendamento As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' CodigoAgendamento again follows Hora in the array, mirroring the signature.
            Dim results() As Object = Me.Invoke("ConsumidorAgendaExcluirAgendamento", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, CodigoAgendamento, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorAgendaExcluirAgendamentoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal CodigoAgendamento As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorAgendaExcluirAgendamentoAsync(NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, CodigoAgendamento, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorAgendaExcluirAgendamentoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal CodigoAgendamento As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorAgendaExcluirAgendamentoOperationCompleted Is Nothing) Then
                Me.ConsumidorAgendaExcluirAgendamentoOperationCompleted = AddressOf Me.OnConsumidorAgendaExcluirAgendamentoOperationCompleted
            End If
            ' Each of the three removal operations keeps its own callback field and event, so
            ' their completions cannot mix even when they run at the same time on one proxy.
            Me.InvokeAsync("ConsumidorAgendaExcluirAgendamento", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, CodigoAgendamento, TipoResultado, TimeOut}, Me.ConsumidorAgendaExcluirAgendamentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorAgendaExcluirAgendamentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorAgendaExcluirAgendamentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorAgendaExcluirAgendamentoCompleted(Me, New ConsumidorAgendaExcluirAgendamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' NovoStatus is a free string placed after CodigoAgendamento; the set of allowed values is
        ''' decided by the server and is not checked here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaAlteraStatusAgendamento", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAgendaAlteraStatusAgendamento(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal CodigoAgendamento As Integer, ByVal NovoStatus As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Eleven values; NovoStatus is the only element this request adds to the shape used by
            ' the removal operations.
            Dim results() As Object = Me.Invoke("ConsumidorAgendaAlteraStatusAgendamento", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, CodigoAgendamento, NovoStatus, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorAgendaAlteraStatusAgendamentoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal CodigoAgendamento As Integer, ByVal NovoStatus As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Forwards with Nothing as userState, like every short Async overload in this class.
            Me.ConsumidorAgendaAlteraStatusAgendamentoAsync(NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, CodigoAgendamento, NovoStatus, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorAgendaAlteraStatusAgendamentoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal CodigoAgendamento As Integer, ByVal NovoStatus As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorAgendaAlteraStatusAgendamentoOperationCompleted Is Nothing) Then
                Me.ConsumidorAgendaAlteraStatusAgendamentoOperationCompleted = AddressOf Me.OnConsumidorAgendaAlteraStatusAgendamentoOperationCompleted
            End If
            ' A status change issued here and a removal issued on the same appointment may finish
            ' in either order, since each completes independently through its own callback.
            Me.InvokeAsync("ConsumidorAgendaAlteraStatusAgendamento", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, CodigoAgendamento, NovoStatus, TipoResultado, TimeOut}, Me.ConsumidorAgendaAlteraStatusAgendamentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorAgendaAlteraStatusAgendamentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorAgendaAlteraStatusAgendamentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event passes Me as sender and the copied completion values; Error must be
                ' checked before the result is trusted.
                RaiseEvent ConsumidorAgendaAlteraStatusAgendamentoCompleted(Me, New ConsumidorAgendaAlteraStatusAgendamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Fourteen parameters: the agenda slot, then the patient's CPF, name, phone and e-mail as
        ''' strings, and CodigoPaciente as an Integer. Only this blocking form appears for this
        ''' operation in this class, so the calling thread waits for the whole HTTP exchange.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorAgendaInserirAgendamento", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAgendaInserirAgendamento(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomeAgenda As String, ByVal Data As String, ByVal Hora As String, ByVal CPFPaciente As String, ByVal NomePaciente As String, ByVal FonePaciente As String, ByVal EmailPaciente As String, ByVal CodigoPaciente As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' The patient fields sit in the array in the same order as the signature. Reordering
            ' them would file, for example, the phone number under the e-mail element without any
            ' compile-time error.
            Dim results() As Object = Me.Invoke("ConsumidorAgendaInserirAgendamento", New Object() {NS, Usuario, PWD, Origem, NomeAgenda, Data, Hora, CPFPaciente, NomePaciente, FonePaciente, EmailPaciente, CodigoPaciente, TipoResultado, TimeOut})
            ' As with the other functions, Nothing comes back when the response has no result
            ' element, and a server fault has already surfaced as an exception from Invoke.
            Return CType(results(0),ClasseResultado)
        End Function
        
    End Class
    
End Namespace
