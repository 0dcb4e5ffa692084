' Client-side SOAP calls for a set of remote operations, most of them offered three ways: a
' blocking function, a pair of Async overloads, and a private handler that raises a typed
' Completed event. The blocking function turns its arguments into a document/literal wrapped
' request and casts the first returned element. The Async overloads start the same request without
' blocking; the framework later calls the handler, which wraps the framework's
' InvokeCompletedEventArgs for subscribers. Both paths for one operation use the same operation
' name string and the same argument order. Each asynchronous operation keeps one callback delegate
' field, created on its first call and reused after that. Most operations take NS, Usuario and PWD
' as credentials, while some take an API key first.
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
        ''' Starts the request and returns at once; the outcome arrives later through the
        ''' ConsumidorGeralObterAtualizacaoArquivoDiretoDSCompleted event. The Object array must
        ''' list the values in the same order and number as the parameters of the web method named
        ''' by the string. The framework pairs them by position when it builds the wrapped request
        ''' element. DiretorioExclusivo is sent as an XML boolean.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterAtualizacaoArquivoDiretoDSAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Arquivo As String, ByVal DiretorioExclusivo As Boolean, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The callback delegate is built only on the first asynchronous call of this
            ' operation, and later calls reuse it, so all calls share one handler.
            If (Me.ConsumidorGeralObterAtualizacaoArquivoDiretoDSOperationCompleted Is Nothing) Then
                Me.ConsumidorGeralObterAtualizacaoArquivoDiretoDSOperationCompleted = AddressOf Me.OnConsumidorGeralObterAtualizacaoArquivoDiretoDSOperationCompleted
            End If
            ' InvokeAsync captures the current synchronization context, so when the call starts on
            ' a UI thread, the handler runs back on that thread. A non-Nothing userState that
            ' already belongs to a pending call on this client makes InvokeAsync throw, so
            ' concurrent calls that pass a state need distinct objects. That state is also what
            ' CancelAsync takes to cancel this call.
            Me.InvokeAsync("ConsumidorGeralObterAtualizacaoArquivoDiretoDS", New Object() {NS, Usuario, PWD, Origem, Arquivo, DiretorioExclusivo, TimeOut}, Me.ConsumidorGeralObterAtualizacaoArquivoDiretoDSOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the framework's completion object on the captured context and forwards it as
        ''' the typed event. Results holds the deserialized return values, with element 0 as the
        ''' operation's result. When Error is set, a SOAP fault or a transport failure occurred, and
        ''' Results should not be relied on.
        ''' </summary>
        Private Sub OnConsumidorGeralObterAtualizacaoArquivoDiretoDSOperationCompleted(ByVal arg As Object)
            ' The test reads the hidden backing field that VB creates for the event, which is
            ' Nothing while no handler is attached. With no subscribers, the reply is therefore
            ' dropped without building event arguments.
            If (Not (Me.ConsumidorGeralObterAtualizacaoArquivoDiretoDSCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands its callback an InvokeCompletedEventArgs, which is the type
                ' this cast expects.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState pass through unchanged, so a subscriber can match
                ' the reply to the userState given at the start and check for failure before
                ' reading the result.
                RaiseEvent ConsumidorGeralObterAtualizacaoArquivoDiretoDSCompleted(Me, New ConsumidorGeralObterAtualizacaoArquivoDiretoDSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The first attribute argument is the SOAPAction header value sent with the request, and
        ''' the two namespaces qualify the wrapper elements. In the Wrapped style, the request body
        ''' is one element named after the operation, with one child per parameter named after that
        ''' parameter. Renaming a parameter here therefore changes the XML the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorGeralChecarAtualizacoes", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorGeralChecarAtualizacoes(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TimeOut As Integer) As ClasseResultado
            ' Invoke blocks until the response is read or the client's Timeout property runs out.
            ' The TimeOut argument travels only as a value inside the message and does not change
            ' that wait. A SOAP fault from the server comes back as a SoapException thrown from
            ' this line.
            Dim results() As Object = Me.Invoke("ConsumidorGeralChecarAtualizacoes", New Object() {NS, Usuario, PWD, Origem, TimeOut})
            ' results(0) already holds the deserialized ClasseResultado, so CType only changes the
            ' static type of the reference.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Convenience overload that forwards Nothing as userState, which leaves the call with no
        ''' token for telling it apart from others or cancelling it.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralChecarAtualizacoesAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TimeOut As Integer)
            Me.ConsumidorGeralChecarAtualizacoesAsync(NS, Usuario, PWD, Origem, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Sends the same five values as ConsumidorGeralChecarAtualizacoes, so the blocking and
        ''' non-blocking forms reach the same web method with the same message shape.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralChecarAtualizacoesAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorGeralChecarAtualizacoesOperationCompleted Is Nothing) Then
                Me.ConsumidorGeralChecarAtualizacoesOperationCompleted = AddressOf Me.OnConsumidorGeralChecarAtualizacoesOperationCompleted
            End If
            ' The operation name string selects the metadata (SOAPAction, namespaces, return type)
            ' from the attributed function of that name on this class, so the string must keep
            ' matching that function's name.
            Me.InvokeAsync("ConsumidorGeralChecarAtualizacoes", New Object() {NS, Usuario, PWD, Origem, TimeOut}, Me.ConsumidorGeralChecarAtualizacoesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Follows the same pattern as the other completion handlers; the Results array passed on
        ''' holds the ClasseResultado at index 0.
        ''' </summary>
        Private Sub OnConsumidorGeralChecarAtualizacoesOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorGeralChecarAtualizacoesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorGeralChecarAtualizacoesCompleted(Me, New ConsumidorGeralChecarAtualizacoesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same arguments and returns the same ClasseResultado type as
        ''' ConsumidorGeralChecarAtualizacoes, and differs only in operation name and SOAPAction.
        ''' The two therefore reach distinct server methods even though the client side looks the
        ''' same.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorGeralChecarAtualizacoesDS", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorGeralChecarAtualizacoesDS(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TimeOut As Integer) As ClasseResultado
            ' The five values go in the order NS, Usuario, PWD, Origem, TimeOut. Swapping two
            ' strings here would still compile and serialize, but the server would read each value
            ' under the wrong element name.
            Dim results() As Object = Me.Invoke("ConsumidorGeralChecarAtualizacoesDS", New Object() {NS, Usuario, PWD, Origem, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Overload without userState; it passes Nothing on.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralChecarAtualizacoesDSAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TimeOut As Integer)
            Me.ConsumidorGeralChecarAtualizacoesDSAsync(NS, Usuario, PWD, Origem, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorGeralChecarAtualizacoesDSAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorGeralChecarAtualizacoesDSOperationCompleted Is Nothing) Then
                Me.ConsumidorGeralChecarAtualizacoesDSOperationCompleted = AddressOf Me.OnConsumidorGeralChecarAtualizacoesDSOperationCompleted
            End If
            ' Uses the lazily created delegate set just above, so the handler below receives the
            ' reply.
            Me.InvokeAsync("ConsumidorGeralChecarAtualizacoesDS", New Object() {NS, Usuario, PWD, Origem, TimeOut}, Me.ConsumidorGeralChecarAtualizacoesDSOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ConsumidorGeralChecarAtualizacoesDSCompleted with the framework's results. A call
        ''' cancelled through CancelAsync with its userState reaches subscribers with Cancelled set
        ''' to True.
        ''' </summary>
        Private Sub OnConsumidorGeralChecarAtualizacoesDSOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorGeralChecarAtualizacoesDSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorGeralChecarAtualizacoesDSCompleted(Me, New ConsumidorGeralChecarAtualizacoesDSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Dias and TipoResultado are sent as XML integers. In each operation here that has
        ''' TipoResultado, it comes after the string parameters, and before TimeOut where both are
        ''' present.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorGeralObterListaLogins", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorGeralObterListaLogins(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Dias As Integer, ByVal TipoResultado As Integer) As ClasseResultado
            ' Unlike the update-check calls, this one sends no TimeOut value, so the wrapper
            ' element holds six children.
            Dim results() As Object = Me.Invoke("ConsumidorGeralObterListaLogins", New Object() {NS, Usuario, PWD, Origem, Dias, TipoResultado})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorGeralObterListaLoginsAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Dias As Integer, ByVal TipoResultado As Integer)
            ' Forwards Nothing as userState.
            Me.ConsumidorGeralObterListaLoginsAsync(NS, Usuario, PWD, Origem, Dias, TipoResultado, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorGeralObterListaLoginsAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Dias As Integer, ByVal TipoResultado As Integer, ByVal userState As Object)
            If (Me.ConsumidorGeralObterListaLoginsOperationCompleted Is Nothing) Then
                Me.ConsumidorGeralObterListaLoginsOperationCompleted = AddressOf Me.OnConsumidorGeralObterListaLoginsOperationCompleted
            End If
            ' Sends the same six values as the blocking form, in the same order, so both forms
            ' produce identical request bodies.
            Me.InvokeAsync("ConsumidorGeralObterListaLogins", New Object() {NS, Usuario, PWD, Origem, Dias, TipoResultado}, Me.ConsumidorGeralObterListaLoginsOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorGeralObterListaLoginsOperationCompleted(ByVal arg As Object)
            ' Skips building the event arguments when ConsumidorGeralObterListaLoginsCompleted has
            ' no subscribers.
            If (Not (Me.ConsumidorGeralObterListaLoginsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorGeralObterListaLoginsCompleted(Me, New ConsumidorGeralObterListaLoginsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The CalroliaApi operations with ApiKeyV2 take the key first and no user or password,
        ''' unlike the Consumidor operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/CalroliaApiGetClientesByRevenda", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiGetClientesByRevenda(ByVal ApiKeyV2 As String, ByVal NSCliente As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' The key is the first element sent, and NSCliente stands where NS stands in the
            ' credential-based calls. An empty ExtraInfos still produces an element, just with no
            ' text.
            Dim results() As Object = Me.Invoke("CalroliaApiGetClientesByRevenda", New Object() {ApiKeyV2, NSCliente, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub CalroliaApiGetClientesByRevendaAsync(ByVal ApiKeyV2 As String, ByVal NSCliente As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Forwards Nothing as userState, so this call cannot be cancelled individually.
            Me.CalroliaApiGetClientesByRevendaAsync(ApiKeyV2, NSCliente, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub CalroliaApiGetClientesByRevendaAsync(ByVal ApiKeyV2 As String, ByVal NSCliente As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.CalroliaApiGetClientesByRevendaOperationCompleted Is Nothing) Then
                Me.CalroliaApiGetClientesByRevendaOperationCompleted = AddressOf Me.OnCalroliaApiGetClientesByRevendaOperationCompleted
            End If
            ' Reuses the cached delegate, so every asynchronous client-list request completes
            ' through the same handler.
            Me.InvokeAsync("CalroliaApiGetClientesByRevenda", New Object() {ApiKeyV2, NSCliente, ExtraInfos, TipoResultado, TimeOut}, Me.CalroliaApiGetClientesByRevendaOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalroliaApiGetClientesByRevendaOperationCompleted(ByVal arg As Object)
            ' Drops the reply when nobody listens to the client-list completion event.
            If (Not (Me.CalroliaApiGetClientesByRevendaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiGetClientesByRevendaCompleted(Me, New CalroliaApiGetClientesByRevendaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Compared with the client-list operation above, this one adds Destino between NSCliente
        ''' and ExtraInfos; the return type and the position of the key are the same.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/CalroliaApiPingCliente", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiPingCliente(ByVal ApiKeyV2 As String, ByVal NSCliente As String, ByVal Destino As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Six values: key, NSCliente, Destino, ExtraInfos, TipoResultado, TimeOut. Inserting
            ' or removing one shifts every later value into the wrong element.
            Dim results() As Object = Me.Invoke("CalroliaApiPingCliente", New Object() {ApiKeyV2, NSCliente, Destino, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub CalroliaApiPingClienteAsync(ByVal ApiKeyV2 As String, ByVal NSCliente As String, ByVal Destino As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.CalroliaApiPingClienteAsync(ApiKeyV2, NSCliente, Destino, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub CalroliaApiPingClienteAsync(ByVal ApiKeyV2 As String, ByVal NSCliente As String, ByVal Destino As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.CalroliaApiPingClienteOperationCompleted Is Nothing) Then
                Me.CalroliaApiPingClienteOperationCompleted = AddressOf Me.OnCalroliaApiPingClienteOperationCompleted
            End If
            ' Passes the same six values as the blocking form, followed by the delegate and the
            ' caller's state.
            Me.InvokeAsync("CalroliaApiPingCliente", New Object() {ApiKeyV2, NSCliente, Destino, ExtraInfos, TipoResultado, TimeOut}, Me.CalroliaApiPingClienteOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalroliaApiPingClienteOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiPingClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiPingClienteCompleted(Me, New CalroliaApiPingClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The first parameter is named key, so the first element sent is called key rather than
        ''' ApiKeyV2, even though it holds the same position. The server method must expect that
        ''' exact name. Titulo and Corpo are free text; the serializer escapes markup characters, so
        ''' text containing &lt; or &amp; reaches the server as the same text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/CalroliaApiEnviarDadosDebug", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiEnviarDadosDebug(ByVal key As String, ByVal NSCliente As String, ByVal Destino As String, ByVal Titulo As String, ByVal Corpo As String) As ClasseResultado
            ' Unlike the other key-based calls, this one sends neither TipoResultado nor TimeOut.
            Dim results() As Object = Me.Invoke("CalroliaApiEnviarDadosDebug", New Object() {key, NSCliente, Destino, Titulo, Corpo})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub CalroliaApiEnviarDadosDebugAsync(ByVal key As String, ByVal NSCliente As String, ByVal Destino As String, ByVal Titulo As String, ByVal Corpo As String)
            Me.CalroliaApiEnviarDadosDebugAsync(key, NSCliente, Destino, Titulo, Corpo, Nothing)
        End Sub
        
        Public Overloads Sub CalroliaApiEnviarDadosDebugAsync(ByVal key As String, ByVal NSCliente As String, ByVal Destino As String, ByVal Titulo As String, ByVal Corpo As String, ByVal userState As Object)
            If (Me.CalroliaApiEnviarDadosDebugOperationCompleted Is Nothing) Then
                Me.CalroliaApiEnviarDadosDebugOperationCompleted = AddressOf Me.OnCalroliaApiEnviarDadosDebugOperationCompleted
            End If
            ' Starts the call without blocking; a failure is reported later through Error in the
            ' completion event rather than thrown here.
            Me.InvokeAsync("CalroliaApiEnviarDadosDebug", New Object() {key, NSCliente, Destino, Titulo, Corpo}, Me.CalroliaApiEnviarDadosDebugOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalroliaApiEnviarDadosDebugOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiEnviarDadosDebugCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiEnviarDadosDebugCompleted(Me, New CalroliaApiEnviarDadosDebugCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uses both credential styles at once: a key named ApiKeyV1 first, then NSCliente, Usuario
        ''' and PWD. The four values must stay in that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/CalroliaApiGetConveniosNaoANS", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiGetConveniosNaoANS(ByVal ApiKeyV1 As String, ByVal NSCliente As String, ByVal Usuario As String, ByVal PWD As String) As ClasseResultado
            ' Four values and no TimeOut, so how long this call waits is bounded only by the
            ' client's Timeout property.
            Dim results() As Object = Me.Invoke("CalroliaApiGetConveniosNaoANS", New Object() {ApiKeyV1, NSCliente, Usuario, PWD})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub CalroliaApiGetConveniosNaoANSAsync(ByVal ApiKeyV1 As String, ByVal NSCliente As String, ByVal Usuario As String, ByVal PWD As String)
            Me.CalroliaApiGetConveniosNaoANSAsync(ApiKeyV1, NSCliente, Usuario, PWD, Nothing)
        End Sub
        
        Public Overloads Sub CalroliaApiGetConveniosNaoANSAsync(ByVal ApiKeyV1 As String, ByVal NSCliente As String, ByVal Usuario As String, ByVal PWD As String, ByVal userState As Object)
            If (Me.CalroliaApiGetConveniosNaoANSOperationCompleted Is Nothing) Then
                Me.CalroliaApiGetConveniosNaoANSOperationCompleted = AddressOf Me.OnCalroliaApiGetConveniosNaoANSOperationCompleted
            End If
            ' The asynchronous form sends the same four values, so a change to the blocking form's
            ' parameters must be mirrored here.
            Me.InvokeAsync("CalroliaApiGetConveniosNaoANS", New Object() {ApiKeyV1, NSCliente, Usuario, PWD}, Me.CalroliaApiGetConveniosNaoANSOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalroliaApiGetConveniosNaoANSOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiGetConveniosNaoANSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiGetConveniosNaoANSCompleted(Me, New CalroliaApiGetConveniosNaoANSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns ClasseCliente instead of ClasseResultado. The message carries SenhaUsuario in
        ''' the third position and PWD in the fifth, both as string elements in the body, so mixing
        ''' the two up still produces a valid request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorEfetuarLogin", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorEfetuarLogin(ByVal NS As String, ByVal Usuario As String, ByVal SenhaUsuario As String, ByVal Origem As String, ByVal PWD As String) As ClasseCliente
            ' The array order must match the parameter order exactly: NS, Usuario, SenhaUsuario,
            ' Origem, PWD.
            Dim results() As Object = Me.Invoke("ConsumidorEfetuarLogin", New Object() {NS, Usuario, SenhaUsuario, Origem, PWD})
            ' The reply's return element is deserialized as ClasseCliente; CType only narrows the
            ' reference.
            Return CType(results(0),ClasseCliente)
        End Function
        
        Public Overloads Sub ConsumidorEfetuarLoginAsync(ByVal NS As String, ByVal Usuario As String, ByVal SenhaUsuario As String, ByVal Origem As String, ByVal PWD As String)
            Me.ConsumidorEfetuarLoginAsync(NS, Usuario, SenhaUsuario, Origem, PWD, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorEfetuarLoginAsync(ByVal NS As String, ByVal Usuario As String, ByVal SenhaUsuario As String, ByVal Origem As String, ByVal PWD As String, ByVal userState As Object)
            If (Me.ConsumidorEfetuarLoginOperationCompleted Is Nothing) Then
                Me.ConsumidorEfetuarLoginOperationCompleted = AddressOf Me.OnConsumidorEfetuarLoginOperationCompleted
            End If
            ' Reaches the same web method as ConsumidorEfetuarLogin, with the result delivered
            ' through ConsumidorEfetuarLoginCompleted.
            Me.InvokeAsync("ConsumidorEfetuarLogin", New Object() {NS, Usuario, SenhaUsuario, Origem, PWD}, Me.ConsumidorEfetuarLoginOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorEfetuarLoginOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorEfetuarLoginCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorEfetuarLoginCompleted(Me, New ConsumidorEfetuarLoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the same five leading values as ConsumidorEfetuarLogin plus Informacoes, but the
        ''' reply is deserialized as ClasseInformacoes. Callers moving between the two calls must
        ''' change the type they expect back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorEfetuarLoginEx", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorEfetuarLoginEx(ByVal NS As String, ByVal Usuario As String, ByVal SenhaUsuario As String, ByVal Origem As String, ByVal PWD As String, ByVal Informacoes As String) As ClasseInformacoes
            ' Informacoes is the sixth and last element; an empty string still sends the element.
            Dim results() As Object = Me.Invoke("ConsumidorEfetuarLoginEx", New Object() {NS, Usuario, SenhaUsuario, Origem, PWD, Informacoes})
            Return CType(results(0),ClasseInformacoes)
        End Function
        
        Public Overloads Sub ConsumidorEfetuarLoginExAsync(ByVal NS As String, ByVal Usuario As String, ByVal SenhaUsuario As String, ByVal Origem As String, ByVal PWD As String, ByVal Informacoes As String)
            Me.ConsumidorEfetuarLoginExAsync(NS, Usuario, SenhaUsuario, Origem, PWD, Informacoes, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorEfetuarLoginExAsync(ByVal NS As String, ByVal Usuario As String, ByVal SenhaUsuario As String, ByVal Origem As String, ByVal PWD As String, ByVal Informacoes As String, ByVal userState As Object)
            If (Me.ConsumidorEfetuarLoginExOperationCompleted Is Nothing) Then
                Me.ConsumidorEfetuarLoginExOperationCompleted = AddressOf Me.OnConsumidorEfetuarLoginExOperationCompleted
            End If
            ' Passes the same six values as the blocking form; the completion handler wraps the
            ' ClasseInformacoes reply.
            Me.InvokeAsync("ConsumidorEfetuarLoginEx", New Object() {NS, Usuario, SenhaUsuario, Origem, PWD, Informacoes}, Me.ConsumidorEfetuarLoginExOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorEfetuarLoginExOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorEfetuarLoginExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorEfetuarLoginExCompleted(Me, New ConsumidorEfetuarLoginExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends only NS, Usuario and PWD, with no Origem, and the reply uses the same
        ''' ClasseCliente type as the login call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorObterDadosCliente", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorObterDadosCliente(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String) As ClasseCliente
            ' Three values, so this is the shortest credential-based request in this class.
            Dim results() As Object = Me.Invoke("ConsumidorObterDadosCliente", New Object() {NS, Usuario, PWD})
            Return CType(results(0),ClasseCliente)
        End Function
        
        Public Overloads Sub ConsumidorObterDadosClienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String)
            Me.ConsumidorObterDadosClienteAsync(NS, Usuario, PWD, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorObterDadosClienteAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal userState As Object)
            If (Me.ConsumidorObterDadosClienteOperationCompleted Is Nothing) Then
                Me.ConsumidorObterDadosClienteOperationCompleted = AddressOf Me.OnConsumidorObterDadosClienteOperationCompleted
            End If
            ' Starts the client-data request without blocking; the reply comes through
            ' ConsumidorObterDadosClienteCompleted.
            Me.InvokeAsync("ConsumidorObterDadosCliente", New Object() {NS, Usuario, PWD}, Me.ConsumidorObterDadosClienteOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorObterDadosClienteOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorObterDadosClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorObterDadosClienteCompleted(Me, New ConsumidorObterDadosClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a command made of TipoComando, Comando and Parametro together with the
        ''' credentials. The blocking form holds the calling thread until the response arrives, up
        ''' to the client's own Timeout property. That property and the Timeout argument are set
        ''' separately. The parameter is spelled Timeout, not TimeOut as in the other calls, and XML
        ''' element names are case-sensitive.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorEnviarTarefaAguardarRetorno", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorEnviarTarefaAguardarRetorno(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoComando As String, ByVal Comando As String, ByVal Parametro As String, ByVal TipoResultado As Integer, ByVal Timeout As Integer) As ClasseResultado
            ' Nine values in fixed order; TipoResultado and Timeout are the only integers and come
            ' last.
            Dim results() As Object = Me.Invoke("ConsumidorEnviarTarefaAguardarRetorno", New Object() {NS, Usuario, PWD, Origem, TipoComando, Comando, Parametro, TipoResultado, Timeout})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorEnviarTarefaAguardarRetornoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoComando As String, ByVal Comando As String, ByVal Parametro As String, ByVal TipoResultado As Integer, ByVal Timeout As Integer)
            Me.ConsumidorEnviarTarefaAguardarRetornoAsync(NS, Usuario, PWD, Origem, TipoComando, Comando, Parametro, TipoResultado, Timeout, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorEnviarTarefaAguardarRetornoAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoComando As String, ByVal Comando As String, ByVal Parametro As String, ByVal TipoResultado As Integer, ByVal Timeout As Integer, ByVal userState As Object)
            If (Me.ConsumidorEnviarTarefaAguardarRetornoOperationCompleted Is Nothing) Then
                Me.ConsumidorEnviarTarefaAguardarRetornoOperationCompleted = AddressOf Me.OnConsumidorEnviarTarefaAguardarRetornoOperationCompleted
            End If
            ' Same nine values as the blocking form; while the server works on the command, the
            ' calling thread stays free.
            Me.InvokeAsync("ConsumidorEnviarTarefaAguardarRetorno", New Object() {NS, Usuario, PWD, Origem, TipoComando, Comando, Parametro, TipoResultado, Timeout}, Me.ConsumidorEnviarTarefaAguardarRetornoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorEnviarTarefaAguardarRetornoOperationCompleted(ByVal arg As Object)
            ' Raises the event only when subscribers exist; they should check Error before using
            ' the ClasseResultado in Results.
            If (Not (Me.ConsumidorEnviarTarefaAguardarRetornoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorEnviarTarefaAguardarRetornoCompleted(Me, New ConsumidorEnviarTarefaAguardarRetornoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes only NS and the integer Protocolo, with no user or password, and returns a bare
        ''' Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorObterStatusTarefa", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorObterStatusTarefa(ByVal NS As String, ByVal Protocolo As Integer) As Integer
            Dim results() As Object = Me.Invoke("ConsumidorObterStatusTarefa", New Object() {NS, Protocolo})
            ' CType unboxes the Integer held in results(0); what each status number means is set
            ' by the server.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub ConsumidorObterStatusTarefaAsync(ByVal NS As String, ByVal Protocolo As Integer)
            Me.ConsumidorObterStatusTarefaAsync(NS, Protocolo, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorObterStatusTarefaAsync(ByVal NS As String, ByVal Protocolo As Integer, ByVal userState As Object)
            If (Me.ConsumidorObterStatusTarefaOperationCompleted Is Nothing) Then
                Me.ConsumidorObterStatusTarefaOperationCompleted = AddressOf Me.OnConsumidorObterStatusTarefaOperationCompleted
            End If
            ' The userState is what lets a caller match each status reply to the Protocolo it
            ' asked about, since several may be pending at once.
            Me.InvokeAsync("ConsumidorObterStatusTarefa", New Object() {NS, Protocolo}, Me.ConsumidorObterStatusTarefaOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorObterStatusTarefaOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorObterStatusTarefaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorObterStatusTarefaCompleted(Me, New ConsumidorObterStatusTarefaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Declared as a Sub because the response carries no value: the array Invoke returns is
        ''' discarded, and success shows only as returning without an exception. PWD comes first
        ''' here, before NS, unlike the Consumidor operations where NS leads.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ServidorEliminarTarefa", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub ServidorEliminarTarefa(ByVal PWD As String, ByVal NS As String, ByVal Protocolo As Integer)
            ' A SOAP fault from the server is thrown here as a SoapException, the only way this
            ' call reports failure.
            Me.Invoke("ServidorEliminarTarefa", New Object() {PWD, NS, Protocolo})
        End Sub
        
        Public Overloads Sub ServidorEliminarTarefaAsync(ByVal PWD As String, ByVal NS As String, ByVal Protocolo As Integer)
            ' Forwards Nothing as userState.
            Me.ServidorEliminarTarefaAsync(PWD, NS, Protocolo, Nothing)
        End Sub
        
        Public Overloads Sub ServidorEliminarTarefaAsync(ByVal PWD As String, ByVal NS As String, ByVal Protocolo As Integer, ByVal userState As Object)
            If (Me.ServidorEliminarTarefaOperationCompleted Is Nothing) Then
                Me.ServidorEliminarTarefaOperationCompleted = AddressOf Me.OnServidorEliminarTarefaOperationCompleted
            End If
            ' Routes completion through OnServidorEliminarTarefaOperationCompleted, with the same
            ' lazily built delegate as the other operations. There is no return value for
            ' subscribers to read.
            Me.InvokeAsync("ServidorEliminarTarefa", New Object() {PWD, NS, Protocolo}, Me.ServidorEliminarTarefaOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
