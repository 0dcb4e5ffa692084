' Calls a set of remote SOAP operations from the client side, each offered as a blocking method
' and as an asynchronous pair that reports back through an event. A blocking method packs its
' arguments into an object array in declared parameter order, hands the array to Invoke with the
' operation name, and casts the first element of the returned array to its declared result type.
' An Async method creates its completion delegate the first time it runs and keeps it in a field,
' passes the same kind of array and a caller token to InvokeAsync, and the matching
' On...OperationCompleted handler later unpacks InvokeCompletedEventArgs and raises the Completed
' event if anything is subscribed. Two parameter shapes occur: most operations send NS, optionally
' Usuario, and PWD first, while the ApiEstoque operations send key, then NS, then one string
' payload.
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
        ''' Starts UsuarioEnviarResultadoTarefa without blocking, so the caller learns the outcome
        ''' only through UsuarioEnviarResultadoTarefaCompleted. The string given to InvokeAsync must
        ''' equal the name of the proxy method whose SoapDocumentMethod attribute describes this
        ''' operation, because the base class reads the action, the namespaces and the parameter
        ''' layout from that method.
        ''' </summary>
        Public Overloads Sub UsuarioEnviarResultadoTarefaAsync(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, ByVal TipoResultado As Integer, ByVal Resultado() As Byte, ByVal userState As Object)
            ' The callback delegate is built once per client instance and reused by every later
            ' call, so repeated starts share one SendOrPostCallback.
            If (Me.UsuarioEnviarResultadoTarefaOperationCompleted Is Nothing) Then
                Me.UsuarioEnviarResultadoTarefaOperationCompleted = AddressOf Me.OnUsuarioEnviarResultadoTarefaOperationCompleted
            End If
            ' The array order must follow the operation's parameters, giving six elements: NS,
            ' PWD, Protocolo, Status, TipoResultado and Resultado at index 5. userState is carried
            ' beside the call unchanged and comes back in the completion arguments, so a handler
            ' can match a reply to the request that caused it.
            Me.InvokeAsync("UsuarioEnviarResultadoTarefa", New Object() {NS, PWD, Protocolo, Status, TipoResultado, Resultado}, Me.UsuarioEnviarResultadoTarefaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' InvokeAsync calls this when the exchange ends and posts it through the AsyncOperation
        ''' captured at the start. Under a UI synchronization context the event is therefore raised
        ''' on the thread that started the call.
        ''' </summary>
        Private Sub OnUsuarioEnviarResultadoTarefaOperationCompleted(ByVal arg As Object)
            ' Reads the event's backing field so that no arguments object is built when nothing is
            ' subscribed. RaiseEvent alone would already do nothing in that case.
            If (Not (Me.UsuarioEnviarResultadoTarefaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only the error, the cancellation flag and the caller's token are forwarded.
                ' AsyncCompletedEventArgs has no Results, so a handler of this event can see
                ' whether the call failed but receives no value from the service.
                RaiseEvent UsuarioEnviarResultadoTarefaCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The first attribute argument is the SOAPAction header value. Literal use with Wrapped
        ''' style places the parameters as child elements of one wrapper element in
        ''' RequestNamespace, named after the VB parameters, so renaming a parameter here changes
        ''' the message that is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/UsuarioEnviarResultadoTarefaEx", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UsuarioEnviarResultadoTarefaEx(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, ByVal TipoResultado As Integer, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Resultado() As Byte) As Integer
            ' Invoke blocks until the response arrives, and a SOAP fault or transport error is
            ' thrown from this call instead of being returned. The base64Binary marking on
            ' Resultado makes the byte array travel as base64 text inside its element.
            Dim results() As Object = Me.Invoke("UsuarioEnviarResultadoTarefaEx", New Object() {NS, PWD, Protocolo, Status, TipoResultado, Resultado})
            ' With a wrapped response that has one return element, the result array has one entry.
            ' Invoke has already deserialized it as an Integer from the declared return type, so
            ' the cast only unboxes it.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Shortcut overload that passes Nothing as userState. Use the longer overload when several
        ''' calls may be outstanding and the handler must tell their replies apart.
        ''' </summary>
        Public Overloads Sub UsuarioEnviarResultadoTarefaExAsync(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, ByVal TipoResultado As Integer, ByVal Resultado() As Byte)
            Me.UsuarioEnviarResultadoTarefaExAsync(NS, PWD, Protocolo, Status, TipoResultado, Resultado, Nothing)
        End Sub
        
        ''' <summary>
        ''' Uses the same delegate caching and array packing as the blocking form. A change to the
        ''' parameter list must be made in this array and in the one inside
        ''' UsuarioEnviarResultadoTarefaEx together, or the two paths send different messages.
        ''' </summary>
        Public Overloads Sub UsuarioEnviarResultadoTarefaExAsync(ByVal NS As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal Status As Integer, ByVal TipoResultado As Integer, ByVal Resultado() As Byte, ByVal userState As Object)
            ' The field is tested before assignment so the delegate is created only on the first
            ' asynchronous call.
            If (Me.UsuarioEnviarResultadoTarefaExOperationCompleted Is Nothing) Then
                Me.UsuarioEnviarResultadoTarefaExOperationCompleted = AddressOf Me.OnUsuarioEnviarResultadoTarefaExOperationCompleted
            End If
            ' The array again holds six elements with Resultado at index 5, which matches the
            ' layout of the blocking call above.
            Me.InvokeAsync("UsuarioEnviarResultadoTarefaEx", New Object() {NS, PWD, Protocolo, Status, TipoResultado, Resultado}, Me.UsuarioEnviarResultadoTarefaExOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This handler passes invokeArgs.Results to the completed-arguments object along with the
        ''' error, the cancellation flag and the token, whereas the UsuarioEnviarResultadoTarefa
        ''' handler passes no results at all.
        ''' </summary>
        Private Sub OnUsuarioEnviarResultadoTarefaExOperationCompleted(ByVal arg As Object)
            If (Not (Me.UsuarioEnviarResultadoTarefaExCompletedEvent) Is Nothing) Then
                ' The cast relies on InvokeAsync always handing its callback an
                ' InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UsuarioEnviarResultadoTarefaExCompleted(Me, New UsuarioEnviarResultadoTarefaExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The return value is marked base64Binary, so the serializer decodes the base64 text of
        ''' the response element back into bytes before Invoke returns.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/UsuarioObterBuffer", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UsuarioObterBuffer(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Protocolo As Integer) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Four elements in the order NS, Usuario, PWD, Protocolo. Unlike the result-sending
            ' calls above, this one places Usuario between NS and PWD.
            Dim results() As Object = Me.Invoke("UsuarioObterBuffer", New Object() {NS, Usuario, PWD, Protocolo})
            ' results(0) is the decoded byte array. The whole buffer is held in memory as one
            ' array once the call returns.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the token. Otherwise it is identical to the full overload below.
        ''' </summary>
        Public Overloads Sub UsuarioObterBufferAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Protocolo As Integer)
            Me.UsuarioObterBufferAsync(NS, Usuario, PWD, Protocolo, Nothing)
        End Sub
        
        ''' <summary>
        ''' Protocolo is boxed into the array at index 3. That position must match the blocking
        ''' UsuarioObterBuffer, or the two forms send different messages.
        ''' </summary>
        Public Overloads Sub UsuarioObterBufferAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Protocolo As Integer, ByVal userState As Object)
            If (Me.UsuarioObterBufferOperationCompleted Is Nothing) Then
                Me.UsuarioObterBufferOperationCompleted = AddressOf Me.OnUsuarioObterBufferOperationCompleted
            End If
            ' The operation name, the array and the callback field must all refer to
            ' UsuarioObterBuffer. A copy-and-paste slip to another operation's delegate would
            ' raise the wrong Completed event.
            Me.InvokeAsync("UsuarioObterBuffer", New Object() {NS, Usuario, PWD, Protocolo}, Me.UsuarioObterBufferOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Error and Cancelled are copied unchanged from the base arguments. A transport failure on
        ''' this path therefore reaches the handler instead of being thrown to the code that started
        ''' the call.
        ''' </summary>
        Private Sub OnUsuarioObterBufferOperationCompleted(ByVal arg As Object)
            If (Not (Me.UsuarioObterBufferCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is passed through as-is, and the completed-arguments type
                ' is what turns it into the byte result.
                RaiseEvent UsuarioObterBufferCompleted(Me, New UsuarioObterBufferCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action and both namespaces share one base URI with every other operation in this
        ''' class. Only the trailing operation name differs, and it must match the server's
        ''' operation exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/UsuarioEnviarMensagem", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UsuarioEnviarMensagem(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Msg As String) As Integer
            ' Msg is sent as a plain string element. The XML serializer escapes markup characters
            ' in it, so callers need not encode the text themselves.
            Dim results() As Object = Me.Invoke("UsuarioEnviarMensagem", New Object() {NS, Usuario, PWD, Msg})
            ' The reply arrives as an Integer and is unboxed from the first slot of the result
            ' array.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState. Only one call of this kind can then be distinguished by its
        ''' handler.
        ''' </summary>
        Public Overloads Sub UsuarioEnviarMensagemAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Msg As String)
            Me.UsuarioEnviarMensagemAsync(NS, Usuario, PWD, Msg, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same layout as the blocking form: four elements, NS, Usuario, PWD and Msg.
        ''' </summary>
        Public Overloads Sub UsuarioEnviarMensagemAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Msg As String, ByVal userState As Object)
            If (Me.UsuarioEnviarMensagemOperationCompleted Is Nothing) Then
                Me.UsuarioEnviarMensagemOperationCompleted = AddressOf Me.OnUsuarioEnviarMensagemOperationCompleted
            End If
            Me.InvokeAsync("UsuarioEnviarMensagem", New Object() {NS, Usuario, PWD, Msg}, Me.UsuarioEnviarMensagemOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards Results together with the error and cancellation state, so the handler receives
        ''' the same integer reply that the blocking form returns.
        ''' </summary>
        Private Sub OnUsuarioEnviarMensagemOperationCompleted(ByVal arg As Object)
            If (Not (Me.UsuarioEnviarMensagemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UsuarioEnviarMensagemCompleted(Me, New UsuarioEnviarMensagemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns ClasseResultado, which the serializer builds from the response element. Every
        ''' operation from here to the end of the class shares this return type.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/CalroliaApiEstoqueGetItensCotacaoUmFornecedor", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiEstoqueGetItensCotacaoUmFornecedor(ByVal key As String, ByVal NS As String, ByVal GuidCotacao As String) As ClasseResultado
            ' Unlike the Usuario and ConsumidorGeral calls, these CalroliaApiEstoque calls send key
            ' ahead of NS and carry no user or password. The array order must follow the declared
            ' parameters, or the values land in the wrong elements.
            Dim results() As Object = Me.Invoke("CalroliaApiEstoqueGetItensCotacaoUmFornecedor", New Object() {key, NS, GuidCotacao})
            ' The first slot holds the deserialized ClasseResultado object. CType here is a
            ' reference conversion, not a value conversion.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Shortcut overload with a Nothing token.
        ''' </summary>
        Public Overloads Sub CalroliaApiEstoqueGetItensCotacaoUmFornecedorAsync(ByVal key As String, ByVal NS As String, ByVal GuidCotacao As String)
            Me.CalroliaApiEstoqueGetItensCotacaoUmFornecedorAsync(key, NS, GuidCotacao, Nothing)
        End Sub
        
        ''' <summary>
        ''' Keeps the key, NS, GuidCotacao order of the blocking call. GuidCotacao travels as a
        ''' string, so this client does not check its format.
        ''' </summary>
        Public Overloads Sub CalroliaApiEstoqueGetItensCotacaoUmFornecedorAsync(ByVal key As String, ByVal NS As String, ByVal GuidCotacao As String, ByVal userState As Object)
            If (Me.CalroliaApiEstoqueGetItensCotacaoUmFornecedorOperationCompleted Is Nothing) Then
                Me.CalroliaApiEstoqueGetItensCotacaoUmFornecedorOperationCompleted = AddressOf Me.OnCalroliaApiEstoqueGetItensCotacaoUmFornecedorOperationCompleted
            End If
            Me.InvokeAsync("CalroliaApiEstoqueGetItensCotacaoUmFornecedor", New Object() {key, NS, GuidCotacao}, Me.CalroliaApiEstoqueGetItensCotacaoUmFornecedorOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Passes Results, Error, Cancelled and UserState to the event arguments in that order. The
        ''' positional constructor depends on that order.
        ''' </summary>
        Private Sub OnCalroliaApiEstoqueGetItensCotacaoUmFornecedorOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiEstoqueGetItensCotacaoUmFornecedorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiEstoqueGetItensCotacaoUmFornecedorCompleted(Me, New CalroliaApiEstoqueGetItensCotacaoUmFornecedorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' JsonObjCotacaoItem is sent as an ordinary string element. This client does not inspect
        ''' or validate its contents and only XML-escapes it during serialization.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/CalroliaApiEstoqueUpdateCotacaoItem", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiEstoqueUpdateCotacaoItem(ByVal key As String, ByVal NS As String, ByVal JsonObjCotacaoItem As String) As ClasseResultado
            ' Three elements, key, NS and JsonObjCotacaoItem, in the same key-first order as the
            ' other ApiEstoque calls.
            Dim results() As Object = Me.Invoke("CalroliaApiEstoqueUpdateCotacaoItem", New Object() {key, NS, JsonObjCotacaoItem})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Shortcut overload that passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub CalroliaApiEstoqueUpdateCotacaoItemAsync(ByVal key As String, ByVal NS As String, ByVal JsonObjCotacaoItem As String)
            Me.CalroliaApiEstoqueUpdateCotacaoItemAsync(key, NS, JsonObjCotacaoItem, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds the callback on first use and then starts the call with the same three-element
        ''' array as the blocking form.
        ''' </summary>
        Public Overloads Sub CalroliaApiEstoqueUpdateCotacaoItemAsync(ByVal key As String, ByVal NS As String, ByVal JsonObjCotacaoItem As String, ByVal userState As Object)
            If (Me.CalroliaApiEstoqueUpdateCotacaoItemOperationCompleted Is Nothing) Then
                Me.CalroliaApiEstoqueUpdateCotacaoItemOperationCompleted = AddressOf Me.OnCalroliaApiEstoqueUpdateCotacaoItemOperationCompleted
            End If
            Me.InvokeAsync("CalroliaApiEstoqueUpdateCotacaoItem", New Object() {key, NS, JsonObjCotacaoItem}, Me.CalroliaApiEstoqueUpdateCotacaoItemOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CalroliaApiEstoqueUpdateCotacaoItemCompleted only if a handler is attached.
        ''' Otherwise the result of the call is discarded.
        ''' </summary>
        Private Sub OnCalroliaApiEstoqueUpdateCotacaoItemOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiEstoqueUpdateCotacaoItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiEstoqueUpdateCotacaoItemCompleted(Me, New CalroliaApiEstoqueUpdateCotacaoItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' params is a single string element whose contents are passed through without any
        ''' interpretation here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/CalroliaApiEstoqueUpdateFornecedor", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiEstoqueUpdateFornecedor(ByVal key As String, ByVal NS As String, ByVal params As String) As ClasseResultado
            ' Same key-first, three-element shape as the two calls above. Only the operation name
            ' and the third value differ.
            Dim results() As Object = Me.Invoke("CalroliaApiEstoqueUpdateFornecedor", New Object() {key, NS, params})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Shortcut overload that passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub CalroliaApiEstoqueUpdateFornecedorAsync(ByVal key As String, ByVal NS As String, ByVal params As String)
            Me.CalroliaApiEstoqueUpdateFornecedorAsync(key, NS, params, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the callback on the first call. Later calls on the same client reuse the stored
        ''' delegate.
        ''' </summary>
        Public Overloads Sub CalroliaApiEstoqueUpdateFornecedorAsync(ByVal key As String, ByVal NS As String, ByVal params As String, ByVal userState As Object)
            If (Me.CalroliaApiEstoqueUpdateFornecedorOperationCompleted Is Nothing) Then
                Me.CalroliaApiEstoqueUpdateFornecedorOperationCompleted = AddressOf Me.OnCalroliaApiEstoqueUpdateFornecedorOperationCompleted
            End If
            Me.InvokeAsync("CalroliaApiEstoqueUpdateFornecedor", New Object() {key, NS, params}, Me.CalroliaApiEstoqueUpdateFornecedorOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the whole Results array. The completed-arguments type reads the ClasseResultado
        ''' from it.
        ''' </summary>
        Private Sub OnCalroliaApiEstoqueUpdateFornecedorOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiEstoqueUpdateFornecedorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiEstoqueUpdateFornecedorCompleted(Me, New CalroliaApiEstoqueUpdateFornecedorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' TimeOut is only an Integer element in the request. It does not change the client's own
        ''' Timeout property, which limits how long Invoke waits for the response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorGeralObterListaUsuarios", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorGeralObterListaUsuarios(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Six elements: 0 NS, 1 Usuario, 2 PWD, 3 Origem, 4 TipoResultado, 5 TimeOut. Swapping
            ' the two Integer slots would still compile and serialize, but the server would read
            ' each value as the other.
            Dim results() As Object = Me.Invoke("ConsumidorGeralObterListaUsuarios", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Shortcut overload that passes Nothing as the token.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterListaUsuariosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorGeralObterListaUsuariosAsync(NS, Usuario, PWD, Origem, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Uses the same six-element array as the blocking form, so the asynchronous request
        ''' matches it field for field.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterListaUsuariosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorGeralObterListaUsuariosOperationCompleted Is Nothing) Then
                Me.ConsumidorGeralObterListaUsuariosOperationCompleted = AddressOf Me.OnConsumidorGeralObterListaUsuariosOperationCompleted
            End If
            Me.InvokeAsync("ConsumidorGeralObterListaUsuarios", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut}, Me.ConsumidorGeralObterListaUsuariosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Error and cancellation reach the handler here rather than being thrown, matching the
        ''' other handlers in this class.
        ''' </summary>
        Private Sub OnConsumidorGeralObterListaUsuariosOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorGeralObterListaUsuariosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorGeralObterListaUsuariosCompleted(Me, New ConsumidorGeralObterListaUsuariosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Extends the six-parameter form with Campos, a string, and Opcoes, an Integer, inserted
        ''' after Origem.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorGeralObterListaUsuariosEx", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorGeralObterListaUsuariosEx(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Campos As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Eight elements. Campos at index 4 and Opcoes at index 5 push TipoResultado to 6 and
            ' TimeOut to 7, so an insertion in the wrong place would shift every later value
            ' without any error.
            Dim results() As Object = Me.Invoke("ConsumidorGeralObterListaUsuariosEx", New Object() {NS, Usuario, PWD, Origem, Campos, Opcoes, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Shortcut overload that passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterListaUsuariosExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Campos As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorGeralObterListaUsuariosExAsync(NS, Usuario, PWD, Origem, Campos, Opcoes, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' The array must keep the eight-element order used by the blocking Ex call.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterListaUsuariosExAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Campos As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorGeralObterListaUsuariosExOperationCompleted Is Nothing) Then
                Me.ConsumidorGeralObterListaUsuariosExOperationCompleted = AddressOf Me.OnConsumidorGeralObterListaUsuariosExOperationCompleted
            End If
            Me.InvokeAsync("ConsumidorGeralObterListaUsuariosEx", New Object() {NS, Usuario, PWD, Origem, Campos, Opcoes, TipoResultado, TimeOut}, Me.ConsumidorGeralObterListaUsuariosExOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises the Ex-specific Completed event. Subscribers to the non-Ex
        ''' ConsumidorGeralObterListaUsuariosCompleted event are not notified.
        ''' </summary>
        Private Sub OnConsumidorGeralObterListaUsuariosExOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorGeralObterListaUsuariosExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorGeralObterListaUsuariosExCompleted(Me, New ConsumidorGeralObterListaUsuariosExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uses the same six-parameter signature as ConsumidorGeralObterListaUsuarios. Only the
        ''' action and the operation name differ.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorGeralObterListaUsuariosAtivos", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorGeralObterListaUsuariosAtivos(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' The array layout is identical to ConsumidorGeralObterListaUsuarios. To copy this
            ' block for a new operation, change the name in the attribute, in Invoke, in
            ' InvokeAsync and in the handler.
            Dim results() As Object = Me.Invoke("ConsumidorGeralObterListaUsuariosAtivos", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Shortcut overload that passes Nothing as the token.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterListaUsuariosAtivosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorGeralObterListaUsuariosAtivosAsync(NS, Usuario, PWD, Origem, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' The asynchronous form sends the same six values in the same order as the blocking one.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterListaUsuariosAtivosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorGeralObterListaUsuariosAtivosOperationCompleted Is Nothing) Then
                Me.ConsumidorGeralObterListaUsuariosAtivosOperationCompleted = AddressOf Me.OnConsumidorGeralObterListaUsuariosAtivosOperationCompleted
            End If
            Me.InvokeAsync("ConsumidorGeralObterListaUsuariosAtivos", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut}, Me.ConsumidorGeralObterListaUsuariosAtivosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ConsumidorGeralObterListaUsuariosAtivosCompleted only when it is subscribed.
        ''' </summary>
        Private Sub OnConsumidorGeralObterListaUsuariosAtivosOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorGeralObterListaUsuariosAtivosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorGeralObterListaUsuariosAtivosCompleted(Me, New ConsumidorGeralObterListaUsuariosAtivosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uses the same NS, Usuario, PWD, Origem, TipoResultado, TimeOut shape. Which record is
        ''' returned is decided by the service, since no identifier beyond these values is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorGeralObterDetalheUsuario", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorGeralObterDetalheUsuario(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Six elements in declared order. The result is read from results(0) as a
            ' ClasseResultado.
            Dim results() As Object = Me.Invoke("ConsumidorGeralObterDetalheUsuario", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Shortcut overload that passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterDetalheUsuarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorGeralObterDetalheUsuarioAsync(NS, Usuario, PWD, Origem, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds the callback once and then starts the call with the six-element array.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterDetalheUsuarioAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorGeralObterDetalheUsuarioOperationCompleted Is Nothing) Then
                Me.ConsumidorGeralObterDetalheUsuarioOperationCompleted = AddressOf Me.OnConsumidorGeralObterDetalheUsuarioOperationCompleted
            End If
            Me.InvokeAsync("ConsumidorGeralObterDetalheUsuario", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut}, Me.ConsumidorGeralObterDetalheUsuarioOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards Results, Error, Cancelled and UserState to the Detalhe-specific event
        ''' arguments.
        ''' </summary>
        Private Sub OnConsumidorGeralObterDetalheUsuarioOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorGeralObterDetalheUsuarioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorGeralObterDetalheUsuarioCompleted(Me, New ConsumidorGeralObterDetalheUsuarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uses the same six-parameter request shape as the other ConsumidorGeral list calls.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorGeralObterListaMedicos", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorGeralObterListaMedicos(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Six elements with TipoResultado at index 4 and TimeOut at index 5, as in
            ' ConsumidorGeralObterListaUsuarios.
            Dim results() As Object = Me.Invoke("ConsumidorGeralObterListaMedicos", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Shortcut overload that passes Nothing as the token.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterListaMedicosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorGeralObterListaMedicosAsync(NS, Usuario, PWD, Origem, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates the ListaMedicos callback on first use and then starts the call.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterListaMedicosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorGeralObterListaMedicosOperationCompleted Is Nothing) Then
                Me.ConsumidorGeralObterListaMedicosOperationCompleted = AddressOf Me.OnConsumidorGeralObterListaMedicosOperationCompleted
            End If
            Me.InvokeAsync("ConsumidorGeralObterListaMedicos", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut}, Me.ConsumidorGeralObterListaMedicosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Nothing is built or raised when ConsumidorGeralObterListaMedicosCompleted has no
        ''' subscribers.
        ''' </summary>
        Private Sub OnConsumidorGeralObterListaMedicosOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorGeralObterListaMedicosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorGeralObterListaMedicosCompleted(Me, New ConsumidorGeralObterListaMedicosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uses the same six-parameter shape. Only the operation name and the SOAPAction change.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorGeralObterListaConvenios", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorGeralObterListaConvenios(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Six elements in declared order. The reply is a ClasseResultado taken from the first
            ' slot.
            Dim results() As Object = Me.Invoke("ConsumidorGeralObterListaConvenios", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Shortcut overload that passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterListaConveniosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorGeralObterListaConveniosAsync(NS, Usuario, PWD, Origem, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' The array must match the blocking ConsumidorGeralObterListaConvenios element for
        ''' element.
        ''' </summary>
        Public Overloads Sub ConsumidorGeralObterListaConveniosAsync(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorGeralObterListaConveniosOperationCompleted Is Nothing) Then
                Me.ConsumidorGeralObterListaConveniosOperationCompleted = AddressOf Me.OnConsumidorGeralObterListaConveniosOperationCompleted
            End If
            Me.InvokeAsync("ConsumidorGeralObterListaConvenios", New Object() {NS, Usuario, PWD, Origem, TipoResultado, TimeOut}, Me.ConsumidorGeralObterListaConveniosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises the Convenios-specific event with the forwarded results and status.
        ''' </summary>
        Private Sub OnConsumidorGeralObterListaConveniosOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorGeralObterListaConveniosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorGeralObterListaConveniosCompleted(Me, New ConsumidorGeralObterListaConveniosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Adds Opcoes, an Integer, after Origem, giving seven parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.calrolia.com.br/ConsumidorMensagemObterMensagens", RequestNamespace:="http://www.calrolia.com.br/", ResponseNamespace:="http://www.calrolia.com.br/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorMensagemObterMensagens(ByVal NS As String, ByVal Usuario As String, ByVal PWD As String, ByVal Origem As String, ByVal Opcoes As Integer, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Seven elements: 0 NS, 1 Usuario, 2 PWD, 3 Origem, 4 Opcoes, 5 TipoResultado, 6
            ' TimeOut. Opcoes, TipoResultado and TimeOut are all Integer, so a misordering among
            ' them would go unnoticed until the server misreads them.
            Dim results() As Object = Me.Invoke("ConsumidorMensagemObterMensagens", New Object() {NS, Usuario, PWD, Origem, Opcoes, TipoResultado, TimeOut})
            ' Blocks like the other Invoke calls. A fault is thrown, and a successful reply is
            ' returned as the ClasseResultado in the first slot.
            Return CType(results(0),ClasseResultado)
        End Function
        
    End Class
    
End Namespace
