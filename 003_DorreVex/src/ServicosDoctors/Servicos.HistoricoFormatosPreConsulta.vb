' Client-side SOAP proxy calls that read, update and insert patient history and pre-consultation
' records, and fetch their formats, from a remote web service. Each operation has the same shape.
' A synchronous function packs its arguments into an object array for the inherited Invoke and
' casts the first result to ClasseResultado. A short async overload forwards with a Nothing user
' state, and the full async overload lazily builds a completion delegate and calls InvokeAsync. A
' private callback then turns the framework's InvokeCompletedEventArgs into a typed Completed
' event. Operation name strings, argument order and parameter names must match the service
' contract.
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
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterHistoricoFormatadoComPosicoesAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' With Nothing as userState, the completion event's UserState is also Nothing, so a
            ' caller running several of these requests at once cannot match results to requests by
            ' state.
            Me.ConsumidorHistoricoObterHistoricoFormatadoComPosicoesAsync(NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, Opcoes, TipoResultado, TimeOut, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterHistoricoFormatadoComPosicoesAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The delegate is created on the first call and kept in the field, so later calls
            ' reuse the same SendOrPostCallback instead of allocating a new one each time.
            If (Me.ConsumidorHistoricoObterHistoricoFormatadoComPosicoesOperationCompleted Is Nothing) Then
                ' AddressOf binds this instance's private handler; the framework later calls it
                ' with the completion data typed as Object.
                Me.ConsumidorHistoricoObterHistoricoFormatadoComPosicoesOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterHistoricoFormatadoComPosicoesOperationCompleted
            End If
            ' The string must equal the name of a SOAP-attributed method on this proxy, because
            ' the framework finds the action, namespace and message shape by that name. The ten
            ' values are serialized in array order against that method's parameters. InvokeAsync
            ' returns at once, and the callback fires later through the synchronization context
            ' captured when the call started, whether the call succeeded, failed or was cancelled.
            Me.InvokeAsync("ConsumidorHistoricoObterHistoricoFormatadoComPosicoes", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, Opcoes, TipoResultado, TimeOut}, Me.ConsumidorHistoricoObterHistoricoFormatadoComPosicoesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per asynchronous request after it finishes; arg carries the result array, any
        ''' error, the cancellation flag and the caller's state.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterHistoricoFormatadoComPosicoesOperationCompleted(ByVal arg As Object)
            ' ConsumidorHistoricoObterHistoricoFormatadoComPosicoesCompletedEvent is the backing
            ' field Visual Basic generates for the matching Completed event. When no handler is
            ' attached it is Nothing, and the result is dropped without building event args.
            If (Not (Me.ConsumidorHistoricoObterHistoricoFormatadoComPosicoesCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands its callback an InvokeCompletedEventArgs boxed as Object; any
                ' other object would make this CType throw InvalidCastException.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive the server's result array, the exception from transport or a
                ' SOAP fault in Error, the Cancelled flag, and the userState token given when the
                ' call started.
                RaiseEvent ConsumidorHistoricoObterHistoricoFormatadoComPosicoesCompleted(Me, New ConsumidorHistoricoObterHistoricoFormatadoComPosicoesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEX", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEX(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal ExtraInfos As String) As ClasseResultado
            ' The attribute sends its action URI as the SOAPAction header. With Wrapped and
            ' Literal, each parameter becomes a child element of a wrapper named after the
            ' operation in the declared namespace. Invoke blocks until the reply arrives, and it
            ' throws rather than returns on failure, for example SoapException on a server fault
            ' or WebException on transport failure. The 12-entry array runs from ApiKeyV2 first to
            ' ExtraInfos last, matching the signature order.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEX", New Object() {ApiKeyV2, NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, Opcoes, TipoResultado, TimeOut, ExtraInfos})
            ' results(0) holds the deserialized return value; CType throws InvalidCastException if
            ' the reply maps to a different type.
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal ExtraInfos As String)
            ' Forwards to the full overload with Nothing as userState, so the EX completion event
            ' reports no caller state.
            Me.ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXAsync(ApiKeyV2, NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, Opcoes, TipoResultado, TimeOut, ExtraInfos, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal ExtraInfos As String, ByVal userState As Object)
            ' Each operation keeps its own delegate field, so EX completions are routed to the EX
            ' handler and never raise another operation's event.
            If (Me.ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXOperationCompleted Is Nothing) Then
                ' Created only once, on the first EX async call.
                Me.ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXOperationCompleted
            End If
            ' Unlike the synchronous EX function, failures here do not throw to the caller; they
            ' come back later in the completion event's Error property.
            Me.InvokeAsync("ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEX", New Object() {ApiKeyV2, NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, Opcoes, TipoResultado, TimeOut, ExtraInfos}, Me.ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Mirrors the non-EX handler but builds EX-specific args and raises the EX-specific event.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXOperationCompleted(ByVal arg As Object)
            ' Skipping when there is no subscriber avoids constructing args that nobody reads.
            If (Not (Me.ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXCompletedEvent) Is Nothing) Then
                ' Throws InvalidCastException if the framework passes anything other than
                ' InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers run on the thread the framework posts to, which for a caller with a UI
                ' synchronization context is that context's thread.
                RaiseEvent ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXCompleted(Me, New ConsumidorHistoricoObterHistoricoFormatadoComPosicoesEXCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorHistoricoObterLinhaHistorico", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterLinhaHistorico(ByVal NS As String, ByVal usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal PosicaoAtributoHistorico As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Under Wrapped literal style, parameter names become XML element names, and XML names
            ' are case-sensitive. The lowercase usuario here therefore goes out as a different
            ' element from the Usuario other operations send, and renaming it would change the
            ' message. The ten values, including PosicaoAtributoHistorico, must stay in signature
            ' order.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterLinhaHistorico", New Object() {NS, usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, PosicaoAtributoHistorico, TipoResultado, TimeOut})
            ' Returns the single result slot; a reply of another type raises InvalidCastException
            ' here.
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterLinhaHistoricoAsync(ByVal NS As String, ByVal usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal PosicaoAtributoHistorico As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Convenience overload that passes Nothing as userState.
            Me.ConsumidorHistoricoObterLinhaHistoricoAsync(NS, usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, PosicaoAtributoHistorico, TipoResultado, TimeOut, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterLinhaHistoricoAsync(ByVal NS As String, ByVal usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal PosicaoAtributoHistorico As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The delegate is cached on first use, as for the other operations.
            If (Me.ConsumidorHistoricoObterLinhaHistoricoOperationCompleted Is Nothing) Then
                ' Binds the line-read completion handler to this instance.
                Me.ConsumidorHistoricoObterLinhaHistoricoOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterLinhaHistoricoOperationCompleted
            End If
            ' The operation name string ties this async call to the attributed synchronous method
            ' above, so both must be renamed together. The argument array must stay identical to
            ' the synchronous one.
            Me.InvokeAsync("ConsumidorHistoricoObterLinhaHistorico", New Object() {NS, usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, PosicaoAtributoHistorico, TipoResultado, TimeOut}, Me.ConsumidorHistoricoObterLinhaHistoricoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for line reads; it raises the event only when a handler is
        ''' subscribed.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterLinhaHistoricoOperationCompleted(ByVal arg As Object)
            ' Nothing here means no subscriber, and the result is discarded.
            If (Not (Me.ConsumidorHistoricoObterLinhaHistoricoCompletedEvent) Is Nothing) Then
                ' The cast fails only if arg is not the framework's completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes Results, Error, Cancelled and UserState into the typed args for the
                ' handler.
                RaiseEvent ConsumidorHistoricoObterLinhaHistoricoCompleted(Me, New ConsumidorHistoricoObterLinhaHistoricoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorHistoricoAtualizarLinhaHistorico", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoAtualizarLinhaHistorico(ByVal key As String, ByVal NS As String, ByVal usuario As String, ByVal PWD As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal PosicaoAtributoHistorico As Integer, ByVal Historico As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' This operation takes key instead of ApiKeyV2 and has no Origem, so its 11-entry
            ' array starts with key. Historico, the content sent for the line, sits between
            ' PosicaoAtributoHistorico and TipoResultado. TimeOut is only a SOAP argument; the
            ' proxy's own Timeout property still decides how long Invoke waits.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoAtualizarLinhaHistorico", New Object() {key, NS, usuario, PWD, CodPaciente, DataHistorico, PosicaoHistoricoDia, PosicaoAtributoHistorico, Historico, TipoResultado, TimeOut})
            ' The server's outcome comes back as ClasseResultado; transport or fault errors have
            ' already thrown inside Invoke.
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoAtualizarLinhaHistoricoAsync(ByVal key As String, ByVal NS As String, ByVal usuario As String, ByVal PWD As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal PosicaoAtributoHistorico As Integer, ByVal Historico As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Forwards with a Nothing userState, so the update's completion event carries no
            ' caller token.
            Me.ConsumidorHistoricoAtualizarLinhaHistoricoAsync(key, NS, usuario, PWD, CodPaciente, DataHistorico, PosicaoHistoricoDia, PosicaoAtributoHistorico, Historico, TipoResultado, TimeOut, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoAtualizarLinhaHistoricoAsync(ByVal key As String, ByVal NS As String, ByVal usuario As String, ByVal PWD As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal PosicaoAtributoHistorico As Integer, ByVal Historico As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Lazy creation keeps one delegate per proxy instance for updates.
            If (Me.ConsumidorHistoricoAtualizarLinhaHistoricoOperationCompleted Is Nothing) Then
                ' Binds the update completion handler.
                Me.ConsumidorHistoricoAtualizarLinhaHistoricoOperationCompleted = AddressOf Me.OnConsumidorHistoricoAtualizarLinhaHistoricoOperationCompleted
            End If
            ' Same 11 values in the same order as the synchronous update, so both paths send
            ' identical messages.
            Me.InvokeAsync("ConsumidorHistoricoAtualizarLinhaHistorico", New Object() {key, NS, usuario, PWD, CodPaciente, DataHistorico, PosicaoHistoricoDia, PosicaoAtributoHistorico, Historico, TipoResultado, TimeOut}, Me.ConsumidorHistoricoAtualizarLinhaHistoricoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs after an async update finishes, including when it faulted or was cancelled.
        ''' </summary>
        Private Sub OnConsumidorHistoricoAtualizarLinhaHistoricoOperationCompleted(ByVal arg As Object)
            ' The handler list is Nothing until a caller subscribes to the update Completed event.
            If (Not (Me.ConsumidorHistoricoAtualizarLinhaHistoricoCompletedEvent) Is Nothing) Then
                ' Unboxes the framework's completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Errors reach the handler through the args' Error value, not as a thrown
                ' exception.
                RaiseEvent ConsumidorHistoricoAtualizarLinhaHistoricoCompleted(Me, New ConsumidorHistoricoAtualizarLinhaHistoricoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorPreConsultaInsertPreConsulta", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorPreConsultaInsertPreConsulta(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodMedico As Integer, ByVal CodPaciente As Integer, ByVal DataPreConsulta As String, ByVal NomeHeaderFormato As String, ByVal PosPreConsultaDia As Integer, ByVal ConteudoSalvar As String, ByVal ExtraParams As String, ByVal TimeOut As Integer) As ClasseResultado
            ' Sends 13 values. The integer PosPreConsultaDia sits between NomeHeaderFormato and
            ' ConteudoSalvar, and ExtraParams passes through as a plain string. ApiKeyV2, Usuario
            ' and PWD travel as ordinary body elements of the message.
            Dim results() As Object = Me.Invoke("ConsumidorPreConsultaInsertPreConsulta", New Object() {ApiKeyV2, NS, Usuario, PWD, Origem, CodMedico, CodPaciente, DataPreConsulta, NomeHeaderFormato, PosPreConsultaDia, ConteudoSalvar, ExtraParams, TimeOut})
            ' The first result slot is cast to ClasseResultado; a mismatched reply type throws.
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorPreConsultaInsertPreConsultaAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodMedico As Integer, ByVal CodPaciente As Integer, ByVal DataPreConsulta As String, ByVal NomeHeaderFormato As String, ByVal PosPreConsultaDia As Integer, ByVal ConteudoSalvar As String, ByVal ExtraParams As String, ByVal TimeOut As Integer)
            ' Forwards to the full overload with Nothing as userState.
            Me.ConsumidorPreConsultaInsertPreConsultaAsync(ApiKeyV2, NS, Usuario, PWD, Origem, CodMedico, CodPaciente, DataPreConsulta, NomeHeaderFormato, PosPreConsultaDia, ConteudoSalvar, ExtraParams, TimeOut, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorPreConsultaInsertPreConsultaAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodMedico As Integer, ByVal CodPaciente As Integer, ByVal DataPreConsulta As String, ByVal NomeHeaderFormato As String, ByVal PosPreConsultaDia As Integer, ByVal ConteudoSalvar As String, ByVal ExtraParams As String, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Caches the pre-consultation insert delegate on first use.
            If (Me.ConsumidorPreConsultaInsertPreConsultaOperationCompleted Is Nothing) Then
                ' Binds the insert completion handler to this instance.
                Me.ConsumidorPreConsultaInsertPreConsultaOperationCompleted = AddressOf Me.OnConsumidorPreConsultaInsertPreConsultaOperationCompleted
            End If
            ' The array must keep the exact order of the synchronous insert, or values land in the
            ' wrong elements.
            Me.InvokeAsync("ConsumidorPreConsultaInsertPreConsulta", New Object() {ApiKeyV2, NS, Usuario, PWD, Origem, CodMedico, CodPaciente, DataPreConsulta, NomeHeaderFormato, PosPreConsultaDia, ConteudoSalvar, ExtraParams, TimeOut}, Me.ConsumidorPreConsultaInsertPreConsultaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the finished insert into the typed Completed event.
        ''' </summary>
        Private Sub OnConsumidorPreConsultaInsertPreConsultaOperationCompleted(ByVal arg As Object)
            ' Skips the work when no handler is attached.
            If (Not (Me.ConsumidorPreConsultaInsertPreConsultaCompletedEvent) Is Nothing) Then
                ' The cast assumes the framework's completion args type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers should check Error and Cancelled before reading the result.
                RaiseEvent ConsumidorPreConsultaInsertPreConsultaCompleted(Me, New ConsumidorPreConsultaInsertPreConsultaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorHistoricoInsertHistorico", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoInsertHistorico(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodMedico As Integer, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal NomeHeaderFormato As String, ByVal IsClinica As Boolean, ByVal ConteudoSalvar As String, ByVal ExtraParams As String, ByVal TimeOut As Integer) As ClasseResultado
            ' Differs from the pre-consultation insert only at the tenth position: the Boolean
            ' IsClinica, serialized as true or false, takes the place of the integer
            ' PosPreConsultaDia. A caller switching between the two must change that argument's
            ' type as well as the operation name.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoInsertHistorico", New Object() {ApiKeyV2, NS, Usuario, PWD, Origem, CodMedico, CodPaciente, DataHistorico, NomeHeaderFormato, IsClinica, ConteudoSalvar, ExtraParams, TimeOut})
            ' Returns the server outcome; exceptions from Invoke propagate to the caller
            ' unchanged.
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoInsertHistoricoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodMedico As Integer, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal NomeHeaderFormato As String, ByVal IsClinica As Boolean, ByVal ConteudoSalvar As String, ByVal ExtraParams As String, ByVal TimeOut As Integer)
            ' Passes Nothing as userState to the full overload.
            Me.ConsumidorHistoricoInsertHistoricoAsync(ApiKeyV2, NS, Usuario, PWD, Origem, CodMedico, CodPaciente, DataHistorico, NomeHeaderFormato, IsClinica, ConteudoSalvar, ExtraParams, TimeOut, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoInsertHistoricoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodMedico As Integer, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal NomeHeaderFormato As String, ByVal IsClinica As Boolean, ByVal ConteudoSalvar As String, ByVal ExtraParams As String, ByVal TimeOut As Integer, ByVal userState As Object)
            ' One delegate per proxy instance, made on the first history insert.
            If (Me.ConsumidorHistoricoInsertHistoricoOperationCompleted Is Nothing) Then
                ' Binds the history insert completion handler.
                Me.ConsumidorHistoricoInsertHistoricoOperationCompleted = AddressOf Me.OnConsumidorHistoricoInsertHistoricoOperationCompleted
            End If
            ' Sends the same 13 values as the synchronous history insert, in the same order.
            Me.InvokeAsync("ConsumidorHistoricoInsertHistorico", New Object() {ApiKeyV2, NS, Usuario, PWD, Origem, CodMedico, CodPaciente, DataHistorico, NomeHeaderFormato, IsClinica, ConteudoSalvar, ExtraParams, TimeOut}, Me.ConsumidorHistoricoInsertHistoricoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once the async history insert ends.
        ''' </summary>
        Private Sub OnConsumidorHistoricoInsertHistoricoOperationCompleted(ByVal arg As Object)
            ' Nothing means no subscribers, so no event args are built.
            If (Not (Me.ConsumidorHistoricoInsertHistoricoCompletedEvent) Is Nothing) Then
                ' Unboxes the framework's completion data.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the results, any error, the cancellation flag and the caller's token to
                ' subscribers.
                RaiseEvent ConsumidorHistoricoInsertHistoricoCompleted(Me, New ConsumidorHistoricoInsertHistoricoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorHistoricoObterFormatoEx", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterFormatoEx(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodMedico As Integer, ByVal NomeArquivoFormato As String, ByVal IsClinica As Boolean, ByVal TipoResultado As Integer, ByVal ExtraParams As String, ByVal TimeOut As Integer) As ClasseResultado
            ' This Ex variant carries no ApiKeyV2, so its array begins with NS.
            ' ConsumidorHistoricoObterFormato below is the same call with ApiKeyV2 prepended, so
            ' moving between them shifts every argument by one position.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterFormatoEx", New Object() {NS, Usuario, PWD, Origem, CodMedico, NomeArquivoFormato, IsClinica, TipoResultado, ExtraParams, TimeOut})
            ' The reply is cast to ClasseResultado; a reply of another type throws.
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterFormatoExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodMedico As Integer, ByVal NomeArquivoFormato As String, ByVal IsClinica As Boolean, ByVal TipoResultado As Integer, ByVal ExtraParams As String, ByVal TimeOut As Integer)
            ' Forwards with Nothing as userState.
            Me.ConsumidorHistoricoObterFormatoExAsync(NS, Usuario, PWD, Origem, CodMedico, NomeArquivoFormato, IsClinica, TipoResultado, ExtraParams, TimeOut, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterFormatoExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodMedico As Integer, ByVal NomeArquivoFormato As String, ByVal IsClinica As Boolean, ByVal TipoResultado As Integer, ByVal ExtraParams As String, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Caches the Ex format delegate on first use.
            If (Me.ConsumidorHistoricoObterFormatoExOperationCompleted Is Nothing) Then
                ' Binds the Ex format completion handler.
                Me.ConsumidorHistoricoObterFormatoExOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterFormatoExOperationCompleted
            End If
            ' Keeps the ten values in the same order as the synchronous Ex call.
            Me.InvokeAsync("ConsumidorHistoricoObterFormatoEx", New Object() {NS, Usuario, PWD, Origem, CodMedico, NomeArquivoFormato, IsClinica, TipoResultado, ExtraParams, TimeOut}, Me.ConsumidorHistoricoObterFormatoExOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises the Ex format Completed event after the async call ends.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterFormatoExOperationCompleted(ByVal arg As Object)
            ' Does nothing when no handler is subscribed.
            If (Not (Me.ConsumidorHistoricoObterFormatoExCompletedEvent) Is Nothing) Then
                ' Casts the framework's boxed completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers receive the result array, error, cancellation flag and userState.
                RaiseEvent ConsumidorHistoricoObterFormatoExCompleted(Me, New ConsumidorHistoricoObterFormatoExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorHistoricoObterFormato", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterFormato(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodMedico As Integer, ByVal NomeArquivoFormato As String, ByVal IsClinica As Boolean, ByVal TipoResultado As Integer, ByVal ExtraParams As String, ByVal TimeOut As Integer) As ClasseResultado
            ' Eleven values, with ApiKeyV2 first and TimeOut last; IsClinica selects between the
            ' variants the server distinguishes by that flag.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterFormato", New Object() {ApiKeyV2, NS, Usuario, PWD, Origem, CodMedico, NomeArquivoFormato, IsClinica, TipoResultado, ExtraParams, TimeOut})
            ' Returns the single result slot cast to ClasseResultado.
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterFormatoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodMedico As Integer, ByVal NomeArquivoFormato As String, ByVal IsClinica As Boolean, ByVal TipoResultado As Integer, ByVal ExtraParams As String, ByVal TimeOut As Integer)
            ' Convenience overload with Nothing as userState.
            Me.ConsumidorHistoricoObterFormatoAsync(ApiKeyV2, NS, Usuario, PWD, Origem, CodMedico, NomeArquivoFormato, IsClinica, TipoResultado, ExtraParams, TimeOut, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterFormatoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodMedico As Integer, ByVal NomeArquivoFormato As String, ByVal IsClinica As Boolean, ByVal TipoResultado As Integer, ByVal ExtraParams As String, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Lazily creates the format delegate, once per instance.
            If (Me.ConsumidorHistoricoObterFormatoOperationCompleted Is Nothing) Then
                ' Binds the format completion handler.
                Me.ConsumidorHistoricoObterFormatoOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterFormatoOperationCompleted
            End If
            ' Must mirror the synchronous format call's array exactly.
            Me.InvokeAsync("ConsumidorHistoricoObterFormato", New Object() {ApiKeyV2, NS, Usuario, PWD, Origem, CodMedico, NomeArquivoFormato, IsClinica, TipoResultado, ExtraParams, TimeOut}, Me.ConsumidorHistoricoObterFormatoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the finished format request into its typed event.
        ''' </summary>
        Private Sub OnConsumidorHistoricoObterFormatoOperationCompleted(ByVal arg As Object)
            ' The result is dropped when nothing is subscribed.
            If (Not (Me.ConsumidorHistoricoObterFormatoCompletedEvent) Is Nothing) Then
                ' Unboxes the completion data from the framework.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Errors are delivered through the args rather than thrown.
                RaiseEvent ConsumidorHistoricoObterFormatoCompleted(Me, New ConsumidorHistoricoObterFormatoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorPreConsultaObterFormato", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorPreConsultaObterFormato(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodMedico As Integer, ByVal NomeArquivoFormato As String, ByVal TipoResultado As Integer, ByVal ExtraParams As String, ByVal TimeOut As Integer) As ClasseResultado
            ' The pre-consultation format request has no IsClinica, so TipoResultado directly
            ' follows NomeArquivoFormato in its 10-entry array.
            Dim results() As Object = Me.Invoke("ConsumidorPreConsultaObterFormato", New Object() {ApiKeyV2, NS, Usuario, PWD, Origem, CodMedico, NomeArquivoFormato, TipoResultado, ExtraParams, TimeOut})
            ' Casts the first result; a mismatched type throws InvalidCastException.
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorPreConsultaObterFormatoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodMedico As Integer, ByVal NomeArquivoFormato As String, ByVal TipoResultado As Integer, ByVal ExtraParams As String, ByVal TimeOut As Integer)
            ' Forwards with Nothing as userState.
            Me.ConsumidorPreConsultaObterFormatoAsync(ApiKeyV2, NS, Usuario, PWD, Origem, CodMedico, NomeArquivoFormato, TipoResultado, ExtraParams, TimeOut, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorPreConsultaObterFormatoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodMedico As Integer, ByVal NomeArquivoFormato As String, ByVal TipoResultado As Integer, ByVal ExtraParams As String, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Delegate created once per proxy instance.
            If (Me.ConsumidorPreConsultaObterFormatoOperationCompleted Is Nothing) Then
                ' Binds the pre-consultation format completion handler.
                Me.ConsumidorPreConsultaObterFormatoOperationCompleted = AddressOf Me.OnConsumidorPreConsultaObterFormatoOperationCompleted
            End If
            ' Same ten values, in the same order, as the synchronous call.
            Me.InvokeAsync("ConsumidorPreConsultaObterFormato", New Object() {ApiKeyV2, NS, Usuario, PWD, Origem, CodMedico, NomeArquivoFormato, TipoResultado, ExtraParams, TimeOut}, Me.ConsumidorPreConsultaObterFormatoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises the pre-consultation format Completed event once the call ends.
        ''' </summary>
        Private Sub OnConsumidorPreConsultaObterFormatoOperationCompleted(ByVal arg As Object)
            ' Skips raising the event when no handler is attached.
            If (Not (Me.ConsumidorPreConsultaObterFormatoCompletedEvent) Is Nothing) Then
                ' Casts the framework's boxed completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers should check Error before using the result.
                RaiseEvent ConsumidorPreConsultaObterFormatoCompleted(Me, New ConsumidorPreConsultaObterFormatoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorHistoricoObterHistoricoFormatado", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorHistoricoObterHistoricoFormatado(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Nine values: unlike the ComPosicoes async calls, this carries no Opcoes, so
            ' TipoResultado directly follows PosicaoHistoricoDia.
            Dim results() As Object = Me.Invoke("ConsumidorHistoricoObterHistoricoFormatado", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, TipoResultado, TimeOut})
            ' Returns the formatted history outcome; failures have already thrown inside Invoke.
            Return CType(results(0),ClasseResultado)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterHistoricoFormatadoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Passes Nothing as userState to the full overload.
            Me.ConsumidorHistoricoObterHistoricoFormatadoAsync(NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, TipoResultado, TimeOut, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConsumidorHistoricoObterHistoricoFormatadoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal DataHistorico As String, ByVal PosicaoHistoricoDia As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Caches the formatted history delegate on the first async call.
            If (Me.ConsumidorHistoricoObterHistoricoFormatadoOperationCompleted Is Nothing) Then
                ' AddressOf binds OnConsumidorHistoricoObterHistoricoFormatadoOperationCompleted
                ' on this instance as the completion callback.
                Me.ConsumidorHistoricoObterHistoricoFormatadoOperationCompleted = AddressOf Me.OnConsumidorHistoricoObterHistoricoFormatadoOperationCompleted
            End If
            ' The name string selects the attributed synchronous method above for the SOAP
            ' metadata, so the nine values must follow its parameter order.
            Me.InvokeAsync("ConsumidorHistoricoObterHistoricoFormatado", New Object() {NS, Usuario, PWD, Origem, CodPaciente, DataHistorico, PosicaoHistoricoDia, TipoResultado, TimeOut}, Me.ConsumidorHistoricoObterHistoricoFormatadoOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
