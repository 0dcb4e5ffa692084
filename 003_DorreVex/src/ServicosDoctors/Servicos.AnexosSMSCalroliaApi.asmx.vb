' Client-side SOAP proxy methods of the Servicos class that call attachment, SMS-queue and
' scheduling operations on a remote web service through the SoapHttpClientProtocol base. Each
' operation follows one pattern. A blocking function passes its arguments, in declaration order,
' to the inherited Invoke and casts the first returned element. A pair of Async overloads starts
' the same call through InvokeAsync. A private completion handler turns the framework's
' InvokeCompletedEventArgs into the operation's own Completed event. The only state these methods
' share is the per-operation SendOrPostCallback fields, filled lazily on the first async call, and
' the event backing fields. A caller must subscribe to the matching Completed event before
' starting an async call, otherwise the outcome, errors included, is dropped.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ServicosDoctors
    
    Partial Public Class Servicos
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for the SalvarArquivoAnexo operation. InvokeAsync calls it once the
        ''' response, a SOAP fault or a cancellation arrives. The framework posts it through an
        ''' AsyncOperation, so it runs on the synchronization context that was current when the call
        ''' started, such as the UI thread of a Windows Forms caller.
        ''' </summary>
        Private Sub OnConsumidorAnexosSalvarArquivoAnexoOperationCompleted(ByVal arg As Object)
            ' ConsumidorAnexosSalvarArquivoAnexoCompletedEvent is the hidden delegate field VB
            ' keeps behind the event. With no subscribers it is Nothing, and the whole outcome,
            ' including any exception held in invokeArgs.Error, is discarded silently.
            If (Not (Me.ConsumidorAnexosSalvarArquivoAnexoCompletedEvent) Is Nothing) Then
                ' The framework hands this callback an InvokeCompletedEventArgs boxed as Object,
                ' so the cast succeeds for calls arriving through InvokeAsync. Calling the handler
                ' directly with any other object would throw InvalidCastException.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array, the Error, the Cancelled flag and the caller's userState
                ' are passed to the operation-specific args. Subscribers should test Error and
                ' Cancelled before reading any result, because a failed or cancelled call carries
                ' no usable reply.
                RaiseEvent ConsumidorAnexosSalvarArquivoAnexoCompleted(Me, New ConsumidorAnexosSalvarArquivoAnexoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binds the call to document/literal SOAP with wrapped parameters. The request body is one
        ''' element named after the operation in the request namespace, with one child element per
        ''' parameter, named exactly as the VB parameter. Renaming a parameter therefore changes the
        ''' XML the service receives. The first string is sent as the SOAPAction header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorAnexosObterCodigoPDFCriado", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAnexosObterCodigoPDFCriado(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodigoTemporario As String, ByVal ExtraInfos As String) As ClasseResultado
            ' Invoke serializes this array against the signature of the method named by the
            ' string, posts it and blocks until the reply or the inherited Timeout. A SOAP fault
            ' is thrown as SoapException and transport failures as WebException. Six values here
            ' match six parameters, so adding or reordering a parameter needs the same change in
            ' this array and in the async starter.
            Dim results() As Object = Me.Invoke("ConsumidorAnexosObterCodigoPDFCriado", New Object() {ApiKeyV2, NS, Usuario, Origem, CodigoTemporario, ExtraInfos})
            ' results(0) is the deserialized return element, already built as ClasseResultado by
            ' the XmlSerializer, so the cast does not convert anything. A nil return element
            ' leaves Nothing here, which callers should allow for.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Overload without userState. It forwards Nothing, so several of these calls may be
        ''' pending at once, but their completions cannot be told apart by UserState.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosObterCodigoPDFCriadoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodigoTemporario As String, ByVal ExtraInfos As String)
            Me.ConsumidorAnexosObterCodigoPDFCriadoAsync(ApiKeyV2, NS, Usuario, Origem, CodigoTemporario, ExtraInfos, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the call without blocking. userState comes back unchanged as UserState in the
        ''' Completed event, so the caller can match a reply to its request. The framework rejects
        ''' with an exception a second pending call that reuses a non-Nothing userState still in
        ''' flight.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosObterCodigoPDFCriadoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal CodigoTemporario As String, ByVal ExtraInfos As String, ByVal userState As Object)
            ' The callback delegate is created on the first async call and kept in this field.
            ' Every later async call to this operation reuses the same delegate.
            If (Me.ConsumidorAnexosObterCodigoPDFCriadoOperationCompleted Is Nothing) Then
                Me.ConsumidorAnexosObterCodigoPDFCriadoOperationCompleted = AddressOf Me.OnConsumidorAnexosObterCodigoPDFCriadoOperationCompleted
            End If
            ' Uses the same argument order as the blocking version and returns without waiting for
            ' the reply. The stored delegate is what routes the outcome to the handler below.
            Me.InvokeAsync("ConsumidorAnexosObterCodigoPDFCriado", New Object() {ApiKeyV2, NS, Usuario, Origem, CodigoTemporario, ExtraInfos}, Me.ConsumidorAnexosObterCodigoPDFCriadoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for ObterCodigoPDFCriado. It follows the same rule as the others: it
        ''' only raises the event when at least one handler is attached, otherwise the reply is
        ''' lost.
        ''' </summary>
        Private Sub OnConsumidorAnexosObterCodigoPDFCriadoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorAnexosObterCodigoPDFCriadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args wrap the same Results, Error, Cancelled and UserState values the
                ' framework produced for this one call.
                RaiseEvent ConsumidorAnexosObterCodigoPDFCriadoCompleted(Me, New ConsumidorAnexosObterCodigoPDFCriadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' USUARIO is upper case here, while other Consumidor operations use Usuario. XML element
        ''' names are case-sensitive and come from the parameter name, so the casing written here is
        ''' the casing sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorAnexosUpdateAnexo", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAnexosUpdateAnexo(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal USUARIO As String, ByVal Params As String, ByVal Origem As String, ByVal OrmAnexoJson As String, ByVal ExtraInfos As String) As ClasseResultado
            ' Seven values in declaration order. Params and OrmAnexoJson travel as plain XML
            ' string content, so the serializer escapes any JSON text as characters and nothing
            ' here parses or validates it.
            Dim results() As Object = Me.Invoke("ConsumidorAnexosUpdateAnexo", New Object() {ApiKeyV2, NS, USUARIO, Params, Origem, OrmAnexoJson, ExtraInfos})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Starts the update with a Nothing userState. Pending updates started this way are
        ''' indistinguishable in their Completed events.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosUpdateAnexoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal USUARIO As String, ByVal Params As String, ByVal Origem As String, ByVal OrmAnexoJson As String, ByVal ExtraInfos As String)
            Me.ConsumidorAnexosUpdateAnexoAsync(ApiKeyV2, NS, USUARIO, Params, Origem, OrmAnexoJson, ExtraInfos, Nothing)
        End Sub
        
        ''' <summary>
        ''' Eight parameters: the seven operation arguments plus userState, which is not sent to the
        ''' service and only comes back in the completion args.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosUpdateAnexoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal USUARIO As String, ByVal Params As String, ByVal Origem As String, ByVal OrmAnexoJson As String, ByVal ExtraInfos As String, ByVal userState As Object)
            ' Lazy creation of the shared callback for UpdateAnexo. It happens once per proxy
            ' instance, on the first async update.
            If (Me.ConsumidorAnexosUpdateAnexoOperationCompleted Is Nothing) Then
                Me.ConsumidorAnexosUpdateAnexoOperationCompleted = AddressOf Me.OnConsumidorAnexosUpdateAnexoOperationCompleted
            End If
            ' The argument array here must stay identical in order to the one in the blocking
            ' ConsumidorAnexosUpdateAnexo, because both are serialized against that method's
            ' signature.
            Me.InvokeAsync("ConsumidorAnexosUpdateAnexo", New Object() {ApiKeyV2, NS, USUARIO, Params, Origem, OrmAnexoJson, ExtraInfos}, Me.ConsumidorAnexosUpdateAnexoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when an async update finishes. Without a subscriber to
        ''' ConsumidorAnexosUpdateAnexoCompleted, even a SoapException from the service goes
        ''' unnoticed.
        ''' </summary>
        Private Sub OnConsumidorAnexosUpdateAnexoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorAnexosUpdateAnexoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorAnexosUpdateAnexoCompleted(Me, New ConsumidorAnexosUpdateAnexoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The Arquivo parameter carries an XmlElement attribute with DataType base64Binary. The
        ''' file bytes are therefore written as base64 text inside the Arquivo element instead of as
        ''' a sequence of byte elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorAnexosSalvarArquivoAnexoEx", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAnexosSalvarArquivoAnexoEx(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal OrmAnexoJson As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Arquivo() As Byte, ByVal ExtraInfos As String) As ClasseResultado
            ' Arquivo enters the array as the byte array itself and the serializer base64-encodes
            ' it. A 1,000-byte file becomes ceil(1000/3)*4 = 1,336 characters in the envelope, and
            ' the whole file stays in memory for the duration of the call.
            Dim results() As Object = Me.Invoke("ConsumidorAnexosSalvarArquivoAnexoEx", New Object() {ApiKeyV2, NS, Usuario, Origem, OrmAnexoJson, Arquivo, ExtraInfos})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' These async overloads carry no attribute on Arquivo. InvokeAsync finds its serialization
        ''' rules by the operation name string, which resolves to the attributed blocking method, so
        ''' the bytes still go out as base64.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosSalvarArquivoAnexoExAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal OrmAnexoJson As String, ByVal Arquivo() As Byte, ByVal ExtraInfos As String)
            Me.ConsumidorAnexosSalvarArquivoAnexoExAsync(ApiKeyV2, NS, Usuario, Origem, OrmAnexoJson, Arquivo, ExtraInfos, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState overload for the Ex upload. Large files make these calls long-running, and
        ''' a distinct userState per upload lets the caller tell which one finished.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosSalvarArquivoAnexoExAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal OrmAnexoJson As String, ByVal Arquivo() As Byte, ByVal ExtraInfos As String, ByVal userState As Object)
            If (Me.ConsumidorAnexosSalvarArquivoAnexoExOperationCompleted Is Nothing) Then
                Me.ConsumidorAnexosSalvarArquivoAnexoExOperationCompleted = AddressOf Me.OnConsumidorAnexosSalvarArquivoAnexoExOperationCompleted
            End If
            ' Seven operation arguments, with Arquivo in sixth place as in the blocking version.
            ' Moving it would send the bytes under the wrong element.
            Me.InvokeAsync("ConsumidorAnexosSalvarArquivoAnexoEx", New Object() {ApiKeyV2, NS, Usuario, Origem, OrmAnexoJson, Arquivo, ExtraInfos}, Me.ConsumidorAnexosSalvarArquivoAnexoExOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for SalvarArquivoAnexoEx. Same forwarding rule: the event is raised
        ''' only when a handler is attached.
        ''' </summary>
        Private Sub OnConsumidorAnexosSalvarArquivoAnexoExOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorAnexosSalvarArquivoAnexoExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorAnexosSalvarArquivoAnexoExCompleted(Me, New ConsumidorAnexosSalvarArquivoAnexoExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DataIncial and DataFinal are strings, not Date values, so this proxy does no date
        ''' formatting and the caller's text goes out as written. The element names keep the
        ''' spellings DataIncial and ByFiterData because both are wire names.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorAnexosObterAnexosByFiterData", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAnexosObterAnexosByFiterData(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal DataIncial As String, ByVal DataFinal As String, ByVal CodigoPaciente As String, ByVal ExtraInfos As String) As ClasseResultado
            ' Eight values, in the order ApiKeyV2, NS, Usuario, Origem, DataIncial, DataFinal,
            ' CodigoPaciente, ExtraInfos. Swapping the two date strings would compile and be sent
            ' without complaint, since both are String.
            Dim results() As Object = Me.Invoke("ConsumidorAnexosObterAnexosByFiterData", New Object() {ApiKeyV2, NS, Usuario, Origem, DataIncial, DataFinal, CodigoPaciente, ExtraInfos})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState to the nine-parameter overload below.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosObterAnexosByFiterDataAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal DataIncial As String, ByVal DataFinal As String, ByVal CodigoPaciente As String, ByVal ExtraInfos As String)
            Me.ConsumidorAnexosObterAnexosByFiterDataAsync(ApiKeyV2, NS, Usuario, Origem, DataIncial, DataFinal, CodigoPaciente, ExtraInfos, Nothing)
        End Sub
        
        ''' <summary>
        ''' The filter values are held in the argument array until the request is serialized on the
        ''' async path. The reply arrives only through
        ''' ConsumidorAnexosObterAnexosByFiterDataCompleted.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosObterAnexosByFiterDataAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal DataIncial As String, ByVal DataFinal As String, ByVal CodigoPaciente As String, ByVal ExtraInfos As String, ByVal userState As Object)
            If (Me.ConsumidorAnexosObterAnexosByFiterDataOperationCompleted Is Nothing) Then
                Me.ConsumidorAnexosObterAnexosByFiterDataOperationCompleted = AddressOf Me.OnConsumidorAnexosObterAnexosByFiterDataOperationCompleted
            End If
            ' Same order as the blocking call. A mismatch between the two arrays would make the
            ' sync and async paths send different XML for the same arguments.
            Me.InvokeAsync("ConsumidorAnexosObterAnexosByFiterData", New Object() {ApiKeyV2, NS, Usuario, Origem, DataIncial, DataFinal, CodigoPaciente, ExtraInfos}, Me.ConsumidorAnexosObterAnexosByFiterDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for ObterAnexosByFiterData. It forwards only when the event has
        ''' subscribers.
        ''' </summary>
        Private Sub OnConsumidorAnexosObterAnexosByFiterDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorAnexosObterAnexosByFiterDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorAnexosObterAnexosByFiterDataCompleted(Me, New ConsumidorAnexosObterAnexosByFiterDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' TipoResultado and TimeOut are Integer values written as XML int text, so 30 becomes the
        ''' element content 30. TimeOut is just a value sent to the service. It does not change the
        ''' proxy's own Timeout property inherited from WebClientProtocol, which still governs how
        ''' long Invoke waits.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/ConsumidorSMSColocarSMSFilaPendentes", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorSMSColocarSMSFilaPendentes(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ormSMSJson As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Eight values, with the two Integers boxed into the Object array. Passing 0 still
            ' sends an element containing 0, since an Integer cannot be left out the way a
            ' reference can.
            Dim results() As Object = Me.Invoke("ConsumidorSMSColocarSMSFilaPendentes", New Object() {ApiKeyV2, NS, Usuario, Origem, ormSMSJson, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Starts the SMS queue call with a Nothing userState.
        ''' </summary>
        Public Overloads Sub ConsumidorSMSColocarSMSFilaPendentesAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ormSMSJson As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorSMSColocarSMSFilaPendentesAsync(ApiKeyV2, NS, Usuario, Origem, ormSMSJson, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState overload. When several SMS batches are queued at once, giving each a
        ''' different userState is how their completions are matched.
        ''' </summary>
        Public Overloads Sub ConsumidorSMSColocarSMSFilaPendentesAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ormSMSJson As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorSMSColocarSMSFilaPendentesOperationCompleted Is Nothing) Then
                Me.ConsumidorSMSColocarSMSFilaPendentesOperationCompleted = AddressOf Me.OnConsumidorSMSColocarSMSFilaPendentesOperationCompleted
            End If
            ' Uses the same argument order as ConsumidorSMSColocarSMSFilaPendentes, TipoResultado
            ' and TimeOut included.
            Me.InvokeAsync("ConsumidorSMSColocarSMSFilaPendentes", New Object() {ApiKeyV2, NS, Usuario, Origem, ormSMSJson, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorSMSColocarSMSFilaPendentesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for ColocarSMSFilaPendentes. It forwards to the typed event when
        ''' someone is listening.
        ''' </summary>
        Private Sub OnConsumidorSMSColocarSMSFilaPendentesOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorSMSColocarSMSFilaPendentesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsumidorSMSColocarSMSFilaPendentesCompleted(Me, New ConsumidorSMSColocarSMSFilaPendentesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The scheduling operations take key as their first argument instead of ApiKeyV2 and have
        ''' no Usuario or Origem. The names key and NSCliente become the element names in the
        ''' wrapped request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/CalroliaApiAgOnlineGetDadosCliente", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiAgOnlineGetDadosCliente(ByVal key As String, ByVal NSCliente As String) As ClasseResultado
            ' Two values, key then NSCliente.
            Dim results() As Object = Me.Invoke("CalroliaApiAgOnlineGetDadosCliente", New Object() {key, NSCliente})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineGetDadosClienteAsync(ByVal key As String, ByVal NSCliente As String)
            Me.CalroliaApiAgOnlineGetDadosClienteAsync(key, NSCliente, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the GetDadosCliente call without blocking. Its result reaches the caller only
        ''' through the CalroliaApiAgOnlineGetDadosClienteCompleted event.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineGetDadosClienteAsync(ByVal key As String, ByVal NSCliente As String, ByVal userState As Object)
            If (Me.CalroliaApiAgOnlineGetDadosClienteOperationCompleted Is Nothing) Then
                Me.CalroliaApiAgOnlineGetDadosClienteOperationCompleted = AddressOf Me.OnCalroliaApiAgOnlineGetDadosClienteOperationCompleted
            End If
            ' Same two-value array as the blocking call, plus the stored callback and the caller's
            ' userState.
            Me.InvokeAsync("CalroliaApiAgOnlineGetDadosCliente", New Object() {key, NSCliente}, Me.CalroliaApiAgOnlineGetDadosClienteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for GetDadosCliente. Same subscriber check as the other handlers.
        ''' </summary>
        Private Sub OnCalroliaApiAgOnlineGetDadosClienteOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiAgOnlineGetDadosClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiAgOnlineGetDadosClienteCompleted(Me, New CalroliaApiAgOnlineGetDadosClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the operations above, this one returns String instead of ClasseResultado, as do
        ''' GetByFilters, GetAgendasByNS and GetByCbo. Whatever structure the text holds is left to
        ''' the caller to parse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/CalroliaApiAgOnlineGetTodasAgendas", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiAgOnlineGetTodasAgendas(ByVal key As String) As String
            ' Single-element argument array, since the operation takes only key.
            Dim results() As Object = Me.Invoke("CalroliaApiAgOnlineGetTodasAgendas", New Object() {key})
            ' CType to String does no conversion here because the serializer already produced a
            ' String. A nil return element leaves Nothing, so callers should test for it before
            ' using the text.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CalroliaApiAgOnlineGetTodasAgendasAsync(ByVal key As String)
            Me.CalroliaApiAgOnlineGetTodasAgendasAsync(key, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState overload. No other input is needed besides key.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineGetTodasAgendasAsync(ByVal key As String, ByVal userState As Object)
            If (Me.CalroliaApiAgOnlineGetTodasAgendasOperationCompleted Is Nothing) Then
                Me.CalroliaApiAgOnlineGetTodasAgendasOperationCompleted = AddressOf Me.OnCalroliaApiAgOnlineGetTodasAgendasOperationCompleted
            End If
            ' The callback field is filled lazily above, so this line always passes a non-Nothing
            ' delegate.
            Me.InvokeAsync("CalroliaApiAgOnlineGetTodasAgendas", New Object() {key}, Me.CalroliaApiAgOnlineGetTodasAgendasOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for GetTodasAgendas. The typed args carry the raw Results array in
        ''' which the string reply sits.
        ''' </summary>
        Private Sub OnCalroliaApiAgOnlineGetTodasAgendasOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiAgOnlineGetTodasAgendasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiAgOnlineGetTodasAgendasCompleted(Me, New CalroliaApiAgOnlineGetTodasAgendasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' NomesAgendas is a single string. If several names are passed, any separator between them
        ''' is part of the text the caller builds, because this method does no splitting or
        ''' encoding.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/CalroliaApiAgOnlineGetAgendaEspecifica", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiAgOnlineGetAgendaEspecifica(ByVal key As String, ByVal NS As String, ByVal NomesAgendas As String) As ClasseResultado
            ' Three values in the order key, NS, NomesAgendas.
            Dim results() As Object = Me.Invoke("CalroliaApiAgOnlineGetAgendaEspecifica", New Object() {key, NS, NomesAgendas})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub CalroliaApiAgOnlineGetAgendaEspecificaAsync(ByVal key As String, ByVal NS As String, ByVal NomesAgendas As String)
            Me.CalroliaApiAgOnlineGetAgendaEspecificaAsync(key, NS, NomesAgendas, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts GetAgendaEspecifica without blocking. The reply comes back as a ClasseResultado
        ''' inside the completion args.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineGetAgendaEspecificaAsync(ByVal key As String, ByVal NS As String, ByVal NomesAgendas As String, ByVal userState As Object)
            If (Me.CalroliaApiAgOnlineGetAgendaEspecificaOperationCompleted Is Nothing) Then
                Me.CalroliaApiAgOnlineGetAgendaEspecificaOperationCompleted = AddressOf Me.OnCalroliaApiAgOnlineGetAgendaEspecificaOperationCompleted
            End If
            ' Same order as the blocking version.
            Me.InvokeAsync("CalroliaApiAgOnlineGetAgendaEspecifica", New Object() {key, NS, NomesAgendas}, Me.CalroliaApiAgOnlineGetAgendaEspecificaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for GetAgendaEspecifica. It forwards only when the event is
        ''' subscribed.
        ''' </summary>
        Private Sub OnCalroliaApiAgOnlineGetAgendaEspecificaOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiAgOnlineGetAgendaEspecificaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiAgOnlineGetAgendaEspecificaCompleted(Me, New CalroliaApiAgOnlineGetAgendaEspecificaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' CodObsGeral and TipoTexto are Integer, so each is always present in the request as an
        ''' int element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/CalroliaApiGetObsGeral", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiGetObsGeral(ByVal key As String, ByVal NS As String, ByVal CodObsGeral As Integer, ByVal TipoTexto As Integer) As ClasseResultado
            ' Four values: key, NS, then the two Integers boxed in declaration order.
            Dim results() As Object = Me.Invoke("CalroliaApiGetObsGeral", New Object() {key, NS, CodObsGeral, TipoTexto})
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub CalroliaApiGetObsGeralAsync(ByVal key As String, ByVal NS As String, ByVal CodObsGeral As Integer, ByVal TipoTexto As Integer)
            Me.CalroliaApiGetObsGeralAsync(key, NS, CodObsGeral, TipoTexto, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState overload. The two Integer codes are boxed into the argument array when it
        ''' is built.
        ''' </summary>
        Public Overloads Sub CalroliaApiGetObsGeralAsync(ByVal key As String, ByVal NS As String, ByVal CodObsGeral As Integer, ByVal TipoTexto As Integer, ByVal userState As Object)
            If (Me.CalroliaApiGetObsGeralOperationCompleted Is Nothing) Then
                Me.CalroliaApiGetObsGeralOperationCompleted = AddressOf Me.OnCalroliaApiGetObsGeralOperationCompleted
            End If
            ' The argument order must match CalroliaApiGetObsGeral, because InvokeAsync serializes
            ' against that method's signature.
            Me.InvokeAsync("CalroliaApiGetObsGeral", New Object() {key, NS, CodObsGeral, TipoTexto}, Me.CalroliaApiGetObsGeralOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for GetObsGeral, with the usual subscriber check.
        ''' </summary>
        Private Sub OnCalroliaApiGetObsGeralOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiGetObsGeralCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiGetObsGeralCompleted(Me, New CalroliaApiGetObsGeralCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DataAPartirDe is a Date and goes out as an xs:dateTime value, time of day included.
        ''' CodCBO, CodUF and CodConvenio go out as int elements. The reply is a raw String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/CalroliaApiAgOnlineGetByFilters", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiAgOnlineGetByFilters(ByVal key As String, ByVal NS As String, ByVal CodCBO As Integer, ByVal CodUF As Integer, ByVal CodConvenio As Integer, ByVal DataAPartirDe As Date) As String
            ' Six values in declaration order. The three Integer codes sit between NS and the
            ' date, and reordering them would silently send each code under another element name.
            Dim results() As Object = Me.Invoke("CalroliaApiAgOnlineGetByFilters", New Object() {key, NS, CodCBO, CodUF, CodConvenio, DataAPartirDe})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CalroliaApiAgOnlineGetByFiltersAsync(ByVal key As String, ByVal NS As String, ByVal CodCBO As Integer, ByVal CodUF As Integer, ByVal CodConvenio As Integer, ByVal DataAPartirDe As Date)
            Me.CalroliaApiAgOnlineGetByFiltersAsync(key, NS, CodCBO, CodUF, CodConvenio, DataAPartirDe, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState overload for the filtered search. Because the reply is a plain string, the
        ''' userState is the only handle for telling concurrent searches apart.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineGetByFiltersAsync(ByVal key As String, ByVal NS As String, ByVal CodCBO As Integer, ByVal CodUF As Integer, ByVal CodConvenio As Integer, ByVal DataAPartirDe As Date, ByVal userState As Object)
            If (Me.CalroliaApiAgOnlineGetByFiltersOperationCompleted Is Nothing) Then
                Me.CalroliaApiAgOnlineGetByFiltersOperationCompleted = AddressOf Me.OnCalroliaApiAgOnlineGetByFiltersOperationCompleted
            End If
            ' Same six-value array as the blocking call.
            Me.InvokeAsync("CalroliaApiAgOnlineGetByFilters", New Object() {key, NS, CodCBO, CodUF, CodConvenio, DataAPartirDe}, Me.CalroliaApiAgOnlineGetByFiltersOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for GetByFilters. It forwards to the event only when subscribed.
        ''' </summary>
        Private Sub OnCalroliaApiAgOnlineGetByFiltersOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiAgOnlineGetByFiltersCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiAgOnlineGetByFiltersCompleted(Me, New CalroliaApiAgOnlineGetByFiltersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The parameter is ns in lower case here, while other operations use NS. The element name
        ''' follows the parameter name, so the casing must be kept as written for each method.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/CalroliaApiAgOnlineGetAgendasByNS", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiAgOnlineGetAgendasByNS(ByVal key As String, ByVal ns As String) As String
            ' Two values, key then ns. The String return is taken from results(0) below.
            Dim results() As Object = Me.Invoke("CalroliaApiAgOnlineGetAgendasByNS", New Object() {key, ns})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CalroliaApiAgOnlineGetAgendasByNSAsync(ByVal key As String, ByVal ns As String)
            Me.CalroliaApiAgOnlineGetAgendasByNSAsync(key, ns, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts GetAgendasByNS without blocking. The string reply is delivered only through
        ''' CalroliaApiAgOnlineGetAgendasByNSCompleted.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineGetAgendasByNSAsync(ByVal key As String, ByVal ns As String, ByVal userState As Object)
            If (Me.CalroliaApiAgOnlineGetAgendasByNSOperationCompleted Is Nothing) Then
                Me.CalroliaApiAgOnlineGetAgendasByNSOperationCompleted = AddressOf Me.OnCalroliaApiAgOnlineGetAgendasByNSOperationCompleted
            End If
            ' Same order as CalroliaApiAgOnlineGetAgendasByNS.
            Me.InvokeAsync("CalroliaApiAgOnlineGetAgendasByNS", New Object() {key, ns}, Me.CalroliaApiAgOnlineGetAgendasByNSOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for GetAgendasByNS, with the same subscriber check.
        ''' </summary>
        Private Sub OnCalroliaApiAgOnlineGetAgendasByNSOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiAgOnlineGetAgendasByNSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiAgOnlineGetAgendasByNSCompleted(Me, New CalroliaApiAgOnlineGetAgendasByNSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Lookup by CodCBO alone with key, without NS or other filters. It returns the raw string
        ''' like the other String-returning scheduling calls.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.provedor.example/CalroliaApiAgOnlineGetByCbo", RequestNamespace:="http://www.provedor.example/", ResponseNamespace:="http://www.provedor.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalroliaApiAgOnlineGetByCbo(ByVal key As String, ByVal CodCBO As Integer) As String
            ' Two values: key, then CodCBO boxed as an Integer.
            Dim results() As Object = Me.Invoke("CalroliaApiAgOnlineGetByCbo", New Object() {key, CodCBO})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CalroliaApiAgOnlineGetByCboAsync(ByVal key As String, ByVal CodCBO As Integer)
            Me.CalroliaApiAgOnlineGetByCboAsync(key, CodCBO, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState overload for GetByCbo. Its callback field is created on first use, like
        ''' the others.
        ''' </summary>
        Public Overloads Sub CalroliaApiAgOnlineGetByCboAsync(ByVal key As String, ByVal CodCBO As Integer, ByVal userState As Object)
            If (Me.CalroliaApiAgOnlineGetByCboOperationCompleted Is Nothing) Then
                Me.CalroliaApiAgOnlineGetByCboOperationCompleted = AddressOf Me.OnCalroliaApiAgOnlineGetByCboOperationCompleted
            End If
            ' Same two-value array as the blocking call.
            Me.InvokeAsync("CalroliaApiAgOnlineGetByCbo", New Object() {key, CodCBO}, Me.CalroliaApiAgOnlineGetByCboOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for GetByCbo. It raises CalroliaApiAgOnlineGetByCboCompleted only
        ''' when a handler is attached.
        ''' </summary>
        Private Sub OnCalroliaApiAgOnlineGetByCboOperationCompleted(ByVal arg As Object)
            If (Not (Me.CalroliaApiAgOnlineGetByCboCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalroliaApiAgOnlineGetByCboCompleted(Me, New CalroliaApiAgOnlineGetByCboCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
