' Client proxy for a remote SOAP web service that reads and writes patient records, prescription
' data and file attachments. Each operation is offered as a blocking function and a pair of Async
' overloads. The blocking function passes its arguments to the inherited Invoke, which serializes
' them by position into a document/literal wrapped request and returns the response values; the
' first of these is cast to ClasseResultado. The short Async overload forwards a Nothing userState
' to the long one. The long overload caches a completion delegate in a per-operation field and
' calls InvokeAsync with the same name and argument order; its private handler then raises the
' matching Completed event. The name string passed to Invoke and InvokeAsync must equal the
' blocking function's name, because that function's attribute and parameter list define the
' message for both paths.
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
        ''' Sets the SOAPAction header and the wire format. Literal plus Wrapped makes the body a
        ''' single element named after the method, in the request namespace, with one child per
        ''' parameter named exactly like the parameter. For example, NomePaciente travels as a
        ''' NomePaciente child of a ConsumidorPacienteAutocompleteNomePaciente element. Renaming a
        ''' parameter therefore changes the message the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorPacienteAutocompleteNomePaciente", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorPacienteAutocompleteNomePaciente(ByVal key As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomePaciente As String, ByVal TipoResultado As Integer, ByVal Timeout As Integer) As ClasseResultado
            ' Invoke finds this function's metadata by the string name and serializes the array by
            ' position, so the array must follow the signature order. Swapping TipoResultado and
            ' Timeout would send each value under the other's element name. The call blocks until
            ' the response is read, and a SOAP fault from the server surfaces here as a
            ' SoapException, not as a result.
            Dim results() As Object = Me.Invoke("ConsumidorPacienteAutocompleteNomePaciente", New Object() {key, NS, Usuario, PWD, Origem, NomePaciente, TipoResultado, Timeout})
            ' With no ByRef parameters, the response carries only the return value, so results has
            ' a single element. If the response omits that element, results(0) is Nothing and the
            ' function returns Nothing.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Timeout here is just a request value. Inside these methods it shadows the inherited
        ''' Timeout property, so it does not limit how long this client waits; that limit is still
        ''' the base class property. This overload passes a Nothing userState, so subscribers cannot
        ''' tell this call from other pending Nothing-state calls.
        ''' </summary>
        Public Overloads Sub ConsumidorPacienteAutocompleteNomePacienteAsync(ByVal key As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomePaciente As String, ByVal TipoResultado As Integer, ByVal Timeout As Integer)
            Me.ConsumidorPacienteAutocompleteNomePacienteAsync(key, NS, Usuario, PWD, Origem, NomePaciente, TipoResultado, Timeout, Nothing)
        End Sub
        
        ''' <summary>
        ''' A non-Nothing userState identifies the call in the Completed event arguments and in the
        ''' inherited CancelAsync. The base class rejects a state object that another pending call
        ''' on this instance is already using, while Nothing can be shared.
        ''' </summary>
        Public Overloads Sub ConsumidorPacienteAutocompleteNomePacienteAsync(ByVal key As String, ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal NomePaciente As String, ByVal TipoResultado As Integer, ByVal Timeout As Integer, ByVal userState As Object)
            ' The callback delegate is created on first use and kept in the field, so later calls
            ' of this operation reuse one SendOrPostCallback instead of allocating a new one.
            If (Me.ConsumidorPacienteAutocompleteNomePacienteOperationCompleted Is Nothing) Then
                Me.ConsumidorPacienteAutocompleteNomePacienteOperationCompleted = AddressOf Me.OnConsumidorPacienteAutocompleteNomePacienteOperationCompleted
            End If
            ' InvokeAsync returns at once. The response is processed in the background, and the
            ' cached callback is posted through the synchronization context captured at this call,
            ' so in a UI application the Completed event runs on the calling thread.
            Me.InvokeAsync("ConsumidorPacienteAutocompleteNomePaciente", New Object() {key, NS, Usuario, PWD, Origem, NomePaciente, TipoResultado, Timeout}, Me.ConsumidorPacienteAutocompleteNomePacienteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Target of the cached callback. The base class hands it the InvokeCompletedEventArgs it
        ''' built for a call started by the overload above.
        ''' </summary>
        Private Sub OnConsumidorPacienteAutocompleteNomePacienteOperationCompleted(ByVal arg As Object)
            ' The CompletedEvent field is the delegate Visual Basic generates behind the Completed
            ' event. When nobody has subscribed, the outcome is dropped without notice, including
            ' any error or cancellation.
            If (Not (Me.ConsumidorPacienteAutocompleteNomePacienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied into the operation-specific
                ' arguments object. Results is the same one-element array the blocking path
                ' indexes.
                RaiseEvent ConsumidorPacienteAutocompleteNomePacienteCompleted(Me, New ConsumidorPacienteAutocompleteNomePacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the autocomplete operation, this request has no key element. Its message starts
        ''' with NS, Usuario, PWD and Origem, followed by the patient code and the observation data.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorPacienteAdicionarObservacao", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorPacienteAdicionarObservacao(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal Aba As String, ByVal Observacao As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' CodPaciente is an Integer, so it is written as an xs:int element. Aba and Observacao
            ' are escaped as XML text by the serializer, so characters such as < or & in an
            ' observation reach the server intact.
            Dim results() As Object = Me.Invoke("ConsumidorPacienteAdicionarObservacao", New Object() {NS, Usuario, PWD, Origem, CodPaciente, Aba, Observacao, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState; the result can only be observed through
        ''' ConsumidorPacienteAdicionarObservacaoCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorPacienteAdicionarObservacaoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal Aba As String, ByVal Observacao As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorPacienteAdicionarObservacaoAsync(NS, Usuario, PWD, Origem, CodPaciente, Aba, Observacao, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same request shape as the blocking function; userState stays on the client and only
        ''' comes back in the event arguments.
        ''' </summary>
        Public Overloads Sub ConsumidorPacienteAdicionarObservacaoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal CodPaciente As Integer, ByVal Aba As String, ByVal Observacao As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Lazily creates the shared callback for this operation, once per proxy instance.
            If (Me.ConsumidorPacienteAdicionarObservacaoOperationCompleted Is Nothing) Then
                Me.ConsumidorPacienteAdicionarObservacaoOperationCompleted = AddressOf Me.OnConsumidorPacienteAdicionarObservacaoOperationCompleted
            End If
            ' The array holds exactly nine values. userState is a separate argument and is never
            ' part of the message, so putting it in the array would shift every element out of
            ' step with the signature.
            Me.InvokeAsync("ConsumidorPacienteAdicionarObservacao", New Object() {NS, Usuario, PWD, Origem, CodPaciente, Aba, Observacao, TipoResultado, TimeOut}, Me.ConsumidorPacienteAdicionarObservacaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorPacienteAdicionarObservacaoOperationCompleted(ByVal arg As Object)
            ' If there are no subscribers, the server's reply to the observation is discarded
            ' silently.
            If (Not (Me.ConsumidorPacienteAdicionarObservacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorPacienteAdicionarObservacaoCompleted(Me, New ConsumidorPacienteAdicionarObservacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation takes ApiKeyV2 instead of a PWD element and has no TipoResultado. Patient
        ''' data travels as a single string in DadosPacienteJson, so the client does no JSON
        ''' validation; malformed text is sent as is.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorPacienteInsertUpdatePaciente", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorPacienteInsertUpdatePaciente(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodMedico As String, ByVal DadosPacienteJson As String, ByVal ExtraParams As String, ByVal TimeOut As Integer) As ClasseResultado
            ' The JSON is an ordinary string element. A value such as {"Nome":"A&B"} goes out with
            ' & written as &amp;, and quotes are left unescaped in element content. CodMedico is
            ' declared as String, so it is serialized as text even when it holds digits.
            Dim results() As Object = Me.Invoke("ConsumidorPacienteInsertUpdatePaciente", New Object() {ApiKeyV2, NS, Usuario, Origem, CodMedico, DadosPacienteJson, ExtraParams, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes a Nothing userState.
        ''' </summary>
        Public Overloads Sub ConsumidorPacienteInsertUpdatePacienteAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodMedico As String, ByVal DadosPacienteJson As String, ByVal ExtraParams As String, ByVal TimeOut As Integer)
            Me.ConsumidorPacienteInsertUpdatePacienteAsync(ApiKeyV2, NS, Usuario, Origem, CodMedico, DadosPacienteJson, ExtraParams, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Mirrors the blocking signature so both paths build the same eight-element message.
        ''' </summary>
        Public Overloads Sub ConsumidorPacienteInsertUpdatePacienteAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodMedico As String, ByVal DadosPacienteJson As String, ByVal ExtraParams As String, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The completion delegate for insert/update is allocated only once and then reused.
            If (Me.ConsumidorPacienteInsertUpdatePacienteOperationCompleted Is Nothing) Then
                Me.ConsumidorPacienteInsertUpdatePacienteOperationCompleted = AddressOf Me.OnConsumidorPacienteInsertUpdatePacienteOperationCompleted
            End If
            ' Keep ExtraParams before TimeOut in this array, as in the blocking function; the two
            ' are the only values after DadosPacienteJson.
            Me.InvokeAsync("ConsumidorPacienteInsertUpdatePaciente", New Object() {ApiKeyV2, NS, Usuario, Origem, CodMedico, DadosPacienteJson, ExtraParams, TimeOut}, Me.ConsumidorPacienteInsertUpdatePacienteOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorPacienteInsertUpdatePacienteOperationCompleted(ByVal arg As Object)
            ' Raises ConsumidorPacienteInsertUpdatePacienteCompleted only when a handler is
            ' attached.
            If (Not (Me.ConsumidorPacienteInsertUpdatePacienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorPacienteInsertUpdatePacienteCompleted(Me, New ConsumidorPacienteInsertUpdatePacienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' CodigoPaciente is declared as String here, unlike the Integer CodPaciente of
        ''' ConsumidorPacienteAdicionarObservacao. It is therefore serialized as xs:string, and the
        ''' client accepts any text for it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorReceitaObterArquivoRCE", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorReceitaObterArquivoRCE(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodigoPaciente As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Whatever the server returns comes back inside ClasseResultado; this method does no
            ' decoding of its own and returns the first response value unchanged.
            Dim results() As Object = Me.Invoke("ConsumidorReceitaObterArquivoRCE", New Object() {ApiKeyV2, NS, Usuario, Origem, CodigoPaciente, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState, so only the Completed event carries the result.
        ''' </summary>
        Public Overloads Sub ConsumidorReceitaObterArquivoRCEAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodigoPaciente As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorReceitaObterArquivoRCEAsync(ApiKeyV2, NS, Usuario, Origem, CodigoPaciente, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same eight values as the blocking call, in the same order.
        ''' </summary>
        Public Overloads Sub ConsumidorReceitaObterArquivoRCEAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodigoPaciente As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Creates the cached callback only on the first asynchronous call of this operation.
            If (Me.ConsumidorReceitaObterArquivoRCEOperationCompleted Is Nothing) Then
                Me.ConsumidorReceitaObterArquivoRCEOperationCompleted = AddressOf Me.OnConsumidorReceitaObterArquivoRCEOperationCompleted
            End If
            ' CodigoPaciente sits at index 4 and ExtraInfos at index 5 of this array; InvokeAsync
            ' relies on that order through the blocking function's metadata.
            Me.InvokeAsync("ConsumidorReceitaObterArquivoRCE", New Object() {ApiKeyV2, NS, Usuario, Origem, CodigoPaciente, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorReceitaObterArquivoRCEOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorReceitaObterArquivoRCEOperationCompleted(ByVal arg As Object)
            ' Without subscribers, the reply to the file request is discarded.
            If (Not (Me.ConsumidorReceitaObterArquivoRCECompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorReceitaObterArquivoRCECompleted(Me, New ConsumidorReceitaObterArquivoRCECompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Has no patient or user code. The request carries only ApiKeyV2, NS, Usuario, Origem,
        ''' ExtraInfos, TipoResultado and TimeOut, which is seven values in that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorReceitaObterConfiguracaoReceita", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorReceitaObterConfiguracaoReceita(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' ExtraInfos is at index 4 here because there is no code parameter, one position
            ' earlier than in ConsumidorReceitaObterArquivoRCE.
            Dim results() As Object = Me.Invoke("ConsumidorReceitaObterConfiguracaoReceita", New Object() {ApiKeyV2, NS, Usuario, Origem, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Nothing-userState overload of the configuration request.
        ''' </summary>
        Public Overloads Sub ConsumidorReceitaObterConfiguracaoReceitaAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorReceitaObterConfiguracaoReceitaAsync(ApiKeyV2, NS, Usuario, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same seven-value layout as the blocking function, plus a client-only userState.
        ''' </summary>
        Public Overloads Sub ConsumidorReceitaObterConfiguracaoReceitaAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorReceitaObterConfiguracaoReceitaOperationCompleted Is Nothing) Then
                Me.ConsumidorReceitaObterConfiguracaoReceitaOperationCompleted = AddressOf Me.OnConsumidorReceitaObterConfiguracaoReceitaOperationCompleted
            End If
            ' The callback field is used after the lazy assignment above, so it is never Nothing
            ' when it reaches InvokeAsync.
            Me.InvokeAsync("ConsumidorReceitaObterConfiguracaoReceita", New Object() {ApiKeyV2, NS, Usuario, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorReceitaObterConfiguracaoReceitaOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorReceitaObterConfiguracaoReceitaOperationCompleted(ByVal arg As Object)
            ' Skips raising the event when the CompletedEvent delegate is Nothing.
            If (Not (Me.ConsumidorReceitaObterConfiguracaoReceitaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorReceitaObterConfiguracaoReceitaCompleted(Me, New ConsumidorReceitaObterConfiguracaoReceitaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Setter counterpart of ConsumidorReceitaObterTipoListaRemedio. Value is the only
        ''' parameter the getter lacks, and it sits between Origem and ExtraInfos.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorReceitaSetarTipoListaRemedio", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorReceitaSetarTipoListaRemedio(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal Value As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Value takes index 4 (ApiKeyV2 0, NS 1, Usuario 2, Origem 3), so this array has eight
            ' values against the getter's seven. Code that switches between the two operations
            ' must add or drop that element.
            Dim results() As Object = Me.Invoke("ConsumidorReceitaSetarTipoListaRemedio", New Object() {ApiKeyV2, NS, Usuario, Origem, Value, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub ConsumidorReceitaSetarTipoListaRemedioAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal Value As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorReceitaSetarTipoListaRemedioAsync(ApiKeyV2, NS, Usuario, Origem, Value, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Keeps Value in the same position as the blocking function.
        ''' </summary>
        Public Overloads Sub ConsumidorReceitaSetarTipoListaRemedioAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal Value As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Lazily creates the callback for this setter.
            If (Me.ConsumidorReceitaSetarTipoListaRemedioOperationCompleted Is Nothing) Then
                Me.ConsumidorReceitaSetarTipoListaRemedioOperationCompleted = AddressOf Me.OnConsumidorReceitaSetarTipoListaRemedioOperationCompleted
            End If
            ' Sends the eight values; the outcome of the set is reported only through
            ' ConsumidorReceitaSetarTipoListaRemedioCompleted.
            Me.InvokeAsync("ConsumidorReceitaSetarTipoListaRemedio", New Object() {ApiKeyV2, NS, Usuario, Origem, Value, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorReceitaSetarTipoListaRemedioOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorReceitaSetarTipoListaRemedioOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the server's reply to the set is discarded.
            If (Not (Me.ConsumidorReceitaSetarTipoListaRemedioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorReceitaSetarTipoListaRemedioCompleted(Me, New ConsumidorReceitaSetarTipoListaRemedioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Getter paired with ConsumidorReceitaSetarTipoListaRemedio; it uses the same seven-value
        ''' layout as ConsumidorReceitaObterConfiguracaoReceita.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorReceitaObterTipoListaRemedio", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorReceitaObterTipoListaRemedio(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Blocks until the response arrives and returns its first value cast to
            ' ClasseResultado.
            Dim results() As Object = Me.Invoke("ConsumidorReceitaObterTipoListaRemedio", New Object() {ApiKeyV2, NS, Usuario, Origem, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Nothing-userState overload.
        ''' </summary>
        Public Overloads Sub ConsumidorReceitaObterTipoListaRemedioAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorReceitaObterTipoListaRemedioAsync(ApiKeyV2, NS, Usuario, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Mirrors the blocking signature for InvokeAsync.
        ''' </summary>
        Public Overloads Sub ConsumidorReceitaObterTipoListaRemedioAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Caches the callback on first use.
            If (Me.ConsumidorReceitaObterTipoListaRemedioOperationCompleted Is Nothing) Then
                Me.ConsumidorReceitaObterTipoListaRemedioOperationCompleted = AddressOf Me.OnConsumidorReceitaObterTipoListaRemedioOperationCompleted
            End If
            ' The element order matches the blocking function: ExtraInfos is at index 4,
            ' TipoResultado at 5, TimeOut at 6.
            Me.InvokeAsync("ConsumidorReceitaObterTipoListaRemedio", New Object() {ApiKeyV2, NS, Usuario, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorReceitaObterTipoListaRemedioOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorReceitaObterTipoListaRemedioOperationCompleted(ByVal arg As Object)
            ' Raises the event only when subscribers exist.
            If (Not (Me.ConsumidorReceitaObterTipoListaRemedioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorReceitaObterTipoListaRemedioCompleted(Me, New ConsumidorReceitaObterTipoListaRemedioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameter layout as ConsumidorReceitaObterArquivoRCE, except the fifth element is
        ''' CodigoUsuario instead of CodigoPaciente. Both are strings, but because parameter names
        ''' become element names, the two requests are not interchangeable.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorReceitaObterListaMedicamentos", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorReceitaObterListaMedicamentos(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodigoUsuario As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' CodigoUsuario is at index 4 and ExtraInfos at index 5 of the request.
            Dim results() As Object = Me.Invoke("ConsumidorReceitaObterListaMedicamentos", New Object() {ApiKeyV2, NS, Usuario, Origem, CodigoUsuario, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub ConsumidorReceitaObterListaMedicamentosAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodigoUsuario As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorReceitaObterListaMedicamentosAsync(ApiKeyV2, NS, Usuario, Origem, CodigoUsuario, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Keeps the eight-value layout of the blocking function.
        ''' </summary>
        Public Overloads Sub ConsumidorReceitaObterListaMedicamentosAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodigoUsuario As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The callback for the medication list is created once per proxy instance.
            If (Me.ConsumidorReceitaObterListaMedicamentosOperationCompleted Is Nothing) Then
                Me.ConsumidorReceitaObterListaMedicamentosOperationCompleted = AddressOf Me.OnConsumidorReceitaObterListaMedicamentosOperationCompleted
            End If
            ' Starts the call and returns immediately; the list arrives through
            ' ConsumidorReceitaObterListaMedicamentosCompleted.
            Me.InvokeAsync("ConsumidorReceitaObterListaMedicamentos", New Object() {ApiKeyV2, NS, Usuario, Origem, CodigoUsuario, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorReceitaObterListaMedicamentosOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorReceitaObterListaMedicamentosOperationCompleted(ByVal arg As Object)
            ' With no subscribers, the returned list is discarded.
            If (Not (Me.ConsumidorReceitaObterListaMedicamentosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorReceitaObterListaMedicamentosCompleted(Me, New ConsumidorReceitaObterListaMedicamentosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' idMedicamento is inserted at index 4, ahead of CodigoUsuario, making nine values. As an
        ''' Integer it always produces an element; passing 0 sends an idMedicamento element
        ''' containing 0.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorReceitaObterDetalheMedicamento", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorReceitaObterDetalheMedicamento(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal idMedicamento As Integer, ByVal CodigoUsuario As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Returns the first response value cast to ClasseResultado. A SOAP fault raises an
            ' exception instead.
            Dim results() As Object = Me.Invoke("ConsumidorReceitaObterDetalheMedicamento", New Object() {ApiKeyV2, NS, Usuario, Origem, idMedicamento, CodigoUsuario, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub ConsumidorReceitaObterDetalheMedicamentoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal idMedicamento As Integer, ByVal CodigoUsuario As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorReceitaObterDetalheMedicamentoAsync(ApiKeyV2, NS, Usuario, Origem, idMedicamento, CodigoUsuario, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Carries the same nine request values as the blocking function.
        ''' </summary>
        Public Overloads Sub ConsumidorReceitaObterDetalheMedicamentoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal idMedicamento As Integer, ByVal CodigoUsuario As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Lazily creates the detail callback.
            If (Me.ConsumidorReceitaObterDetalheMedicamentoOperationCompleted Is Nothing) Then
                Me.ConsumidorReceitaObterDetalheMedicamentoOperationCompleted = AddressOf Me.OnConsumidorReceitaObterDetalheMedicamentoOperationCompleted
            End If
            ' The Integer idMedicamento stays boxed at index 4 of this array, matching the
            ' blocking function's order.
            Me.InvokeAsync("ConsumidorReceitaObterDetalheMedicamento", New Object() {ApiKeyV2, NS, Usuario, Origem, idMedicamento, CodigoUsuario, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorReceitaObterDetalheMedicamentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorReceitaObterDetalheMedicamentoOperationCompleted(ByVal arg As Object)
            ' Raises ConsumidorReceitaObterDetalheMedicamentoCompleted only when handled.
            If (Not (Me.ConsumidorReceitaObterDetalheMedicamentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorReceitaObterDetalheMedicamentoCompleted(Me, New ConsumidorReceitaObterDetalheMedicamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The only operation in this group with neither TimeOut nor TipoResultado. The message has
        ''' seven values, and CabecalhoOuRodape is sent as an xs:int element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorReceitaObterCabecalhoOuRodape", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorReceitaObterCabecalhoOuRodape(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal NomeUserMedico As String, ByVal CabecalhoOuRodape As Integer, ByVal ExtraInfos As String) As ClasseResultado
            ' NomeUserMedico is at index 4, CabecalhoOuRodape at index 5 and ExtraInfos last.
            Dim results() As Object = Me.Invoke("ConsumidorReceitaObterCabecalhoOuRodape", New Object() {ApiKeyV2, NS, Usuario, Origem, NomeUserMedico, CabecalhoOuRodape, ExtraInfos})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub ConsumidorReceitaObterCabecalhoOuRodapeAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal NomeUserMedico As String, ByVal CabecalhoOuRodape As Integer, ByVal ExtraInfos As String)
            Me.ConsumidorReceitaObterCabecalhoOuRodapeAsync(ApiKeyV2, NS, Usuario, Origem, NomeUserMedico, CabecalhoOuRodape, ExtraInfos, Nothing)
        End Sub
        
        ''' <summary>
        ''' Seven request values plus the client-only userState.
        ''' </summary>
        Public Overloads Sub ConsumidorReceitaObterCabecalhoOuRodapeAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal NomeUserMedico As String, ByVal CabecalhoOuRodape As Integer, ByVal ExtraInfos As String, ByVal userState As Object)
            ' Caches the callback on first use.
            If (Me.ConsumidorReceitaObterCabecalhoOuRodapeOperationCompleted Is Nothing) Then
                Me.ConsumidorReceitaObterCabecalhoOuRodapeOperationCompleted = AddressOf Me.OnConsumidorReceitaObterCabecalhoOuRodapeOperationCompleted
            End If
            ' The order must match the blocking function, because InvokeAsync serializes through
            ' that function's metadata.
            Me.InvokeAsync("ConsumidorReceitaObterCabecalhoOuRodape", New Object() {ApiKeyV2, NS, Usuario, Origem, NomeUserMedico, CabecalhoOuRodape, ExtraInfos}, Me.ConsumidorReceitaObterCabecalhoOuRodapeOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorReceitaObterCabecalhoOuRodapeOperationCompleted(ByVal arg As Object)
            ' When nobody subscribes, the returned content is dropped.
            If (Not (Me.ConsumidorReceitaObterCabecalhoOuRodapeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorReceitaObterCabecalhoOuRodapeCompleted(Me, New ConsumidorReceitaObterCabecalhoOuRodapeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Arquivo is marked base64Binary, so the bytes are sent as Base64 text inside their
        ''' element, which makes them about a third larger. For example, 300 bytes become 400
        ''' characters and 3,000,000 bytes become 4,000,000. The whole array is encoded into a
        ''' single request, with no chunking.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorAnexosSalvarArquivoAnexo", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAnexosSalvarArquivoAnexo(ByVal NS As String, ByVal Usuario As String, ByVal Params As String, ByVal Hash As String, ByVal Origem As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Arquivo() As Byte, ByVal ExtraInfos As String) As ClasseResultado
            ' Hash and Params are plain strings passed through as given; this method neither
            ' computes nor checks the Hash against Arquivo.
            Dim results() As Object = Me.Invoke("ConsumidorAnexosSalvarArquivoAnexo", New Object() {NS, Usuario, Params, Hash, Origem, Arquivo, ExtraInfos})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' This overload's Arquivo parameter has no XmlElementAttribute, but the bytes are still
        ''' Base64-encoded. InvokeAsync serializes through the blocking function's metadata, which
        ''' is where the attribute sits.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosSalvarArquivoAnexoAsync(ByVal NS As String, ByVal Usuario As String, ByVal Params As String, ByVal Hash As String, ByVal Origem As String, ByVal Arquivo() As Byte, ByVal ExtraInfos As String)
            Me.ConsumidorAnexosSalvarArquivoAnexoAsync(NS, Usuario, Params, Hash, Origem, Arquivo, ExtraInfos, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same seven request values as the blocking function, plus userState.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosSalvarArquivoAnexoAsync(ByVal NS As String, ByVal Usuario As String, ByVal Params As String, ByVal Hash As String, ByVal Origem As String, ByVal Arquivo() As Byte, ByVal ExtraInfos As String, ByVal userState As Object)
            ' Creates the attachment callback on first use; it targets
            ' OnConsumidorAnexosSalvarArquivoAnexoOperationCompleted.
            If (Me.ConsumidorAnexosSalvarArquivoAnexoOperationCompleted Is Nothing) Then
                Me.ConsumidorAnexosSalvarArquivoAnexoOperationCompleted = AddressOf Me.OnConsumidorAnexosSalvarArquivoAnexoOperationCompleted
            End If
            ' Returns immediately while the Base64 upload proceeds; the byte array must not be
            ' modified until the Completed event fires, because serialization reads it in the
            ' background.
            Me.InvokeAsync("ConsumidorAnexosSalvarArquivoAnexo", New Object() {NS, Usuario, Params, Hash, Origem, Arquivo, ExtraInfos}, Me.ConsumidorAnexosSalvarArquivoAnexoOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
