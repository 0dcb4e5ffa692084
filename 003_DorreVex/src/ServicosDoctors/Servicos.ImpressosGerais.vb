' Wraps a set of remote SOAP operations as methods of an HTTP SOAP client class, most of them
' offered both as a blocking call and as event-based asynchronous overloads. A blocking method
' packs its parameters, in declaration order, into an object array. It calls the inherited Invoke
' with the operation's name and casts element 0 of the reply to ClasseResultado. An asynchronous
' method lazily caches a completion delegate in a per-operation field and then calls InvokeAsync
' with the same name and array; when the request ends, the matching private
' On...OperationCompleted handler unwraps InvokeCompletedEventArgs and raises that operation's
' Completed event. The short async overloads only add Nothing as the caller state and forward to a
' longer overload. Option Strict Off lets narrowing conversions compile implicitly, yet each
' result here is still converted with an explicit CType.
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
        ''' Starts the request without blocking: the call returns at once, and the outcome arrives
        ''' later through the ConsumidorAnexosObterArquivoAnexoByIDCompleted event. userState is
        ''' echoed back in that event so a handler can match replies to calls made concurrently on
        ''' the same client.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosObterArquivoAnexoByIDAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoAnexo As Integer, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' The delegate is built only on the first asynchronous call and reused afterwards. The
            ' test is on the delegate field rather than on the event, so the callback is wired up
            ' even when no handler has been attached yet.
            If (Me.ConsumidorAnexosObterArquivoAnexoByIDOperationCompleted Is Nothing) Then
                Me.ConsumidorAnexosObterArquivoAnexoByIDOperationCompleted = AddressOf Me.OnConsumidorAnexosObterArquivoAnexoByIDOperationCompleted
            End If
            ' The eight values must stay in the order of the operation's parameters, because
            ' InvokeAsync maps the array by position onto the SOAP metadata found under this name;
            ' swapping Origem and ExtraInfos would send each value under the other element. The
            ' name string must match a method of this class that carries
            ' SoapDocumentMethodAttribute.
            Me.InvokeAsync("ConsumidorAnexosObterArquivoAnexoByID", New Object() {ApiKeyV2, NS, Usuario, CodigoAnexo, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorAnexosObterArquivoAnexoByIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when InvokeAsync finishes, whether the call succeeded, faulted or was cancelled.
        ''' arg is typed Object because it arrives through a SendOrPostCallback.
        ''' </summary>
        Private Sub OnConsumidorAnexosObterArquivoAnexoByIDOperationCompleted(ByVal arg As Object)
            ' Tests the event's hidden backing delegate so that no event-args object is built when
            ' nobody is listening; RaiseEvent with no handlers would do nothing anyway.
            If (Not (Me.ConsumidorAnexosObterArquivoAnexoByIDCompletedEvent) Is Nothing) Then
                ' The callback argument is the InvokeCompletedEventArgs produced by InvokeAsync;
                ' CType narrows it so that Results, Error, Cancelled and UserState can be read.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are copied through rather than thrown, so a handler has to
                ' inspect them before trusting the results array. UserState is the object passed
                ' to the Async call, or Nothing when the shorter overload was used.
                RaiseEvent ConsumidorAnexosObterArquivoAnexoByIDCompleted(Me, New ConsumidorAnexosObterArquivoAnexoByIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Document/literal, wrapped style: the request body is a single element named after the
        ''' operation in the given namespace, with one child element per parameter. The first string
        ''' is sent as the SOAPAction header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorAnexosObterCodigoAcesso", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorAnexosObterCodigoAcesso(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoPaciente As Integer, ByVal TipoImpresso As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Blocks the calling thread until the reply arrives, and a SOAP fault surfaces as an
            ' exception from Invoke instead of a returned value. The nine-element array mirrors
            ' the parameter list one to one; for example, CodigoPaciente = 42 travels as the
            ' fourth child element.
            Dim results() As Object = Me.Invoke("ConsumidorAnexosObterCodigoAcesso", New Object() {ApiKeyV2, NS, Usuario, CodigoPaciente, TipoImpresso, Origem, ExtraInfos, TipoResultado, TimeOut})
            ' Invoke puts the return value first, followed by any out parameters, so element 0 is
            ' the operation's result. CType lets Nothing through and throws InvalidCastException
            ' for an object of any other type.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Convenience overload for callers that have no state to correlate. Handlers will then see
        ''' UserState as Nothing for this call.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosObterCodigoAcessoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoPaciente As Integer, ByVal TipoImpresso As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorAnexosObterCodigoAcessoAsync(ApiKeyV2, NS, Usuario, CodigoPaciente, TipoImpresso, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same lazy-callback pattern as the other async methods, here with nine
        ''' values, TipoImpresso being the fifth.
        ''' </summary>
        Public Overloads Sub ConsumidorAnexosObterCodigoAcessoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoPaciente As Integer, ByVal TipoImpresso As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            ' Because AddressOf is assigned only once, every CodigoAcesso completion goes through
            ' the same private handler, no matter which caller started it.
            If (Me.ConsumidorAnexosObterCodigoAcessoOperationCompleted Is Nothing) Then
                Me.ConsumidorAnexosObterCodigoAcessoOperationCompleted = AddressOf Me.OnConsumidorAnexosObterCodigoAcessoOperationCompleted
            End If
            ' TimeOut is just another value in the SOAP body; it does not change the inherited
            ' Timeout property, which bounds the HTTP request itself.
            Me.InvokeAsync("ConsumidorAnexosObterCodigoAcesso", New Object() {ApiKeyV2, NS, Usuario, CodigoPaciente, TipoImpresso, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorAnexosObterCodigoAcessoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorAnexosObterCodigoAcessoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorAnexosObterCodigoAcessoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The sender is Me, so a single subscription on a shared client instance sees
                ' completions from every ConsumidorAnexosObterCodigoAcessoAsync call made on it.
                RaiseEvent ConsumidorAnexosObterCodigoAcessoCompleted(Me, New ConsumidorAnexosObterCodigoAcessoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes no record identifier. Besides ApiKeyV2, NS and Usuario, it sends only Origem,
        ''' ExtraInfos, TipoResultado and TimeOut, seven parameters in all.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorImpresosGeraisObterModeloAtestado", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorImpresosGeraisObterModeloAtestado(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Seven elements in declaration order. The SOAP mapping is keyed on the string name,
            ' so if the function is renamed this literal must change with it.
            Dim results() As Object = Me.Invoke("ConsumidorImpresosGeraisObterModeloAtestado", New Object() {ApiKeyV2, NS, Usuario, Origem, ExtraInfos, TipoResultado, TimeOut})
            ' Element 0 is the returned ClasseResultado; a reply that deserialises to Nothing
            ' comes back as Nothing, with no exception.
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Adds Nothing as userState and defers to the eight-argument overload below.
        ''' </summary>
        Public Overloads Sub ConsumidorImpresosGeraisObterModeloAtestadoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorImpresosGeraisObterModeloAtestadoAsync(ApiKeyV2, NS, Usuario, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same pattern as above, for the seven-parameter certificate-template operation.
        ''' </summary>
        Public Overloads Sub ConsumidorImpresosGeraisObterModeloAtestadoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorImpresosGeraisObterModeloAtestadoOperationCompleted Is Nothing) Then
                Me.ConsumidorImpresosGeraisObterModeloAtestadoOperationCompleted = AddressOf Me.OnConsumidorImpresosGeraisObterModeloAtestadoOperationCompleted
            End If
            ' The array here must list the same seven values, in the same order, as the blocking
            ' call at the top of this group; the two are maintained separately.
            Me.InvokeAsync("ConsumidorImpresosGeraisObterModeloAtestado", New Object() {ApiKeyV2, NS, Usuario, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorImpresosGeraisObterModeloAtestadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorImpresosGeraisObterModeloAtestadoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorImpresosGeraisObterModeloAtestadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are handed to the operation-specific
                ' event args in exactly the order received from the base class.
                RaiseEvent ConsumidorImpresosGeraisObterModeloAtestadoCompleted(Me, New ConsumidorImpresosGeraisObterModeloAtestadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' CodigoAtestado and CodigoPaciente are declared as String here, unlike the Integer
        ''' CodigoPaciente of ConsumidorAnexosObterCodigoAcesso, so the XML carries them as text
        ''' exactly as the caller gave them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorImpresosGeraisObterAtestado", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorImpresosGeraisObterAtestado(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoAtestado As String, ByVal CodigoPaciente As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Nine values; the two codes sit fourth and fifth, between Usuario and Origem.
            Dim results() As Object = Me.Invoke("ConsumidorImpresosGeraisObterAtestado", New Object() {ApiKeyV2, NS, Usuario, CodigoAtestado, CodigoPaciente, Origem, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Short form: the trailing Nothing becomes the userState of the full overload.
        ''' </summary>
        Public Overloads Sub ConsumidorImpresosGeraisObterAtestadoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoAtestado As String, ByVal CodigoPaciente As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorImpresosGeraisObterAtestadoAsync(ApiKeyV2, NS, Usuario, CodigoAtestado, CodigoPaciente, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorImpresosGeraisObterAtestadoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoAtestado As String, ByVal CodigoPaciente As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorImpresosGeraisObterAtestadoOperationCompleted Is Nothing) Then
                Me.ConsumidorImpresosGeraisObterAtestadoOperationCompleted = AddressOf Me.OnConsumidorImpresosGeraisObterAtestadoOperationCompleted
            End If
            ' Uses the same nine-value order as the blocking call, so the same request body is
            ' produced whichever way the operation is called.
            Me.InvokeAsync("ConsumidorImpresosGeraisObterAtestado", New Object() {ApiKeyV2, NS, Usuario, CodigoAtestado, CodigoPaciente, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorImpresosGeraisObterAtestadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorImpresosGeraisObterAtestadoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorImpresosGeraisObterAtestadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only listeners of ConsumidorImpresosGeraisObterAtestadoCompleted are notified;
                ' each operation has its own event, so handlers for other operations never see
                ' this reply.
                RaiseEvent ConsumidorImpresosGeraisObterAtestadoCompleted(Me, New ConsumidorImpresosGeraisObterAtestadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Has no TipoResultado or TimeOut parameter. The Integer CabecalhoOuRodape sits between
        ''' NomeUserMedico and ExtraInfos, and only the service interprets its values.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorImpGeraisObterCabecalhoOuRodapeAtestado", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorImpGeraisObterCabecalhoOuRodapeAtestado(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal NomeUserMedico As String, ByVal CabecalhoOuRodape As Integer, ByVal ExtraInfos As String) As ClasseResultado
            ' Order on the wire: ApiKeyV2, NS, Usuario, Origem, NomeUserMedico, CabecalhoOuRodape,
            ' ExtraInfos. Change the signature, this array and both Async overloads together.
            Dim results() As Object = Me.Invoke("ConsumidorImpGeraisObterCabecalhoOuRodapeAtestado", New Object() {ApiKeyV2, NS, Usuario, Origem, NomeUserMedico, CabecalhoOuRodape, ExtraInfos})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Adds Nothing as userState; callers that issue several header/footer requests at once
        ''' should use the overload below to tell the replies apart.
        ''' </summary>
        Public Overloads Sub ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal NomeUserMedico As String, ByVal CabecalhoOuRodape As Integer, ByVal ExtraInfos As String)
            Me.ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoAsync(ApiKeyV2, NS, Usuario, Origem, NomeUserMedico, CabecalhoOuRodape, ExtraInfos, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal NomeUserMedico As String, ByVal CabecalhoOuRodape As Integer, ByVal ExtraInfos As String, ByVal userState As Object)
            If (Me.ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoOperationCompleted Is Nothing) Then
                Me.ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoOperationCompleted = AddressOf Me.OnConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoOperationCompleted
            End If
            ' Passes the same seven values as the blocking version, so the header/footer selection
            ' behaves the same whichever form is used.
            Me.InvokeAsync("ConsumidorImpGeraisObterCabecalhoOuRodapeAtestado", New Object() {ApiKeyV2, NS, Usuario, Origem, NomeUserMedico, CabecalhoOuRodape, ExtraInfos}, Me.ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The header/footer reply reaches handlers as
                ' ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoCompletedEventArgs, wrapping
                ' the raw results array.
                RaiseEvent ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoCompleted(Me, New ConsumidorImpGeraisObterCabecalhoOuRodapeAtestadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same shape as the certificate variant, but with an Impresso string inserted after
        ''' Usuario, making eight parameters; as a result Origem moves from fourth to fifth position
        ''' on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorImpGeraisObterCabecalhoOuRodapeImpressos", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorImpGeraisObterCabecalhoOuRodapeImpressos(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Impresso As String, ByVal Origem As String, ByVal NomeUserMedico As String, ByVal CabecalhoOuRodape As Integer, ByVal ExtraInfos As String) As ClasseResultado
            ' With eight elements, CabecalhoOuRodape is seventh here, compared with sixth in the
            ' certificate variant above.
            Dim results() As Object = Me.Invoke("ConsumidorImpGeraisObterCabecalhoOuRodapeImpressos", New Object() {ApiKeyV2, NS, Usuario, Impresso, Origem, NomeUserMedico, CabecalhoOuRodape, ExtraInfos})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as the caller state.
        ''' </summary>
        Public Overloads Sub ConsumidorImpGeraisObterCabecalhoOuRodapeImpressosAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Impresso As String, ByVal Origem As String, ByVal NomeUserMedico As String, ByVal CabecalhoOuRodape As Integer, ByVal ExtraInfos As String)
            Me.ConsumidorImpGeraisObterCabecalhoOuRodapeImpressosAsync(ApiKeyV2, NS, Usuario, Impresso, Origem, NomeUserMedico, CabecalhoOuRodape, ExtraInfos, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorImpGeraisObterCabecalhoOuRodapeImpressosAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Impresso As String, ByVal Origem As String, ByVal NomeUserMedico As String, ByVal CabecalhoOuRodape As Integer, ByVal ExtraInfos As String, ByVal userState As Object)
            If (Me.ConsumidorImpGeraisObterCabecalhoOuRodapeImpressosOperationCompleted Is Nothing) Then
                Me.ConsumidorImpGeraisObterCabecalhoOuRodapeImpressosOperationCompleted = AddressOf Me.OnConsumidorImpGeraisObterCabecalhoOuRodapeImpressosOperationCompleted
            End If
            ' Keeps Impresso right after Usuario, exactly as in the blocking version; the service
            ' matches values by element position in the wrapped body.
            Me.InvokeAsync("ConsumidorImpGeraisObterCabecalhoOuRodapeImpressos", New Object() {ApiKeyV2, NS, Usuario, Impresso, Origem, NomeUserMedico, CabecalhoOuRodape, ExtraInfos}, Me.ConsumidorImpGeraisObterCabecalhoOuRodapeImpressosOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorImpGeraisObterCabecalhoOuRodapeImpressosOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorImpGeraisObterCabecalhoOuRodapeImpressosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised on the context captured by InvokeAsync, which for a UI caller is normally
                ' its synchronization context, so handlers can touch UI objects there.
                RaiseEvent ConsumidorImpGeraisObterCabecalhoOuRodapeImpressosCompleted(Me, New ConsumidorImpGeraisObterCabecalhoOuRodapeImpressosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' CodigoUsuario is a String in fourth position, followed by Origem, ExtraInfos,
        ''' TipoResultado and TimeOut, for eight parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorImpresosGeraisObterGpExames", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorImpresosGeraisObterGpExames(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoUsuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Same packing and cast as the other blocking calls; only the operation name and the
            ' CodigoUsuario slot differ.
            Dim results() As Object = Me.Invoke("ConsumidorImpresosGeraisObterGpExames", New Object() {ApiKeyV2, NS, Usuario, CodigoUsuario, Origem, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Shorter overload; UserState will be Nothing in the completion event.
        ''' </summary>
        Public Overloads Sub ConsumidorImpresosGeraisObterGpExamesAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoUsuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorImpresosGeraisObterGpExamesAsync(ApiKeyV2, NS, Usuario, CodigoUsuario, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorImpresosGeraisObterGpExamesAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoUsuario As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorImpresosGeraisObterGpExamesOperationCompleted Is Nothing) Then
                Me.ConsumidorImpresosGeraisObterGpExamesOperationCompleted = AddressOf Me.OnConsumidorImpresosGeraisObterGpExamesOperationCompleted
            End If
            ' Eight values, in the same order as the blocking call.
            Me.InvokeAsync("ConsumidorImpresosGeraisObterGpExames", New Object() {ApiKeyV2, NS, Usuario, CodigoUsuario, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorImpresosGeraisObterGpExamesOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorImpresosGeraisObterGpExamesOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorImpresosGeraisObterGpExamesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args receive the raw results; element 0 holds the ClasseResultado when
                ' the call succeeded.
                RaiseEvent ConsumidorImpresosGeraisObterGpExamesCompleted(Me, New ConsumidorImpresosGeraisObterGpExamesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Adds CodigoGp as the fifth parameter after CodigoUsuario, making nine parameters; both
        ''' codes are sent as text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorImpresosGeraisObterExamesFromGp", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorImpresosGeraisObterExamesFromGp(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoUsuario As String, ByVal CodigoGp As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' With CodigoUsuario = "7" and CodigoGp = "3", the body carries them as the fourth and
            ' fifth children, in that order.
            Dim results() As Object = Me.Invoke("ConsumidorImpresosGeraisObterExamesFromGp", New Object() {ApiKeyV2, NS, Usuario, CodigoUsuario, CodigoGp, Origem, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Adds Nothing as userState and forwards.
        ''' </summary>
        Public Overloads Sub ConsumidorImpresosGeraisObterExamesFromGpAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoUsuario As String, ByVal CodigoGp As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorImpresosGeraisObterExamesFromGpAsync(ApiKeyV2, NS, Usuario, CodigoUsuario, CodigoGp, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorImpresosGeraisObterExamesFromGpAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoUsuario As String, ByVal CodigoGp As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorImpresosGeraisObterExamesFromGpOperationCompleted Is Nothing) Then
                Me.ConsumidorImpresosGeraisObterExamesFromGpOperationCompleted = AddressOf Me.OnConsumidorImpresosGeraisObterExamesFromGpOperationCompleted
            End If
            ' Nine values, matching the blocking call position for position.
            Me.InvokeAsync("ConsumidorImpresosGeraisObterExamesFromGp", New Object() {ApiKeyV2, NS, Usuario, CodigoUsuario, CodigoGp, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorImpresosGeraisObterExamesFromGpOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorImpresosGeraisObterExamesFromGpOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorImpresosGeraisObterExamesFromGpCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancellation through the base CancelAsync with the same userState is reported
                ' here with Cancelled set, not as an exception.
                RaiseEvent ConsumidorImpresosGeraisObterExamesFromGpCompleted(Me, New ConsumidorImpresosGeraisObterExamesFromGpCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Has the same nine-parameter shape as the exams-from-group call, with CodigoRotina in
        ''' place of CodigoGp.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorImpresosGeraisObterExamesRotinas", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorImpresosGeraisObterExamesRotinas(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoUsuario As String, ByVal CodigoRotina As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' CodigoRotina travels fifth; the remaining positions match those of
            ' ConsumidorImpresosGeraisObterExamesFromGp.
            Dim results() As Object = Me.Invoke("ConsumidorImpresosGeraisObterExamesRotinas", New Object() {ApiKeyV2, NS, Usuario, CodigoUsuario, CodigoRotina, Origem, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Forwards to the full overload with no caller state.
        ''' </summary>
        Public Overloads Sub ConsumidorImpresosGeraisObterExamesRotinasAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoUsuario As String, ByVal CodigoRotina As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorImpresosGeraisObterExamesRotinasAsync(ApiKeyV2, NS, Usuario, CodigoUsuario, CodigoRotina, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorImpresosGeraisObterExamesRotinasAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal CodigoUsuario As String, ByVal CodigoRotina As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorImpresosGeraisObterExamesRotinasOperationCompleted Is Nothing) Then
                Me.ConsumidorImpresosGeraisObterExamesRotinasOperationCompleted = AddressOf Me.OnConsumidorImpresosGeraisObterExamesRotinasOperationCompleted
            End If
            ' The array repeats the blocking order exactly; a mismatch between the two would make
            ' sync and async calls send different bodies.
            Me.InvokeAsync("ConsumidorImpresosGeraisObterExamesRotinas", New Object() {ApiKeyV2, NS, Usuario, CodigoUsuario, CodigoRotina, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorImpresosGeraisObterExamesRotinasOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorImpresosGeraisObterExamesRotinasOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorImpresosGeraisObterExamesRotinasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As with the other operations, this fires only if a handler was attached to
                ' ConsumidorImpresosGeraisObterExamesRotinasCompleted before completion.
                RaiseEvent ConsumidorImpresosGeraisObterExamesRotinasCompleted(Me, New ConsumidorImpresosGeraisObterExamesRotinasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Has eight parameters, with Impresso in fourth position; TipoResultado and TimeOut close
        ''' the list as in most operations here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorReceitaObterConfiguracaoImpressos", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorReceitaObterConfiguracaoImpressos(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Impresso As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' The operation name has a different prefix from its neighbours, and the string is
            ' what selects the SOAP metadata, so copy it exactly.
            Dim results() As Object = Me.Invoke("ConsumidorReceitaObterConfiguracaoImpressos", New Object() {ApiKeyV2, NS, Usuario, Impresso, Origem, ExtraInfos, TipoResultado, TimeOut})
            Return CType(results(0),ClasseResultado)
        End Function
        
        ''' <summary>
        ''' Adds Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConsumidorReceitaObterConfiguracaoImpressosAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Impresso As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            Me.ConsumidorReceitaObterConfiguracaoImpressosAsync(ApiKeyV2, NS, Usuario, Impresso, Origem, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
        Public Overloads Sub ConsumidorReceitaObterConfiguracaoImpressosAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Impresso As String, ByVal Origem As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer, ByVal userState As Object)
            If (Me.ConsumidorReceitaObterConfiguracaoImpressosOperationCompleted Is Nothing) Then
                Me.ConsumidorReceitaObterConfiguracaoImpressosOperationCompleted = AddressOf Me.OnConsumidorReceitaObterConfiguracaoImpressosOperationCompleted
            End If
            ' Same eight values, in the same order, as the blocking call.
            Me.InvokeAsync("ConsumidorReceitaObterConfiguracaoImpressos", New Object() {ApiKeyV2, NS, Usuario, Impresso, Origem, ExtraInfos, TipoResultado, TimeOut}, Me.ConsumidorReceitaObterConfiguracaoImpressosOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsumidorReceitaObterConfiguracaoImpressosOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsumidorReceitaObterConfiguracaoImpressosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers read the outcome from
                ' ConsumidorReceitaObterConfiguracaoImpressosCompletedEventArgs, built from the
                ' raw completion data.
                RaiseEvent ConsumidorReceitaObterConfiguracaoImpressosCompleted(Me, New ConsumidorReceitaObterConfiguracaoImpressosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ormWPPJson is a plain String sent unchanged. The client neither parses nor checks it,
        ''' and XML serialization escapes characters such as &lt; and &amp; inside it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.servicos.example/ConsumidorImpressosColocarWPPFilaPendentes", RequestNamespace:="http://www.servicos.example/", ResponseNamespace:="http://www.servicos.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsumidorImpressosColocarWPPFilaPendentes(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ormWPPJson As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer) As ClasseResultado
            ' Eight values, with ormWPPJson fifth after Origem; a large payload makes this
            ' blocking call wait for the full upload and reply.
            Dim results() As Object = Me.Invoke("ConsumidorImpressosColocarWPPFilaPendentes", New Object() {ApiKeyV2, NS, Usuario, Origem, ormWPPJson, ExtraInfos, TipoResultado, TimeOut})
            ' The queue operation returns a ClasseResultado like the read operations, taken from
            ' element 0.
            Return CType(results(0),ClasseResultado)
        End Function
        
        Public Overloads Sub ConsumidorImpressosColocarWPPFilaPendentesAsync(ByVal ApiKeyV2 As String, ByVal NS As String, ByVal Usuario As String, ByVal Origem As String, ByVal ormWPPJson As String, ByVal ExtraInfos As String, ByVal TipoResultado As Integer, ByVal TimeOut As Integer)
            ' Supplies Nothing as the trailing userState argument of the longer overload.
            Me.ConsumidorImpressosColocarWPPFilaPendentesAsync(ApiKeyV2, NS, Usuario, Origem, ormWPPJson, ExtraInfos, TipoResultado, TimeOut, Nothing)
        End Sub
        
    End Class
    
End Namespace
